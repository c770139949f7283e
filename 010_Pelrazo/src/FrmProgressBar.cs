/*
 * Form that drives area creation in two stages. At first only the top panel shows, for choosing
 * the parameters xml and starting creation. After the create button is clicked, the form grows to
 * show a progress panel whose checkboxes, label, bar and cancel button are exposed as properties
 * for other code to update. Xml loading goes through LoadXmlData, which writes the result into the
 * shared ACHelper.XmlParameters. The create click requires that result to be non-null and then
 * runs ACSISAreaRoutines.CreateArea. Cancel only sets the shared ACHelper.IsCancelledOperation
 * flag for other code to read.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit;
using Pelrazo.Classes;

namespace Pelrazo
{
    public class FrmProgressBar : System.Windows.Forms.Form
    {
        //
        // form to create areas
        //
        #region Windows Form Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        ////Required by the Windows Form Designer
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel pnlProgress;
        private System.Windows.Forms.Label lblProgressInfo;
        private System.Windows.Forms.ProgressBar pbProgressBar;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.CheckBox chkGetColumnsInfo;
        private System.Windows.Forms.CheckBox chkGetWallLines;
        private System.Windows.Forms.CheckBox chkAnalyzeModelCurves;
        private System.Windows.Forms.CheckBox chkUpdateWalladjacentRoom;
        private System.Windows.Forms.CheckBox chkProcessRooms;
        private System.Windows.Forms.CheckBox chkCreateAreasOnRooms;
        private System.Windows.Forms.CheckBox chkAddCurvesToModel;
        private System.Windows.Forms.Panel pnlCreateArea;
        private System.Windows.Forms.Button btnBrowseParametersXml;
        private System.Windows.Forms.TextBox txtParametersXml;
        private System.Windows.Forms.Label lblParametersXml;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnCreateArea;

        public FrmProgressBar()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Lays out pnlCreateArea docked at the top, 98 high, and pnlProgress below it at y 109,
        /// 337 high; the 641 by 451 client size fits both.
        /// </summary>
        private void InitializeComponent()
        {
            this.pnlProgress = new System.Windows.Forms.Panel();
            this.chkCreateAreasOnRooms = new System.Windows.Forms.CheckBox();
            this.chkAddCurvesToModel = new System.Windows.Forms.CheckBox();
            this.chkGetColumnsInfo = new System.Windows.Forms.CheckBox();
            this.chkGetWallLines = new System.Windows.Forms.CheckBox();
            this.chkAnalyzeModelCurves = new System.Windows.Forms.CheckBox();
            this.chkUpdateWalladjacentRoom = new System.Windows.Forms.CheckBox();
            this.chkProcessRooms = new System.Windows.Forms.CheckBox();
            this.lblProgressInfo = new System.Windows.Forms.Label();
            this.pbProgressBar = new System.Windows.Forms.ProgressBar();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlCreateArea = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnCreateArea = new System.Windows.Forms.Button();
            this.btnBrowseParametersXml = new System.Windows.Forms.Button();
            this.txtParametersXml = new System.Windows.Forms.TextBox();
            this.lblParametersXml = new System.Windows.Forms.Label();
            this.pnlProgress.SuspendLayout();
            this.pnlCreateArea.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlProgress
            // 
            this.pnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlProgress.Controls.Add(this.chkCreateAreasOnRooms);
            this.pnlProgress.Controls.Add(this.chkAddCurvesToModel);
            this.pnlProgress.Controls.Add(this.chkGetColumnsInfo);
            this.pnlProgress.Controls.Add(this.chkGetWallLines);
            this.pnlProgress.Controls.Add(this.chkAnalyzeModelCurves);
            this.pnlProgress.Controls.Add(this.chkUpdateWalladjacentRoom);
            this.pnlProgress.Controls.Add(this.chkProcessRooms);
            this.pnlProgress.Controls.Add(this.lblProgressInfo);
            this.pnlProgress.Controls.Add(this.pbProgressBar);
            this.pnlProgress.Controls.Add(this.btnCancel);
            this.pnlProgress.Location = new System.Drawing.Point(5, 109);
            this.pnlProgress.Name = "pnlProgress";
            this.pnlProgress.Padding = new System.Windows.Forms.Padding(5);
            this.pnlProgress.Size = new System.Drawing.Size(631, 337);
            this.pnlProgress.TabIndex = 3;
            // 
            // chkCreateAreasOnRooms
            // 
            this.chkCreateAreasOnRooms.AutoSize = true;
            this.chkCreateAreasOnRooms.Location = new System.Drawing.Point(11, 190);
            this.chkCreateAreasOnRooms.Name = "chkCreateAreasOnRooms";
            this.chkCreateAreasOnRooms.Size = new System.Drawing.Size(116, 17);
            this.chkCreateAreasOnRooms.TabIndex = 7;
            this.chkCreateAreasOnRooms.Text = "Skapar area-objekt";
            this.chkCreateAreasOnRooms.UseVisualStyleBackColor = true;
            // 
            // chkAddCurvesToModel
            // 
            this.chkAddCurvesToModel.AutoSize = true;
            this.chkAddCurvesToModel.Location = new System.Drawing.Point(11, 160);
            this.chkAddCurvesToModel.Name = "chkAddCurvesToModel";
            this.chkAddCurvesToModel.Size = new System.Drawing.Size(105, 17);
            this.chkAddCurvesToModel.TabIndex = 7;
            this.chkAddCurvesToModel.Text = "Skapar arealinjer";
            this.chkAddCurvesToModel.UseVisualStyleBackColor = true;
            // 
            // chkGetColumnsInfo
            // 
            this.chkGetColumnsInfo.AutoSize = true;
            this.chkGetColumnsInfo.Location = new System.Drawing.Point(11, 130);
            this.chkGetColumnsInfo.Name = "chkGetColumnsInfo";
            this.chkGetColumnsInfo.Size = new System.Drawing.Size(107, 17);
            this.chkGetColumnsInfo.TabIndex = 7;
            this.chkGetColumnsInfo.Text = "Analyserar pelare";
            this.chkGetColumnsInfo.UseVisualStyleBackColor = true;
            // 
            // chkGetWallLines
            // 
            this.chkGetWallLines.AutoSize = true;
            this.chkGetWallLines.Location = new System.Drawing.Point(11, 100);
            this.chkGetWallLines.Name = "chkGetWallLines";
            this.chkGetWallLines.Size = new System.Drawing.Size(100, 17);
            this.chkGetWallLines.TabIndex = 7;
            this.chkGetWallLines.Text = "Läser vägglinjer";
            this.chkGetWallLines.UseVisualStyleBackColor = true;
            // 
            // chkAnalyzeModelCurves
            // 
            this.chkAnalyzeModelCurves.AutoSize = true;
            this.chkAnalyzeModelCurves.Location = new System.Drawing.Point(11, 70);
            this.chkAnalyzeModelCurves.Name = "chkAnalyzeModelCurves";
            this.chkAnalyzeModelCurves.Size = new System.Drawing.Size(111, 17);
            this.chkAnalyzeModelCurves.TabIndex = 7;
            this.chkAnalyzeModelCurves.Text = "Analyserar väggar";
            this.chkAnalyzeModelCurves.UseVisualStyleBackColor = true;
            // 
            // chkUpdateWalladjacentRoom
            // 
            this.chkUpdateWalladjacentRoom.AutoSize = true;
            this.chkUpdateWalladjacentRoom.Location = new System.Drawing.Point(11, 40);
            this.chkUpdateWalladjacentRoom.Name = "chkUpdateWalladjacentRoom";
            this.chkUpdateWalladjacentRoom.Size = new System.Drawing.Size(216, 17);
            this.chkUpdateWalladjacentRoom.TabIndex = 7;
            this.chkUpdateWalladjacentRoom.Text = "Kontrollerar hyresgästavskiljande väggar";
            this.chkUpdateWalladjacentRoom.UseVisualStyleBackColor = true;
            // 
            // chkProcessRooms
            // 
            this.chkProcessRooms.AutoSize = true;
            this.chkProcessRooms.Location = new System.Drawing.Point(11, 10);
            this.chkProcessRooms.Name = "chkProcessRooms";
            this.chkProcessRooms.Size = new System.Drawing.Size(126, 17);
            this.chkProcessRooms.TabIndex = 6;
            this.chkProcessRooms.Text = "Bearbetar rumsobjekt";
            this.chkProcessRooms.UseVisualStyleBackColor = true;
            // 
            // lblProgressInfo
            // 
            this.lblProgressInfo.AutoSize = true;
            this.lblProgressInfo.Location = new System.Drawing.Point(8, 241);
            this.lblProgressInfo.Name = "lblProgressInfo";
            this.lblProgressInfo.Size = new System.Drawing.Size(67, 13);
            this.lblProgressInfo.TabIndex = 5;
            this.lblProgressInfo.Text = "progress info";
            // 
            // pbProgressBar
            // 
            this.pbProgressBar.Location = new System.Drawing.Point(8, 260);
            this.pbProgressBar.Name = "pbProgressBar";
            this.pbProgressBar.Size = new System.Drawing.Size(618, 23);
            this.pbProgressBar.TabIndex = 4;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(244, 292);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(140, 36);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Avbryt!";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlCreateArea
            // 
            this.pnlCreateArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlCreateArea.Controls.Add(this.btnClose);
            this.pnlCreateArea.Controls.Add(this.btnCreateArea);
            this.pnlCreateArea.Controls.Add(this.btnBrowseParametersXml);
            this.pnlCreateArea.Controls.Add(this.txtParametersXml);
            this.pnlCreateArea.Controls.Add(this.lblParametersXml);
            this.pnlCreateArea.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlCreateArea.Location = new System.Drawing.Point(5, 5);
            this.pnlCreateArea.Name = "pnlCreateArea";
            this.pnlCreateArea.Size = new System.Drawing.Size(631, 98);
            this.pnlCreateArea.TabIndex = 4;
            // 
            // btnClose
            // 
            this.btnClose.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnClose.Location = new System.Drawing.Point(551, 57);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 30);
            this.btnClose.TabIndex = 32;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnCreateArea
            // 
            this.btnCreateArea.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCreateArea.Location = new System.Drawing.Point(229, 57);
            this.btnCreateArea.Name = "btnCreateArea";
            this.btnCreateArea.Size = new System.Drawing.Size(170, 30);
            this.btnCreateArea.TabIndex = 31;
            this.btnCreateArea.Text = "Create Area BRA";
            this.btnCreateArea.UseVisualStyleBackColor = true;
            this.btnCreateArea.Click += new System.EventHandler(this.btnCreateArea_Click);
            // 
            // btnBrowseParametersXml
            // 
            this.btnBrowseParametersXml.Location = new System.Drawing.Point(567, 12);
            this.btnBrowseParametersXml.Name = "btnBrowseParametersXml";
            this.btnBrowseParametersXml.Size = new System.Drawing.Size(59, 23);
            this.btnBrowseParametersXml.TabIndex = 30;
            this.btnBrowseParametersXml.Text = "Browse";
            this.btnBrowseParametersXml.UseVisualStyleBackColor = true;
            this.btnBrowseParametersXml.Click += new System.EventHandler(this.btnBrowseParametersXml_Click);
            // 
            // txtParametersXml
            // 
            this.txtParametersXml.Location = new System.Drawing.Point(93, 13);
            this.txtParametersXml.Name = "txtParametersXml";
            this.txtParametersXml.ReadOnly = true;
            this.txtParametersXml.Size = new System.Drawing.Size(468, 20);
            this.txtParametersXml.TabIndex = 29;
            // 
            // lblParametersXml
            // 
            this.lblParametersXml.AutoSize = true;
            this.lblParametersXml.Location = new System.Drawing.Point(4, 17);
            this.lblParametersXml.Name = "lblParametersXml";
            this.lblParametersXml.Size = new System.Drawing.Size(83, 13);
            this.lblParametersXml.TabIndex = 28;
            this.lblParametersXml.Text = "Parameters Xml:";
            // 
            // FrmProgressBar
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(641, 451);
            this.Controls.Add(this.pnlCreateArea);
            this.Controls.Add(this.pnlProgress);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmProgressBar";
            this.Padding = new System.Windows.Forms.Padding(5);
            this.Text = "SIS Areor - Process...";
            this.Load += new System.EventHandler(this.FrmProgressBar_Load);
            this.pnlProgress.ResumeLayout(false);
            this.pnlProgress.PerformLayout();
            this.pnlCreateArea.ResumeLayout(false);
            this.pnlCreateArea.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private void FrmProgressBar_Load(object sender, System.EventArgs e)
        {
            // The added height depends on the Revit version: 40 for 2014 and below, 49 otherwise.
            // With the 98-high panel on a newer version, the form height becomes 98 + 49 = 147, so
            // only the top panel is visible.
            int len = ACVersionHandler.GetIsRevit2014AndBelow() ? 40 : 49;
            pnlCreateArea.Enabled = true;
            pnlProgress.Enabled = false;
            this.Size = new Size(this.Size.Width, pnlCreateArea.Size.Height + len);
            // Any command other than BRA or BTA is captioned NTA.
            string commandText = ACHelper.CurrentCommand == Command.BRA ? "BRA" : 
                ACHelper.CurrentCommand == Command.BTA ? "BTA" : "NTA";
            btnCreateArea.Text = "Create Area - " + commandText;
            // Refreshes the shared settings from the ACSettings singleton before reading the saved
            // xml path.
            ACHelper.Settings = ACSettings.Instance;
            string xmlFile = ACHelper.Settings.PelrazoParametersXmlPathFile;
            // An empty saved path skips loading. On load, a bad file clears the text box without a
            // message, because isWhileLoadingForm is true.
            if (xmlFile != "")
            {
                txtParametersXml.Text = xmlFile;
                LoadXmlData(xmlFile, false, true);
            }
        }

        private void btnBrowseParametersXml_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.OpenFileDialog openDlg = new System.Windows.Forms.OpenFileDialog();
            openDlg.Title = "Select an xml file for parameters";
            openDlg.Filter = "xml files | *.xml";
            openDlg.FilterIndex = 0;
            openDlg.RestoreDirectory = true;

            // Cancelling the dialog leaves the current xml and settings untouched.
            if (openDlg.ShowDialog() != DialogResult.OK) return;

            string filePath = openDlg.FileName;
            // The browsed path is written to the settings only if it deserializes.
            LoadXmlData(filePath, true, false);
        }

        private void btnCreateArea_Click(object sender, System.EventArgs e)
        {
            if (!IsInputsValid()) return;

            // Expands the form to show both panels; on a newer version the height is 98 + 337 + 55
            // = 490.
            int len = (ACVersionHandler.GetIsRevit2014AndBelow()) ? 45 : 55;
            pnlCreateArea.Enabled = false;
            pnlProgress.Enabled = true;
            Size = new Size(Size.Width, pnlCreateArea.Size.Height + pnlProgress.Size.Height + len);
            ACSISAreaRoutines routines = new ACSISAreaRoutines();
            // CreateArea runs inside this click handler, so the handler returns only after it
            // finishes.
            routines.CreateArea();
        }

        private void btnClose_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            ACHelper.IsCancelledOperation = true;
        }

        /// <summary>
        /// These properties expose the progress controls so code outside the form can update them.
        /// </summary>
        public ProgressBar ProgressBar
        {
            get { return pbProgressBar; }
        }

        public System.Windows.Forms.Label Label
        {
            get { return lblProgressInfo; }
        }

        public System.Windows.Forms.Button ButtonCancel
        {
            get { return btnCancel; }
        }

        public CheckBox CheckBoxProcessRooms
        {
            get { return chkProcessRooms; }
        }

        public CheckBox CheckBoxUpdateWallAdjacentRoom
        {
            get { return chkUpdateWalladjacentRoom; }
        }

        public CheckBox CheckBoxAnalyzeModelCurves
        {
            get { return chkAnalyzeModelCurves; }
        }

        public CheckBox CheckBoxGetWallLines
        {
            get { return chkGetWallLines; }
        }

        public CheckBox CheckBoxGetColumnsInfo
        {
            get { return chkGetColumnsInfo; }
        }

        public CheckBox CheckBoxAddCurvesToModel
        {
            get { return chkAddCurvesToModel; }
        }

        public CheckBox CheckBoxCreateAreasOnRooms
        {
            get { return chkCreateAreasOnRooms; }
        }

        private void LoadXmlData(string pXmlPathFile, bool isWriteSettingsXml, bool isWhileLoadingForm)
        {
            // The shared parameters are replaced even when loading fails, so a bad file leaves
            // XmlParameters null rather than keeping the earlier ones.
            ACHelper.XmlParameters = ACHelper.DeserializeFromXml(pXmlPathFile);
            if(ACHelper.XmlParameters == null)
            {
                txtParametersXml.Text = "";
                if (!isWhileLoadingForm)
                {
                    ACHelper.ShowInformation("Invalid xml file '" + pXmlPathFile + "'");
                }
            }
            else
            {
                txtParametersXml.Text = pXmlPathFile;                
                if (isWriteSettingsXml)
                {
                    ACHelper.Settings.PelrazoParametersXmlPathFile = pXmlPathFile;
                    ACHelper.Settings.SaveSettingsToXml();
                }
            }
        }

        private bool IsInputsValid()
        {
            string xmlFile = txtParametersXml.Text;
            // Both checks are needed: XmlParameters can already be set by another command, for
            // example the re-populate command, while the text box is still empty.
            if(ACHelper.XmlParameters == null || xmlFile == "")
            {
                ACHelper.ShowInformation("Please browse an xml file!");
                return false;
            }

            return true;
        }
    }
}
