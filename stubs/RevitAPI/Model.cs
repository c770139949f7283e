// STAND-IN FOR THE HOST. Autodesk Revit cannot be had here; this library is a small
// stand-in for its API, written from what the add-ins (008, 009, 010) call, not the
// vendor's library. Each member does the plain real thing on an in-memory model that is
// read from, and written back to, a small XML model file.
//
// MODEL FILE (any extension: the add-ins look for *.rvt, the file is still this XML)
//
//   <model activeView="100" printer="Adobe PDF" currentPrintSetting="300">
//     <level id="1" name="Level 1" />
//     <element id="10" class="FamilyInstance" category="Windows" name="W1" level="1">
//       <parameter name="Mark" value="W-1" />
//       <parameter name="Width" value="0.9" type="Double" />
//       <parameter name="Fi2 Id" value="x" guid="5f0c2c1e-0000-4000-8000-000000000001" />
//       <parameter name="Function" value="1" type="Integer" builtIn="FUNCTION_PARAM" readOnly="true" />
//     </element>
//     <view id="100" name="Level 1" viewType="FloorPlan" level="1" hidden="12" />
//     <sheet id="200" name="2D" number="Template2D" />
//     <printSetting id="300" name="Adobe PDF" />
//     <viewSheetSet id="301" name="Set A" views="200" />
//   </model>
//
// - Every child of <model> with an id is an element. The tag gives its class (element ->
//   Element, level -> Level, view -> View, sheet -> ViewSheet, printSetting -> PrintSetting,
//   viewSheetSet -> ViewSheetSet); an attribute class="Name" overrides it with any class of
//   this library deriving from Element (unknown names fall back to the tag's class).
// - category: the category name as the UI shows it ("Windows", "Walls", ...); a name listed
//   in Category.BuiltInNames maps to its BuiltInCategory. level: id of a level element.
// - parameter: name, value (absent = no value), type String|Double|Integer|ElementId
//   (default String), guid (shared parameter), builtIn (a BuiltInParameter name), readOnly.
//   Doubles are written with the invariant culture, in internal units (feet).
// - view: viewType (a ViewType name), level (a plan shows the elements of its level and
//   those without one; a view without level shows all), hidden (ids hidden in the view).
//   Temporary hiding (View.HideElementsTemporary, reset by DisableTemporaryViewMode) is kept in
//   memory only, as in the host; the view does not show those elements meanwhile.
// - sheet: number and name; the PDF printer names its file "<title> - Sheet - <number> - <name>.pdf".
// - <model> attributes: activeView, printer (the selected print driver), currentPrintSetting,
//   currentViewSheetSet, nextId (next id to give; default max id + 1).
//
// EXTENDING: the XML is the model itself. An Element wraps its XElement (Element.Xml) and
// reads/writes it with Attr/SetAttr (SetAttr checks that a transaction is open), so a new
// element kind is a `public partial class Xyz : Element` (in any file of this library) that
// reads its own attributes or child elements; it is created by class="Xyz" or by mapping a
// new tag in Document.TagClasses. Transactions snapshot the XML at Start and put it back on
// RollBack. Document.AddElement(tag, class) creates new elements. Types are partial so that
// other files add members.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        // tag -> class name of the elements it holds
        internal static readonly Dictionary<string, string> TagClasses = new Dictionary<string, string>
        {
            { "element", "Element" }, { "level", "Level" }, { "view", "View" }, { "sheet", "ViewSheet" },
            { "printSetting", "PrintSetting" }, { "viewSheetSet", "ViewSheetSet" },
        };

        // tag -> category of its elements when the XML names none
        internal static readonly Dictionary<string, string> TagCategories = new Dictionary<string, string>
        {
            { "level", "Levels" }, { "view", "Views" }, { "sheet", "Sheets" },
        };

        internal XDocument Model;
        internal Autodesk.Revit.ApplicationServices.Application App;
        internal Transaction OpenTransaction;
        internal bool IsClosed;
        private string _path;
        private Dictionary<int, Element> _cache = new Dictionary<int, Element>();
        private Dictionary<string, Category> _categories = new Dictionary<string, Category>();

        internal Document(Autodesk.Revit.ApplicationServices.Application app, string path)
        {
            App = app;
            _path = Path.GetFullPath(path);
            Model = XDocument.Load(_path);
            Autodesk.Revit.DB.ExtensibleStorage.Schema.Load(Model.Root);
        }

        internal XElement Root { get { return Model.Root; } }

        internal XElement FindXml(int id)
        {
            string s = id.ToString(CultureInfo.InvariantCulture);
            return Root.Elements().FirstOrDefault(x => (string)x.Attribute("id") == s);
        }

        internal Element Wrap(XElement x)
        {
            int id = int.Parse((string)x.Attribute("id"), CultureInfo.InvariantCulture);
            Element e;
            if (_cache.TryGetValue(id, out e) && e.Xml == x)
            {
                return e;
            }
            e = (Element)Activator.CreateInstance(ClassOf(x), true);
            e.Bind(this, x);
            _cache[id] = e;
            return e;
        }

        private static Type ClassOf(XElement x)
        {
            string tagClass;
            TagClasses.TryGetValue(x.Name.LocalName, out tagClass);
            return FindClass((string)x.Attribute("class")) ?? FindClass(tagClass) ?? typeof(Element);
        }

        internal static Type FindClass(string name)
        {
            if (string.IsNullOrEmpty(name))
            {
                return null;
            }
            return typeof(Element).Assembly.GetTypes()
                .FirstOrDefault(t => t.Name == name && typeof(Element).IsAssignableFrom(t));
        }

        // every element of the model, in file order
        internal IEnumerable<Element> AllElements()
        {
            return Root.Elements().Where(x => x.Attribute("id") != null).Select(Wrap).ToList();
        }

        internal Category CategoryNamed(string name)
        {
            if (string.IsNullOrEmpty(name))
            {
                return null;
            }
            Category c;
            if (!_categories.TryGetValue(name, out c))
            {
                c = new Category(name, Category.IdFor(name, _categories.Count));
                _categories[name] = c;
            }
            return c;
        }

        internal void CheckModifiable()
        {
            if (IsClosed)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document is closed.");
            }
            if (OpenTransaction == null)
            {
                throw new Autodesk.Revit.Exceptions.ModificationOutsideTransactionException(
                    "Attempt to modify the model outside of a transaction.");
            }
        }

        /// <summary>Creates a new element (in an open transaction): tag as in the model file, class name optional.</summary>
        internal Element AddElement(string tag, string className, string name)
        {
            CheckModifiable();
            int next = (int?)Root.Attribute("nextId") ??
                Root.Elements().Select(x => (int?)x.Attribute("id") ?? 0).DefaultIfEmpty(0).Max() + 1;
            Root.SetAttributeValue("nextId", next + 1);
            XElement x = new XElement(tag, new XAttribute("id", next));
            if (className != null)
            {
                x.SetAttributeValue("class", className);
            }
            if (name != null)
            {
                x.SetAttributeValue("name", name);
            }
            Root.Add(x);
            return Wrap(x);
        }

        // puts the model back; the element objects of elements that are still there stay valid
        internal void Restore(XElement snapshot)
        {
            Model.Root.ReplaceWith(snapshot);
            foreach (KeyValuePair<int, Element> kv in _cache.ToList())
            {
                XElement x = FindXml(kv.Key);
                if (x == null)
                {
                    _cache.Remove(kv.Key);
                }
                else
                {
                    kv.Value.Bind(this, x);
                }
            }
        }

        internal void WriteFile(string path)
        {
            Model.Save(path);
        }

        internal static IEnumerable<int> IdList(string s)
        {
            return (s ?? "").Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(v => int.Parse(v, CultureInfo.InvariantCulture));
        }
    }
}

