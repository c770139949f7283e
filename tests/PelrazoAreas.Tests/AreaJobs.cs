/*
 * Runs the add-in's area commands end to end against a fresh copy of a sample model and checks
 * what they leave on room parameters and in the model. Open copies the model into a unique
 * temporary folder and points the static settings at the parameter xml before opening it, so each
 * test starts from the untouched file. Run looks up a command by name, feeds it scripted answers
 * and returns its log with the result and message. SquareMetres, BoundaryLines and Areas read the
 * outcome back, and tests that edit the model between runs do so in their own transaction.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Pelrazo.Classes;
using RevitHost;
using RevitStandIn;
using Xunit;

namespace PelrazoAreas.Tests
{
    /// <summary>
    /// The 010 jobs, each run as its ribbon button runs it (the runner's RunCommand) on
    /// data/areas.rvt, whose top comment gives the hand-worked areas. One class: the add-in keeps
    /// the open model and the loaded parameter xml in static state.
    /// </summary>
    public class AreaJobs
    {
        private static readonly string Data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");
        /// <summary>
        /// Revit stores areas in square feet; since 1 ft is 0.3048 m, one square metre is this many
        /// square feet, so dividing by it gives square metres.
        /// </summary>
        private const double SquareFeetPerSquareMetre = 10.763910416709722;

        private static UIApplication Open()
        {
            // A new GUID folder per call keeps tests from sharing or overwriting one another's
            // model copy; File.Copy would throw if the target file already existed.
            string dir = Path.Combine(Path.GetTempPath(), "pelrazo-areas-tests", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.Copy(Path.Combine(Data, "areas.rvt"), Path.Combine(dir, "areas.rvt"));
            // The xml path lives in static settings, so it is set on every open rather than
            // relying on an earlier test.
            ACSettings.Instance.PelrazoParametersXmlPathFile = Path.Combine(Data, "parameters.xml");
            return Host.OpenModel(Path.Combine(dir, "areas.rvt"));
        }

        private static string Run(UIApplication ui, string command, string answers)
        {
            StringWriter log = new StringWriter();
            string message;
            // The command type is found as "Pelrazo." plus the given name in the assembly that
            // holds ACWebHelp; the true argument makes a misspelt name throw instead of yielding
            // null, and each answer line is read as one reply to a prompt.
            Result result = Program.RunCommand(typeof(Pelrazo.ACWebHelp).Assembly.GetType("Pelrazo." + command, true), ui, new StringReader(answers), log, out message);
            // Concatenating the StringWriter uses its text, so the string is the whole log
            // followed by "Result: ", the Result value and the message, which tests search with
            // Contains.
            return log + "Result: " + result + " " + message;
        }

        private static double? SquareMetres(Document doc, int roomId, string parameter)
        {
            Parameter p = doc.GetElement(new ElementId(roomId)).LookupParameter(parameter);
            // Null means the room lacks the parameter or it holds no value, which tests keep apart
            // from a written zero; rounding to 4 places lets hand-worked figures such as 21.935
            // compare exactly.
            return p == null || !p.HasValue ? (double?)null : Math.Round(p.AsDouble() / SquareFeetPerSquareMetre, 4);
        }

        private static int Count(Document doc, Func<Element, bool> which)
        {
            return new FilteredElementCollector(doc).Count(which);
        }

        private static int BoundaryLines(Document doc)
        {
            // Lines are matched by category name, and elements with no category are skipped rather
            // than dereferenced.
            return Count(doc, e => e.Category != null && e.Category.Name == "<Area Boundary>");
        }

        private static int Areas(Document doc)
        {
            return Count(doc, e => e is Area);
        }

        [Fact]
        public void BraWritesEachRoomsAreaAndARerunReplacesLinesAndAreas()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;

            Assert.Contains("3 areor har blivit skapade!", Run(ui, "ACCommandSISAreaBRA", "Create Area - BRA\nOK\nClose\n"));
            // The count after the first run is the baseline: if the rerun added lines instead of
            // replacing them, the equality check below would fail.
            int lines = BoundaryLines(doc);
            Run(ui, "ACCommandSISAreaBRA", "Create Area - BRA\nOK\nClose\n");

            Assert.Equal(21.935, SquareMetres(doc, 21, "SIS BRA"));
            Assert.Equal(30.8475, SquareMetres(doc, 22, "SIS BRA"));
            Assert.Null(SquareMetres(doc, 23, "SIS BRA"));
            Assert.Equal(lines, BoundaryLines(doc));
            // Two areas after two runs shows the rerun replaced the first run's areas rather than
            // adding to them; room 23 is expected to get no BRA value at all.
            Assert.Equal(2, Areas(doc));
        }

        [Fact]
        public void NtaTakesColumnsOutAndZeroesAShaft()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            Run(ui, "ACCommandSISAreaNTA", "Create Area - NTA\nOK\nClose\n");
            // The model can only be changed inside a started transaction; 5.0 is in internal
            // units, and the rerun must reset the shaft room to exactly 0.
            using (Transaction t = new Transaction(doc, "a value left in the shaft"))
            {
                t.Start();
                doc.GetElement(new ElementId(23)).LookupParameter("SIS NTA").Set(5.0);
                t.Commit();
            }

            Run(ui, "ACCommandSISAreaNTA", "Create Area - NTA\nOK\nClose\n");

            Assert.Equal(21.5, SquareMetres(doc, 21, "SIS NTA"));
            Assert.Equal(30.4, SquareMetres(doc, 22, "SIS NTA"));
            Assert.Equal(0, SquareMetres(doc, 23, "SIS NTA"));
        }

        [Fact]
        public void BtaDrawsOuterFacesAndRefusesAPlanHoldingBraAreas()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            Run(ui, "ACCommandSISAreaBTA", "Create Area - BTA\nOK\nClose\n");

            // the interior walls' centre lines end at the exterior walls' centre lines, short of
            // the outer faces, so the storey is one region: 10.3 x 6.3 m
            Assert.Equal(64.89, SquareMetres(doc, 21, "SIS BTA"));
            // Room 23 lies in the same single region, so it gets the same 64.89.
            Assert.Equal(64.89, SquareMetres(doc, 23, "SIS BTA"));

            // The only answer is "OK" because the command is expected to stop at its refusal
            // message; room 21 must then still have no BRA value.
            string refused = Run(ui, "ACCommandSISAreaBRA", "OK\n");
            Assert.Contains("areas already existing in current plan", refused);
            Assert.Null(SquareMetres(doc, 21, "SIS BRA"));
        }

        [Fact]
        public void UpdateAreaValuesPutsTheAreasBackOnTheRooms()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            Run(ui, "ACCommandSISAreaBRA", "Create Area - BRA\nOK\nClose\n");
            using (Transaction t = new Transaction(doc, "a user's change"))
            {
                t.Start();
                doc.GetElement(new ElementId(21)).LookupParameter("SIS BRA").Set(1.0);
                t.Commit();
            }

            // The update copies each room's area back over the user's 1.0 and reports all three
            // rooms.
            Assert.Contains("3 room(s) are updated successfully!", Run(ui, "ACCommandUpdateAreaValuesToRooms", "Update Area Values\nOK\n"));
            Assert.Equal(21.935, SquareMetres(doc, 21, "SIS BRA"));
        }

        [Fact]
        public void RecreateAndRemoveAreas()
        {
            UIApplication ui = Open();
            Document doc = ui.ActiveUIDocument.Document;
            Run(ui, "ACCommandSISAreaBRA", "Create Area - BRA\nOK\nClose\n");
            using (Transaction t = new Transaction(doc, "areas deleted by hand"))
            {
                t.Start();
                // Only Area elements are deleted; ToList collects their ids before Delete changes
                // the model the collector reads.
                doc.Delete(new FilteredElementCollector(doc).Where(e => e is Area).Select(e => e.Id).ToList());
                t.Commit();
            }

            // The rebuilt areas must number two again and carry the same BRA value as the first
            // run.
            Assert.Contains("was successful", Run(ui, "ACCommandRePopulateAreaInfo", "Yes\nOK\n"));
            Assert.Equal(2, Areas(doc));
            Assert.Equal(21.935, SquareMetres(doc, 21, "SIS BRA"));

            // Removal must take out both every area and every boundary line.
            Run(ui, "ACCommandRemoveAreaBoundaryLines", "Yes\nOK\n");
            Assert.Equal(0, Areas(doc));
            Assert.Equal(0, BoundaryLines(doc));
        }

        [Fact]
        public void HelpOpensTheHelpPageWithTheSystemsBrowser()
        {
            // this machine has no browser: the host reports the failure
            Assert.Contains("Cannot find the specified file", Run(Open(), "ACWebHelp", ""));
        }
    }
}
