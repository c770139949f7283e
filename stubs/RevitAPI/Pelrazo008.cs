// STAND-IN FOR THE HOST (Autodesk Revit): what the 008 add-in calls -- shared parameter files,
// groups and definitions, category sets and parameter bindings, ceilings and selection filters --
// on the XML model of Model.cs. Written from the add-in's calls, not the vendor's library.
//
// SHARED PARAMETER FILE (Application.SharedParametersFilename), plain tab-separated lines:
//   GROUP<TAB>name
//   PARAM<TAB>guid<TAB>name<TAB>ParameterType<TAB>group name
// Binding a definition to categories (Document.ParameterBindings.Insert) gives every element of
// those categories the parameter (<parameter name type guid />, no value); elements of those
// categories created later do not get it. A definition that elements of other categories hold is
// bound already: Insert refuses it, and ReInsert binds it to the categories given.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public enum ParameterType
    {
        Invalid,
        Text,
        Integer,
        Number,
        Length,
        Area,
        Volume,
        Angle,
        URL,
        Material,
        YesNo,
        MultilineText,
    }

    public enum BuiltInParameterGroup
    {
        INVALID = -1,
        PG_DATA,
        PG_IDENTITY_DATA,
        PG_TEXT,
        PG_GENERAL,
        PG_CONSTRAINTS,
        PG_GEOMETRY,
        PG_GRAPHICS,
        PG_IFC,
    }

    public partial class Ceiling : Element
    {
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial interface ISelectionFilter
    {
        bool AllowElement(Autodesk.Revit.DB.Element elem);

        bool AllowReference(Autodesk.Revit.DB.Reference reference, Autodesk.Revit.DB.XYZ position);
    }
}


namespace Autodesk.Revit.DB
{
    public partial class Definition
    {
        public virtual ParameterType ParameterType
        {
            get
            {
                ParameterType t;
                return Enum.TryParse(Xml == null ? null : (string)Xml.Attribute("parameterType"), out t) ? t : ParameterType.Text;
            }
        }

        public virtual BuiltInParameterGroup ParameterGroup
        {
            get
            {
                BuiltInParameterGroup g;
                return Enum.TryParse(Xml == null ? null : (string)Xml.Attribute("group"), out g) ? g : BuiltInParameterGroup.INVALID;
            }
        }

        // the <parameter> the definition was read from, if any
        internal XElement Xml;
    }

    /// <summary>A parameter definition of a shared parameter file.</summary>
    public partial class ExternalDefinition : Definition
    {
        private readonly ParameterType _type;

        internal ExternalDefinition(string name, Guid guid, ParameterType type, DefinitionGroup owner)
        {
            Name = name;
            GUID = guid;
            _type = type;
            OwnerGroup = owner;
        }

        public Guid GUID { get; private set; }

        public DefinitionGroup OwnerGroup { get; private set; }

        public override ParameterType ParameterType { get { return _type; } }
    }

    public partial class ExternalDefinitionCreationOptions
    {
        public ExternalDefinitionCreationOptions(string name, ParameterType type)
        {
            Name = name;
            Type = type;
            Visible = true;
        }

        public string Name { get; set; }

        public ParameterType Type { get; set; }

        public bool Visible { get; set; }

        public Guid GUID { get; set; }
    }

    /// <summary>The shared parameter file: groups of definitions, written back on every change.</summary>
    public partial class DefinitionFile
    {
        internal readonly string Path;
        internal readonly List<DefinitionGroup> GroupList = new List<DefinitionGroup>();

