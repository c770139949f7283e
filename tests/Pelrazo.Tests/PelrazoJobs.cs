/*
 * Tests the add-in's jobs on a fresh copy of a model opened by the console host. Open copies the
 * model and points the add-in's static command data at it. Each test then calls the add-in's
 * classes directly, wraps model changes in InTransaction, or drives its windows with Show and its
 * commands with Run. In those, ScreenUser answers each modal window from scripted lines. Tests
 * share static state (ACSettings.Instance, ACApplication.ExternalCommandData, Host.Input, the
 * licence port), so each test sets the settings it needs before the job that reads them. The
 * assertions check parameter values, written files and the text the screen logged.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Pelrazo.Classes;
using RevitHost;
using RevitStandIn;
using Xunit;

namespace Pelrazo.Tests
{
    /// <summary>
    /// The 008 jobs. Every command stops at the licence check (the licence server stand-in
    /// refuses), so the jobs behind it run here through the classes and forms the commands call.
    /// One class: the add-in keeps the open model in static state.
    /// </summary>
    public class PelrazoJobs
    {
        /// <summary>
        /// The folder beside the test assembly that holds house.rvt, parameters.xml, rooms.xlsx and
        /// plans.xml. Models and plan files are copied out of it, so no test writes to these files.
        /// </summary>
        private static readonly string Data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");
        /// <summary>
        /// Zero means the licence server thread has not been started yet. Because the field is
        /// static, the thread starts once per process and later tests reuse it.
        /// </summary>
        private static int _licencePort;

        // a fresh copy of the model, opened as the user opens it, and the add-in pointed at it
        private static UIApplication Open(string name = "house.rvt")
        {
            // Each call gets its own directory, so files the add-in writes beside the model, such
            // as exports and import logs, cannot collide between tests.
            string dir = Path.Combine(Path.GetTempPath(), "pelrazo-tests", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string model = Path.Combine(dir, name);
            File.Copy(Path.Combine(Data, name), model);
            UIApplication ui = Host.OpenModel(model);
            // Add-in classes called directly, not through a command, reach the open model through
            // this static. It must be set before any job runs, and each Open replaces it.
            ACApplication.ExternalCommandData = Host.CommandData(ui);
            return ui;
        }

        private static ACXmlParameters Parameters()
        {
            // The file is read again on every call, so each caller gets its own list of
            // parameters.
            return ACHelper.DeserializeFromXmlForXmlParameters(Path.Combine(Data, "parameters.xml"));
        }

        /// <summary>
        /// Jobs that change the model need an open transaction. If action throws, Commit is skipped
        /// and the exception leaves the test.
        /// </summary>
        private static void InTransaction(Document doc, Action action)
        {
            using (Transaction t = new Transaction(doc, "test"))
            {
                t.Start();
                action();
                t.Commit();
            }
        }

        private static string Run<T>(UIApplication ui, string answers)
        {
            StringWriter log = new StringWriter();
            string message;
            // One reader serves both element picks and windows, taking lines in order. With
            // "21\nOK\n", the pick takes 21 and the message box that follows takes OK.
            Host.Input = new StringReader(answers); // picks and windows answer from the same lines
            Program.RunCommand(typeof(T), ui, Host.Input, log, out message);
            // The whole host log is returned, including the [screen] lines, Result and message,
            // and tests search it with Assert.Contains.
            return log.ToString();
        }

        private static void StartLicenceServer()
        {
            if (_licencePort == 0)
            {
                _licencePort = 18765;
                // The background flag keeps the server thread from holding the test process open.
                // The sleep gives the server time to start listening before the first request,
                // with no other readiness check.
                new Thread(() => LicenseServer.Program.Main(new[] { _licencePort.ToString() })) { IsBackground = true }.Start();
                Thread.Sleep(500);
            }
            // These run on every call, even when the server is already up, and point the add-in's
            // licence and IP lookup addresses at the local port.
            ACSettings.Instance.LicenseServerAddress = "http://localhost:" + _licencePort + "/validate_license.php";
            ACSettings.Instance.IpAddressLookupAddress = "http://localhost:" + _licencePort + "/ip";
        }

        [Fact]
        public void LicenceSettingsRefusesAGuid()
        {
            StartLicenceServer();
            UIApplication ui = Open();

            // The text is typed into txtLicenseInfo, then Submit is clicked, OK dismisses the
            // refusal and Close shuts the settings window.
            string log = Run<Pelrazo.Commands.ACCommandLicenseSettings>(ui, "txtLicenseInfo=6f1c2a3e-0000-4000-8000-000000000001\nSubmit\nOK\nClose\n");

            Assert.Contains("not authorized", log);
            Assert.False(new ACLicenseManager().IsValidApplicationLicense());
            // After a refusal, no licence file may appear in the add-in's folder.
            Assert.False(File.Exists(Path.Combine(ACHelper.GetDllPath(), "License_Fi2Xml.dat")));
        }

        [Fact]
        public void CreateParametersAddsSharedParametersToTheirCategories()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;

            InTransaction(doc, () => new ACParametersCreator().CreateParameters(Parameters().XmlParametersList, false));

            // Elements 21 and 22 are rooms and 31 is a door. Element 11 is not a room, so the
            // room-only parameter must not reach it.
            Room room = (Room)doc.GetElement(new ElementId(21));
            Assert.True(room.LookupParameter("Rum GUID").IsShared);
            Assert.Equal(StorageType.Double, room.LookupParameter("Rum BRA").StorageType);
            Assert.NotNull(doc.GetElement(new ElementId(31)).LookupParameter("Dörrtyp"));
            Assert.NotNull(doc.GetElement(new ElementId(31)).LookupParameter("Tillverkare")); // bound to windows first
            Assert.NotNull(doc.GetElement(new ElementId(32)).LookupParameter("Tillverkare"));
            Assert.NotNull(doc.ProjectInformation.LookupParameter("Fastighet"));
            Assert.Null(doc.GetElement(new ElementId(11)).LookupParameter("Rum GUID"));
        }

        // Create Parameters, then Create GUIDs for every level (floor plan), room and the project
        private static Document WithParametersAndGuids(UIApplication ui)
        {
            Document doc = ui.ActiveUIDocument.Document;
            InTransaction(doc, () => new ACParametersCreator().CreateParameters(Parameters().XmlParametersList, false));
            // FrmCreateGUIDs reads the parameters file path from the settings, so it is set before
            // the form opens.
            ACSettings.Instance.PelrazoParametersXmlPathFile = Path.Combine(Data, "parameters.xml");
            // The four boxes are ticked, Create GUIDs is clicked, and OK dismisses the result
            // message so that ShowDialog can return.
            Show(new Pelrazo.Forms.FrmCreateGUIDs(), "[x] Property\n[x] Building\n[x] Floors\n[x] Rooms\nCreate GUIDs\nOK\n");
            return doc;
        }

        // the user in front of a window of the add-in, answering line by line
        private static string Show(System.Windows.Forms.Form form, string answers)
        {
            StringWriter log = new StringWriter();
            using (new ScreenUser(new StringReader(answers), log))
            {
                // ScreenUser answers on Application.Idle while the modal loop runs. When the
                // answers run out, it closes the window, so a short script cannot leave ShowDialog
                // waiting.
                form.ShowDialog();
            }
            return log.ToString();
        }

        [Fact]
        public void CreateGuidsWritesOneGuidPerRoomAndKeepsThem()
        {
            UIApplication ui = Open();
            Document doc = WithParametersAndGuids(ui);
            string first = doc.GetElement(new ElementId(21)).LookupParameter("Rum GUID").AsString();
            string second = doc.GetElement(new ElementId(22)).LookupParameter("Rum GUID").AsString();

            // creating again keeps the GUIDs there are; overriding makes new ones
            InTransaction(doc, () => new ACParametersUpdater().UpdateOrOverrideGUIDvalues(Parameters(), true, false, false, false, true));
            // With the first flag true, the existing GUID is kept. The next call, with the flag
            // false, overrides it with a new one.
            Assert.Equal(first, doc.GetElement(new ElementId(21)).LookupParameter("Rum GUID").AsString());
            InTransaction(doc, () => new ACParametersUpdater().UpdateOrOverrideGUIDvalues(Parameters(), false, false, false, false, true));

            Assert.True(Guid.TryParse(first, out _));
            Assert.NotEqual(first, second);
            Assert.NotEqual(first, doc.GetElement(new ElementId(21)).LookupParameter("Rum GUID").AsString());
            Assert.False(string.IsNullOrEmpty(doc.ProjectInformation.LookupParameter("Fastighet GUID").AsString()));
        }

        [Fact]
        public void ExportWritesTheRoomsOfTheChosenLevelsAsAFi2PropertyMessage()
        {
            UIApplication ui = Open();
            Document doc = WithParametersAndGuids(ui);
            InTransaction(doc, () => doc.ProjectInformation.LookupParameter("Fastighet").Set("Villa"));

            // The first Export, with no level ticked, brings up the warning asserted below, which
            // OK dismisses. Then a level and the GUID filter are ticked, Export runs and OK closes
            // its message.
            string screen = Show(new Pelrazo.Forms.FrmExport(), "Export\nOK\n[x] Plan 1\n[x] Only export rooms with GUID\nExport\nOK\n");

            // The export path is the model path without its extension plus this suffix, so
            // …\house.rvt becomes …\house_Fi2XmlRevit.xml.
            string file = Path.ChangeExtension(doc.PathName, null) + "_Fi2XmlRevit.xml";
            var message = Galberix.Fi2express.Propertymessage.Propertymessage.Load(file);
            var data = message.Messagedata.DataList;
            Assert.Contains("Please select atleast one level!", screen);
            Assert.Equal("Villa", data.Properties[0].Names[0].Text);
            // Spaces must appear in room order, 21 then 22, each carrying the GUID the room holds.
            Assert.Equal(new[] { 21, 22 }.Select(id => doc.GetElement(new ElementId(id)).LookupParameter("Rum GUID").AsString()),
                data.Spaces.Select(sp => sp.GuidAttribute));
            Assert.Equal("006", message.Messagedata.ViewList[0].ViewId);
            // the shaft in room 22 is a hole in the room's one polygon
            var polygons = data.Spaces[1].Areas.Single(a => a.Title == "Rum Area").Shapes[0].Polygons;
            Assert.Single(polygons[0].Interferences);
            Assert.Single(polygons);
            Assert.Equal(2, message.Messagedata.ViewList[0].ViewItems[0].ViewItems[0].ViewItems[0].ViewItems.Count);
        }

        [Fact]
        public void ToolboxVersionAndTestRunWithoutTheLicence()
        {
            UIApplication ui = Open();

            Assert.Contains("Pelrazo Toolbox Version: " + ACHelper.Version, Run<Pelrazo.Commands.ACCommandToolboxVersion>(ui, "OK\n"));
            // Test: the user picks a room (21), then a door (31), then presses Esc
            Assert.Contains("The selected room is valid.", Run<Pelrazo.Commands.ACCommandSelectObjectTest>(ui, "21\nOK\n"));
            Assert.Contains("The selected element is not a valid room.", Run<Pelrazo.Commands.ACCommandSelectObjectTest>(ui, "31\nOK\n"));
            // With no input left, the pick ends as Esc does, and the command still reports
            // Succeeded.
            Assert.Contains("Result: Succeeded", Run<Pelrazo.Commands.ACCommandSelectObjectTest>(ui, ""));
            Room room = (Room)ui.ActiveUIDocument.Document.GetElement(new ElementId(21));
            // Room.Area is in square feet, and multiplying by 0.3048² turns it into square metres.
            // That must match 4.8 × 5.8 = 27.84 to six decimals.
            Assert.Equal(4.8 * 5.8, room.Area * 0.3048 * 0.3048, 6);
        }

        private static Element E(Document doc, int id)
        {
            return doc.GetElement(new ElementId(id));
        }

        [Fact]
        public void EveryCommandStopsAtTheLicenceCheck()
        {
            StartLicenceServer();
            UIApplication ui = Open();
            foreach (Type command in new[] { typeof(Pelrazo.Commands.ACCommandExportFi2XML), typeof(Pelrazo.Commands.ACCommandImportFi2XML),
                typeof(Pelrazo.Commands.ACCommandCreateParams), typeof(Pelrazo.Commands.ACCommandCreateGUIDs),
                typeof(Pelrazo.Commands.ACCommandOpenInputPath), typeof(Pelrazo.Commands.ACCommandSetObjectAttributes),
                typeof(Pelrazo.Commands.ACCommandImportAttributesFromExcel), typeof(Pelrazo.Commands.ACCommandHelp) })
            {
                StringWriter log = new StringWriter();
                string message;
                // Each command gets a fresh reader: OK dismisses the refusal and Close shuts the
                // License Settings window it opens.
                Program.RunCommand(command, ui, new StringReader("OK\nClose\n"), log, out message);
                Assert.Contains("not authorized", log.ToString());
                Assert.Contains("License Settings", log.ToString());
            }
            // No command got past the check, so room 21 never got the Rum GUID parameter.
            Assert.Null(E(ui.ActiveUIDocument.Document, 21).LookupParameter("Rum GUID"));
        }

        [Fact]
        public void SetObjectAttributesSetsTheClassCodeOnTheSelectedRoomsOnly()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            var classParameters = ACHelper.GetRoomsWithClassListParameters(Parameters(), "http://www.example.invalid/classlist/rumstyp.xml");
            // Every class list parameter becomes an update carrying the value 01.20.
            var update = classParameters.Select(p => { var u = p.CloneAsACParameterToUpdate(); u.Value = "01.20"; return u; }).ToList();
            Room selected = (Room)E(doc, 22);

            InTransaction(doc, () =>
            {
                new ACParametersCreator().CreateRoomsParameters(classParameters);
                // Only room 22 is in the update list. Room 21 gets the parameter but no value, so
                // its AsString is null.
                new ACParametersUpdater().UpdateParameters(update, new System.Collections.Generic.List<Room> { selected });
            });

            Assert.Equal("01.20", selected.LookupParameter("Rumstyp").AsString());
            Assert.Null(E(doc, 21).LookupParameter("Rumstyp").AsString());

            // no parameters file chosen yet: searching finds nothing to search
            ACSettings.Instance.PelrazoParametersXmlPathFile = "";
            // Cancel closes the form. Nothing is asserted here, so the test only needs Show to
            // return without throwing.
            Show(new Pelrazo.Forms.FrmSetObjectAttributes(new System.Collections.Generic.List<Room> { selected }), "txtSearch=01\nCancel\n");
        }

        [Fact]
        public void ImportFromExcelSetsEachRowOnTheRoomItNames()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            InTransaction(doc, () => new ACParametersCreator().CreateParameters(Parameters().XmlParametersList, false));
            // These GUIDs give the Excel rows something to match through the Rum GUID box.
            InTransaction(doc, () => { E(doc, 21).LookupParameter("Rum GUID").Set("g-101"); E(doc, 22).LookupParameter("Rum GUID").Set("g-102"); });
            ACSettings.Instance.PelrazoParametersXmlPathFile = Path.Combine(Data, "parameters.xml");

            // Browse Excel reads the host machine's registry; rooms.xlsx has a third row whose GUID no room holds;
            // there is an Excel box for each Xml box, though rooms have fewer identity data parameters
            string screen = Show(new Pelrazo.Forms.FrmImportXLParamVals(), "btnBrowseExcel\n" + Path.Combine(Data, "rooms.xlsx") +
                "\ncmbWhereXmlParams=Rum GUID\ncmbWhereExcelParams=GUID\nXml1=Rum BRA\nExcel1=BRA\nExcel2=Select\nImport Data\nOK\n");

            // The third Excel row names a GUID no room holds, so only two updates count.
            Assert.Contains("2 parameter(s) have been updated", screen);
            Assert.DoesNotContain("no such box", screen);
            // AsDouble returns square feet, and dividing by one square metre in square feet gives
            // square metres, for example 12.5.
            Assert.Equal(12.5, E(doc, 21).LookupParameter("Rum BRA").AsDouble() / 1.0.SquareMeterToSquareFoot(), 6);
            Assert.Equal(20, E(doc, 22).LookupParameter("Rum BRA").AsDouble() / 1.0.SquareMeterToSquareFoot(), 6);
        }

        [Fact]
        public void ImportFi2XmlWritesThePlanValuesAndLogsTheRoomsMissingInTheModel()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            // Only Rum_GUID, with an underscore and distinct from Rum GUID, is added to the rooms,
            // ready for the importer to write.
            new ACParametersManager(ui.ActiveUIDocument).AddParametersToRooms(new System.Collections.Generic.List<ACParameterInfo> { new ACParameterInfo { ParameterName = "Rum_GUID" } });
            string dir = Path.GetDirectoryName(ui.ActiveUIDocument.Document.PathName);
            string plans = Path.Combine(dir, "plans.xml");
            // The plan file is copied beside the model, so the importer's log, named after
            // plans.xml, lands in that directory.
            File.Copy(Path.Combine(Data, "plans.xml"), plans);
            StringWriter screen = new StringWriter();

            // at the end the importer opens its log with the system's viewer, which this machine lacks
            Record.Exception(() =>
            {
                // The OK answers the "Parameters have been added." message, and Record.Exception
                // lets the assertions run even if the import throws at its end.
                using (new ScreenUser(new StringReader("OK\n"), screen))
                {
                    new ACImporter().ImportData(plans);
                }
            });

            Assert.Contains("Parameters have been added.", screen.ToString());
            Assert.Equal("Villan 1:1", doc.ProjectInformation.LookupParameter("Fastighetsbeteckning").AsString());
            Assert.Equal("Plan 1", doc.ProjectInformation.LookupParameter("Planbeskrivning").AsString());
            Assert.Equal("r-101", E(doc, 21).LookupParameter("Rum_GUID").AsString());
            // Room 22 gets no value from the plan file, so its parameter stays unset.
            Assert.Null(E(doc, 22).LookupParameter("Rum_GUID").AsString());
            string log = File.ReadAllText(Path.Combine(dir, "plans_Fi2Xml Import LogFile.log"));
            Assert.Contains("Room '999' does not exist in current model!", log);
            // Since room 999 is missing from the model, the log must not report a full success.
            Assert.DoesNotContain("All data imported successfully.", log);
        }
    }
}
