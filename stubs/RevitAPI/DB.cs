// STAND-IN FOR THE HOST (Autodesk Revit): the database part of the API, on the XML model
// described in Model.cs. Not the vendor's library.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public partial class ElementId : IEquatable<ElementId>, IComparable<ElementId>
    {
        public static readonly ElementId InvalidElementId = new ElementId(-1);

        public ElementId(int id)
        {
            IntegerValue = id;
        }

        public int IntegerValue { get; private set; }

        public bool Equals(ElementId other)
        {
            return !ReferenceEquals(other, null) && other.IntegerValue == IntegerValue;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as ElementId);
        }

        public override int GetHashCode()
        {
            return IntegerValue;
        }

        public int CompareTo(ElementId other)
        {
            return IntegerValue.CompareTo(other.IntegerValue);
        }

        public override string ToString()
        {
            return IntegerValue.ToString(CultureInfo.InvariantCulture);
        }

        public static bool operator ==(ElementId a, ElementId b)
        {
            return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
        }

        public static bool operator !=(ElementId a, ElementId b)
        {
            return !(a == b);
        }
    }

    /// <summary>
    /// These numbers belong to this stub and differ from Revit's own BuiltInCategory values, so ids
    /// taken from the real host do not match them.
    /// </summary>
    public enum BuiltInCategory
    {
        INVALID = -1,
        OST_Casework = -2001,
        OST_Ceilings = -2002,
        OST_Columns = -2003,
        OST_Doors = -2004,
        OST_ElectricalEquipment = -2005,
        OST_Floors = -2006,
        OST_PlumbingFixtures = -2007,
        OST_ProjectInformation = -2008,
        OST_Rooms = -2009,
        OST_Views = -2010,
        OST_Walls = -2011,
        OST_Windows = -2012,
        OST_Sheets = -2013,
        OST_Levels = -2014,
    }

    public enum BuiltInParameter
    {
        INVALID = -1,
        FUNCTION_PARAM = -1001,
        ROOM_DEPARTMENT = -1002,
        WALL_BASE_OFFSET = -1003,
        WALL_USER_HEIGHT_PARAM = -1004,
    }

    public enum StorageType
    {
        None,
        Integer,
        Double,
        String,
        ElementId,
    }

    public partial class Category
    {
        /// <summary>The names the model file uses for the built-in categories.</summary>
        public static readonly Dictionary<BuiltInCategory, string> BuiltInNames = new Dictionary<BuiltInCategory, string>
        {
            { BuiltInCategory.OST_Casework, "Casework" },
            { BuiltInCategory.OST_Ceilings, "Ceilings" },
            { BuiltInCategory.OST_Columns, "Columns" },
            { BuiltInCategory.OST_Doors, "Doors" },
            { BuiltInCategory.OST_ElectricalEquipment, "Electrical Equipment" },
            { BuiltInCategory.OST_Floors, "Floors" },
            { BuiltInCategory.OST_PlumbingFixtures, "Plumbing Fixtures" },
            { BuiltInCategory.OST_ProjectInformation, "Project Information" },
            { BuiltInCategory.OST_Rooms, "Rooms" },
            { BuiltInCategory.OST_Views, "Views" },
            { BuiltInCategory.OST_Walls, "Walls" },
            { BuiltInCategory.OST_Windows, "Windows" },
            { BuiltInCategory.OST_Sheets, "Sheets" },
            { BuiltInCategory.OST_Levels, "Levels" },
        };

        internal Category(string name, ElementId id)
        {
            Name = name;
            Id = id;
        }

        public string Name { get; private set; }

        public ElementId Id { get; private set; }

        public static Category GetCategory(Document document, BuiltInCategory categoryId)
        {
            string name;
            return BuiltInNames.TryGetValue(categoryId, out name) ? document.CategoryNamed(name) : null;
        }

        // built-in categories have the enum's value as id, others get ids below them
        internal static ElementId IdFor(string name, int index)
        {
            foreach (var kv in BuiltInNames)
            {
                if (kv.Value == name)
                {
                    return new ElementId((int)kv.Key);
                }
            }
            return new ElementId(-3000 - index);
        }
    }

    public abstract partial class Definition
    {
        public string Name { get; internal set; }
    }

    public partial class InternalDefinition : Definition
    {
        public BuiltInParameter BuiltInParameter { get; internal set; }
    }

    /// <summary>A parameter of an element: a &lt;parameter&gt; child of the element's XML.</summary>
    public partial class Parameter
    {
        internal XElement Xml;
        internal Element Owner;

        internal Parameter(Element owner, XElement xml)
        {
            Owner = owner;
            Xml = xml;
        }

        public Element Element { get { return Owner; } }

        public Definition Definition
        {
            get
            {
                BuiltInParameter bip;
                Enum.TryParse((string)Xml.Attribute("builtIn") ?? "INVALID", out bip);
                return new InternalDefinition { Name = (string)Xml.Attribute("name"), BuiltInParameter = bip, Xml = Xml };
            }
        }

        public StorageType StorageType
        {
            get
            {
                StorageType t;
                return Enum.TryParse((string)Xml.Attribute("type") ?? "String", out t) ? t : StorageType.String;
            }
        }

        public bool IsShared { get { return Xml.Attribute("guid") != null; } }

        public Guid GUID
        {
            get
            {
                if (!IsShared)
                {
                    throw new Autodesk.Revit.Exceptions.InvalidOperationException("The parameter is not a shared parameter.");
                }
                return new Guid((string)Xml.Attribute("guid"));
            }
        }

        public bool IsReadOnly { get { return (bool?)Xml.Attribute("readOnly") ?? false; } }

        public bool HasValue { get { return Xml.Attribute("value") != null; } }

        private string Raw { get { return (string)Xml.Attribute("value"); } }

        public string AsString()
        {
            return StorageType == StorageType.String ? Raw : null;
        }

        public double AsDouble()
        {
            return StorageType == StorageType.Double && HasValue ? double.Parse(Raw, CultureInfo.InvariantCulture) : 0.0;
        }

        public int AsInteger()
        {
            return StorageType == StorageType.Integer && HasValue ? int.Parse(Raw, CultureInfo.InvariantCulture) : 0;
        }

        public ElementId AsElementId()
        {
            return StorageType == StorageType.ElementId && HasValue
                ? new ElementId(int.Parse(Raw, CultureInfo.InvariantCulture)) : ElementId.InvalidElementId;
        }

        /// <summary>The value as the UI shows it (no unit conversion in the stand-in).</summary>
        public string AsValueString()
        {
            return Raw;
        }

        public bool Set(string value)
        {
            return Store(StorageType.String, value);
        }

        public bool Set(double value)
        {
            return Store(StorageType.Double, value.ToString("R", CultureInfo.InvariantCulture));
        }

        public bool Set(int value)
        {
            return Store(StorageType.Integer, value.ToString(CultureInfo.InvariantCulture));
        }

        public bool Set(ElementId value)
        {
            return Store(StorageType.ElementId, value.ToString());
        }

        private bool Store(StorageType type, string value)
        {
            Owner.Document.CheckModifiable();
            if (IsReadOnly)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The parameter is read-only.");
            }
            if (type != StorageType)
            {
                return false;
            }
            Xml.SetAttributeValue("value", value);
            return true;
        }
    }

    public partial class ParameterSet : IEnumerable<Parameter>
    {
        private readonly List<Parameter> _items;

        internal ParameterSet(IEnumerable<Parameter> items)
        {
            _items = items.ToList();
        }

        public int Size { get { return _items.Count; } }

        public bool IsEmpty { get { return _items.Count == 0; } }

        public IEnumerator<Parameter> GetEnumerator()
        {
            return _items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>An element of the model: wraps its XML (see Model.cs).</summary>
    public partial class Element
    {
        protected internal XElement Xml;
        private Document _document;

        protected Element()
        {
        }

        internal void Bind(Document document, XElement xml)
        {
            _document = document;
            Xml = xml;
        }

        /// <summary>An attribute of the element's XML (null when absent).</summary>
        protected internal string Attr(string name)
        {
            return (string)Xml.Attribute(name);
        }

        /// <summary>Changes an attribute of the element's XML (in an open transaction); null removes it.</summary>
        protected internal void SetAttr(string name, object value)
        {
            Document.CheckModifiable();
            Xml.SetAttributeValue(name, value);
        }

        public Document Document { get { return _document; } }

        public ElementId Id { get { return new ElementId(int.Parse(Attr("id"), CultureInfo.InvariantCulture)); } }

        public bool IsValidObject { get { return Xml.Parent != null && !_document.IsClosed; } }

        public virtual string Name
        {
            get { return Attr("name") ?? ""; }
            set { SetAttr("name", value); }
        }

        public Category Category
        {
            get
            {
                string name = Attr("category");
                if (name == null)
                {
                    Document.TagCategories.TryGetValue(Xml.Name.LocalName, out name);
                }
                return _document.CategoryNamed(name);
            }
        }

        public ElementId LevelId
        {
            get { return Attr("level") == null ? ElementId.InvalidElementId : new ElementId(int.Parse(Attr("level"), CultureInfo.InvariantCulture)); }
        }

        public ParameterSet Parameters
        {
            get { return new ParameterSet(Xml.Elements("parameter").Select(p => new Parameter(this, p))); }
        }

        public Parameter LookupParameter(string name)
        {
            return Parameters.FirstOrDefault(p => p.Definition.Name == name);
        }

        public IList<Parameter> GetParameters(string name)
        {
            return Parameters.Where(p => p.Definition.Name == name).ToList();
        }

        public Parameter get_Parameter(BuiltInParameter parameterId)
        {
            return Parameters.FirstOrDefault(p => ((InternalDefinition)p.Definition).BuiltInParameter == parameterId && parameterId != BuiltInParameter.INVALID);
        }

        public Parameter get_Parameter(Guid guid)
        {
            return Parameters.FirstOrDefault(p => p.IsShared && p.GUID == guid);
        }

        /// <summary>Model elements shown in a view can be hidden there; views, sheets and settings cannot.</summary>
        public bool CanBeHidden(View view)
        {
            return view.Shows(this);
        }

        public bool IsHidden(View view)
        {
            return Document.IdList(view.Attr("hidden")).Contains(Id.IntegerValue);
        }

        /// <summary>
        /// Revit's Element keeps the default ToString, which gives the full type name; this stub
        /// also adds the id and the name.
        /// </summary>
        public override string ToString()
        {
            return GetType().Name + " " + Id + " '" + Name + "'";
        }
    }

    public partial class Level : Element
    {
    }

    /// <summary>
    /// This stub has only TemporaryHideIsolate; Revit's enum has further modes, such as
    /// RevealHiddenElements.
    /// </summary>
    public enum TemporaryViewMode
    {
        TemporaryHideIsolate,
    }

    public enum ViewType
    {
        Undefined,
        FloorPlan,
        CeilingPlan,
        Elevation,
        ThreeD,
        DrawingSheet,
        AreaPlan,
        Section,
    }

    public partial class View : Element
    {
        // temporarily hidden element ids: display state, not saved with the model
        private readonly HashSet<int> _tempHidden = new HashSet<int>();

        public ViewType ViewType
        {
            get
            {
                ViewType t;
                return Enum.TryParse(Attr("viewType") ?? "", out t) ? t : DefaultViewType;
            }
        }

        protected virtual ViewType DefaultViewType { get { return ViewType.Undefined; } }

        /// <summary>Whether the view shows the element: model elements of its level (or of no
        /// level; all of them when the view has no level) that are not hidden in it.</summary>
        internal bool Shows(Element e)
        {
            if (e.Xml.Name.LocalName != "element" && e.Xml.Name.LocalName != "level")
            {
                return false;
            }
            if (e.IsHidden(this) || _tempHidden.Contains(e.Id.IntegerValue))
            {
                return false;
            }
            if (e is Level)
            {
                return LevelId == ElementId.InvalidElementId;
            }
            return LevelId == ElementId.InvalidElementId || e.LevelId == ElementId.InvalidElementId || e.LevelId == LevelId;
        }

        public void HideElementsTemporary(ICollection<ElementId> elementIds)
        {
            foreach (ElementId id in elementIds)
            {
                _tempHidden.Add(id.IntegerValue);
            }
            // Unlike Revit, this stub also writes the whole set of temporarily hidden ids to the
            // host log.
            RevitStandIn.Host.Log.WriteLine("[host] view '" + Name + "': " + _tempHidden.Count +
                " element(s) hidden temporarily: " + string.Join(" ", _tempHidden.OrderBy(i => i)));
        }

        internal IEnumerable<int> TemporarilyHidden { get { return _tempHidden; } }

        /// <summary>
        /// The mode argument is ignored in this stub: any call clears all temporary hiding in the
        /// view.
        /// </summary>
        public void DisableTemporaryViewMode(TemporaryViewMode mode)
        {
            _tempHidden.Clear();
            RevitStandIn.Host.Log.WriteLine("[host] view '" + Name + "': temporary hide/isolate reset");
        }
    }

    public partial class ViewSheet : View
    {
        public string SheetNumber
        {
            get { return Attr("number") ?? ""; }
            set { SetAttr("number", value); }
        }

        protected override ViewType DefaultViewType { get { return ViewType.DrawingSheet; } }
    }

    public partial class Reference
    {
        public Reference(Element element)
        {
            ElementId = element.Id;
        }

        public ElementId ElementId { get; private set; }
    }

    public partial class ElementSet : IEnumerable
    {
        protected readonly List<Element> Items = new List<Element>();

        public int Size { get { return Items.Count; } }

        public bool IsEmpty { get { return Items.Count == 0; } }

        public virtual bool Insert(Element element)
        {
            if (Items.Any(e => e.Id == element.Id))
            {
                return false;
            }
            Items.Add(element);
            return true;
        }

        public virtual void Clear()
        {
            Items.Clear();
        }

        public IEnumerator GetEnumerator()
        {
            return Items.GetEnumerator();
        }
    }

    public partial class ViewSet : IEnumerable
    {
        internal readonly List<View> Items = new List<View>();

        public int Size { get { return Items.Count; } }

        public bool IsEmpty { get { return Items.Count == 0; } }

        public bool Insert(View view)
        {
            if (Items.Any(v => v.Id == view.Id))
            {
                return false;
            }
            Items.Add(view);
            return true;
        }

        public bool Contains(View view)
        {
            return Items.Any(v => v.Id == view.Id);
        }

        public IEnumerator GetEnumerator()
        {
            return Items.GetEnumerator();
        }
    }

    /// <summary>Searches the elements of a document (or those a view shows), narrowed by the filters added.</summary>
    public partial class FilteredElementCollector : IEnumerable<Element>
    {
        protected internal readonly Document Document;
        protected internal readonly List<Func<Element, bool>> Filters = new List<Func<Element, bool>>();

        public FilteredElementCollector(Document document)
        {
            Document = document;
        }

        public FilteredElementCollector(Document document, ElementId viewId)
        {
            Document = document;
            View view = document.GetElement(viewId) as View;
            if (view == null)
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("viewId is not a view.");
            }
            Filters.Add(view.Shows);
        }

        public FilteredElementCollector OfClass(Type type)
        {
            Filters.Add(type.IsInstanceOfType);
            return this;
        }

        public FilteredElementCollector OfCategory(BuiltInCategory category)
        {
            Filters.Add(e => e.Category != null && e.Category.Id.IntegerValue == (int)category);
            return this;
        }

        public IEnumerator<Element> GetEnumerator()
        {
            // Revit throws InvalidOperationException when a collector with no filter applied is
            // iterated; this stub then returns every element of the document.
            return Document.AllElements().Where(e => Filters.All(f => f(e))).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public IList<Element> ToElements()
        {
            return this.ToList();
        }

        public ICollection<ElementId> ToElementIds()
        {
            return this.Select(e => e.Id).ToList();
        }

        public Element FirstElement()
        {
            return this.FirstOrDefault();
        }
    }

    public enum TransactionStatus
    {
        Uninitialized,
        Started,
        RolledBack,
        Committed,
        Error,
    }

    /// <summary>Changes to the model happen inside a transaction: Commit keeps them, RollBack
    /// (or Dispose without Commit) puts the model back as it was at Start.</summary>
    public partial class Transaction : IDisposable
    {
        private readonly Document _document;
        private XElement _snapshot;
        private string _name;
        private TransactionStatus _status = TransactionStatus.Uninitialized;

        public Transaction(Document document)
        {
            _document = document;
        }

        public Transaction(Document document, string name)
        {
            _document = document;
            _name = name;
        }

        public TransactionStatus Start()
        {
            if (string.IsNullOrEmpty(_name))
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has no name.");
            }
            if (_document.OpenTransaction != null)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("A transaction is already open in the document.");
            }
            if (_status == TransactionStatus.Started)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has already been started.");
            }
            _snapshot = new XElement(_document.Root);
            _document.OpenTransaction = this;
            _status = TransactionStatus.Started;
            return _status;
        }

        public TransactionStatus Start(string name)
        {
            _name = name;
            return Start();
        }

        public TransactionStatus Commit()
        {
            End();
            _document.IsModified = true;
            _status = TransactionStatus.Committed;
            return _status;
        }

        public TransactionStatus RollBack()
        {
            End();
            _document.Restore(_snapshot);
            _status = TransactionStatus.RolledBack;
            return _status;
        }

        private void End()
        {
            if (_status != TransactionStatus.Started)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started.");
            }
            _document.OpenTransaction = null;
        }

        public TransactionStatus GetStatus()
        {
            return _status;
        }

        public string GetName()
        {
            return _name;
        }

        public void Dispose()
        {
            if (_status == TransactionStatus.Started)
            {
                RollBack();
            }
        }
    }

    public enum DetachFromCentralOption
    {
        DoNotDetach,
        DetachAndPreserveWorksets,
        DetachAndDiscardWorksets,
    }

    public partial class OpenOptions
    {
        public DetachFromCentralOption DetachFromCentralOption { get; set; }
    }

    public partial class ModelPath
    {
        internal string Path;
    }

    public static partial class ModelPathUtils
    {
        public static ModelPath ConvertUserVisiblePathToModelPath(string strPath)
        {
            return new ModelPath { Path = strPath };
        }
    }

    public partial class Document
    {
        public Autodesk.Revit.ApplicationServices.Application Application { get { return App; } }

        public string PathName { get { return _path; } }

        /// <summary>The file name without its extension.</summary>
        public string Title { get { return System.IO.Path.GetFileNameWithoutExtension(_path); } }

        public bool IsModifiable { get { return OpenTransaction != null; } }

        /// <summary>False once the document is closed.</summary>
        public bool IsValidObject { get { return !IsClosed; } }

        /// <summary>Whether a transaction was committed since the model was opened or saved.</summary>
        public bool IsModified { get; internal set; }

        public View ActiveView
        {
            get { return Root.Attribute("activeView") == null ? null : GetElement(new ElementId((int)Root.Attribute("activeView"))) as View; }
        }

        public Element GetElement(ElementId id)
        {
            XElement x = id == null ? null : FindXml(id.IntegerValue);
            return x == null ? null : Wrap(x);
        }

        public Element GetElement(Reference reference)
        {
            return GetElement(reference.ElementId);
        }

        /// <summary>Nothing is derived from other data in the stand-in's model, so nothing to recompute.</summary>
        public void Regenerate()
        {
            // Revit throws here when the document has no open transaction; this stub only checks
            // that the document is not closed.
            if (IsClosed)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document is closed.");
            }
        }

        public void Save()
        {
            if (OpenTransaction != null)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("Cannot save while a transaction is open.");
            }
            WriteFile(_path);
            IsModified = false;
        }

        /// <summary>Closes the document, saving its changes.</summary>
        public bool Close()
        {
            return Close(true);
        }

        public bool Close(bool saveModified)
        {
            if (IsClosed)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("The document is closed.");
            }
            if (OpenTransaction != null)
            {
                throw new Autodesk.Revit.Exceptions.InvalidOperationException("Cannot close while a transaction is open.");
            }
            if (saveModified && IsModified)
            {
                Save();
            }
            IsClosed = true;
            App.Documents.Remove(this);
            return true;
        }
    }
}
