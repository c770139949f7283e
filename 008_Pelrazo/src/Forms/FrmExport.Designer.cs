namespace Pelrazo.Forms
{
    partial class FrmExport
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lblLevels = new System.Windows.Forms.Label();
            this.chkLevels = new System.Windows.Forms.CheckedListBox();
            this.lblParametersXml = new System.Windows.Forms.Label();
            this.txtParametersXml = new System.Windows.Forms.TextBox();
            this.btnBrowseParametersXml = new System.Windows.Forms.Button();
            this.chkOnlyRoomsWithGUID = new System.Windows.Forms.CheckBox();
            this.cmdExport = new System.Windows.Forms.Button();
            this.cmdClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // lblLevels
            this.lblLevels.AutoSize = true;
            this.lblLevels.Location = new System.Drawing.Point(12, 9);
            this.lblLevels.Text = "Levels";
            // chkLevels
            this.chkLevels.CheckOnClick = true;
            this.chkLevels.DisplayMember = "Name";
            this.chkLevels.Location = new System.Drawing.Point(12, 28);
            this.chkLevels.Name = "chkLevels";
            this.chkLevels.Size = new System.Drawing.Size(360, 124);
            // lblParametersXml
            this.lblParametersXml.AutoSize = true;
            this.lblParametersXml.Location = new System.Drawing.Point(12, 162);
            this.lblParametersXml.Text = "Parameters xml";
            // txtParametersXml
            this.txtParametersXml.Location = new System.Drawing.Point(12, 181);
            this.txtParametersXml.Name = "txtParametersXml";
            this.txtParametersXml.ReadOnly = true;
            this.txtParametersXml.Size = new System.Drawing.Size(324, 20);
            // btnBrowseParametersXml
            this.btnBrowseParametersXml.Location = new System.Drawing.Point(342, 179);
            this.btnBrowseParametersXml.Name = "btnBrowseParametersXml";
            this.btnBrowseParametersXml.Size = new System.Drawing.Size(30, 23);
            this.btnBrowseParametersXml.Text = "...";
            this.btnBrowseParametersXml.Click += new System.EventHandler(this.btnBrowseParametersXml_Click);
            // chkOnlyRoomsWithGUID
            this.chkOnlyRoomsWithGUID.AutoSize = true;
            this.chkOnlyRoomsWithGUID.Location = new System.Drawing.Point(12, 212);
            this.chkOnlyRoomsWithGUID.Name = "chkOnlyRoomsWithGUID";
            this.chkOnlyRoomsWithGUID.Text = "Only export rooms with GUID";
            // cmdExport
            this.cmdExport.Location = new System.Drawing.Point(216, 240);
            this.cmdExport.Name = "cmdExport";
            this.cmdExport.Size = new System.Drawing.Size(75, 23);
            this.cmdExport.Text = "Export";
            this.cmdExport.Click += new System.EventHandler(this.cmdExport_Click);
            // cmdClose
            this.cmdClose.Location = new System.Drawing.Point(297, 240);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(75, 23);
            this.cmdClose.Text = "Close";
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // FrmExport
            this.AcceptButton = this.cmdExport;
            this.CancelButton = this.cmdClose;
            this.ClientSize = new System.Drawing.Size(384, 275);
            this.Controls.Add(this.lblLevels);
            this.Controls.Add(this.chkLevels);
            this.Controls.Add(this.lblParametersXml);
            this.Controls.Add(this.txtParametersXml);
            this.Controls.Add(this.btnBrowseParametersXml);
            this.Controls.Add(this.chkOnlyRoomsWithGUID);
            this.Controls.Add(this.cmdExport);
            this.Controls.Add(this.cmdClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Text = "Export Fi2XML (View 006)";
            this.Load += new System.EventHandler(this.FrmExport_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label lblLevels;
        private System.Windows.Forms.CheckedListBox chkLevels;
        private System.Windows.Forms.Label lblParametersXml;
        private System.Windows.Forms.TextBox txtParametersXml;
        private System.Windows.Forms.Button btnBrowseParametersXml;
        private System.Windows.Forms.CheckBox chkOnlyRoomsWithGUID;
        private System.Windows.Forms.Button cmdExport;
        private System.Windows.Forms.Button cmdClose;
    }
}
