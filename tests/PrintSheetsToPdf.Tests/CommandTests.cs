/*
 * Runs print-to-PDF and view commands through the host on copies of sample models, then checks the
 * files written and the host log. xUnit builds a new instance per test, so the constructor creates
 * a fresh folder with the house model and the print folder's models, redirects USERPROFILE into it
 * and routes the host log into a StringWriter; Dispose restores the console streams and deletes
 * the folder. Run opens the house model unless a UIApplication is passed, so tests needing state
 * carried between two commands share one.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Revit.UI;
using PrintSheetsToPdf.Commands;
using RevitStandIn;
using Xunit;

namespace PrintSheetsToPdf.Tests
{
    // Each job runs as the host runs it (RevitHost.Program.RunCommand) on sample models
    // copied to a temporary folder; the user's answers are given as lines of input.
    public class CommandTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "pstp-" + Guid.NewGuid().ToString("N"));
        private readonly StringWriter _log = new StringWriter();

        public CommandTests()
        {
            string samples = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples");
            Directory.CreateDirectory(Path.Combine(_dir, "print"));
            Directory.CreateDirectory(Path.Combine(_dir, "profile", "Documents"));
            File.Copy(Path.Combine(samples, "house.rvt"), Path.Combine(_dir, "house.rvt"));
            foreach (string f in Directory.GetFiles(Path.Combine(samples, "print")))
            {
                File.Copy(f, Path.Combine(_dir, "print", Path.GetFileName(f)));
            }
            // Anything the commands write under the profile's Documents folder lands in the
            // temporary folder, where the tests inspect it.
            Environment.SetEnvironmentVariable("USERPROFILE", Path.Combine(_dir, "profile"));
            Host.Log = _log;
        }

        public void Dispose()
        {
            Host.Log = Console.Out;
            Host.Input = Console.In;
            // The recursive delete removes the copied models and every PDF and log the commands
            // wrote.
            Directory.Delete(_dir, true);
        }

        private Result Run(Type command, string answers, UIApplication ui = null)
        {
            ui = ui ?? Host.OpenModel(Path.Combine(_dir, "house.rvt"));
            // Host.Input is set as well as passed to RunCommand; Dispose puts it back to
            // Console.In.
            Host.Input = new StringReader(answers);
            string message;
            return RevitHost.Program.RunCommand(command, ui, Host.Input, _log, out message);
        }

        [Fact]
        public void PrintSheetsPrintsEachModelsSheetsIntoTheDatedPdfFolderAndGoesOnPastAMissingSheet()
        {
            string print = Path.Combine(_dir, "print");
            // The copy's name carries a ".0001" part before the extension, and the log must never
            // mention it.
            File.Copy(Path.Combine(print, "A_House.rvt"), Path.Combine(print, "A_House.0001.rvt")); // a backup: skipped
            // sheets numbered otherwise print under names the command does not look for
            File.WriteAllText(Path.Combine(print, "D_Shed.rvt"), File.ReadAllText(Path.Combine(print, "A_House.rvt")).Replace("number=\"Template", "number=\"Other"));

            // The answers are the folder to print and then "Yes" to confirm.
            Assert.Equal(Result.Succeeded, Run(typeof(CommandPrintSheetsToPdf), print + "\nYes\n"));

            // Single fails the test unless exactly one dated folder was made under PDFs.
            string dated = Directory.GetDirectories(Path.Combine(print, "PDFs")).Single();
            Assert.Equal(new[] { "A_House_2D.pdf", "A_House_3D.pdf", "B_Garage_2D.pdf", "C_Office_2D.pdf", "C_Office_3D.pdf" },
                Directory.GetFiles(dated).Select(Path.GetFileName).OrderBy(n => n).ToArray());
            Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(dated, "C_Office_3D.pdf")));
            // Every file left in Documents must belong to D_Shed, whose output carries names the
            // command does not look for and so is not moved.
            Assert.All(Directory.GetFiles(Path.Combine(_dir, "profile", "Documents")), f => Assert.Contains("D_Shed", f));
            string log = File.ReadAllText(Path.Combine(print, "LogInfo", "PrintSheetsToPdfsLogFile.log"));
            Assert.Contains("moving the 3D pdf failed", log);
            // Splitting on the phrase gives one more piece than it has occurrences, so subtracting
            // 1 counts them: two.
            Assert.Equal(2, log.Split(new[] { "Export successful." }, StringSplitOptions.None).Length - 1); // A_House, C_Office
            Assert.Contains("Export failed.", log);
            Assert.Contains("Printing model file: B_Garage.rvt", log);
            Assert.Contains("pViewSheet == null", log);
            Assert.Contains("Process ended", log);
            Assert.DoesNotContain("A_House.0001", log);
        }

        [Fact]
        public void PrintSheetsPrintsNothingWhenTheUserDeclinesOrTheFolderHoldsNoModel()
        {
            string print = Path.Combine(_dir, "print");
            Assert.Equal(Result.Succeeded, Run(typeof(CommandPrintSheetsToPdf), print + "\nNo\n"));
            // Declining must end the run before any log folder is created.
            Assert.False(Directory.Exists(Path.Combine(print, "LogInfo")));

            string empty = Path.Combine(_dir, "profile");
            // The profile folder holds only the Documents subfolder and no model, so the command
            // reports that and "OK" dismisses the message.
            Assert.Equal(Result.Succeeded, Run(typeof(CommandPrintSheetsToPdf), empty + "\nOK\n"));
            Assert.Contains("Revit models does not exist at selected path", _log.ToString());
            Assert.False(Directory.Exists(Path.Combine(empty, "PDFs")));
            Assert.Empty(Directory.GetFiles(Path.Combine(_dir, "profile", "Documents")));
        }

        [Fact]
        public void ResetFilterShowsEveryElementOfTheActiveView()
        {
            UIApplication ui = Host.OpenModel(Path.Combine(_dir, "house.rvt"));
            // Both runs share ui, so the reset acts on the view whose other elements were just
            // hidden; listing all five ids shows every one is shown again.
            Run(typeof(CommandShowWindowsElements), "12 13\n", ui); // hides the others temporarily
            Assert.Equal(Result.Succeeded, Run(typeof(CommandResetFilter), "", ui));
            Assert.Contains("view 'Level 1' zoomed to fit 5 element(s): 10 11 12 13 14", _log.ToString());
        }

        [Fact]
        public void ShowWindowsElementsHidesEveryOtherElementOfTheActiveView()
        {
            Assert.Equal(Result.Succeeded, Run(typeof(CommandShowWindowsElements), "12 13\n"));
            // Given 12 and 13, the other three of the view's five elements, 10, 11 and 14, are
            // hidden.
            Assert.Contains("view 'Level 1': 3 element(s) hidden temporarily: 10 11 14", _log.ToString());
        }
    }
}
