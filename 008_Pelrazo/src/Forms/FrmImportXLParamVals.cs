/*
 * Lets the user map room parameters from an XML definition file to columns of an .xlsx sheet and
 * write the sheet's values into the Revit model. The form load and the XML Browse button both go
 * through LoadXmlData, which builds a left column of combo boxes tagged "Xml1", "Xml2" and so on.
 * The Excel Browse button builds a matching right column tagged "Excel1", "Excel2" and so on; its
 * row count is capped by the number of XML rows already present, so loading the XML first gives
 * matching columns. On import, ImportData pairs the two columns by tag number and ImportExcelRows
 * turns every sheet row into one update set. CreateAndUpdateParameters then creates and updates
 * the parameters inside a single Revit transaction, using the shared XmlParameters and
 * ExcelParameters state.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.DB.Architecture;
using System.Linq;
using Pelrazo.Classes;

namespace Pelrazo.Forms
{
    /// <summary>
    /// Modal-style dialog whose parameter mapping rows are not designer controls but are created at
    /// run time inside pnlParameters and found again only through their Tag strings.
    /// </summary>
    public class FrmImportXLParamVals : Form
    {
        #region Variables and properties

        private Panel pnlBorder;
        /// <summary>
        /// Holds the run-time mapping combo boxes plus two filler labels tagged "Xml" and "Excel";
        /// every tag starts with "Xml" or "Excel", and RemoveComboBoxes and GetSelectedComboBoxXmls
        /// rely on that prefix.
        /// </summary>
        private Panel pnlParameters;
        private Label lblExcelParams;
        private Label lblXmlParams;
        private Label lblWhere;
        /// <summary>
        /// Lists the first-row Excel column names; it stays hidden until an Excel file with at
        /// least one row is read.
        /// </summary>
        private ComboBox cmbWhereExcelParams;
        /// <summary>
        /// Lists the Identity Data parameters of the first room, not the XML titles; it stays
        /// hidden until a valid XML file is loaded.
        /// </summary>
        private ComboBox cmbWhereXmlParams;
        private TextBox txtExcel;
        private TextBox txtXml;
        private Label lblExcel;
        private Label lblXml;
        private Panel pnlBottom;
        private Button btnImportData;
        private Button btnBrowseExcel;
        private Button btnBrowseXml;
        private Button btnClose;

        /// <summary>
        /// Pelrazo xml parameters
        /// </summary>
        public ACXmlParameters XmlParameters { get; set; }

        /// <summary>
        /// Pelrazo excel parameters
        /// </summary>
        public ACExcelParameters ExcelParameters { get; set; }

        /// <summary>
        /// Designer container released in Dispose; InitializeComponent never assigns it, so here it
        /// stays null.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #endregion

        #region Constructor

        public FrmImportXLParamVals()
        {
            this.InitializeComponent();
        }

        #endregion

        #region Events

        /// <summary>
        /// Both Where combos start hidden so the user cannot pick a condition before its source
        /// file is loaded.
        /// </summary>
        private void FrmImportXLParamVals_Load(object sender, EventArgs e)
        {
            try
            {
                cmbWhereXmlParams.Hide();
                cmbWhereExcelParams.Hide();

                // Load settings
                ACHelper.Settings = ACSettings.Instance;
                var settingsXmlPathFile = ACHelper.Settings.PelrazoParametersXmlPathFile;

                // Load last xml file data
                if (settingsXmlPathFile != "")
                {
                    txtXml.Text = settingsXmlPathFile;
                    // Passing false and true keeps the saved path unchanged and suppresses the
                    // "Invalid xml file" message, so a stale saved path just clears the text box
                    // silently.
                    this.LoadXmlData(settingsXmlPathFile, false, true);
                }
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
        }

        /// <summary>
        /// Passing true and false to LoadXmlData saves the chosen path to settings and shows a
        /// message when the file cannot be deserialized.
        /// </summary>
        private void btnBrowseXml_Click(object sender, EventArgs e)
        {
            try
            {
                var ofdPath = new OpenFileDialog();
                ofdPath.Title = "Select an xml file for parameters";
                ofdPath.Filter = "xml files | *.xml";
                ofdPath.FilterIndex = 0;
                ofdPath.RestoreDirectory = true;

                // Cancelling returns before anything changes, so the current XML mapping rows stay
                // as they are.
                if (ofdPath.ShowDialog() != DialogResult.OK) return;

                string xmlPathFile = ofdPath.FileName;

                // Load xml file
                this.LoadXmlData(xmlPathFile, true, false);
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
        }

        /// <summary>
        /// Rebuilds the whole XML side of the form from one file: the text box, the left combo
        /// column and the Where XML combo, and on a browse it also saves the settings. The Excel
        /// column is left in place, so its rows keep their pairing with the new XML rows by tag
        /// number.
        /// </summary>
        private void LoadXmlData(string pXmlPathFile, bool isWriteSettingsXml, bool isWhileLoadingForm)
        {
            XmlParameters = ACHelper.DeserializeFromXmlForXmlParameters(pXmlPathFile);

            // On failure XmlParameters is now null while the old XML combo rows stay in the panel;
            // IsInputsValid then refuses the import until a valid file is loaded.
            if (XmlParameters == null)
            {
                txtXml.Text = "";
                // Show Message only when choosing xml from browse, not while loading form
                if (!isWhileLoadingForm)
                    ACHelper.ShowMessageInformation("Invalid xml file '" + pXmlPathFile + "'");
            }
            else
            {
                txtXml.Text = pXmlPathFile;

                // Only parameters whose category equals the Rooms constant, ignoring case, become
                // choices; they are sorted, and "Select" is put at index 0 so that index 0 always
                // means "no choice".
                List<string> paramsTitle = XmlParameters.XmlParametersList.Where(p => p.Category.ToUpper() == ACHelper.kCategoryUpperRooms).Select(p => p.Title).ToList();
                paramsTitle.Sort();
                paramsTitle.Insert(0, "Select");

                // One combo row is created per Rooms title; for example 5 titles give a list of 6
                // entries, lastIndex 5, and rows 1 to 5.
                int lastIndex = paramsTitle.Count - 1;
                var cmbSourceData = paramsTitle.ToArray();

                int startPointX = 9;
                // Row i sits at Y = 8 + 27 * (i - 1); for example row 3 is at 62, which lines it
                // up with Excel row 3 built with the same numbers.
                int startPointY = 8;

                // pnlParameters
                int diffPointY = 27;             

                // Removes the previous XML combos and the XML filler label before new ones are
                // added, so reloading never leaves duplicate tags.
                this.RemoveComboBoxes(true);

                // Resetting the scroll makes the fixed Y coordinates count from the top of the
                // panel's content rather than from the current scroll offset.
                pnlParameters.VerticalScroll.Value = 0;
                for (int i = 1; i <= lastIndex; i++)
                {
                    ComboBox cmbXml = new ComboBox();
                    // The number after "Xml" is the only link to the Excel combo in the same row;
                    // GetExcelComboBoxFromXmlComboBox swaps the prefix to find it.
                    cmbXml.Tag = "Xml" + i.ToString();
                    cmbXml.Width = 212;
                    cmbXml.DropDownStyle = ComboBoxStyle.DropDownList;
                    cmbXml.Location = new System.Drawing.Point(startPointX, startPointY);
                    // Every row gets the full title list, so any row may map any XML parameter,
                    // and the same title may be picked in more than one row.
                    cmbXml.Items.AddRange(cmbSourceData);
                    cmbXml.SelectedIndex = 0;
                    pnlParameters.Controls.Add(cmbXml);

                    startPointY += diffPointY;
                }

                // if 't put this label, the last combobox's not visible
                Label lbl = new Label();
                // Tagged "Xml" so RemoveComboBoxes clears it together with the combos; it sits
                // just below the last row and extends the scrollable area.
                lbl.Tag = "Xml";
                lbl.Text = "";
                lbl.Width = 212;
                lbl.Height = lbl.Height / 8;
                lbl.Location = new System.Drawing.Point(startPointX, startPointY);
                pnlParameters.Controls.Add(lbl);

                // Load Parameters of 'Group Identity Data' of room
                List<string> paramsList = new List<string>();
                // Where choices come from the first room only; with no rooms in the model the
                // Where XML combo offers just "Select".
                Room firstRoom = ACHelper.GetAllRooms().FirstOrDefault();

                if (firstRoom != null)
                    paramsList = ACHelper.GetParametersListOfGroupIdentityData(firstRoom);

                paramsList.Insert(0, "Select");
                cmbWhereXmlParams.Items.Clear();
                cmbWhereXmlParams.Items.AddRange(paramsList.ToArray());
                cmbWhereXmlParams.SelectedIndex = 0;
                cmbWhereXmlParams.Show();

                // Write Settings Xml, only when choosing xml from browse, not while loading form
                if (isWriteSettingsXml)
                {
                    // Load and Save settings
                    ACHelper.Settings.PelrazoParametersXmlPathFile = pXmlPathFile;
                    // The settings are saved only when the path came from the Browse dialog.
                    ACHelper.Settings.SaveSettingsToXml();
                }
            }
        }
        
        /// <summary>
        /// Reads the chosen sheet into ExcelParameters and rebuilds the right combo column and the
        /// Where Excel combo from the column names of its first row.
        /// </summary>
        private void btnBrowseExcel_Click(object sender, EventArgs e)
        {
            try
            {
                // The check runs before the dialog opens, so without the framework no file is
                // read.
                if (!ACHelper.IsDotNetFramework4_5Exist())
                {
                    ACHelper.ShowMessageInformation("Net Framework 4.5 does not exist, please install it first!");
                    return;
                }

                var ofdPath = new OpenFileDialog();
                ofdPath.Title = "Select an excel file for parameters";
                ofdPath.Filter = "Excel files | *.xlsx";
                ofdPath.FilterIndex = 0;
                ofdPath.RestoreDirectory = true;

                if (ofdPath.ShowDialog() != DialogResult.OK) return;

                string excelPathFile = ofdPath.FileName;

                // Read Excel Data
                ExcelParameters = new ACExcelParameters();
                ExcelParameters.ReadExcel(excelPathFile);

                // ExcelParameters has already been replaced by the empty result, while txtExcel
                // and the old Excel combos stay; an import then finds no rows and shows the
                // exclamation message.
                if (ExcelParameters.Count <= 0) return;

                // Load Parameter Names of Excel Row
                txtExcel.Text = excelPathFile;
                List<string> paramsList = new List<string>();
                // Column names are taken from the first row only; later rows are matched by name
                // in GetExcelParameter, so a column missing from a row just gives no value there.
                ACExcelRowParameters firstExcelRow = ExcelParameters.FirstOrDefault();

                foreach (ACExcelParameter excelParameter in firstExcelRow)
                    paramsList.Add(excelParameter.ParameterName);

                paramsList.Sort();
                paramsList.Insert(0, "Select");

                var cmbSourceData = paramsList.ToArray();

                int startPointY = 8;
                // X = 232 places this column to the right of the XML column, which starts at 9 and
                // is 212 wide.
                int startPointX = 232;
                int diffPointY = 27;

                // to show minimum parameters on UI between Xml and Excel
                int xmlComboBoxesCount = pnlParameters.Controls.OfType<ComboBox>().Count(c => c.Tag != null && c.Tag.ToString().StartsWith("Xml"));
                // Caps the Excel rows at the XML row count; for example 5 XML combos and 8 columns
                // give min(5, 8) = 5 rows, and with no XML combos all 8 rows are created.
                int lastIndex = xmlComboBoxesCount <= 0 ? paramsList.Count - 1 : Math.Min(xmlComboBoxesCount, paramsList.Count - 1);

                // Removes only the "Excel"-tagged controls, so the XML column survives a reload of
                // the sheet.
                this.RemoveComboBoxes(false);

                pnlParameters.VerticalScroll.Value = 0;
                for (int i = 1; i <= lastIndex; i++)
                {
                    ComboBox cmbExcel = new ComboBox();
                    cmbExcel.Tag = "Excel" + i.ToString();
                    cmbExcel.Width = 195;
                    cmbExcel.DropDownStyle = ComboBoxStyle.DropDownList;
                    cmbExcel.Location = new System.Drawing.Point(startPointX, startPointY);
                    cmbExcel.Items.AddRange(cmbSourceData);
                    cmbExcel.SelectedIndex = 0;
                    pnlParameters.Controls.Add(cmbExcel);

                    startPointY += diffPointY;
                }

                // if 't put this label, the last combobox's not visible
                Label lbl = new Label();
                lbl.Tag = "Excel";
                lbl.Text = "";
                lbl.Width = 195;
                lbl.Height = lbl.Height / 8;
                lbl.Location = new System.Drawing.Point(startPointX, startPointY);
                pnlParameters.Controls.Add(lbl);

                cmbWhereExcelParams.Items.Clear();
                cmbWhereExcelParams.Items.AddRange(cmbSourceData);
                cmbWhereExcelParams.SelectedIndex = 0;
                cmbWhereExcelParams.Show();
            }
            catch (Exception ex)
            {
                // A file still open in another program is reported with its plain message instead
                // of the full exception details; this depends on the English wording of the
                // exception text.
                if (ex.Message.StartsWith("The process cannot access the file"))
                    ACHelper.ShowMessageInformation(ex.Message);
                else
                    ACHelper.ShowExceptionInfo(ex);
            }
        }

        /// <summary>
        /// Collects the matches first and removes them afterwards, because removing controls while
        /// iterating pnlParameters.Controls would change the collection during the enumeration.
        /// </summary>
        private void RemoveComboBoxes(bool isXml)
        {
            string cmbName = isXml ? "Xml" : "Excel";

            List<Control> controlList = new List<Control>();

            foreach (var item in pnlParameters.Controls)
            {
                Control control = item as Control;
                if (control.Tag != null && control.Tag.ToString().StartsWith(cmbName))
                    controlList.Add(control);
            }

            foreach(var control in controlList)
                pnlParameters.Controls.Remove(control);
        }

        private void btnImportData_Click(object sender, EventArgs e)
        {
            try
            {
                // Validation shows its own message, so an invalid state simply ends the click.
                if (!this.IsInputsValid()) return;

                ImportData();
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
        }

        /// <summary>
        /// Builds two index-aligned lists, XML parameters and Excel column names, from the mapping
        /// rows whose XML combo has a real selection, and hands them with the Where pair to
        /// ImportExcelRows.
        /// </summary>
        private void ImportData()
        {
            string whereParameterXmlSelected = this.cmbWhereXmlParams.SelectedItem.ToString();
            string whereParameterExcelSelected = this.cmbWhereExcelParams.SelectedItem.ToString();

            ACParameterToUpdate parameterToUpdateWhere = new ACParameterToUpdate();
            // The Where title comes from the Identity Data list of the first room; its category is
            // fixed to Rooms.
            parameterToUpdateWhere.Title = whereParameterXmlSelected;
            parameterToUpdateWhere.Category = ACHelper.kCategoryUpperRooms;

            // Parameter
            List<ComboBox> cmbControlesList = pnlParameters.Controls.Cast<Control>().Where(c => c is ComboBox).Select(c => c as ComboBox).ToList();
            var selectedComboBoxXmls = GetSelectedComboBoxXmls(cmbControlesList);
            var xmlParametersSelected = new List<ACXmlParameter>();
            var excelParametersSelected = new List<string>();

            foreach (var cmbXml in selectedComboBoxXmls)
            {
                // An XML row has no partner when the Excel column has fewer rows, and that row is
                // skipped. The Excel selection is not checked, so a row left at "Select" looks up
                // a column named "Select" and gives a value only if one exists.
                var cmbExcel = GetExcelComboBoxFromXmlComboBox(cmbXml, cmbControlesList);
                if (cmbExcel != null)
                {
                    string paramNameXml = cmbXml.SelectedItem.ToString();
                    string paramNameExcel = cmbExcel.SelectedItem.ToString();

                    // The title is searched across all categories with SingleOrDefault, which
                    // throws when two parameters share a title; the click handler's catch then
                    // shows the exception.
                    var xmlParam = GetXmlParameter(paramNameXml);
                    xmlParametersSelected.Add(xmlParam);
                    excelParametersSelected.Add(paramNameExcel);
                }
            }

            ImportExcelRows(whereParameterExcelSelected, parameterToUpdateWhere, xmlParametersSelected, excelParametersSelected);
        }

        /// <summary>
        /// Builds one update set per sheet row whose Where column is present, then writes all sets
        /// in one call. rowsParametersToUpdate is empty only when no row has the chosen Where
        /// column, which includes a sheet with no rows.
        /// </summary>
        private void ImportExcelRows(string whereParameterExcelSelected, ACParameterToUpdate pParameterToUpdateWhere, 
            List<ACXmlParameter> pXmlParametersSelected, List<string> pExcelParametersSelected)
        {            
            ACRowsParametersToUpdate rowsParametersToUpdate = new ACRowsParametersToUpdate();

            foreach (ACExcelRowParameters excelRow in ExcelParameters)
            {
                var whereParamExcel = GetExcelParameter(excelRow, whereParameterExcelSelected);
                if (whereParamExcel != null)
                {
                    ACRowParametersToUpdate rowParametersToUpdate = new ACRowParametersToUpdate();
                    rowParametersToUpdate.WhereParameterToUpdate = pParameterToUpdateWhere.CloneAsACParameterToUpdate();
                    // The Where value for each row is that row's cell in the chosen Where column;
                    // the row's updates are keyed to it.
                    rowParametersToUpdate.WhereParameterToUpdate.Value = whereParamExcel.ParameterValue;
                    
                    // index keeps pXmlParametersSelected and pExcelParametersSelected in step; it
                    // advances even when a cell is missing, so later pairs are not shifted.
                    int index = 0;

                    foreach (var xmlParam in pXmlParametersSelected)
                    {
                        var paramNameExcel = pExcelParametersSelected[index];

                        var excelParam = GetExcelParameter(excelRow, paramNameExcel);

                        if (excelParam != null)
                        {
                            ACParameterToUpdate parameterToUpdate = xmlParam.CloneAsACParameterToUpdate();
                            parameterToUpdate.Value = excelParam.ParameterValue;
                            rowParametersToUpdate.Add(parameterToUpdate);
                        }                        
                        index++;
                    }
                    // A row is added even when none of its mapped cells exist, in which case it
                    // carries only the Where value.
                    rowsParametersToUpdate.Add(rowParametersToUpdate);
                }
            }
            
            if (rowsParametersToUpdate.Count == 0)
            {                
                ACHelper.ShowMessageExclamation("Please select at least one 'Xml Parameter' and corresponding 'Excel Parameter' to import data!");
            }
            else
            {
                // For example 3 updates show "3 parameter(s) have been updated" and close the
                // form; 0 keeps the form open so the mapping can be changed.
                long parametersUpdatedCount = this.CreateAndUpdateParameters(rowsParametersToUpdate);
                if (parametersUpdatedCount > 0)
                {
                    ACHelper.ShowMessageInformation(parametersUpdatedCount.ToString() + " parameter(s) have been updated");
                    this.Close();
                }
                else
                    ACHelper.ShowMessageInformation("No parameters have been updated!\n\nPlease check the 'Where' parameters and 'Xml Parameters' vs 'Excel Parameters'");
            }
        }

        /// <summary>
        /// The checks run in order and stop at the first failure, each with its own message: XML
        /// file, Excel file, the two Where selections (index 0 is "Select"), and at least one room
        /// in the model.
        /// </summary>
        private bool IsInputsValid()
        {
            if (XmlParameters == null || txtXml.Text == "") 
            {
                ACHelper.ShowMessageInformation("Please browse an xml file!");
                return false;
            }

            if (ExcelParameters == null || txtExcel.Text == "")
            {
                ACHelper.ShowMessageInformation("Please browse an excel file!");
                return false;
            }

            // Check 'Where' conditions
            if (cmbWhereXmlParams.SelectedIndex == 0)
            {
                ACHelper.ShowMessageInformation("Please select 'Where' condition 'Xml Parameter'");
                return false;
            }

            if (cmbWhereExcelParams.SelectedIndex == 0)
            {
                ACHelper.ShowMessageInformation("Please select 'Where' condition 'Excel Parameter'");
                return false;
            }

            List<Room> rooms = ACHelper.GetAllRooms();

            if (rooms.Count == 0)
            {
                ACHelper.ShowMessageInformation("Rooms does not exist");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns true, after showing a message, when the Where parameter cannot be checked or
        /// found. The category picks which element list is searched; an unknown category, an empty
        /// list or a first element without a parameter of that title each return true.
        /// </summary>
        private bool IsWhereParameterDoesNotExistShowMessage(ACXmlParameter pXmlParameterWhere)
        {
            Autodesk.Revit.DB.Parameter pWhere = null; 

            // check where parameter exist according to category:
            List<Autodesk.Revit.DB.Element> elements = null;

            if (pXmlParameterWhere.Category.ToUpper() == ACHelper.kCategoryUpperRooms)
                elements = ACHelper.GetAllRoomsAsElements(ACApplication.Document);
            else if (pXmlParameterWhere.Category.ToUpper() == ACHelper.kCategoryUpperWalls)
                elements = ACHelper.GetAllWallsAsElements(ACApplication.Document);
            else if (pXmlParameterWhere.Category.ToUpper() == ACHelper.kCategoryUpperWindows)
                elements = ACHelper.GetAllWindowsAsElements(ACApplication.Document);
            else if (pXmlParameterWhere.Category.ToUpper() == ACHelper.kCategoryUpperDoors)
                elements = ACHelper.GetAllDoorsAsElements(ACApplication.Document);
            else if (pXmlParameterWhere.Category.ToUpper() == ACHelper.kCategoryUpperFloorPlans)
                elements = ACHelper.GetAllDoorsAsElements(ACApplication.Document);
            else if (pXmlParameterWhere.Category.ToUpper() == ACHelper.kCategoryUpperProjectInformation)
                elements = ACHelper.GetAllDoorsAsElements(ACApplication.Document);
            else
            {
                ACHelper.ShowMessageInformation("'Where' condition 'Xml Parameter' category '" + pXmlParameterWhere.Category + "' is not supported at the moment'");
                return true;
            }

            if (elements.Count == 0)
            {
                ACHelper.ShowMessageInformation("'" + pXmlParameterWhere.Category + "' does not exist in current model");
                return true;
            }

            var element = elements.FirstOrDefault();
            if (element == null)
            {
                ACHelper.ShowMessageInformation("'" + pXmlParameterWhere.Category + "' does not exist in current model");
                return true;
            }
            else
            {
                // Only the first element of the category is looked at, so a parameter that exists
                // on other elements but not on that one still counts as missing.
                pWhere = ACVersionHandler.GetParameterUsingName(element, pXmlParameterWhere.Title);

                if (pWhere == null)
                {
                    ACHelper.ShowMessageInformation("'Where' condition 'Xml Parameter: " + pXmlParameterWhere.Title + "' does not exist for '" + pXmlParameterWhere.Category + "'");
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Keeps XML combos whose index is from 1 to Count - 1, which means any entry except
        /// "Select"; the order follows pnlParameters.Controls.
        /// </summary>
        private List<ComboBox> GetSelectedComboBoxXmls(List<ComboBox> pComboBoxesList)
        {
            List<ComboBox> comboBoxes = new List<ComboBox>();

            // Load Parameters data
            var allComboBoxesXmlList = pComboBoxesList.Where(c => c.Tag.ToString().StartsWith("Xml")).ToList();

            foreach (ComboBox cmb in allComboBoxesXmlList)
            {
                if (cmb.SelectedIndex >= 1 && cmb.SelectedIndex < cmb.Items.Count)
                {
                    comboBoxes.Add(cmb);
                }
            }
            return comboBoxes;
        }

        private ComboBox GetExcelComboBoxFromXmlComboBox(ComboBox pComboBoxXml, List<ComboBox> pAllComboBoxesList)
        {
            // For example "Xml3" becomes "Excel3"; SingleOrDefault returns null when that Excel
            // row was never created.
            var comboBoxExcelTag = pComboBoxXml.Tag.ToString().Replace("Xml", "Excel");
            var cmbExcel = pAllComboBoxesList.SingleOrDefault(c => c.Tag.ToString() == comboBoxExcelTag);
            return cmbExcel;
        }


        private ACXmlParameter GetXmlParameter(string paramNameXml)
        {
            // Returns null when no title matches and throws when more than one parameter has the
            // title.
            var xmlRoomParameter = XmlParameters.XmlParametersList.SingleOrDefault(p => p.Title == paramNameXml);
            return xmlRoomParameter;
        }

        private ACExcelParameter GetExcelParameter(ACExcelRowParameters pExcelRowParameters, string parameterNameExcel)
        {
            // Matches on the exact column name, with case counting; a missing column gives null
            // and a duplicate name throws.
            var paramExcel = pExcelRowParameters.SingleOrDefault(p => p.ParameterName == parameterNameExcel);
            return paramExcel;
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Creation runs before the update in the same transaction, so the update can write to
        /// parameters created from the XML file. An exception skips Commit, and disposing the
        /// started transaction then rolls it back.
        /// </summary>
        private long CreateAndUpdateParameters(ACRowsParametersToUpdate pRowsParametersToUpdate)
        {
            long parametersUpdatedCount = 0;

            using (Autodesk.Revit.DB.Transaction transaction = new Autodesk.Revit.DB.Transaction(ACApplication.Document, "Create params"))
            {
                transaction.Start();
                var creator = new ACParametersCreator();
                creator.CreateParameters(XmlParameters, true);

                var updater = new ACParametersUpdaterRowWise();
                updater.UpdateParameters(pRowsParametersToUpdate);
                // The count is read before the commit and is returned even though the form never
                // checks the commit result.
                parametersUpdatedCount = updater.ParametersUpdatedCount;

                transaction.Commit();
            }

            return parametersUpdatedCount;
        }
        #endregion

        #region Disposed

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; the run-time combos are children of
            // pnlParameters and are disposed with the form's control tree by base.Dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region InitializeComponent

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.pnlBorder = new System.Windows.Forms.Panel();
            this.btnBrowseExcel = new System.Windows.Forms.Button();
            this.btnBrowseXml = new System.Windows.Forms.Button();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnImportData = new System.Windows.Forms.Button();
            this.txtExcel = new System.Windows.Forms.TextBox();
            this.txtXml = new System.Windows.Forms.TextBox();
            this.lblExcel = new System.Windows.Forms.Label();
            this.lblXml = new System.Windows.Forms.Label();
            this.lblExcelParams = new System.Windows.Forms.Label();
            this.lblXmlParams = new System.Windows.Forms.Label();
            this.lblWhere = new System.Windows.Forms.Label();
            this.cmbWhereExcelParams = new System.Windows.Forms.ComboBox();
            this.cmbWhereXmlParams = new System.Windows.Forms.ComboBox();
            this.pnlParameters = new System.Windows.Forms.Panel();
            this.pnlBorder.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBorder
            // 
            this.pnlBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlBorder.Controls.Add(this.btnBrowseExcel);
            this.pnlBorder.Controls.Add(this.btnBrowseXml);
            this.pnlBorder.Controls.Add(this.pnlBottom);
            this.pnlBorder.Controls.Add(this.txtExcel);
            this.pnlBorder.Controls.Add(this.txtXml);
            this.pnlBorder.Controls.Add(this.lblExcel);
            this.pnlBorder.Controls.Add(this.lblXml);
            this.pnlBorder.Controls.Add(this.lblExcelParams);
            this.pnlBorder.Controls.Add(this.lblXmlParams);
            this.pnlBorder.Controls.Add(this.lblWhere);
            this.pnlBorder.Controls.Add(this.cmbWhereExcelParams);
            this.pnlBorder.Controls.Add(this.cmbWhereXmlParams);
            this.pnlBorder.Controls.Add(this.pnlParameters);
            this.pnlBorder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlBorder.Location = new System.Drawing.Point(5, 5);
            this.pnlBorder.Name = "pnlBorder";
            this.pnlBorder.Size = new System.Drawing.Size(514, 382);
            this.pnlBorder.TabIndex = 0;
            // 
            // btnBrowseExcel
            // 
            this.btnBrowseExcel.Location = new System.Drawing.Point(444, 39);
            this.btnBrowseExcel.Name = "btnBrowseExcel";
            this.btnBrowseExcel.Size = new System.Drawing.Size(59, 23);
            this.btnBrowseExcel.TabIndex = 22;
            this.btnBrowseExcel.Text = "Browse";
            this.btnBrowseExcel.UseVisualStyleBackColor = true;
            this.btnBrowseExcel.Click += new System.EventHandler(this.btnBrowseExcel_Click);
            // 
            // btnBrowseXml
            // 
            this.btnBrowseXml.Location = new System.Drawing.Point(444, 13);
            this.btnBrowseXml.Name = "btnBrowseXml";
            this.btnBrowseXml.Size = new System.Drawing.Size(59, 23);
            this.btnBrowseXml.TabIndex = 21;
            this.btnBrowseXml.Text = "Browse";
            this.btnBrowseXml.UseVisualStyleBackColor = true;
            this.btnBrowseXml.Click += new System.EventHandler(this.btnBrowseXml_Click);
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnClose);
            this.pnlBottom.Controls.Add(this.btnImportData);
            this.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBottom.Location = new System.Drawing.Point(0, 340);
            this.pnlBottom.Name = "pnlBottom";
            this.pnlBottom.Size = new System.Drawing.Size(512, 40);
            this.pnlBottom.TabIndex = 20;
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(428, 5);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 29);
            this.btnClose.TabIndex = 2;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnImportData
            // 
            this.btnImportData.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnImportData.Location = new System.Drawing.Point(311, 5);
            this.btnImportData.Name = "btnImportData";
            this.btnImportData.Size = new System.Drawing.Size(111, 29);
            this.btnImportData.TabIndex = 1;
            this.btnImportData.Text = "Import Data";
            this.btnImportData.UseVisualStyleBackColor = true;
            this.btnImportData.Click += new System.EventHandler(this.btnImportData_Click);
            // 
            // txtExcel
            // 
            this.txtExcel.Location = new System.Drawing.Point(57, 40);
            this.txtExcel.Name = "txtExcel";
            this.txtExcel.ReadOnly = true;
            this.txtExcel.Size = new System.Drawing.Size(381, 20);
            this.txtExcel.TabIndex = 19;
            // 
            // txtXml
            // 
            this.txtXml.Location = new System.Drawing.Point(57, 14);
            this.txtXml.Name = "txtXml";
            this.txtXml.ReadOnly = true;
            this.txtXml.Size = new System.Drawing.Size(381, 20);
            this.txtXml.TabIndex = 18;
            // 
            // lblExcel
            // 
            this.lblExcel.AutoSize = true;
            this.lblExcel.Location = new System.Drawing.Point(11, 44);
            this.lblExcel.Name = "lblExcel";
            this.lblExcel.Size = new System.Drawing.Size(36, 13);
            this.lblExcel.TabIndex = 17;
            this.lblExcel.Text = "Excel:";
            // 
            // lblXml
            // 
            this.lblXml.AutoSize = true;
            this.lblXml.Location = new System.Drawing.Point(11, 18);
            this.lblXml.Name = "lblXml";
            this.lblXml.Size = new System.Drawing.Size(27, 13);
            this.lblXml.TabIndex = 16;
            this.lblXml.Text = "Xml:";
            // 
            // lblExcelParams
            // 
            this.lblExcelParams.AutoSize = true;
            this.lblExcelParams.Location = new System.Drawing.Point(278, 79);
            this.lblExcelParams.Name = "lblExcelParams";
            this.lblExcelParams.Size = new System.Drawing.Size(89, 13);
            this.lblExcelParams.TabIndex = 15;
            this.lblExcelParams.Text = "Excel Parameters";
            // 
            // lblXmlParams
            // 
            this.lblXmlParams.AutoSize = true;
            this.lblXmlParams.Location = new System.Drawing.Point(60, 79);
            this.lblXmlParams.Name = "lblXmlParams";
            this.lblXmlParams.Size = new System.Drawing.Size(80, 13);
            this.lblXmlParams.TabIndex = 14;
            this.lblXmlParams.Text = "Xml Parameters";
            // 
            // lblWhere
            // 
            this.lblWhere.AutoSize = true;
            this.lblWhere.Location = new System.Drawing.Point(8, 319);
            this.lblWhere.Name = "lblWhere";
            this.lblWhere.Size = new System.Drawing.Size(39, 13);
            this.lblWhere.TabIndex = 13;
            this.lblWhere.Text = "Where";
            // 
            // cmbWhereExcelParams
            // 
            this.cmbWhereExcelParams.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbWhereExcelParams.FormattingEnabled = true;
            this.cmbWhereExcelParams.Location = new System.Drawing.Point(282, 315);
            this.cmbWhereExcelParams.Name = "cmbWhereExcelParams";
            this.cmbWhereExcelParams.Size = new System.Drawing.Size(195, 21);
            this.cmbWhereExcelParams.TabIndex = 12;
            // 
            // cmbWhereXmlParams
            // 
            this.cmbWhereXmlParams.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbWhereXmlParams.FormattingEnabled = true;
            this.cmbWhereXmlParams.Location = new System.Drawing.Point(59, 315);
            this.cmbWhereXmlParams.Name = "cmbWhereXmlParams";
            this.cmbWhereXmlParams.Size = new System.Drawing.Size(212, 21);
            this.cmbWhereXmlParams.TabIndex = 11;
            // 
            // pnlParameters
            // 
            this.pnlParameters.AutoScroll = true;
            this.pnlParameters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlParameters.Location = new System.Drawing.Point(48, 97);
            this.pnlParameters.Name = "pnlParameters";
            this.pnlParameters.Size = new System.Drawing.Size(455, 211);
            this.pnlParameters.TabIndex = 1;
            // 
            // FrmImportXLParamVals
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(524, 392);
            this.Controls.Add(this.pnlBorder);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmImportXLParamVals";
            this.Padding = new System.Windows.Forms.Padding(5);
            this.Text = "Import parameter values from Excel ";
            this.Load += new System.EventHandler(this.FrmImportXLParamVals_Load);
            this.pnlBorder.ResumeLayout(false);
            this.pnlBorder.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
