// STAND-IN FOR THE HOST (Autodesk Revit): application, UI, ribbon, selection, events,
// attributes and exceptions, as the add-ins call them. Not the vendor's library.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Events;
using Autodesk.Revit.UI.Selection;

namespace Autodesk.Revit.ApplicationServices
{
    /// <summary>The running host: its open documents and its idle loop.</summary>
    public partial class Application
    {
        internal readonly List<Document> Documents = new List<Document>();
        internal event EventHandler<IdlingEventArgs> Idling;

        public Autodesk.Revit.Creation.Application Create
        {
            get { return new Autodesk.Revit.Creation.Application(); }
        }

        public Document OpenDocumentFile(ModelPath modelPath, OpenOptions openOptions)
        {
            // The openOptions argument is ignored in this stub, unlike Revit, which applies its
            // options (such as detaching from central or choosing worksets) when it opens the
            // model.
            return Open(modelPath.Path);
        }

        internal Document Open(string path)
        {
            string full = System.IO.Path.GetFullPath(path);
            Document open = Documents.FirstOrDefault(d => d.PathName == full);
            if (open != null)
            {
                return open;
            }
            if (!System.IO.File.Exists(full))
            {
                throw new Autodesk.Revit.Exceptions.FileNotFoundException("The model file does not exist: " + path);
            }
            Document doc = new Document(this, full);
            Documents.Add(doc);
            RevitStandIn.Host.Log.WriteLine("[host] opened " + full);
            return doc;
        }

        // raises Idling once; false when nobody listens
        internal bool RaiseIdling(object sender)
        {
            EventHandler<IdlingEventArgs> handlers = Idling;
            if (handlers == null)
            {
                return false;
            }
            handlers(sender, new IdlingEventArgs());
            return true;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public ViewSet NewViewSet()
        {
            return new ViewSet();
        }
    }
}

namespace Autodesk.Revit.Attributes
{
    public enum TransactionMode
    {
        Automatic,
        Manual,
        ReadOnly,
    }

    public enum RegenerationOption
    {
        Automatic,
        Manual,
    }

    public enum JournalingMode
    {
        UsingCommandData,
        NoCommandData,
    }

    [AttributeUsage(AttributeTargets.Class)]
    public partial class TransactionAttribute : Attribute
    {
        public TransactionAttribute(TransactionMode mode)
        {
            Mode = mode;
        }

