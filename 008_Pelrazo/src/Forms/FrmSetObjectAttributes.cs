/*
 * Assigns classification values to the rooms passed to the constructor. A parameters XML is read,
 * either from the path saved in settings or from one the user browses to. The class lists it
 * describes fill the combo box. Choosing a class list loads that list's XML from a local download
 * folder, or starts a download when no local copy exists. The list's items are flattened into
 * XmlListItemList, which the search box filters into the list view. Update maps the selected row's
 * code, name and description onto the parameters tied to that class list, then creates and fills
 * those parameters on the rooms inside one Revit transaction.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Mechanical;
using System.IO;
// Revit API用のクラスを参照します
using Autodesk.Revit.DB.Electrical;
using Pelrazo.Classes;
using Autodesk.Revit.DB.Architecture;
using System.Xml;
using System.Xml.Serialization;

namespace Pelrazo.Forms
{
    public class FrmSetObjectAttributes : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label lblClasslistData;
        private System.Windows.Forms.Label lblParametersXml;
        private System.Windows.Forms.TextBox txtParametersXml;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.ComboBox cmbClassListsXml;
        private System.Windows.Forms.Label lblClassListsXml;
        private System.Windows.Forms.TextBox txtSearch;
        private System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnUpdate;
        private System.Windows.Forms.ListView lstViewCodesNames;
        private System.Windows.Forms.CheckBox chkOnlyUse;
        private System.Windows.Forms.Label lblRoomsCount;
        private System.Windows.Forms.Label lblSelectedRoomsCount;

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Directory of the last parameters file passed to LoadXmlData; it is set even when that
        /// file then fails to deserialize.
        /// </summary>
        public string XmlPath { get; set; }
        public ACXmlParameters XmlParameters { get; set; }
        /// <summary>
        /// Flat list of every item in the current class list. It is replaced each time a class list
        /// is loaded, and search only reads it.
        /// </summary>
        public List<ACXmlListItem> XmlListItemList { get; set; }

        /// <summary>
        /// Rooms to update, fixed at construction; their count is shown on load and reported after
        /// an update.
        /// </summary>
        private List<Room> RoomsSelected { get; set; }

        public FrmSetObjectAttributes(List<Room> pRoomsSelected)
        {
            InitializeComponent();

            this.RoomsSelected = pRoomsSelected;
        }

        /// <summary>
        /// Sets up the three list view columns, shows the room count and reloads the parameters
        /// file remembered in settings, if any.
        /// </summary>
        private void FrmSetObjectAttributes_Load(object sender, EventArgs e)
        {
            this.lstViewCodesNames.View = System.Windows.Forms.View.Details;
            this.lstViewCodesNames.GridLines = true;
            this.lstViewCodesNames.FullRowSelect = true;
            this.lstViewCodesNames.LabelEdit = false;
            this.lstViewCodesNames.AllowColumnReorder = false;
            this.lstViewCodesNames.CheckBoxes = false;
            // Ascending sorting orders rows by the item text, which is the Code column.
            this.lstViewCodesNames.Sorting = System.Windows.Forms.SortOrder.Ascending;
            // Widths are fractions of the list view width; at the designer width of 533 they come
            // to 117, 218 and 159 pixels.
            int pWidthCode = (int)(this.lstViewCodesNames.Width * .22);
            int pWidthName = (int)(this.lstViewCodesNames.Width * .41);
            int pWidthDesc = (int)(this.lstViewCodesNames.Width * .3);
            this.lstViewCodesNames.Columns.Add("Code", pWidthCode);
            this.lstViewCodesNames.Columns.Add("Name", pWidthName);
            this.lstViewCodesNames.Columns.Add("Description", pWidthDesc);
            this.lblRoomsCount.Text = this.RoomsSelected.Count.ToString();

            
            // The shared settings instance is assigned here, before LoadXmlData can read or save
            // it.
            ACHelper.Settings = ACSettings.Instance;
            string settingsXmlParametersPath = ACHelper.Settings.PelrazoParametersXmlPathFile;
            // An empty stored path means no parameters file has been chosen yet, so the form opens
            // with empty lists.
            if (settingsXmlParametersPath != "")
            {
                this.txtParametersXml.Text = settingsXmlParametersPath;
                // Loading at startup neither rewrites settings nor reports an unreadable file; the
                // path box is simply cleared.
                LoadXmlData(settingsXmlParametersPath, false, true);
            }
        }

        /// <summary>
        /// Loads a parameters file and fills the class list combo box from it. isWriteSettingsXml
        /// stores the path for the next session, and isWhileLoadingForm suppresses the error
        /// message. A null deserialization result clears the path box, which makes btnUpdate_Click
        /// refuse to run.
        /// </summary>
        private void LoadXmlData(string pXmlPathFile, bool isWriteSettingsXml, bool isWhileLoadingForm)
        {
            txtSearch.Text = "";
            this.XmlPath = System.IO.Path.GetDirectoryName(pXmlPathFile);
            this.XmlParameters = ACHelper.DeserializeFromXmlForXmlParameters(pXmlPathFile);
            if (this.XmlParameters == null)
            {
                this.txtParametersXml.Text = "";
                if (!isWhileLoadingForm)
                    ACHelper.ShowMessageInformation("Invalid xml file '" + pXmlPathFile + "'");
                return;
            }

            this.txtParametersXml.Text = pXmlPathFile;

            ACClasslistCollection classlistCollection = new ACClasslistCollection();
            classlistCollection.AddACClasslistCollectionfromXmlParameters(this.XmlParameters);
            if (classlistCollection.Count > 0)
            {
                // Binding shows each class list's DisplayString, while SelectedItem still yields
                // the ACClasslist object used by the selection handler.
                this.cmbClassListsXml.DataSource = classlistCollection;
                this.cmbClassListsXml.ValueMember = "ClasslistUrl"; // name of property
                this.cmbClassListsXml.DisplayMember = "DisplayString"; // name of property

                if (this.cmbClassListsXml.Items.Count > 0)
                {
                    // Setting SelectedIndex in code does not raise SelectionChangeCommitted, so
                    // the handler is called directly to load the first class list.
                    this.cmbClassListsXml.SelectedIndex = 0;
                    cmbClassListsXml_SelectionChangeCommitted(null, null);
                }
            }


            // Only a file picked through Browse is persisted to settings.
            if (isWriteSettingsXml)
            {
                ACHelper.Settings.PelrazoParametersXmlPathFile = pXmlPathFile;
                ACHelper.Settings.SaveSettingsToXml();                
            }
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Title = "Select an xml to add and update parameters";
            dlg.Filter = "xml files | *.xml";
            dlg.FilterIndex = 0;
            dlg.RestoreDirectory = true;

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                string pXmlPathFile = dlg.FileName;
                LoadXmlData(pXmlPathFile, true, false);
            }
        }

        /// <summary>
        /// Fired only by user selection, or by the direct call in LoadXmlData. A local file at the
        /// mapped path is reused instead of downloading again.
        /// </summary>
        private void cmbClassListsXml_SelectionChangeCommitted(object sender, EventArgs e)
        {
            ACClasslist classlist = this.cmbClassListsXml.SelectedItem as ACClasslist;
            if (classlist != null)
            {
                string xmlFileWithUrl = classlist.ClasslistUrl;
                string pXmlPathFile = GetDownloadXmlPathFile(xmlFileWithUrl);
                if (System.IO.File.Exists(pXmlPathFile))
                {
                    AddDownloadedXmlInfoToListView(pXmlPathFile);
                    
                }
                else
                {
                    ACDownloadManager downloadManager = new ACDownloadManager();
                    downloadManager.Download(xmlFileWithUrl, pXmlPathFile, this);
                }
            }
        }

        private string GetDownloadXmlPathFile(string pXmlFileWithUrl)
        {
            string relativePath = pXmlFileWithUrl.Replace("http://",
                "").Replace("/", @"\");
            List<string> segments = new List<string>();
            foreach (string segment in relativePath.Split('\\'))
            {
                // skip relative directory segments such as "." and ".."
                if (segment.Length > 0 && segment.Trim(' ', '.').Length == 0)
                    continue;
                segments.Add(segment);
            }
            string downloadUrlPath = ACHelper.GetDownloadedFilesPath() + "\\" + string.Join(@"\", segments);
            return downloadUrlPath;
        }

        /// <summary>
        /// Clears the view and the search box, then rebuilds XmlListItemList from the class list
        /// file. When the file cannot be read, the view stays empty and the list stays empty.
        /// </summary>
        public void AddDownloadedXmlInfoToListView(string pXmlPathFile)
        {
            this.lstViewCodesNames.Items.Clear();
            this.txtSearch.Text = "";

            this.XmlListItemList = new List<ACXmlListItem>();
            ACXmlClassList classList = DeserializeFromXmlClassList(pXmlPathFile);
            if (classList == null)
            {
                ACHelper.ShowMessageInformation("Url does not exist or error while reading xml '" + pXmlPathFile + "'");
                return;
            }

            // Items nest to any depth; flattening puts every level into one searchable list.
            foreach (ACXmlListItem item in classList.Validationlist.ListItemList)
            {
                AddAllListItemsRecursively(item, this.XmlListItemList);                
            }
            this.AddClassListItemsToListBox(this.XmlListItemList);
        }

        /// <summary>
        /// Depth-first walk: each node is added before its children, so a parent always precedes
        /// its descendants. A null child list ends the branch.
        /// </summary>
        private void AddAllListItemsRecursively(ACXmlListItem pXmlListItem, List<ACXmlListItem> pXmlListItemList)
        {
            pXmlListItemList.Add(pXmlListItem.CloneExceptItemsList());

            if (pXmlListItem.ListItemList == null)
                return;

            foreach (ACXmlListItem items in pXmlListItem.ListItemList)
            {
                AddAllListItemsRecursively(items, pXmlListItemList);
            }
        }

        /// <summary>
        /// Checks run in order: a path is set, the file exists, at least one class list is loaded,
        /// and a row is selected. Only then are rooms changed. Any exception during the update is
        /// shown to the user rather than propagated.
        /// </summary>
        private void btnUpdate_Click(object sender, EventArgs e)
        {
            try
            {
                string pXmlPathFile = this.txtParametersXml.Text;
                if (pXmlPathFile == "")
                {
                    ACHelper.ShowMessageInformation("Please select 'Parameters Xml'");
                    return;
                }
                if (!System.IO.File.Exists(pXmlPathFile))
                {
                    ACHelper.ShowMessageInformation("Xml '" + pXmlPathFile + "' does not exist!'");
                    return;
                }

                
                if (this.cmbClassListsXml.Items.Count <= 0)
                {
                    ACHelper.ShowMessageInformation("'Class Lists Xml' should contain atleast one class list!");
                    return;
                }

                int selectedItemLen = this.lstViewCodesNames.SelectedItems.Count;
                if (selectedItemLen == 0)
                {
                    ACHelper.ShowMessageInformation("Please select one row from 'Class List Data' to update!");
                    return;
                }
               
                UpdateObjectAttributeValues();
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }
     
        /// <summary>
        /// Returns null for a missing, unreadable or malformed file. The caller treats null as the
        /// only failure signal.
        /// </summary>
        private ACXmlClassList DeserializeFromXmlClassList(string xmlPathFile)
        {
            ACXmlClassList acXmlClassList = null;
            try
            {
                using (FileStream stream = new FileStream(xmlPathFile, FileMode.Open, FileAccess.Read))
                {
                    XmlSerializer deserializer = new XmlSerializer(typeof(ACXmlClassList));
                    XmlReaderSettings readerSettings = new XmlReaderSettings();
                    // The reader skips any DTD and resolves no external references while parsing.
                    readerSettings.DtdProcessing = DtdProcessing.Ignore;
                    readerSettings.XmlResolver = null;
                    using (XmlReader reader = XmlReader.Create(stream, readerSettings))
                    {
                        acXmlClassList = (ACXmlClassList)deserializer.Deserialize(reader);
                    }
                    stream.Close();
                }
            }
            catch 
            {
            }

            // Stays null when opening or deserializing fails, because the catch swallows every
            // exception.
            return acXmlClassList;
        }

        /// <summary>
        /// Rebuilds the view on every keystroke. Empty text shows the whole list; otherwise a row
        /// is kept when its code, name or description contains the text.
        /// </summary>
        private void txtSearch_TextChanged(object sender, EventArgs e)
        {
            List<ACXmlListItem> pXmlListItemList = new List<ACXmlListItem>();
            if (this.XmlListItemList == null)
                return; // no class list loaded yet

            string searchText = this.txtSearch.Text;
            if (searchText == "")
            {
                pXmlListItemList = this.XmlListItemList;
            }
            else
            {
                foreach (ACXmlListItem item in this.XmlListItemList)
                {
                    if (IsFoundText(item.ItemDefinition, searchText) ||
                        IsFoundText(item.ItemDescription, searchText) ||
                        IsFoundText(item.ItemValue, searchText))
                    {
                        pXmlListItemList.Add(item);
                    }
                }
            }
            AddClassListItemsToListBox(pXmlListItemList);
        }

        private bool IsFoundText(string text, string searchText)
        {
            // Ordinal, case-insensitive substring match, so "ab" matches "AB.01".
            return text.IndexOf(searchText, 0, StringComparison.OrdinalIgnoreCase) != -1;
        }

        /// <summary>
        /// Clearing the text raises TextChanged, which restores the full list.
        /// </summary>
        private void btnReset_Click(object sender, EventArgs e)
        {
            this.txtSearch.Text = "";
        }
        
        /// <summary>
        /// The view is cleared before refilling, so repeated searches never duplicate rows.
        /// </summary>
        private void AddClassListItemsToListBox(List<ACXmlListItem> pXmlListItemList)
        {
            try
            {
                this.lstViewCodesNames.Items.Clear();
                foreach (ACXmlListItem item in pXmlListItemList)
                {
                    // Columns map as Code = ItemValue, Name = ItemDescription and Description =
                    // ItemDefinition. The update step uses the same mapping, and Tag keeps the
                    // item for it.
                    ListViewItem lstvwItem = new ListViewItem(item.ItemValue);
                    lstvwItem.Tag = item;
                    lstvwItem.SubItems.Add(item.ItemDescription);
                    lstvwItem.SubItems.Add(item.ItemDefinition);
                    this.lstViewCodesNames.Items.Add(lstvwItem);
                }
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
        }

        /// <summary>
        /// Only the first selected row is used. Every parameter tied to the chosen class list
        /// receives the column value its TakeValueFromColumn names. Parameters naming any other
        /// column are left out of the update list, but they are still passed to the creator.
        /// </summary>
        private void UpdateObjectAttributeValues()
        {
            if (this.lstViewCodesNames.SelectedItems.Count > 0)
            {
                ListViewItem lstItem = this.lstViewCodesNames.SelectedItems[0];
                ACXmlListItem pXmlListItem = lstItem.Tag as ACXmlListItem;

                ACClasslist selectedClasslist = this.cmbClassListsXml.SelectedItem as ACClasslist;
                if (selectedClasslist == null)
                {
                    return;
                }

                string classlistUrl = selectedClasslist.ClasslistUrl;

                // Get all parameters rwlevant to classlist
                List<ACXmlParameter> pXmlParameters = ACHelper.GetRoomsWithClassListParameters(this.XmlParameters, classlistUrl);
                List<ACParameterToUpdate> pParameterToUpdateList = new List<ACParameterToUpdate>();


                foreach (ACXmlParameter xmlParameter in pXmlParameters)
                {
                    // The column name is compared in upper case, so "Code", "code" and "CODE" all
                    // match.
                    if (xmlParameter.TakeValueFromColumn.ToUpper() == "CODE")
                    {
                        ACParameterToUpdate parameterToUpdate = xmlParameter.CloneAsACParameterToUpdate();
                        parameterToUpdate.Value = pXmlListItem.ItemValue;
                        if (this.chkOnlyUse.Checked)
                        {
                            // With the box checked, "01.20.30" has its last dot at index 5, so the
                            // value becomes "30". A code without a dot stays whole, and a code
                            // ending in a dot becomes empty.
                            int lastDotIndex = pXmlListItem.ItemValue.LastIndexOf(".");
                            if (lastDotIndex >= 0 && lastDotIndex < pXmlListItem.ItemValue.Length)
                            {
                                parameterToUpdate.Value = pXmlListItem.ItemValue.Substring(lastDotIndex + 1);
                            }
                        }
                        pParameterToUpdateList.Add(parameterToUpdate);
                    }
                    else if (xmlParameter.TakeValueFromColumn.ToUpper() == "NAME")
                    {
                        ACParameterToUpdate parameterToUpdate = xmlParameter.CloneAsACParameterToUpdate();
                        parameterToUpdate.Value = pXmlListItem.ItemDescription;
                        pParameterToUpdateList.Add(parameterToUpdate);
                    }
                    else if (xmlParameter.TakeValueFromColumn.ToUpper() == "DESCRIPTION")
                    {
                        ACParameterToUpdate parameterToUpdate = xmlParameter.CloneAsACParameterToUpdate();
                        parameterToUpdate.Value = pXmlListItem.ItemDefinition;
                        pParameterToUpdateList.Add(parameterToUpdate);
                    }
                }
                
                // The message reports the count of all rooms passed in, and the form closes after
                // the update.
                this.CreateAndUpdateParameters(pXmlParameters, pParameterToUpdateList);
                ACHelper.ShowMessageInformation(this.RoomsSelected.Count.ToString() +" room(s) have been updated");
                this.Close();
            }
        }

        /// <summary>
        /// Parameter creation and value updates share one transaction, so they are committed
        /// together. Leaving the using block without Commit disposes the open transaction, which
        /// rolls back both steps.
        /// </summary>
        private void CreateAndUpdateParameters(List<ACXmlParameter> pXmlParameters, List<ACParameterToUpdate> pParametersToUpdateList)
        {
            using (Transaction trans = new Transaction(ACApplication.Document, "Create params"))
            {
                trans.Start();

                ACParametersCreator creator = new ACParametersCreator();
                creator.CreateRoomsParameters(pXmlParameters);
                
                ACParametersUpdater updater = new ACParametersUpdater();
                updater.UpdateParameters(pParametersToUpdateList, this.RoomsSelected);

                trans.Commit();
            }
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
            this.panel1 = new System.Windows.Forms.Panel();
            this.lblRoomsCount = new System.Windows.Forms.Label();
            this.lblSelectedRoomsCount = new System.Windows.Forms.Label();
            this.chkOnlyUse = new System.Windows.Forms.CheckBox();
            this.lstViewCodesNames = new System.Windows.Forms.ListView();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnUpdate = new System.Windows.Forms.Button();
            this.lblParametersXml = new System.Windows.Forms.Label();
            this.txtParametersXml = new System.Windows.Forms.TextBox();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.cmbClassListsXml = new System.Windows.Forms.ComboBox();
            this.lblClassListsXml = new System.Windows.Forms.Label();
            this.txtSearch = new System.Windows.Forms.TextBox();
            this.btnReset = new System.Windows.Forms.Button();
            this.lblClasslistData = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.lblRoomsCount);
            this.panel1.Controls.Add(this.lblSelectedRoomsCount);
            this.panel1.Controls.Add(this.chkOnlyUse);
            this.panel1.Controls.Add(this.lstViewCodesNames);
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnUpdate);
            this.panel1.Controls.Add(this.lblParametersXml);
            this.panel1.Controls.Add(this.txtParametersXml);
            this.panel1.Controls.Add(this.btnBrowse);
            this.panel1.Controls.Add(this.cmbClassListsXml);
            this.panel1.Controls.Add(this.lblClassListsXml);
            this.panel1.Controls.Add(this.txtSearch);
            this.panel1.Controls.Add(this.btnReset);
            this.panel1.Controls.Add(this.lblClasslistData);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(3, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(755, 361);
            this.panel1.TabIndex = 2;
            // 
            // lblRoomsCount
            // 
            this.lblRoomsCount.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblRoomsCount.Location = new System.Drawing.Point(644, 161);
            this.lblRoomsCount.Name = "lblRoomsCount";
            this.lblRoomsCount.Size = new System.Drawing.Size(88, 29);
            this.lblRoomsCount.TabIndex = 21;
            this.lblRoomsCount.Text = "0";
            this.lblRoomsCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblSelectedRoomsCount
            // 
            this.lblSelectedRoomsCount.AutoSize = true;
            this.lblSelectedRoomsCount.Location = new System.Drawing.Point(643, 144);
            this.lblSelectedRoomsCount.Name = "lblSelectedRoomsCount";
            this.lblSelectedRoomsCount.Size = new System.Drawing.Size(88, 13);
            this.lblSelectedRoomsCount.TabIndex = 20;
            this.lblSelectedRoomsCount.Text = "Selected Rooms:";
            // 
            // chkOnlyUse
            // 
            this.chkOnlyUse.Checked = true;
            this.chkOnlyUse.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkOnlyUse.FlatAppearance.BorderColor = System.Drawing.Color.Black;
            this.chkOnlyUse.Location = new System.Drawing.Point(636, 220);
            this.chkOnlyUse.Name = "chkOnlyUse";
            this.chkOnlyUse.Size = new System.Drawing.Size(104, 46);
            this.chkOnlyUse.TabIndex = 19;
            this.chkOnlyUse.Text = "Only use last part of Code after \".\"";
            this.chkOnlyUse.UseVisualStyleBackColor = true;
            // 
            // lstViewCodesNames
            // 
            this.lstViewCodesNames.Location = new System.Drawing.Point(95, 70);
            this.lstViewCodesNames.Name = "lstViewCodesNames";
            this.lstViewCodesNames.Size = new System.Drawing.Size(533, 282);
            this.lstViewCodesNames.TabIndex = 18;
            this.lstViewCodesNames.UseCompatibleStateImageBehavior = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(634, 323);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(112, 29);
            this.btnCancel.TabIndex = 17;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnUpdate
            // 
            this.btnUpdate.Font = new System.Drawing.Font("Microsoft Sans Serif", 16F);
            this.btnUpdate.Location = new System.Drawing.Point(634, 273);
            this.btnUpdate.Name = "btnUpdate";
            this.btnUpdate.Size = new System.Drawing.Size(112, 44);
            this.btnUpdate.TabIndex = 16;
            this.btnUpdate.Text = "Update";
            this.btnUpdate.UseVisualStyleBackColor = true;
            this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
            // 
            // lblParametersXml
            // 
            this.lblParametersXml.Location = new System.Drawing.Point(4, 11);
            this.lblParametersXml.Name = "lblParametersXml";
            this.lblParametersXml.Size = new System.Drawing.Size(85, 15);
            this.lblParametersXml.TabIndex = 15;
            this.lblParametersXml.Text = "Parameters Xml:";
            this.lblParametersXml.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // txtParametersXml
            // 
            this.txtParametersXml.Location = new System.Drawing.Point(95, 8);
            this.txtParametersXml.Name = "txtParametersXml";
            this.txtParametersXml.ReadOnly = true;
            this.txtParametersXml.Size = new System.Drawing.Size(533, 20);
            this.txtParametersXml.TabIndex = 14;
            // 
            // btnBrowse
            // 
            this.btnBrowse.Location = new System.Drawing.Point(634, 7);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(112, 23);
            this.btnBrowse.TabIndex = 13;
            this.btnBrowse.Text = "Browse";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // cmbClassListsXml
            // 
            this.cmbClassListsXml.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbClassListsXml.FormattingEnabled = true;
            this.cmbClassListsXml.Location = new System.Drawing.Point(95, 38);
            this.cmbClassListsXml.Name = "cmbClassListsXml";
            this.cmbClassListsXml.Size = new System.Drawing.Size(533, 21);
            this.cmbClassListsXml.TabIndex = 12;
            this.cmbClassListsXml.SelectionChangeCommitted += new System.EventHandler(this.cmbClassListsXml_SelectionChangeCommitted);
            // 
            // lblClassListsXml
            // 
            this.lblClassListsXml.Location = new System.Drawing.Point(4, 41);
            this.lblClassListsXml.Name = "lblClassListsXml";
            this.lblClassListsXml.Size = new System.Drawing.Size(85, 15);
            this.lblClassListsXml.TabIndex = 11;
            this.lblClassListsXml.Text = "Class Lists Xml:";
            this.lblClassListsXml.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // txtSearch
            // 
            this.txtSearch.Location = new System.Drawing.Point(634, 70);
            this.txtSearch.Name = "txtSearch";
            this.txtSearch.Size = new System.Drawing.Size(112, 20);
            this.txtSearch.TabIndex = 9;
            this.txtSearch.TextChanged += new System.EventHandler(this.txtSearch_TextChanged);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(634, 96);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(112, 23);
            this.btnReset.TabIndex = 8;
            this.btnReset.Text = "Reset";
            this.btnReset.UseVisualStyleBackColor = true;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // lblClasslistData
            // 
            this.lblClasslistData.Location = new System.Drawing.Point(4, 70);
            this.lblClasslistData.Name = "lblClasslistData";
            this.lblClasslistData.Size = new System.Drawing.Size(85, 15);
            this.lblClasslistData.TabIndex = 6;
            this.lblClasslistData.Text = "Class List Data:";
            this.lblClasslistData.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // FrmSetObjectAttributes
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(761, 367);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmSetObjectAttributes";
            this.Padding = new System.Windows.Forms.Padding(3);
            this.Text = "Set Object Attributes";
            this.Load += new System.EventHandler(this.FrmSetObjectAttributes_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
