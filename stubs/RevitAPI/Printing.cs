// STAND-IN FOR THE HOST (Autodesk Revit): printing. The print driver is part of the
// stand-in: whatever printer is selected, it is a PDF printer that writes a blank one-page
// PDF per printed view into the user's Documents folder (%USERPROFILE%\Documents, where
// PDF printer drivers put their files when not asked for a name), named after the print job
// "<document title> - Sheet - <sheet number> - <sheet name>.pdf" (other views:
// "<title> - View - <view name>.pdf"). Not the vendor's library.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Autodesk.Revit.DB.Events;

namespace Autodesk.Revit.DB
{
    public enum PrintRange
    {
        Current,
        Visible,
        Select,
    }

    public partial interface IPrintSetting
    {
        string Name { get; }
    }

    /// <summary>A saved print setting (&lt;printSetting&gt; in the model file).</summary>
    public partial class PrintSetting : Element, IPrintSetting
    {
    }

    /// <summary>The unsaved print setting used while no saved one is current.</summary>
    public partial class InSessionPrintSetting : IPrintSetting
    {
        public string Name { get { return "<In-Session>"; } }
    }

    /// <summary>A saved set of views to print (&lt;viewSheetSet views="ids"&gt; in the model file).</summary>
    public partial class ViewSheetSet : Element, IViewSheetSet
    {
        public ViewSet Views
        {
            get
            {
                ViewSet set = new ViewSet();
                foreach (int id in Document.IdList(Attr("views")))
                {
                    View v = Document.GetElement(new ElementId(id)) as View;
                    if (v != null)
                    {
                        set.Insert(v);
                    }
                }
                return set;
            }
            set { SetAttr("views", string.Join(" ", value.Items.Select(v => v.Id.ToString()))); }
        }
    }

    public partial interface IViewSheetSet
    {
        ViewSet Views { get; set; }
    }

    // the set being edited in the print dialog: its views until saved
    internal class EditedViewSheetSet : IViewSheetSet
    {
        public ViewSet Views { get; set; }
    }

    public partial class Document
    {
        private PrintManager _printManager;

        public PrintManager PrintManager
        {
            get { return _printManager ?? (_printManager = new PrintManager(this)); }
        }

        public event EventHandler<DocumentPrintedEventArgs> DocumentPrinted;

        public ICollection<ElementId> GetPrintSettingIds()
        {
            return new FilteredElementCollector(this).OfClass(typeof(PrintSetting)).ToElementIds();
        }

        // the element whose id an attribute of <model> holds
        internal Element ElementNamedBy(string attribute)
        {
            string id = (string)Root.Attribute(attribute);
            return id == null ? null : GetElement(new ElementId(int.Parse(id)));
        }

        internal void RaiseDocumentPrinted()
        {
            EventHandler<DocumentPrintedEventArgs> handlers = DocumentPrinted;
            if (handlers != null)
            {
                handlers(App, new DocumentPrintedEventArgs(this));
            }
        }
    }

    public partial class PrintManager
    {
        private readonly Document _document;

        internal PrintManager(Document document)
        {
            _document = document;
            PrintRange = PrintRange.Current;
            PrintSetup = new PrintSetup(document);
            ViewSheetSetting = new ViewSheetSetting(document);
        }

        public string PrinterName { get { return (string)_document.Root.Attribute("printer") ?? ""; } }

        public void SelectNewPrintDriver(string strPrinterName)
        {
            _document.Root.SetAttributeValue("printer", strPrinterName);
        }

        public PrintSetup PrintSetup { get; private set; }

        public ViewSheetSetting ViewSheetSetting { get; private set; }

        public PrintRange PrintRange { get; set; }

        public bool PrintToFile { get; set; }