        public TransactionMode Mode { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public partial class RegenerationAttribute : Attribute
    {
        public RegenerationAttribute(RegenerationOption option)
        {
            Option = option;
        }

        public RegenerationOption Option { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public partial class JournalingAttribute : Attribute
    {
        public JournalingAttribute(JournalingMode mode)
        {
            Mode = mode;
        }

        public JournalingMode Mode { get; private set; }
    }
}

namespace Autodesk.Revit.Exceptions
{
    public partial class InvalidOperationException : System.InvalidOperationException
    {
        public InvalidOperationException(string message) : base(message)
        {
        }
    }

    public partial class ModificationOutsideTransactionException : InvalidOperationException
    {
        public ModificationOutsideTransactionException(string message) : base(message)
        {
        }
    }

    public partial class ArgumentException : System.ArgumentException
    {
        public ArgumentException(string message) : base(message)
        {
        }
    }

    public partial class FileNotFoundException : System.IO.FileNotFoundException
    {
        public FileNotFoundException(string message) : base(message)
        {
        }
    }

    public partial class OperationCanceledException : System.OperationCanceledException
    {
        public OperationCanceledException(string message) : base(message)
        {
        }
    }
}

namespace Autodesk.Revit.DB.Events
{
    public partial class DocumentPrintedEventArgs : EventArgs
    {
        internal DocumentPrintedEventArgs(Document document)
        {
            Document = document;
        }

        public Document Document { get; private set; }
    }
}

namespace Autodesk.Revit.UI.Events
{
    public partial class IdlingEventArgs : EventArgs
    {
    }
}

// namespaces the add-ins only name in using lines: a namespace exists through a type in it
namespace Autodesk.Revit.DB.Analysis { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Architecture { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Electrical { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.ExtensibleStorage { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Mechanical { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Structure { internal static class NamespaceMarker { } }

namespace Autodesk.Revit.UI
{
    public enum Result
    {
        Failed = -1,
        Succeeded = 0,
        Cancelled = 1,
    }

    public partial interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }

    public partial interface IExternalApplication
    {
        Result OnStartup(UIControlledApplication application);

        Result OnShutdown(UIControlledApplication application);
    }

    public partial class ExternalCommandData
    {
        internal ExternalCommandData(UIApplication application)
        {
            Application = application;
        }

        public UIApplication Application { get; private set; }
    }

    public partial class UIApplication
    {
        internal readonly Autodesk.Revit.ApplicationServices.Application App;

        internal UIApplication(Autodesk.Revit.ApplicationServices.Application app)
        {
            App = app;
        }

        public Autodesk.Revit.ApplicationServices.Application Application { get { return App; } }

        public UIDocument ActiveUIDocument { get; internal set; }

        public event EventHandler<IdlingEventArgs> Idling
        {
            add { App.Idling += value; }
            remove { App.Idling -= value; }
        }
    }

    public partial class UIDocument
    {
        internal readonly HashSet<int> Selected = new HashSet<int>();

        internal UIDocument(Document document)
        {
            Document = document;
            Selection = new Autodesk.Revit.UI.Selection.Selection(this);
        }

        public Document Document { get; private set; }

        public Autodesk.Revit.UI.Selection.Selection Selection { get; private set; }

        /// <summary>Shows the elements to the user: the active view zooms to fit them.</summary>
        public void ShowElements(ICollection<ElementId> elementIds)
        {
            // This stub only writes a log line and leaves the view unchanged, whereas Revit brings
            // the elements into view and zooms the active view to them.
            View view = Document.ActiveView;
            RevitStandIn.Host.Log.WriteLine("[host] view '" + (view == null ? "" : view.Name) + "' zoomed to fit " +
                elementIds.Count + " element(s): " + string.Join(" ", elementIds.Select(i => i.ToString())));
        }
    }

    /// <summary>The elements selected in the UI (the old API's live selection set).</summary>
    public partial class SelElementSet : ElementSet
    {
        private readonly UIDocument _owner;

        internal SelElementSet(UIDocument owner)
        {
            _owner = owner;
            foreach (int id in owner.Selected)
            {
                Items.Add(owner.Document.GetElement(new ElementId(id)));
            }
        }

        public override bool Insert(Element element)
        {
            _owner.Selected.Add(element.Id.IntegerValue);
            return base.Insert(element);
        }

        public override void Clear()
        {
            _owner.Selected.Clear();
            base.Clear();
        }
    }

    public partial class UIControlledApplication
    {
        internal readonly Autodesk.Revit.ApplicationServices.Application App;
        internal readonly List<string> Tabs = new List<string>();
        internal readonly List<RibbonPanel> Panels = new List<RibbonPanel>();
        internal const string AddInsTab = "Add-Ins";

        internal UIControlledApplication(Autodesk.Revit.ApplicationServices.Application app)
        {
            App = app;
        }

        public void CreateRibbonTab(string tabName)
        {
            if (Tabs.Contains(tabName))
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("A tab named '" + tabName + "' already exists.");
            }
            Tabs.Add(tabName);
        }

        public RibbonPanel CreateRibbonPanel(string tabName, string panelName)
        {
            if (!Tabs.Contains(tabName))
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("There is no tab named '" + tabName + "'.");
            }
            if (Panels.Any(p => p.Tab == tabName && p.Name == panelName))
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("The tab already has a panel named '" + panelName + "'.");
            }
            RibbonPanel panel = new RibbonPanel(tabName, panelName);
            Panels.Add(panel);
            return panel;
        }

        public RibbonPanel CreateRibbonPanel(string panelName)
        {
            if (!Tabs.Contains(AddInsTab))
            {
                Tabs.Add(AddInsTab);
            }
            return CreateRibbonPanel(AddInsTab, panelName);
        }
    }

    public partial class RibbonPanel
    {
        internal readonly List<RibbonItem> Items = new List<RibbonItem>();

        internal RibbonPanel(string tab, string name)
        {
            Tab = tab;
            Name = name;
        }

        internal string Tab { get; private set; }

        public string Name { get; private set; }

        public RibbonItem AddItem(RibbonItemData itemData)
        {
            if (Items.Any(i => i.Name == itemData.Name))
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("The panel already has an item named '" + itemData.Name + "'.");
            }
            RibbonItem item = itemData.MakeItem();
            itemData.Added = true;
            Items.Add(item);
            return item;
        }
    }

    public abstract partial class RibbonItemData
    {
        protected RibbonItemData(string name)
        {
            Name = name;
        }

        public string Name { get; private set; }

        public string Text { get; set; }

        public string ToolTip { get; set; }

        internal bool Added;

        internal abstract RibbonItem MakeItem();

        internal virtual string Describe()
        {
            return GetType().Name + " '" + Text + "' (" + Name + ")";
        }
    }

    public abstract partial class ButtonData : RibbonItemData
    {
        // every button data made, so that the host can tell those never added to a panel
        internal static readonly List<ButtonData> Made = new List<ButtonData>();

        // images are WPF objects: kept untyped so that this class loads where WPF is missing
        internal object LargeImageValue;
        internal object ImageValue;

        protected ButtonData(string name, string text) : base(name)
        {
            Text = text;
            Made.Add(this);
        }

        public System.Windows.Media.ImageSource LargeImage
        {
            get { return (System.Windows.Media.ImageSource)LargeImageValue; }
            set { LargeImageValue = value; }
        }

        public System.Windows.Media.ImageSource Image
        {
            get { return (System.Windows.Media.ImageSource)ImageValue; }
            set { ImageValue = value; }
        }
    }

    public partial class PushButtonData : ButtonData
    {
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name, text)
        {
            AssemblyName = assemblyName;
            ClassName = className;
        }

        public string AssemblyName { get; set; }

        public string ClassName { get; set; }

        internal override string Describe()
        {
            return "push button data '" + Text + "' (" + Name + ") -> " + ClassName;
        }

        internal override RibbonItem MakeItem()
        {
            return new PushButton(this);
        }
    }

    public abstract partial class RibbonItem
    {
        protected RibbonItem(RibbonItemData data)
        {
            Name = data.Name;
            ItemText = data.Text;
            ToolTip = data.ToolTip;
        }

        public string Name { get; private set; }

        public string ItemText { get; set; }

        public string ToolTip { get; set; }

        internal virtual string Describe()
        {
            return GetType().Name + " '" + ItemText + "' (" + Name + ")" + (string.IsNullOrEmpty(ToolTip) ? "" : " tooltip '" + ToolTip + "'");
        }
    }

    public abstract partial class RibbonButton : RibbonItem
    {
        internal object LargeImageValue;
        internal object ImageValue;
        internal object ToolTipImageValue;

        protected RibbonButton(ButtonData data) : base(data)
        {
            LargeImageValue = data.LargeImageValue;
            ImageValue = data.ImageValue;
        }

        public System.Windows.Media.ImageSource LargeImage
        {
            get { return (System.Windows.Media.ImageSource)LargeImageValue; }
            set { LargeImageValue = value; }
        }

        public System.Windows.Media.ImageSource Image
        {
            get { return (System.Windows.Media.ImageSource)ImageValue; }
            set { ImageValue = value; }
        }

        public System.Windows.Media.ImageSource ToolTipImage
        {
            get { return (System.Windows.Media.ImageSource)ToolTipImageValue; }
            set { ToolTipImageValue = value; }
        }

        internal override string Describe()
        {
            return base.Describe() + (LargeImageValue == null ? ", no image" : ", with image");
        }
    }

    public partial class PushButton : RibbonButton
    {
        internal PushButton(PushButtonData data) : base(data)
        {
            AssemblyName = data.AssemblyName;
            ClassName = data.ClassName;
        }

        public string AssemblyName { get; private set; }

        public string ClassName { get; private set; }

        internal override string Describe()
        {
            return base.Describe() + " -> " + ClassName + " in " + System.IO.Path.GetFileName(AssemblyName);
        }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public enum ObjectType
    {
        Nothing,
        Element,
        PointOnElement,
        Edge,
        Face,
        LinkedElement,
    }

    /// <summary>The user's selection; picking asks the user (standard input of the host) for element ids.</summary>
    public partial class Selection
    {
        private readonly UIDocument _owner;

        internal Selection(UIDocument owner)
        {
            _owner = owner;
        }

        public SelElementSet Elements { get { return new SelElementSet(_owner); } }

        public ICollection<ElementId> GetElementIds()
        {
            return _owner.Selected.Select(i => new ElementId(i)).ToList();
        }

        public IList<Element> PickElementsByRectangle(string statusPrompt)
        {
            Document doc = _owner.Document;
            View view = doc.ActiveView;
            List<Element> picked = new List<Element>();
            // The ids come from one typed line of the host's input, whereas in Revit the user
            // drags a rectangle in the view. Ids of missing elements, or of elements the active
            // view does not show, are skipped with a log line, so the result may be empty.
            foreach (int id in Ask(statusPrompt, "ids of the elements inside the rectangle"))
            {
                Element e = doc.GetElement(new ElementId(id));
                if (e == null || view == null || !view.Shows(e))
                {
                    RevitStandIn.Host.Log.WriteLine("[host] element " + id + " is not shown in the active view");
                    continue;
                }
                picked.Add(e);
            }
            return picked;
        }

        public Reference PickObject(ObjectType objectType, string statusPrompt)
        {
            // objectType is ignored in this stub, unlike Revit, which restricts the pick to that
            // kind of object (an element, face, edge and so on). Here lines are read until one
            // holds an id of an existing element, and the first such id is returned.
            while (true)
            {
                foreach (int id in Ask(statusPrompt, "id of one element"))
                {
                    Element e = _owner.Document.GetElement(new ElementId(id));
                    if (e != null)
                    {
                        return new Reference(e);
                    }
                }
            }
        }

        // reads a line of element ids from the user; end of input is the user pressing Esc
        internal static IEnumerable<int> Ask(string prompt, string what)
        {
            RevitStandIn.Host.Log.WriteLine("[host] " + prompt + " (type " + what + "; end of input cancels)");
            // End of input stands in for the user pressing Esc and throws
            // OperationCanceledException, as Revit does when a pick is cancelled. Tokens that are
            // not integers are dropped without notice.
            string line = RevitStandIn.Host.Input.ReadLine();
            if (line == null)
            {
                throw new Autodesk.Revit.Exceptions.OperationCanceledException("The user aborted the pick operation.");
            }
            RevitStandIn.Host.Log.WriteLine("[user] " + line);
            List<int> ids = new List<int>();
            foreach (string s in line.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int id;
                if (int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out id))
                {
                    ids.Add(id);
                }
            }
            return ids;
        }
    }
}