namespace RevitStandIn
{
    /// <summary>What the host program (stubs/RevitHost) and tests use to play the host.
    /// Not part of the host's API.</summary>
    public static class Host
    {
        /// <summary>Where the host's own messages go (dialogs, printing, showing elements).</summary>
        public static TextWriter Log = Console.Out;

        /// <summary>Where the user's answers come from (picked element ids).</summary>
        public static TextReader Input = Console.In;

        /// <summary>Starts the host: the application add-ins get in OnStartup.</summary>
        public static UIControlledApplication Start()
        {
            return new UIControlledApplication(new Autodesk.Revit.ApplicationServices.Application());
        }

        /// <summary>Opens a model file and makes it the active document, as the user opening it.</summary>
        public static UIApplication OpenModel(UIControlledApplication host, string path)
        {
            UIApplication ui = new UIApplication(host.App);
            Document doc = host.App.Open(path);
            ui.ActiveUIDocument = new UIDocument(doc);
            return ui;
        }

        public static UIApplication OpenModel(string path)
        {
            return OpenModel(Start(), path);
        }

        /// <summary>What a command gets when its button is clicked.</summary>
        public static ExternalCommandData CommandData(UIApplication ui)
        {
            return new ExternalCommandData(ui);
        }

        /// <summary>Saves an open document back to its model file.</summary>
        public static void Save(Document doc)
        {
            doc.WriteFile(doc.PathName);
        }

        /// <summary>The host is idle: raises Idling as long as handlers are subscribed, at most max times. Returns how often.</summary>
        public static int Idle(UIApplication ui, int max)
        {
            int n = 0;
            while (n < max && ui.App.RaiseIdling(ui))
            {
                n++;
            }
            return n;
        }

        /// <summary>The tabs, panels and buttons the add-ins made, one line each.</summary>
        public static IEnumerable<string> Ribbon(UIControlledApplication host)
        {
            foreach (string tab in host.Tabs)
            {
                yield return "tab: " + tab;
                foreach (RibbonPanel p in host.Panels.Where(p => p.Tab == tab))
                {
                    yield return "  panel: " + p.Name;
                    foreach (RibbonItem i in p.Items)
                    {
                        yield return "    " + i.Describe();
                    }
                }
            }
            foreach (ButtonData d in ButtonData.Made.Where(d => !d.Added))
            {
                yield return "made but never added to a panel: " + d.Describe();
            }
        }
    }
}