        /// <summary>Prints the views of the range with the selected driver (see the top of this file), then raises DocumentPrinted.</summary>
        public bool SubmitPrint()
        {
            if (PrinterName == "")
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("No printer is selected.");
            }
            List<View> views = PrintRange == PrintRange.Select
                ? ViewSheetSetting.CurrentViewSheetSet.Views.Items.ToList()
                : new List<View> { _document.ActiveView };
            if (views.Count == 0 || views[0] == null)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("There is no view to print.");
            }
            string folder = Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE") ??
                Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Documents");
            Directory.CreateDirectory(folder);
            foreach (View view in views)
            {
                ViewSheet sheet = view as ViewSheet;
                string job = _document.Title + (sheet != null
                    ? " - Sheet - " + sheet.SheetNumber + " - " + sheet.Name
                    : " - View - " + view.Name);
                string file = Path.Combine(folder, job + ".pdf");
                File.WriteAllBytes(file, BlankPdf());
                RevitStandIn.Host.Log.WriteLine("[host] printer '" + PrinterName + "' wrote " + file);
            }
            _document.RaiseDocumentPrinted();
            return true;
        }

        // a valid PDF with one empty A4 page
        internal static byte[] BlankPdf()
        {
            string[] objects =
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << >> >>",
            };
            StringBuilder pdf = new StringBuilder("%PDF-1.4\n");
            List<int> offsets = new List<int>();
            for (int i = 0; i < objects.Length; i++)
            {
                offsets.Add(pdf.Length);
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objects[i]).Append("\nendobj\n");
            }
            int xref = pdf.Length;
            pdf.Append("xref\n0 ").Append(objects.Length + 1).Append("\n0000000000 65535 f \n");
            foreach (int o in offsets)
            {
                pdf.Append(o.ToString("D10")).Append(" 00000 n \n");
            }
            pdf.Append("trailer\n<< /Size ").Append(objects.Length + 1).Append(" /Root 1 0 R >>\nstartxref\n")
                .Append(xref).Append("\n%%EOF\n");
            return Encoding.ASCII.GetBytes(pdf.ToString());
        }
    }

    public partial class PrintSetup
    {
        private readonly Document _document;

        internal PrintSetup(Document document)
        {
            _document = document;
        }

        public IPrintSetting CurrentPrintSetting
        {
            get
            {
                return (_document.ElementNamedBy("currentPrintSetting") as PrintSetting) ?? (IPrintSetting)new InSessionPrintSetting();
            }
            set
            {
                PrintSetting saved = value as PrintSetting;
                _document.Root.SetAttributeValue("currentPrintSetting", saved == null ? null : saved.Id.ToString());
            }
        }

        /// <summary>Renames the current (saved) print setting.</summary>
        public bool Rename(string newName)
        {
            PrintSetting current = CurrentPrintSetting as PrintSetting;
            if (current == null)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The in-session print setting cannot be renamed.");
            }
            if (new FilteredElementCollector(_document).OfClass(typeof(PrintSetting)).Any(e => e.Name == newName))
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("A print setting named '" + newName + "' already exists.");
            }
            current.Name = newName;
            return true;
        }
    }

    public partial class ViewSheetSetting
    {
        private readonly Document _document;
        private ViewSet _inSession = new ViewSet();
        private EditedViewSheetSet _edited;

        internal ViewSheetSetting(Document document)
        {
            _document = document;
        }

        private ViewSheetSet Saved
        {
            get { return _document.ElementNamedBy("currentViewSheetSet") as ViewSheetSet; }
        }

        /// <summary>The current set of views: a saved one or the in-session one; its Views may be changed until saved.</summary>
        public IViewSheetSet CurrentViewSheetSet
        {
            get
            {
                if (_edited == null)
                {
                    _edited = new EditedViewSheetSet { Views = Saved != null ? Saved.Views : _inSession };
                }
                return _edited;
            }
        }

        /// <summary>Saves the current views as a new named set, which becomes the current one.</summary>
        public bool SaveAs(string newName)
        {
            if (new FilteredElementCollector(_document).OfClass(typeof(ViewSheetSet)).Any(e => e.Name == newName))
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("A view sheet set named '" + newName + "' already exists.");
            }
            ViewSet views = CurrentViewSheetSet.Views;
            ViewSheetSet set = (ViewSheetSet)_document.AddElement("viewSheetSet", null, newName);
            set.Views = views;
            _document.Root.SetAttributeValue("currentViewSheetSet", set.Id.ToString());
            return true;
        }

        /// <summary>Saves the changed views into the current saved set.</summary>
        public bool Save()
        {
            ViewSheetSet saved = Saved;
            if (saved == null)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The in-session view sheet set cannot be saved.");
            }
            saved.Views = CurrentViewSheetSet.Views;
            return true;
        }
    }
}
