/*
 * Dialog that collects a parameters XML file and an SIS area type, then hands the rooms, existing
 * areas and area plan it was built with to ACHelper.UpdateAreaValuesToRooms. On load it reuses the
 * XML path saved in settings. When the plan already carries an area type, it fixes the combo box
 * to that type. Browse loads another file and saves its path back to settings. The parsed XML
 * lives in the static ACHelper.XmlParameters, which the update button checks before doing
 * anything.
 */
using Pelrazo.Classes;
using Pelrazo.Forms;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace Pelrazo.Forms
{
    public partial class FrmUpdateAreaValuesToRooms : Form
    {
        List<Room> _RoomsList = null;
        List<Area> _AreasListExistingInModel = null;
        ViewPlan _AreaPlan = null;

        /// <summary>
        /// The three inputs are only stored here and passed on unchanged when the update button is
        /// pressed.
        /// </summary>
        public FrmUpdateAreaValuesToRooms(List<Room> pRoomsList, List<Area> pAreasListExistingInModel, ViewPlan pAreaPlan)
        {
            InitializeComponent();
            _RoomsList = pRoomsList;
            _AreasListExistingInModel = pAreasListExistingInModel;
            _AreaPlan = pAreaPlan;
        }

        private void FrmUpdateAreaValuesToRooms_Load(object sender, EventArgs e)
        {
            // Settings are assigned before the saved path is read, because LoadXmlData may later
            // write through ACHelper.Settings.
            ACHelper.Settings = ACSettings.Instance;
            String xmlpathFile = ACHelper.Settings.PelrazoParametersXmlPathFile;
            // An empty saved path means no file has been chosen yet. A saved file that fails to
            // parse at load time clears the text box silently, since isWhileLoadingForm is true.
            if (xmlpathFile != "")
            {
                txtParametersXml.Text = xmlpathFile;
                LoadXmlData(xmlpathFile, false, true);
            }
            // Index 0 is the "Select" placeholder. Indices 1 to 3 follow the designer order: BRA,
            // BTA, NTA.
            cmbSISAreaType.SelectedIndex = 0;
            AreaType viewPlanAreaType = ACHelper.GetAreaTypeFromElement(_AreaPlan);
            // When the plan has a type, the warning is hidden and the choice is locked. This keeps
            // the update from using a type other than the plan's.
            if (viewPlanAreaType != AreaType.None)
            {
                if (viewPlanAreaType == AreaType.BRA)
                    cmbSISAreaType.SelectedIndex = 1;
                else if (viewPlanAreaType == AreaType.BTA)
                    cmbSISAreaType.SelectedIndex = 2;
                else
                    cmbSISAreaType.SelectedIndex = 3;
                lblSISAreaTypeDoesNotExist.Hide();
                lblSISAreaType.Enabled = false;
                cmbSISAreaType.Enabled = false;
            }
        }

        private void btnUpdateAreaValues_Click(object sender, EventArgs e)
        {
            if (!IsInputsValid())
                return;
            AreaType currentProcessAreaType = AreaType.None;
            // IsInputsValid has already rejected index 0, so the final else only ever sees index
            // 3, which is NTA.
            if (cmbSISAreaType.SelectedIndex == 1)
                currentProcessAreaType = AreaType.BRA;
            else if (cmbSISAreaType.SelectedIndex == 2)
                currentProcessAreaType = AreaType.BTA;
            else
                currentProcessAreaType = AreaType.NTA;
            ACHelper.UpdateAreaValuesToRooms(_RoomsList, _AreasListExistingInModel, currentProcessAreaType, _AreaPlan);
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnBrowseParametersXml_Click(object sender, EventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Title = "Select an xml file for parameters";
            openFileDialog.Filter = "xml files | *.xml";
            openFileDialog.FilterIndex = 0;
            openFileDialog.RestoreDirectory = true;
            if (openFileDialog.ShowDialog() != DialogResult.OK)
                return;
            String pathFile = openFileDialog.FileName;
            LoadXmlData(pathFile, true, false);
        }

        /// <summary>
        /// Deserializes into the shared ACHelper.XmlParameters. A null result blocks the update
        /// later through IsInputsValid. Only a browsed file (isWriteSettingsXml true) is saved to
        /// settings, so loading the saved path never rewrites it.
        /// </summary>
        private void LoadXmlData(string pXmlPathFile, bool isWriteSettingsXml, bool isWhileLoadingForm)
        {
            ACHelper.XmlParameters = ACHelper.DeserializeFromXml(pXmlPathFile);
            if (ACHelper.XmlParameters == null)
            {
                txtParametersXml.Text = "";
                if (!isWhileLoadingForm)
                    ACHelper.ShowInformation("Invalid xml file '" + pXmlPathFile + "'");
                return;
            }
            txtParametersXml.Text = pXmlPathFile;
            if (isWriteSettingsXml)
            {
                ACHelper.Settings.PelrazoParametersXmlPathFile = pXmlPathFile;
                ACHelper.Settings.SaveSettingsToXml();
            }
        }

        private Boolean IsInputsValid()
        {
            String parametersXml = txtParametersXml.Text;
            if (ACHelper.XmlParameters == null || parametersXml == "")
            {
                ACHelper.ShowInformation("Please browse an xml file!");
                return false;
            }
            // Accepts only indices 1 to 3. This also rejects -1, which means nothing is selected.
            if (cmbSISAreaType.SelectedIndex <= 0 || cmbSISAreaType.SelectedIndex > 3)
            {
                ACHelper.ShowInformation("Please select 'SIS Area Type'");
                return false;
            }
            return true;
        }
    }
}