        /// <summary>
        /// Reads only this stub's own line format. A Revit shared parameter file also has a *META
        /// header and has PARAM lines refer to their group by number, not by name.
        /// </summary>
        internal DefinitionFile(string path)
        {
            Path = path;
            foreach (string line in File.ReadAllLines(path))
            {
                string[] f = line.Split('\t');
                if (f[0] == "GROUP" && f.Length > 1)
                {
                    GroupList.Add(new DefinitionGroup(this, f[1]));
                }
                else if (f[0] == "PARAM" && f.Length > 4)
                {
                    ParameterType type;
                    Enum.TryParse(f[3], out type);
                    DefinitionGroup g = GroupList.FirstOrDefault(x => x.Name == f[4]);
                    if (g != null)
                    {
                        g.Definitions.List.Add(new ExternalDefinition(f[2], new Guid(f[1]), type, g));
                    }
                }
            }
        }

        public DefinitionGroups Groups { get { return new DefinitionGroups(this); } }

        internal void Write()
        {
            List<string> lines = new List<string>();
            foreach (DefinitionGroup g in GroupList)
            {
                lines.Add("GROUP\t" + g.Name);
            }
            foreach (DefinitionGroup g in GroupList)
            {
                foreach (ExternalDefinition d in g.Definitions.List)
                {
                    lines.Add(string.Join("\t", "PARAM", d.GUID.ToString(), d.Name, d.ParameterType.ToString(), g.Name));
                }
            }
            File.WriteAllLines(Path, lines);
        }
    }

    public partial class DefinitionGroups : IEnumerable<DefinitionGroup>
    {
        private readonly DefinitionFile _file;

        internal DefinitionGroups(DefinitionFile file)
        {
            _file = file;
        }

        public DefinitionGroup get_Item(string name)
        {
            return _file.GroupList.FirstOrDefault(g => g.Name == name);
        }

        public DefinitionGroup Create(string name)
        {
            if (get_Item(name) != null)
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("A group of that name exists already.");
            }
            DefinitionGroup g = new DefinitionGroup(_file, name);
            _file.GroupList.Add(g);
            _file.Write();
            return g;
        }

