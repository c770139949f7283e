/*
 * Batch-prints two sheets, named "2D" and "3D", from every .rvt file in a folder the user picks,
 * and moves each PDF into a dated subfolder. Execute starts the chain: it clears leftover PDFs,
 * lists and filters the models, asks for confirmation, resets the log, then calls PrintPdf for
 * model 0, sheet 2D. Each successful print fires DocumentPrinted, which hooks Idling. The Idling
 * handler moves the PDF, advances the state and calls PrintPdf again, so the run continues after
 * Execute has returned. A failure is logged and skips ahead at once. _CurrentModelIndex,
 * _CurrentPdfType and _CurrentDocument carry the state between these calls.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using PrintSheetsToPdf.Classes;
using PrintSheetsToPdf.Constants;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace PrintSheetsToPdf.Commands
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.NoCommandData)]
    public class CommandPrintSheetsToPdf : IExternalCommand
    {
        /// <summary>
        /// Substrings matched against PDF paths in the user's Documents folder; matching files are
        /// deleted before a run and picked up after each print.
        /// </summary>
        private const string _kPdf2DPartFileName = " Sheet - Template2D - 2D";
        private const string _kPdf3DPartFileName = " Sheet - Template3D - 3D";

        /// <summary>
        /// Set once per run and used as the name of the subfolder under PDFs, so all files from one
        /// run land together.
        /// </summary>
        private string _ProcessDate = "";
        private string _LogFilePathFile = "";
        /// <summary>
        /// Which sheet of the current model is being printed; PdfTypeNone only holds before the
        /// first run sets PdfType2D.
        /// </summary>
        private PdfType _CurrentPdfType = PdfType.PdfTypeNone;
        /// <summary>
        /// Index into _RevitFileNamesFiltered; it is advanced only after the 3D step, either in the
        /// Idling handler after success or in PrintPdf's catch after failure.
        /// </summary>
        private int _CurrentModelIndex = 0;
        /// <summary>
        /// Opened on the 2D step and reused for the 3D step of the same model, then closed before
        /// the index advances.
        /// </summary>
        private Document _CurrentDocument = null;
        private List<string> _RevitFileNamesFiltered = null;
        private string _SelectedPath = "";
        /// <summary>
        /// Set by MovePdfAndRename when a move fails, and cleared after the model's result line has
        /// been logged.
        /// </summary>
        private bool _CurrentExportFailed = false;

        /// <summary>
        /// Returns Succeeded as soon as the first print is submitted or the run is cancelled; later
        /// models are handled from event handlers.
        /// </summary>
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;
            PrintSheetsInModels();
            return Autodesk.Revit.UI.Result.Succeeded;
        }

        private void PrintSheetsInModels()
        {
            _ProcessDate = DateCurrentGet();
            // Runs before the folder dialog, so stale PDFs are removed even if the user cancels;
            // otherwise the pick-up after printing, which takes the first match, could move an old
            // file.
            DeleteDocumentsPdfPathFileContainsTemplate2Dor3D();
            if (!GetSelectedPath())
            {
                return;
            }

            string[] revitFiles = Directory.GetFiles(_SelectedPath, "*.rvt");
            _RevitFileNamesFiltered = new List<string>();
            foreach (string filename in revitFiles)
            {
                string nameWithoutExt = Path.GetFileNameWithoutExtension(filename);
                // Any name containing ".00" is skipped, e.g. "Tower.0003.rvt" gives "Tower.0003"
                // and is left out, while "Tower.rvt" is kept.
                if (nameWithoutExt.Contains(".00"))
                {
                    continue;
                }
                _RevitFileNamesFiltered.Add(filename);
            }

            // An empty folder shows a message and stops before any dialog or log file is created.
            if (_RevitFileNamesFiltered == null ||
                _RevitFileNamesFiltered.Count <= 0)
            {
                System.Windows.Forms.MessageBox.Show("Revit models does not exist at selected path");
                return;
            }

            DialogResult dialogResult =
                System.Windows.Forms.MessageBox.Show("Are you sure to export '" +
                _RevitFileNamesFiltered.Count.ToString() + " models sheets 2D & 3Ds' to pdfs?",
                "Print Sheets to pdfs",
                System.Windows.Forms.MessageBoxButtons.YesNo,
                System.Windows.Forms.MessageBoxIcon.Question);
            if (dialogResult != DialogResult.Yes)
            {
                return;
            }

            // The log lives inside the chosen folder and is deleted at the start, so it only holds
            // this run.
            string pPrintLogDir = _SelectedPath + "\\LogInfo\\";
            if (!Directory.Exists(pPrintLogDir))
            {
                Directory.CreateDirectory(pPrintLogDir);
            }

            _LogFilePathFile = pPrintLogDir + "PrintSheetsToPdfsLogFile.log";
            if (File.Exists(_LogFilePathFile))
            {
                File.Delete(_LogFilePathFile);
            }

            WriteLogFile("Process started at '" + DateTime.Now + "'");
            WriteLogFile(" ");
            WriteLogFile("=======================================================================");
            // The chain always starts with the first model's 2D sheet.
            _CurrentPdfType = PdfType.PdfType2D;
            _CurrentModelIndex = 0;
            PrintPdf();
        }

        private bool GetSelectedPath()
        {
            FolderBrowserDialog dialog = new FolderBrowserDialog();
            System.Windows.Forms.DialogResult pDialogResult = dialog.ShowDialog();
            if (pDialogResult == System.Windows.Forms.DialogResult.OK)
            {
                _SelectedPath = dialog.SelectedPath;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Works one step at a time: each call prints one sheet of one model. On success it just
        /// returns, and the chain resumes from UIApplication_Idling. On failure it advances at once
        /// and calls itself. Example with two models: model 0 2D fails, so the type becomes 3D and
        /// it recurses; 3D also fails, so model 0 is closed, the index becomes 1, the type returns
        /// to 2D and it recurses again. When the index reaches Count, FinishProcess ends the run.
        /// </summary>
        private void PrintPdf()
        {
            if (_CurrentModelIndex >= _RevitFileNamesFiltered.Count)
            {
                FinishProcess();
                return;
            }

            try
            {
                // Exceptions from opening the model land in the same catch as print failures and
                // follow the same skip logic.
                OpenNextModel();
                string sheetName = GetSheetName();
                WriteLogFile("\tprinting sheet: " + sheetName);
                if (!PrintSheet(sheetName, _CurrentDocument))
                {
                    throw new InvalidOperationException("sheet '" + sheetName + "' was not printed");
                }
            }
            catch (Exception err)
            {
                WriteLogFile("\t=================printing failed start=====================");
                WriteLogFile("\t" + err.Message + "\n\t" + err.StackTrace + "\n");
                WriteLogFile("\t=================printing failed end=======================");
                if (_CurrentPdfType == PdfType.PdfType2D)
                {
                    _CurrentPdfType = PdfType.PdfType3D;
                }
                else
                {
                    // IsValidObject guards against calling Close on a document that is already
                    // closed.
                    if (_CurrentDocument != null && _CurrentDocument.IsValidObject)
                    {
                        _CurrentDocument.Close();
                    }
                    _CurrentModelIndex += 1;
                    _CurrentPdfType = PdfType.PdfType2D;
                }
                PrintPdf();
            }
        }

        private void OpenNextModel()
        {
            // Only the 2D step opens a file; the 3D step prints from the document that is already
            // open.
            if (_CurrentPdfType == PdfType.PdfType2D)
            {
                string modelPath = _RevitFileNamesFiltered[_CurrentModelIndex];
                WriteLogFile("Printing model file: " + Path.GetFileName(modelPath));
                // Workshared models are opened detached from their central file, with their
                // worksets kept.
                OpenOptions openOptions = new OpenOptions
                {
                    DetachFromCentralOption = DetachFromCentralOption.DetachAndPreserveWorksets
                };
                ModelPath pModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(modelPath);
                if (_CurrentDocument == null)
                {
                    _CurrentDocument = ACApplication.Application.OpenDocumentFile(pModelPath, openOptions);
                }
                else
                {
                    _CurrentDocument = _CurrentDocument.Application.OpenDocumentFile(pModelPath, openOptions);
                }

                // A subscription is added to each newly opened document, so the print event of
                // that model drives the next step.
                _CurrentDocument.DocumentPrinted += _CurrentDocument_DocumentPrinted;
            }
        }

        private string GetSheetName()
        {
            // These strings are the exact sheet names looked up (case-insensitively); any type
            // other than 2D, including PdfTypeNone, maps to "3D".
            return _CurrentPdfType == PdfType.PdfType2D ? "2D" : "3D";
        }

        /// <summary>
        /// Process.Start on the log path opens it in the program associated with .log files; the
        /// last document is closed if it is still open.
        /// </summary>
        private void FinishProcess()
        {
            WriteLogFile(" ");
            WriteLogFile("Process ended at '" + DateTime.Now + "'");
            Process.Start(_LogFilePathFile);
            if (_CurrentDocument != null && _CurrentDocument.IsValidObject)
            {
                _CurrentDocument.Close();
            }
        }

        /// <summary>
        /// Does no work itself; it only hooks Idling so that the move and the next print happen on
        /// Revit's next idle cycle.
        /// </summary>
        private void _CurrentDocument_DocumentPrinted(object sender, DocumentPrintedEventArgs e)
        {
            ACApplication.UIApplication.Idling += UIApplication_Idling;
        }

        /// <summary>
        /// The handler unsubscribes first, so it runs once per print. It blocks the UI thread for
        /// one second before looking for the PDF. GetSheetName is read before the type is toggled,
        /// so the file is named for the sheet just printed. When the toggle lands back on 2D, both
        /// sheets are done: the document is closed, the result is logged and the index advances.
        /// </summary>
        private void UIApplication_Idling(object sender, IdlingEventArgs e)
        {
            if (_CurrentModelIndex < _RevitFileNamesFiltered.Count)
            {
                ACApplication.UIApplication.Idling -= UIApplication_Idling;
                Thread.Sleep(1000);
                MovePdfAndRename(Path.GetFileNameWithoutExtension(_CurrentDocument.PathName), GetSheetName());
                _CurrentPdfType = _CurrentPdfType == PdfType.PdfType2D ? PdfType.PdfType3D : PdfType.PdfType2D;
                if (_CurrentPdfType == PdfType.PdfType2D)
                {
                    if (_CurrentDocument != null)
                    {
                        _CurrentDocument.Close();
                        WriteLogFile(_CurrentExportFailed ? "\tExport failed." : "\tExport successful.");
                        _CurrentExportFailed = false;
                        WriteLogFile("=======================================================================");
                        _CurrentModelIndex += 1;
                    }
                }
                PrintPdf();
            }
        }

        /// <summary>
        /// All print settings are changed inside one transaction. An early return false leaves the
        /// using block without Commit, so Revit rolls the settings back when the transaction is
        /// disposed. The caller turns false into an exception, which triggers the skip logic.
        /// </summary>
        private bool PrintSheet(string sheetName, Document pDocument)
        {
            string pRevitModelFileName = Path.GetFileNameWithoutExtension(pDocument.PathName);
            using (Transaction pTransaction = new Transaction(pDocument))
            {
                //** start transaction **//
                pTransaction.Start("Modify printer settings then print to PDF");

                ViewSheet pViewSheet = ViewSheetSetGet(sheetName, pDocument);
                if (pViewSheet == null)
                {
                    WriteLogFile("\t\tpViewSheet == null");
                    return false;
                }

                //** setup printing settings **//
                PrintManager pPrintManager = pDocument.PrintManager;
                string printerName = "Adobe PDF";

                if (pPrintManager.PrinterName != printerName)
                {
                    //** select printer name **//
                    pPrintManager.SelectNewPrintDriver(printerName);
                }

                // The current print setting is renamed to the printer name, so the lookup below
                // can find it under that name.
                PrintSetting pPrintSetting = (PrintSetting)pPrintManager.PrintSetup.CurrentPrintSetting;
                if (pPrintSetting.Name != printerName)
                {
                    //** rename print settings to be active print setting **//
                    pPrintManager.PrintSetup.Rename(printerName);
                }

                pPrintSetting = PrintSettingGet(printerName, pDocument);
                if (pPrintSetting == null)
                {
                    WriteLogFile("\t\tprinterName 'Adobe PDF' is null pPrintSetting == null");

                    // If no "Adobe PDF" setting can be found, the code switches to the CutePDF
                    // driver and needs a setting with this exact name; if none exists, the sheet
                    // fails.
                    printerName = "CutePDF Writer";
                    pPrintManager.SelectNewPrintDriver(printerName);
                    pPrintSetting = PrintSettingGet("CutePDF Writer_Default 2", pDocument);
                    if (pPrintSetting == null)
                    {
                        WriteLogFile("\t\tpPrintSetting == null");
                        return false;
                    }
                }

                pPrintManager.PrintSetup.CurrentPrintSetting = pPrintSetting;

                //** select view sheet for printing **//
                ViewSet pViewSet = pDocument.Application.Create.NewViewSet();
                pViewSet.Insert(pViewSheet);

                pPrintManager.PrintRange = PrintRange.Select;

                //** store views for printing for view sheet setting **//
                ViewSheetSetting viewSheetSetting = pPrintManager.ViewSheetSetting;

                // Removes '/', ':' and spaces from the culture-formatted current time, so each
                // call gives a different view sheet set name.
                string dateCurrent = DateTime.Now.ToString().Replace("/", "").Replace(":", "").Replace(" ", "");

                try
                {
                    // Any exception from SaveAs is ignored, and printing continues with whatever
                    // set is current.
                    viewSheetSetting.SaveAs(pRevitModelFileName + sheetName + dateCurrent);
                }
                catch
                {
                }

                // Only the one chosen sheet is put in the set, and PrintRange.Select makes the
                // print use that set.
                viewSheetSetting.CurrentViewSheetSet.Views = pViewSet;
                try
                {
                    viewSheetSetting.Save();
                }
                catch
                {
                }

                pPrintManager.PrintToFile = true;

                //** all settings should now be set currectly, commit transaction **//
                pTransaction.Commit();
                // The settings are committed before SubmitPrint, so they stay in the model even
                // when submitting fails and false is returned.
                try
                {
                    pPrintManager.SubmitPrint();
                }
                catch
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Deletes every PDF in Documents whose full path contains either substring; the returned
        /// string is always empty.
        /// </summary>
        private string DeleteDocumentsPdfPathFileContainsTemplate2Dor3D()
        {
            string[] filePaths = Directory.GetFiles(GetDocumentsPath(), "*.pdf");
            if (filePaths != null &&
                filePaths.Length > 0)
            {
                foreach (var filePath in filePaths)
                {
                    if (filePath.Contains(_kPdf2DPartFileName) ||
                        filePath.Contains(_kPdf3DPartFileName))
                    {
                        File.Delete(filePath);
                    }
                }
            }
            return "";
        }

        /// <summary>
        /// Returns the first matching path in GetFiles order, whether 2D or 3D, or "" when none
        /// matches; each moved file is deleted, so usually only the newest print matches.
        /// </summary>
        private string GetDocumentsPdfPathFileContainsTemplate2Dor3D()
        {
            string[] filePaths = Directory.GetFiles(GetDocumentsPath(), "*.pdf");
            if (filePaths != null &&
                filePaths.Length > 0)
            {
                foreach (var filePath in filePaths)
                {
                    if (filePath.Contains(_kPdf2DPartFileName))
                    {
                        return filePath;
                    }
                    if (filePath.Contains(_kPdf3DPartFileName))
                    {
                        return filePath;
                    }
                }
            }
            return "";
        }

        public void MovePdfAndRename(string documentName, string sheetName)
        {
            string filePath = GetDocumentsPdfPathFileContainsTemplate2Dor3D();
            string movePath = GetPdfsPath() + "\\" + _ProcessDate + "\\" + documentName + "_" + sheetName + ".pdf";
            try
            {
                if (!Directory.Exists(Path.GetDirectoryName(movePath)))
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(movePath));
                }

                if (File.Exists(movePath))
                {
                    File.Delete(movePath);
                }

                File.Copy(filePath, movePath, true);

                if (File.Exists(filePath))
                {
                    File.Delete(filePath);
                }
            }
            catch (Exception err)
            {
                WriteLogFile("\tmoving the " + sheetName + " pdf failed: " + err.Message);
                _CurrentExportFailed = true;
            }
        }

        /// <summary>
        /// The PDFs folder is created on demand, so every call returns a path that exists.
        /// </summary>
        private string GetPdfsPath()
        {
            string pdfsPath = _SelectedPath + "\\PDFs";
            if (!Directory.Exists(pdfsPath))
            {
                Directory.CreateDirectory(pdfsPath);
            }
            return pdfsPath;
        }

        private string GetDocumentsPath()
        {
            // Built from USERPROFILE with a trailing backslash, so callers append names directly.
            return Environment.GetEnvironmentVariable("USERPROFILE") + "\\Documents\\";
        }

        private string GetDocumentsPdfFileName()
        {
            return "DocumentPdfSheet.pdf";
        }

        private string GetDocumentsPdfPathFileName()
        {
            return GetDocumentsPath() + GetDocumentsPdfFileName();
        }

        /// <summary>
        /// Returns the first sheet whose name matches case-insensitively, in collector order, or
        /// null when none matches.
        /// </summary>
        public ViewSheet ViewSheetSetGet(string sheetSetName, Document pDocument)
        {
            ICollection<Element> collector = new FilteredElementCollector(pDocument).OfClass(typeof(ViewSheet)).ToElements();
            foreach (Element item in collector)
            {
                ViewSheet pViewSheet = item as ViewSheet;
                if (sheetSetName.ToUpper() == pViewSheet.Name.ToUpper())
                {
                    return pViewSheet;
                }
            }
            return null;
        }

        /// <summary>
        /// Searches the document's print settings by name, ignoring case; null means no setting
        /// matched.
        /// </summary>
        public PrintSetting PrintSettingGet(string printSettingName, Document pDocument)
        {
            ICollection<ElementId> loadedElements = pDocument.GetPrintSettingIds();
            foreach (ElementId id in loadedElements)
            {
                PrintSetting pPrintSetting = pDocument.GetElement(id) as PrintSetting;
                if (printSettingName.ToUpper() == pPrintSetting.Name.ToUpper())
                {
                    return pPrintSetting;
                }
            }
            return null;
        }

        private List<string> GetInvalidFileNameStrings()
        {
            List<string> invalidFileNameStrings = new List<string>();
            for (int i = 1; i <= 20; i++)
            {
                string iStr = i < 10 ? ".000" : ".00";
                iStr += i.ToString();
                invalidFileNameStrings.Add(iStr);
            }
            return invalidFileNameStrings;
        }

        /// <summary>
        /// The format gives eight date digits, a space and a 24-hour time, e.g. 14:07 becomes
        /// "1407". Any exception returns "", and the process-date subfolder name is then empty.
        /// </summary>
        private string DateCurrentGet()
        {
            string cultureInfoAsString = "";
            try
            {
                string regionInfo = RegionInfo.CurrentRegion.EnglishName;
                switch (regionInfo)
                {
                    case "United States":
                        cultureInfoAsString = "en-US";
                        break;
                    case "United Kingdom":
                        cultureInfoAsString = "en-GB";
                        break;
                    case "People's Republic of China":
                        cultureInfoAsString = "zh-CN";
                        break;
                    default:
                        cultureInfoAsString = "en-US";
                        break;
                }

                return DateTime.Now.ToString("yyyyMMdd HHmm", CultureInfo.GetCultureInfo(cultureInfoAsString));
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Opens, appends and closes on each call, so every line is on disk at once; write errors
        /// are ignored so logging never stops the run.
        /// </summary>
        public void WriteLogFile(string value)
        {
            try
            {
                TextWriter pTextWriter = new StreamWriter(_LogFilePathFile, true);
                pTextWriter.WriteLine(value);
                pTextWriter.Close();
            }
            catch
            {
            }
        }
    }
}
