/*
 * Lets the user activate a licence key. The typed key is checked for emptiness and then passed to
 * ACLicenseManager for validation. On success the dialog confirms and closes; on failure it shows
 * the not-authorised message and stays open. The Close button and Escape dismiss it without
 * validating.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Mechanical;
// Revit API用のクラスを参照します
using Autodesk.Revit.DB.Electrical;
using Pelrazo.Classes;

namespace Pelrazo.Forms
{
    public class FrmLicenseSettings : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel pnlBorder;
        private System.Windows.Forms.TextBox txtLicenseInfo;
        private System.Windows.Forms.Label lblLicenseInfo;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button btnSubmit;
        private System.Windows.Forms.Button btnClose;

        private System.ComponentModel.IContainer components = null;

        private List<Level> LevelsList { get; set; }

        public FrmLicenseSettings()
        {
            InitializeComponent();
        }

        private void Form1_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Submit is the AcceptButton, so Enter also runs this. An empty key is rejected before any
        /// validation is attempted. The license manager is created fresh for each attempt.
        /// </summary>
        private void btnSubmit_Click(object sender, EventArgs e)
        {
            string pLicenseText = this.txtLicenseInfo.Text;
            if (pLicenseText == "")
            {
                ACHelper.ShowMessageInformation("Please enter 'License Info'");
                return;
            }
            
            ACLicenseManager licenseManager = new ACLicenseManager();
            bool isValidLicense = licenseManager.ValidateApplicationLicenseForSettings(pLicenseText);
            if (isValidLicense == true )
            {
                ACHelper.ShowMessageInformation("Your license is activated successfully!");
                this.Close();
                return;
            }

            // Reached only when validation returned false; the dialog stays open so the key can be
            // corrected and submitted again.
            ACHelper.ShowLicenseMessageYouAreNotAuthorized();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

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
            this.pnlBorder = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.txtLicenseInfo = new System.Windows.Forms.TextBox();
            this.lblLicenseInfo = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlBorder.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBorder
            // 
            this.pnlBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlBorder.Controls.Add(this.panel2);
            this.pnlBorder.Controls.Add(this.txtLicenseInfo);
            this.pnlBorder.Controls.Add(this.lblLicenseInfo);
            this.pnlBorder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlBorder.Location = new System.Drawing.Point(5, 5);
            this.pnlBorder.Margin = new System.Windows.Forms.Padding(5);
            this.pnlBorder.Name = "pnlBorder";
            this.pnlBorder.Padding = new System.Windows.Forms.Padding(1);
            this.pnlBorder.Size = new System.Drawing.Size(473, 92);
            this.pnlBorder.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnClose);
            this.panel2.Controls.Add(this.btnSubmit);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(1, 46);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(469, 43);
            this.panel2.TabIndex = 34;
            // 
            // btnSubmit
            // 
            this.btnSubmit.Location = new System.Drawing.Point(156, 5);
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.Size = new System.Drawing.Size(75, 33);
            this.btnSubmit.TabIndex = 34;
            this.btnSubmit.Text = "Submit";
            this.btnSubmit.UseVisualStyleBackColor = true;
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // txtLicenseInfo
            // 
            this.txtLicenseInfo.Location = new System.Drawing.Point(87, 14);
            this.txtLicenseInfo.Name = "txtLicenseInfo";
            this.txtLicenseInfo.Size = new System.Drawing.Size(376, 20);
            this.txtLicenseInfo.TabIndex = 1;
            // 
            // lblLicenseInfo
            // 
            this.lblLicenseInfo.AutoSize = true;
            this.lblLicenseInfo.Location = new System.Drawing.Point(13, 18);
            this.lblLicenseInfo.Name = "lblLicenseInfo";
            this.lblLicenseInfo.Size = new System.Drawing.Size(68, 13);
            this.lblLicenseInfo.TabIndex = 0;
            this.lblLicenseInfo.Text = "License Key:";
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(238, 5);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 33);
            this.btnClose.TabIndex = 35;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // FrmLicenseSettings
            // 
            this.AcceptButton = this.btnSubmit;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(483, 102);
            this.Controls.Add(this.pnlBorder);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmSettings";
            this.Padding = new System.Windows.Forms.Padding(5);
            this.Text = "Fi2XML - License Settings";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.pnlBorder.ResumeLayout(false);
            this.pnlBorder.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
