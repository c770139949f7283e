/*
 * Dialog that offers every level from ACHelper.GetAllLevels as a checkable item and, on opening,
 * quietly loads the parameter xml path remembered in ACSettings. Browsing loads another file and
 * saves its path to the settings only when it deserializes. Export needs a loaded XmlParameters
 * and at least one checked level. It then hands the checked levels and the GUID-only option to
 * ACExporter and closes the form.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Pelrazo.Classes;

namespace Pelrazo.Forms
{
    /// <summary>
    /// Export Fi2XML (View 006): the user picks the levels, the parameter xml and whether only
    /// rooms with a GUID go out; ACExporter writes the Fi2 property message.
    /// </summary>
    public partial class FrmExport : System.Windows.Forms.Form
    {
        public ACXmlParameters XmlParameters { get; set; }

        public FrmExport()
        {
            InitializeComponent();
        }

        private void FrmExport_Load(object sender, EventArgs e)
        {
            foreach (Level level in ACHelper.GetAllLevels())
            {
                chkLevels.Items.Add(level);
            }

            // Sets the shared ACHelper.Settings, which LoadXmlData writes to after a browse; an
            // empty stored path skips loading.
            ACHelper.Settings = ACSettings.Instance;
            string parametersXmlPathFile = ACHelper.Settings.PelrazoParametersXmlPathFile;
            if (parametersXmlPathFile != string.Empty)
            {
                LoadXmlData(parametersXmlPathFile, false, true);
            }
        }

        private void btnBrowseParametersXml_Click(object sender, EventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Title = "Select an xml file for parameters";
            openFileDialog.Filter = "xml files | *.xml";
            openFileDialog.RestoreDirectory = true;
            if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                LoadXmlData(openFileDialog.FileName, true, false);
            }
        }

        private void cmdExport_Click(object sender, EventArgs e)
        {
            if (XmlParameters == null)
            {
                ACHelper.ShowMessageInformation("Please browse an xml file!");
                return;
            }
            if (chkLevels.CheckedItems.Count == 0)
            {
                ACHelper.ShowMessageInformation("Please select atleast one level!");
                return;
            }

            // CheckedItems holds only the Level objects added in FrmExport_Load, so the cast
            // succeeds.
            ACExporter exporter = new ACExporter(chkLevels.CheckedItems.Cast<Level>().ToList());
            exporter.Export(XmlParameters, chkOnlyRoomsWithGUID.Checked);
            Close();
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void LoadXmlData(string pXmlPathFile, bool isWriteSettingsXml, bool isWhileLoadingForm)
        {
            // A null result also clears XmlParameters, so a failed browse blocks export until a
            // valid file is loaded.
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
    }
}
