/*
 * Lets the user load a parameters XML file and then either create new GUIDs or overwrite existing
 * ones for property, building, floors and rooms. On load the form starts in create mode and
 * quietly loads the path saved in settings, if there is one. Browsing loads the chosen file and
 * saves its path back to settings when the file is valid. The Create button reads the checkboxes
 * of the selected mode, validates them, asks for confirmation before overwriting, runs the update
 * inside one Revit transaction and closes the form.
 */
using System;
using System.Windows.Forms;
using Pelrazo.Classes;

namespace Pelrazo.Forms
{
    public partial class FrmCreateGUIDs : Form
    {
        /// <summary>
        /// Set by LoadXmlData; it is null until a file deserializes, and IsInputsValid blocks any
        /// update while it is null.
        /// </summary>
        public ACXmlParameters XmlParameters { get; set; }

        public FrmCreateGUIDs()
        {
            InitializeComponent();
        }

        private void FrmCreateGUIDs_Load(object sender, EventArgs e)
        {
            // Setting Checked raises radCreateGUIDsFor_CheckedChanged, which enables the create
            // group and disables the override group, so the form opens in create mode.
            radCreateGUIDsFor.Checked = true;

            // Settings must be assigned before it is read below and before a later browse writes a
            // new path back through LoadXmlData.
            ACHelper.Settings = ACSettings.Instance;
            string parametersXmlPathFile = ACHelper.Settings.PelrazoParametersXmlPathFile;

            if (parametersXmlPathFile != string.Empty)
            {
                txtParametersXml.Text = parametersXmlPathFile;
                // The path already comes from settings, so it is not written back, and a bad file
                // only clears the text box without showing a message.
                LoadXmlData( parametersXmlPathFile, false, true );
            }
        }

        private void btnBrowseParametersXml_Click(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.Title = "Select an xml file for parameters";
                openFileDialog.Filter = "xml files | *.xml";
                openFileDialog.FilterIndex = 0;
                openFileDialog.RestoreDirectory = true;

                if (openFileDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }

                string parametersXmlPathFile = openFileDialog.FileName;
                // A browsed file is saved to settings when it is valid, and an invalid file shows
                // a message.
                LoadXmlData( parametersXmlPathFile, true, false );
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
        }

        private void radCreateGUIDsFor_CheckedChanged(object sender, EventArgs e)
        {
            // Only the group for the chosen mode accepts input, and the button caption follows the
            // mode.
            grpCreateGUIDs.Enabled = true;
            grpOverrideGUIDs.Enabled = false;
            cmdCreate.Text = "Create GUIDs";
        }

        private void radOverrideGUIDsFor_CheckedChanged(object sender, EventArgs e)
        {
            grpCreateGUIDs.Enabled = false;
            grpOverrideGUIDs.Enabled = true;
            cmdCreate.Text = "Overwrite GUIDs";
        }

        private void cmdCreate_Click(object sender, EventArgs e)
        {
            bool isRequiredForProperty = false;
            bool isRequiredForBuilding = false;
            bool isRequiredForFloors = false;
            bool isRequiredForRooms = false;
            // Create mode is taken from the create radio button alone; anything else is treated as
            // overwrite.
            bool isCreateNewGuids  = radCreateGUIDsFor.Checked;

            if (isCreateNewGuids)
            {
                isRequiredForProperty = chkPropertyCreateGUIDs.Checked;
                isRequiredForBuilding = chkBuildingCreateGUIDs.Checked;
                isRequiredForFloors   = chkFloorsCreateGUIDs.Checked;
                isRequiredForRooms    = chkRoomsCreateGUIDs.Checked;
            }
            else
            {
                isRequiredForProperty = chkPropertyOverrideGUIDs.Checked;
                isRequiredForBuilding = chkBuildingOverrideGUIDs.Checked;
                isRequiredForFloors   = chkFloorsOverrideGUIDs.Checked;
                isRequiredForRooms    = chkRoomsOverrideGUIDs.Checked;
            }

            // Validation runs before the overwrite prompt, so the user is never asked to confirm
            // an update that would be rejected.
            if (!IsInputsValid(isRequiredForProperty, isRequiredForBuilding, isRequiredForFloors, isRequiredForRooms))
            {
                return;
            }

            if (!isCreateNewGuids)
            {
                DialogResult dialogResult = MessageBox.Show(
                    "Existing GUIDs will be overwritten with new GUIDs.\n\n\tAre you sure?",
                    ACHelper.kProjectName,
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question);

                if (dialogResult == DialogResult.No)
                {
                    return;
                }
            }

            ACParametersUpdater parametersUpdater;

            // Commit is reached only if the update returns without throwing; disposing a started
            // Revit transaction that was not committed rolls back its changes.
            using (Autodesk.Revit.DB.Transaction tr = new Autodesk.Revit.DB.Transaction(ACApplication.Document, "Create params"))
            {
                tr.Start();
                parametersUpdater = new ACParametersUpdater();
                parametersUpdater.UpdateOrOverrideGUIDvalues(XmlParameters, isCreateNewGuids, isRequiredForProperty, isRequiredForBuilding, isRequiredForFloors, isRequiredForRooms);
                tr.Commit();
            }

            string message = isCreateNewGuids ? "created" : "orerwritten";
            ACHelper.ShowMessageInformation("GUIDs have been " + message + " successfully");
            Close();
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// On failure the text box is cleared, so IsInputsValid rejects the form.
        /// isWriteSettingsXml saves the path only when the file loads. isWhileLoadingForm hides the
        /// error message during startup.
        /// </summary>
        private void LoadXmlData(string pXmlPathFile, bool isWriteSettingsXml, bool isWhileLoadingForm)
        {
            XmlParameters = ACHelper.DeserializeFromXmlForXmlParameters(pXmlPathFile);

            if (XmlParameters == null)
            {
                txtParametersXml.Text = "";
                if (!isWhileLoadingForm)
                {
                    ACHelper.ShowMessageInformation("Invalid xml file '" + pXmlPathFile + "'");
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

        /// <summary>
        /// The file check comes first, so when there is no file and no ticked box, only the file
        /// message is shown.
        /// </summary>
        private bool IsInputsValid(bool isRequiredForProperty, bool isRequiredForBuilding, bool isRequiredForFloors, bool isRequiredForRooms)
        {
            string parametersXmlPathFile = txtParametersXml.Text;

            if (XmlParameters == null || parametersXmlPathFile == string.Empty)
            {
                ACHelper.ShowMessageInformation("Please browse an xml file!");
                return false;
            }
            else if (!isRequiredForProperty && !isRequiredForBuilding && !isRequiredForFloors && !isRequiredForRooms)
            {
                ACHelper.ShowMessageInformation("Please select atleast one checkbox!");
                return false;
            }
            return true;
        }
    }
}