        public IEnumerator<DefinitionGroup> GetEnumerator()
        {
            return _file.GroupList.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public partial class DefinitionGroup
    {
        internal DefinitionGroup(DefinitionFile file, string name)
        {
            Name = name;
            Definitions = new Definitions(file, this);
        }

        public string Name { get; private set; }

        public Definitions Definitions { get; private set; }
    }

    public partial class Definitions : IEnumerable<Definition>
    {
        internal readonly List<ExternalDefinition> List = new List<ExternalDefinition>();
        private readonly DefinitionFile _file;
        private readonly DefinitionGroup _group;

        internal Definitions(DefinitionFile file, DefinitionGroup group)
        {
            _file = file;
            _group = group;
        }

        public int Size { get { return List.Count; } }

        public Definition get_Item(string name)
        {
            return List.FirstOrDefault(d => d.Name == name);
        }

        public Definition Create(ExternalDefinitionCreationOptions options)
        {
            if (get_Item(options.Name) != null)
            {
                throw new Autodesk.Revit.Exceptions.ArgumentException("A definition of that name exists already in the group.");
            }
            // options.Visible is ignored here and never written to the file, whereas Revit stores
            // the visibility with the definition.
            ExternalDefinition d = new ExternalDefinition(options.Name, options.GUID == Guid.Empty ? Guid.NewGuid() : options.GUID, options.Type, _group);
            List.Add(d);
            _file.Write();
            return d;
        }

        public Definition Create(string name, ParameterType type, bool visible)
        {
            return Create(new ExternalDefinitionCreationOptions(name, type) { Visible = visible });
        }

        public IEnumerator<Definition> GetEnumerator()
        {
            return List.Cast<Definition>().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public partial class CategorySet : IEnumerable<Category>
    {
        internal readonly List<Category> Items = new List<Category>();

        public bool Insert(Category category)
        {
            if (category == null || Items.Contains(category))
            {
                return false;
            }
            Items.Add(category);
            return true;
        }

        public int Size { get { return Items.Count; } }

        public IEnumerator<Category> GetEnumerator()
        {
            return Items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public abstract partial class Binding
    {
    }

    public abstract partial class ElementBinding : Binding
    {
        public CategorySet Categories { get; set; }
    }

    public partial class InstanceBinding : ElementBinding
    {
    }

    /// <summary>Binds parameter definitions to categories: the categories' elements get the parameter.</summary>
    public partial class BindingMap
    {
        private readonly Document _document;

        internal BindingMap(Document document)
        {
            _document = document;
        }

        /// <summary>False when an element of the categories holds the parameter already, or when
        /// the definition is bound to other categories (ReInsert changes a binding).</summary>
        public bool Insert(Definition definition, Binding binding, BuiltInParameterGroup group)
        {
            HashSet<string> names = new HashSet<string>(((ElementBinding)binding).Categories.Select(c => c.Name));
            if (_document.AllElements().Any(e => e.Category != null && !names.Contains(e.Category.Name) && e.GetParameters(definition.Name).Count > 0))
            {
                return false;
            }
            return ReInsert(definition, binding, group);
        }

        /// <summary>The categories whose elements hold the parameter.</summary>
        public Binding get_Item(Definition definition)
        {
            CategorySet set = new CategorySet();
            foreach (Element e in _document.AllElements().Where(e => e.Category != null && e.GetParameters(definition.Name).Count > 0))
            {
                set.Insert(_document.Settings.Categories.get_Item(e.Category.Name));
            }
            // The binding is read back from which elements hold the parameter, so a definition
            // bound only to categories without elements gives null here. Revit keeps the binding
            // in the document whatever elements exist.
            return set.Items.Count == 0 ? null : new InstanceBinding { Categories = set };
        }

        /// <summary>
        /// Only adds the parameter to elements of the given categories that lack it, and returns
        /// false when none did. Revit records the binding even for categories with no elements.
        /// When rebinding, Revit also takes the parameter off categories no longer given, which
        /// this stub never does.
        /// </summary>
        public bool ReInsert(Definition definition, Binding binding, BuiltInParameterGroup group)
        {
            _document.CheckModifiable();
            ExternalDefinition shared = definition as ExternalDefinition;
            HashSet<string> names = new HashSet<string>(((ElementBinding)binding).Categories.Select(c => c.Name));
            bool added = false;
            foreach (Element e in _document.AllElements().Where(e => e.Category != null && names.Contains(e.Category.Name)))
            {
                if (e.GetParameters(definition.Name).Count > 0)
                {
                    continue;
                }
                StorageType st = definition.ParameterType == ParameterType.Text || definition.ParameterType == ParameterType.URL ||
                    definition.ParameterType == ParameterType.MultilineText ? StorageType.String :
                    definition.ParameterType == ParameterType.Integer || definition.ParameterType == ParameterType.YesNo ? StorageType.Integer :
                    definition.ParameterType == ParameterType.Material ? StorageType.ElementId : StorageType.Double;
                XElement x = new XElement("parameter", new XAttribute("name", definition.Name), new XAttribute("type", st),
                    new XAttribute("parameterType", definition.ParameterType), new XAttribute("group", group));
                if (shared != null)
                {
                    x.SetAttributeValue("guid", shared.GUID);
                }
                e.Xml.Add(x);
                added = true;
            }
            return added;
        }
    }

    public partial class Settings
    {
        private readonly Document _document;

        internal Settings(Document document)
        {
            _document = document;
        }

        public Categories Categories { get { return new Categories(_document); } }
    }

    public partial class Categories
    {
        private readonly Document _document;

        internal Categories(Document document)
        {
            _document = document;
        }

        public Category get_Item(BuiltInCategory category)
        {
            return Category.GetCategory(_document, category);
        }

        public Category get_Item(string name)
        {
            return _document.CategoryNamed(name);
        }
    }

    /// <summary>The project information element (class="ProjectInfo" in the model file).</summary>
    public partial class ProjectInfo : Element
    {
    }

    public partial class FilteredElementIterator
    {
        private readonly IEnumerator<Element> _items;

        internal FilteredElementIterator(IEnumerator<Element> items)
        {
            _items = items;
        }

        public bool MoveNext()
        {
            return _items.MoveNext();
        }

        public Element Current { get { return _items.Current; } }

        public void Reset()
        {
            _items.Reset();
        }
    }

    public partial class FilteredElementCollector
    {
        public FilteredElementCollector WhereElementIsNotElementType()
        {
            Filters.Add(e => !(e is ElementType));
            return this;
        }

        /// <summary>Leaves out the elements drawn in one view only (tags).</summary>
        public FilteredElementCollector WhereElementIsViewIndependent()
        {
            // Only AreaTag is left out here, whereas Revit leaves out every view-specific element,
            // such as other tags, text notes and dimensions.
            Filters.Add(e => !(e is AreaTag));
            return this;
        }

        public FilteredElementIterator GetElementIterator()
        {
            return new FilteredElementIterator(GetEnumerator());
        }
    }

    public partial class Parameter
    {
        /// <summary>The id of the project parameter (id="n" on the parameter in the model file); invalid when it has none.</summary>
        public ElementId Id
        {
            get { return Xml.Attribute("id") == null ? ElementId.InvalidElementId : new ElementId((int)Xml.Attribute("id")); }
        }
    }

    public partial class Element
    {
        /// <summary>References in the stand-in point at whole elements, never at a face or edge.</summary>
        public GeometryObject GetGeometryObjectFromReference(Reference reference)
        {
            return null;
        }
    }

    public partial class SpatialElement
    {
        public double Area
        {
            get
            {
                Geo.Region r = BoundaryRegion(SpatialElementBoundaryLocation.Finish);
                return r == null ? 0 : r.Area;
            }
        }

        public double Perimeter
        {
            get
            {
                Geo.Region r = BoundaryRegion(SpatialElementBoundaryLocation.Finish);
                return r == null ? 0 : r.Loops.Sum(l => l.Select((p, i) => p.DistanceTo(l[(i + 1) % l.Count])).Sum());
            }
        }
    }

    public partial class Document
    {
        public ProjectInfo ProjectInformation
        {
            // Null when the model file has no element of class ProjectInfo, whereas a Revit
            // project always has its project information element.
            get { return AllElements().OfType<ProjectInfo>().FirstOrDefault(); }
        }

        public Settings Settings { get { return new Settings(this); } }

        public BindingMap ParameterBindings { get { return new BindingMap(this); } }

        public Autodesk.Revit.DB.Architecture.Room GetRoomAtPoint(XYZ point)
        {
            return AllElements().OfType<Autodesk.Revit.DB.Architecture.Room>().FirstOrDefault(r => r.IsPointInRoom(point));
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room
    {
        /// <summary>The room's height (height="..." in feet on the room in the model file; 8 feet when absent).</summary>
        public double UnboundedHeight
        {
            get { return Attr("height") == null ? 8.0 : double.Parse(Attr("height"), CultureInfo.InvariantCulture); }
        }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    using Autodesk.Revit.DB;

    public partial class Application
    {
        /// <summary>The host's version: this stand-in answers as a 2019 host.</summary>
        public string VersionNumber { get { return "2019"; } }

        public string SharedParametersFilename { get; set; }

        /// <summary>Null when no file is set or it does not exist, as in the host.</summary>
        public DefinitionFile OpenSharedParameterFile()
        {
            return string.IsNullOrEmpty(SharedParametersFilename) || !File.Exists(SharedParametersFilename)
                ? null : new DefinitionFile(SharedParametersFilename);
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public partial class Application
    {
        public CategorySet NewCategorySet()
        {
            return new CategorySet();
        }

        public InstanceBinding NewInstanceBinding(CategorySet categorySet)
        {
            return new InstanceBinding { Categories = categorySet };
        }
    }
}
