namespace Pelrazo.Forms
{
    partial class FrmUpdateAreaValuesToRooms
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnUpdateAreaValues = new System.Windows.Forms.Button();
            this.btnBrowseParametersXml = new System.Windows.Forms.Button();
            this.txtParametersXml = new System.Windows.Forms.TextBox();
            this.lblParametersXml = new System.Windows.Forms.Label();
            this.pnlSISAreaType = new System.Windows.Forms.Panel();
            this.cmbSISAreaType = new System.Windows.Forms.ComboBox();
            this.lblSISAreaType = new System.Windows.Forms.Label();
            this.lblSISAreaTypeDoesNotExist = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnlSISAreaType.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.pnlSISAreaType);
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Controls.Add(this.btnBrowseParametersXml);
            this.panel1.Controls.Add(this.txtParametersXml);
            this.panel1.Controls.Add(this.lblParametersXml);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(5, 5);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(570, 156);
            this.panel1.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnCancel);
            this.panel2.Controls.Add(this.btnUpdateAreaValues);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(0, 113);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(568, 41);
            this.panel2.TabIndex = 34;
            // 
            // btnCancel
            // 
            this.btnCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.Location = new System.Drawing.Point(340, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 30);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnUpdateAreaValues
            // 
            this.btnUpdateAreaValues.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnUpdateAreaValues.Location = new System.Drawing.Point(154, 6);
            this.btnUpdateAreaValues.Name = "btnUpdateAreaValues";
            this.btnUpdateAreaValues.Size = new System.Drawing.Size(180, 30);
            this.btnUpdateAreaValues.TabIndex = 0;
            this.btnUpdateAreaValues.Text = "Update Area Values";
            this.btnUpdateAreaValues.UseVisualStyleBackColor = true;
            this.btnUpdateAreaValues.Click += new System.EventHandler(this.btnUpdateAreaValues_Click);
            // 
            // btnBrowseParametersXml
            // 
            this.btnBrowseParametersXml.Location = new System.Drawing.Point(497, 14);
            this.btnBrowseParametersXml.Name = "btnBrowseParametersXml";
            this.btnBrowseParametersXml.Size = new System.Drawing.Size(59, 23);
            this.btnBrowseParametersXml.TabIndex = 33;
            this.btnBrowseParametersXml.Text = "Browse";
            this.btnBrowseParametersXml.UseVisualStyleBackColor = true;
            this.btnBrowseParametersXml.Click += new System.EventHandler(this.btnBrowseParametersXml_Click);
            // 
            // txtParametersXml
            // 
            this.txtParametersXml.Location = new System.Drawing.Point(102, 15);
            this.txtParametersXml.Name = "txtParametersXml";
            this.txtParametersXml.ReadOnly = true;
            this.txtParametersXml.Size = new System.Drawing.Size(389, 20);
            this.txtParametersXml.TabIndex = 32;
            // 
            // lblParametersXml
            // 
            this.lblParametersXml.AutoSize = true;
            this.lblParametersXml.Location = new System.Drawing.Point(13, 19);
            this.lblParametersXml.Name = "lblParametersXml";
            this.lblParametersXml.Size = new System.Drawing.Size(83, 13);
            this.lblParametersXml.TabIndex = 31;
            this.lblParametersXml.Text = "Parameters Xml:";
            // 
            // pnlSISAreaType
            // 
            this.pnlSISAreaType.Controls.Add(this.cmbSISAreaType);
            this.pnlSISAreaType.Controls.Add(this.lblSISAreaType);
            this.pnlSISAreaType.Controls.Add(this.lblSISAreaTypeDoesNotExist);
            this.pnlSISAreaType.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlSISAreaType.Location = new System.Drawing.Point(0, 41);
            this.pnlSISAreaType.Name = "pnlSISAreaType";
            this.pnlSISAreaType.Size = new System.Drawing.Size(568, 72);
            this.pnlSISAreaType.TabIndex = 35;
            // 
            // cmbSISAreaType
            // 
            this.cmbSISAreaType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSISAreaType.FormattingEnabled = true;
            this.cmbSISAreaType.Items.AddRange(new object[] {
            "Select",
            "SIS Area BRA",
            "SIS Area BTA",
            "SIS Area NTA"});
            this.cmbSISAreaType.Location = new System.Drawing.Point(263, 33);
            this.cmbSISAreaType.Name = "cmbSISAreaType";
            this.cmbSISAreaType.Size = new System.Drawing.Size(127, 21);
            this.cmbSISAreaType.TabIndex = 5;
            // 
            // lblSISAreaType
            // 
            this.lblSISAreaType.AutoSize = true;
            this.lblSISAreaType.Location = new System.Drawing.Point(168, 37);
            this.lblSISAreaType.Name = "lblSISAreaType";
            this.lblSISAreaType.Size = new System.Drawing.Size(79, 13);
            this.lblSISAreaType.TabIndex = 4;
            this.lblSISAreaType.Text = "SIS Area Type:";
            // 
            // lblSISAreaTypeDoesNotExist
            // 
            this.lblSISAreaTypeDoesNotExist.AutoSize = true;
            this.lblSISAreaTypeDoesNotExist.Location = new System.Drawing.Point(151, 7);
            this.lblSISAreaTypeDoesNotExist.Name = "lblSISAreaTypeDoesNotExist";
            this.lblSISAreaTypeDoesNotExist.Size = new System.Drawing.Size(266, 13);
            this.lblSISAreaTypeDoesNotExist.TabIndex = 3;
            this.lblSISAreaTypeDoesNotExist.Text = "* SIS Area type does not exist. Please select an option.";
            // 
            // FrmUpdateAreaValuesToRooms
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(580, 166);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "FrmUpdateAreaValuesToRooms";
            this.Padding = new System.Windows.Forms.Padding(5);
            this.Text = "Update Area Values to Rooms";
            this.Load += new System.EventHandler(this.FrmUpdateAreaValuesToRooms_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.pnlSISAreaType.ResumeLayout(false);
            this.pnlSISAreaType.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnUpdateAreaValues;
        private System.Windows.Forms.Button btnBrowseParametersXml;
        private System.Windows.Forms.TextBox txtParametersXml;
        private System.Windows.Forms.Label lblParametersXml;
        private System.Windows.Forms.Panel pnlSISAreaType;
        private System.Windows.Forms.ComboBox cmbSISAreaType;
        private System.Windows.Forms.Label lblSISAreaType;
        private System.Windows.Forms.Label lblSISAreaTypeDoesNotExist;
    }
}
