namespace Pelrazo.Forms
{
    partial class FrmCreateGUIDs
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
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnBrowseParametersXml = new System.Windows.Forms.Button();
            this.txtParametersXml = new System.Windows.Forms.TextBox();
            this.lblParametersXml = new System.Windows.Forms.Label();
            this.cmdClose = new System.Windows.Forms.Button();
            this.cmdCreate = new System.Windows.Forms.Button();
            this.radOverrideGUIDsFor = new System.Windows.Forms.RadioButton();
            this.radCreateGUIDsFor = new System.Windows.Forms.RadioButton();
            this.grpOverrideGUIDs = new System.Windows.Forms.GroupBox();
            this.chkRoomsOverrideGUIDs = new System.Windows.Forms.CheckBox();
            this.chkFloorsOverrideGUIDs = new System.Windows.Forms.CheckBox();
            this.chkBuildingOverrideGUIDs = new System.Windows.Forms.CheckBox();
            this.chkPropertyOverrideGUIDs = new System.Windows.Forms.CheckBox();
            this.grpCreateGUIDs = new System.Windows.Forms.GroupBox();
            this.chkRoomsCreateGUIDs = new System.Windows.Forms.CheckBox();
            this.chkFloorsCreateGUIDs = new System.Windows.Forms.CheckBox();
            this.chkBuildingCreateGUIDs = new System.Windows.Forms.CheckBox();
            this.chkPropertyCreateGUIDs = new System.Windows.Forms.CheckBox();
            this.panel1.SuspendLayout();
            this.grpOverrideGUIDs.SuspendLayout();
            this.grpCreateGUIDs.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.btnBrowseParametersXml);
            this.panel1.Controls.Add(this.txtParametersXml);
            this.panel1.Controls.Add(this.lblParametersXml);
            this.panel1.Controls.Add(this.cmdClose);
            this.panel1.Controls.Add(this.cmdCreate);
            this.panel1.Controls.Add(this.radOverrideGUIDsFor);
            this.panel1.Controls.Add(this.radCreateGUIDsFor);
            this.panel1.Controls.Add(this.grpOverrideGUIDs);
            this.panel1.Controls.Add(this.grpCreateGUIDs);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(5, 5);
            this.panel1.Margin = new System.Windows.Forms.Padding(5);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(5);
            this.panel1.Size = new System.Drawing.Size(575, 263);
            this.panel1.TabIndex = 0;
            // 
            // btnBrowseParametersXml
            // 
            this.btnBrowseParametersXml.Location = new System.Drawing.Point(505, 7);
            this.btnBrowseParametersXml.Name = "btnBrowseParametersXml";
            this.btnBrowseParametersXml.Size = new System.Drawing.Size(59, 23);
            this.btnBrowseParametersXml.TabIndex = 27;
            this.btnBrowseParametersXml.Text = "Browse";
            this.btnBrowseParametersXml.UseVisualStyleBackColor = true;
            this.btnBrowseParametersXml.Click += new System.EventHandler(this.btnBrowseParametersXml_Click);
            // 
            // txtParametersXml
            // 
            this.txtParametersXml.Location = new System.Drawing.Point(99, 8);
            this.txtParametersXml.Name = "txtParametersXml";
            this.txtParametersXml.ReadOnly = true;
            this.txtParametersXml.Size = new System.Drawing.Size(400, 20);
            this.txtParametersXml.TabIndex = 26;
            // 
            // lblParametersXml
            // 
            this.lblParametersXml.AutoSize = true;
            this.lblParametersXml.Location = new System.Drawing.Point(10, 12);
            this.lblParametersXml.Name = "lblParametersXml";
            this.lblParametersXml.Size = new System.Drawing.Size(83, 13);
            this.lblParametersXml.TabIndex = 25;
            this.lblParametersXml.Text = "Parameters Xml:";
            // 
            // cmdClose
            // 
            this.cmdClose.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdClose.Location = new System.Drawing.Point(321, 216);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(89, 34);
            this.cmdClose.TabIndex = 5;
            this.cmdClose.Text = "Close";
            this.cmdClose.UseVisualStyleBackColor = true;
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // cmdCreate
            // 
            this.cmdCreate.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdCreate.Location = new System.Drawing.Point(163, 216);
            this.cmdCreate.Name = "cmdCreate";
            this.cmdCreate.Size = new System.Drawing.Size(152, 34);
            this.cmdCreate.TabIndex = 4;
            this.cmdCreate.Text = "Create GUIDs";
            this.cmdCreate.UseVisualStyleBackColor = true;
            this.cmdCreate.Click += new System.EventHandler(this.cmdCreate_Click);
            // 
            // radOverrideGUIDsFor
            // 
            this.radOverrideGUIDsFor.AutoSize = true;
            this.radOverrideGUIDsFor.Location = new System.Drawing.Point(289, 51);
            this.radOverrideGUIDsFor.Name = "radOverrideGUIDsFor";
            this.radOverrideGUIDsFor.Size = new System.Drawing.Size(158, 17);
            this.radOverrideGUIDsFor.TabIndex = 3;
            this.radOverrideGUIDsFor.TabStop = true;
            this.radOverrideGUIDsFor.Text = "Overwrite existing GUIDs for";
            this.radOverrideGUIDsFor.UseVisualStyleBackColor = true;
            this.radOverrideGUIDsFor.CheckedChanged += new System.EventHandler(this.radOverrideGUIDsFor_CheckedChanged);
            // 
            // radCreateGUIDsFor
            // 
            this.radCreateGUIDsFor.AutoSize = true;
            this.radCreateGUIDsFor.Location = new System.Drawing.Point(154, 51);
            this.radCreateGUIDsFor.Name = "radCreateGUIDsFor";
            this.radCreateGUIDsFor.Size = new System.Drawing.Size(131, 17);
            this.radCreateGUIDsFor.TabIndex = 2;
            this.radCreateGUIDsFor.TabStop = true;
            this.radCreateGUIDsFor.Text = "Create New GUIDs for";
            this.radCreateGUIDsFor.UseVisualStyleBackColor = true;
            this.radCreateGUIDsFor.CheckedChanged += new System.EventHandler(this.radCreateGUIDsFor_CheckedChanged);
            // 
            // grpOverrideGUIDs
            // 
            this.grpOverrideGUIDs.Controls.Add(this.chkRoomsOverrideGUIDs);
            this.grpOverrideGUIDs.Controls.Add(this.chkFloorsOverrideGUIDs);
            this.grpOverrideGUIDs.Controls.Add(this.chkBuildingOverrideGUIDs);
            this.grpOverrideGUIDs.Controls.Add(this.chkPropertyOverrideGUIDs);
            this.grpOverrideGUIDs.Location = new System.Drawing.Point(289, 65);
            this.grpOverrideGUIDs.Name = "grpOverrideGUIDs";
            this.grpOverrideGUIDs.Size = new System.Drawing.Size(130, 135);
            this.grpOverrideGUIDs.TabIndex = 1;
            this.grpOverrideGUIDs.TabStop = false;
            // 
            // chkRoomsOverrideGUIDs
            // 
            this.chkRoomsOverrideGUIDs.AutoSize = true;
            this.chkRoomsOverrideGUIDs.Location = new System.Drawing.Point(18, 110);
            this.chkRoomsOverrideGUIDs.Name = "chkRoomsOverrideGUIDs";
            this.chkRoomsOverrideGUIDs.Size = new System.Drawing.Size(59, 17);
            this.chkRoomsOverrideGUIDs.TabIndex = 3;
            this.chkRoomsOverrideGUIDs.Text = "Rooms";
            this.chkRoomsOverrideGUIDs.UseVisualStyleBackColor = true;
            // 
            // chkFloorsOverrideGUIDs
            // 
            this.chkFloorsOverrideGUIDs.AutoSize = true;
            this.chkFloorsOverrideGUIDs.Location = new System.Drawing.Point(18, 80);
            this.chkFloorsOverrideGUIDs.Name = "chkFloorsOverrideGUIDs";
            this.chkFloorsOverrideGUIDs.Size = new System.Drawing.Size(54, 17);
            this.chkFloorsOverrideGUIDs.TabIndex = 2;
            this.chkFloorsOverrideGUIDs.Text = "Floors";
            this.chkFloorsOverrideGUIDs.UseVisualStyleBackColor = true;
            // 
            // chkBuildingOverrideGUIDs
            // 
            this.chkBuildingOverrideGUIDs.AutoSize = true;
            this.chkBuildingOverrideGUIDs.Location = new System.Drawing.Point(18, 50);
            this.chkBuildingOverrideGUIDs.Name = "chkBuildingOverrideGUIDs";
            this.chkBuildingOverrideGUIDs.Size = new System.Drawing.Size(63, 17);
            this.chkBuildingOverrideGUIDs.TabIndex = 1;
            this.chkBuildingOverrideGUIDs.Text = "Building";
            this.chkBuildingOverrideGUIDs.UseVisualStyleBackColor = true;
            // 
            // chkPropertyOverrideGUIDs
            // 
            this.chkPropertyOverrideGUIDs.AutoSize = true;
            this.chkPropertyOverrideGUIDs.Location = new System.Drawing.Point(18, 20);
            this.chkPropertyOverrideGUIDs.Name = "chkPropertyOverrideGUIDs";
            this.chkPropertyOverrideGUIDs.Size = new System.Drawing.Size(65, 17);
            this.chkPropertyOverrideGUIDs.TabIndex = 0;
            this.chkPropertyOverrideGUIDs.Text = "Property";
            this.chkPropertyOverrideGUIDs.UseVisualStyleBackColor = true;
            // 
            // grpCreateGUIDs
            // 
            this.grpCreateGUIDs.Controls.Add(this.chkRoomsCreateGUIDs);
            this.grpCreateGUIDs.Controls.Add(this.chkFloorsCreateGUIDs);
            this.grpCreateGUIDs.Controls.Add(this.chkBuildingCreateGUIDs);
            this.grpCreateGUIDs.Controls.Add(this.chkPropertyCreateGUIDs);
            this.grpCreateGUIDs.Location = new System.Drawing.Point(154, 65);
            this.grpCreateGUIDs.Name = "grpCreateGUIDs";
            this.grpCreateGUIDs.Size = new System.Drawing.Size(123, 135);
            this.grpCreateGUIDs.TabIndex = 0;
            this.grpCreateGUIDs.TabStop = false;
            // 
            // chkRoomsCreateGUIDs
            // 
            this.chkRoomsCreateGUIDs.AutoSize = true;
            this.chkRoomsCreateGUIDs.Location = new System.Drawing.Point(17, 110);
            this.chkRoomsCreateGUIDs.Name = "chkRoomsCreateGUIDs";
            this.chkRoomsCreateGUIDs.Size = new System.Drawing.Size(59, 17);
            this.chkRoomsCreateGUIDs.TabIndex = 3;
            this.chkRoomsCreateGUIDs.Text = "Rooms";
            this.chkRoomsCreateGUIDs.UseVisualStyleBackColor = true;
            // 
            // chkFloorsCreateGUIDs
            // 
            this.chkFloorsCreateGUIDs.AutoSize = true;
            this.chkFloorsCreateGUIDs.Location = new System.Drawing.Point(17, 80);
            this.chkFloorsCreateGUIDs.Name = "chkFloorsCreateGUIDs";
            this.chkFloorsCreateGUIDs.Size = new System.Drawing.Size(54, 17);
            this.chkFloorsCreateGUIDs.TabIndex = 2;
            this.chkFloorsCreateGUIDs.Text = "Floors";
            this.chkFloorsCreateGUIDs.UseVisualStyleBackColor = true;
            // 
            // chkBuildingCreateGUIDs
            // 
            this.chkBuildingCreateGUIDs.AutoSize = true;
            this.chkBuildingCreateGUIDs.Location = new System.Drawing.Point(17, 50);
            this.chkBuildingCreateGUIDs.Name = "chkBuildingCreateGUIDs";
            this.chkBuildingCreateGUIDs.Size = new System.Drawing.Size(63, 17);
            this.chkBuildingCreateGUIDs.TabIndex = 1;
            this.chkBuildingCreateGUIDs.Text = "Building";
            this.chkBuildingCreateGUIDs.UseVisualStyleBackColor = true;
            // 
            // chkPropertyCreateGUIDs
            // 
            this.chkPropertyCreateGUIDs.AutoSize = true;
            this.chkPropertyCreateGUIDs.Location = new System.Drawing.Point(17, 20);
            this.chkPropertyCreateGUIDs.Name = "chkPropertyCreateGUIDs";
            this.chkPropertyCreateGUIDs.Size = new System.Drawing.Size(65, 17);
            this.chkPropertyCreateGUIDs.TabIndex = 0;
            this.chkPropertyCreateGUIDs.Text = "Property";
            this.chkPropertyCreateGUIDs.UseVisualStyleBackColor = true;
            // 
            // FrmCreateGUIDs
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(585, 273);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmCreateGUIDs";
            this.Padding = new System.Windows.Forms.Padding(5);
            this.Text = "Create / Override GUIDs";
            this.Load += new System.EventHandler(this.FrmCreateGUIDs_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.grpOverrideGUIDs.ResumeLayout(false);
            this.grpOverrideGUIDs.PerformLayout();
            this.grpCreateGUIDs.ResumeLayout(false);
            this.grpCreateGUIDs.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.RadioButton radOverrideGUIDsFor;
        private System.Windows.Forms.RadioButton radCreateGUIDsFor;
        private System.Windows.Forms.GroupBox grpOverrideGUIDs;
        private System.Windows.Forms.CheckBox chkRoomsOverrideGUIDs;
        private System.Windows.Forms.CheckBox chkFloorsOverrideGUIDs;
        private System.Windows.Forms.CheckBox chkBuildingOverrideGUIDs;
        private System.Windows.Forms.CheckBox chkPropertyOverrideGUIDs;
        private System.Windows.Forms.GroupBox grpCreateGUIDs;
        private System.Windows.Forms.CheckBox chkRoomsCreateGUIDs;
        private System.Windows.Forms.CheckBox chkFloorsCreateGUIDs;
        private System.Windows.Forms.CheckBox chkBuildingCreateGUIDs;
        private System.Windows.Forms.CheckBox chkPropertyCreateGUIDs;
        private System.Windows.Forms.Button cmdClose;
        private System.Windows.Forms.Button cmdCreate;
        private System.Windows.Forms.Button btnBrowseParametersXml;
        private System.Windows.Forms.TextBox txtParametersXml;
        private System.Windows.Forms.Label lblParametersXml;
    }
}
