// Stand-in for Revit's Autodesk.Revit.DB element model (RevitAPI.dll): ids, elements, parameters, categories and
// element sets, kept in memory by the Document.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class ElementId : IComparable<ElementId>
    {
        public ElementId(int id) { IntegerValue = id; }
        public ElementId(BuiltInCategory category) { IntegerValue = (int)category; }
        public ElementId(BuiltInParameter parameter) { IntegerValue = (int)parameter; }
        public int IntegerValue { get; }
        public static ElementId InvalidElementId { get { return new ElementId(-1); } }
        public override bool Equals(object obj) { var o = obj as ElementId; return o != null && o.IntegerValue == IntegerValue; }
        public override int GetHashCode() { return IntegerValue; }
        public override string ToString() { return IntegerValue.ToString(); }
        public int Compare(ElementId other) { return IntegerValue.CompareTo(other.IntegerValue); }
        public int CompareTo(ElementId other) { return IntegerValue.CompareTo(other.IntegerValue); }
        public static bool operator ==(ElementId a, ElementId b) { return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b); }
        public static bool operator !=(ElementId a, ElementId b) { return !(a == b); }
    }

    public enum StorageType { None, Integer, Double, String, ElementId }

    public partial class Definition
    {
        internal Definition(string name) { Name = name; }
        public string Name { get; }
    }

    public partial class InternalDefinition : Definition
    {
        internal InternalDefinition(string name, BuiltInParameter bip) : base(name) { BuiltInParameter = bip; }
        public BuiltInParameter BuiltInParameter { get; }
    }

    public partial class Parameter
    {
        internal Parameter(Element owner, string name, BuiltInParameter bip, StorageType type, object value, bool readOnly)
        {
            Element = owner;
            Definition = new InternalDefinition(name, bip) { Owner = this };
            StorageType = type;
            Value = value;
            IsReadOnly = readOnly;
        }
        public Element Element { get; }
        public Definition Definition { get; }
        public StorageType StorageType { get; }
        public bool IsReadOnly { get; internal set; }
        public bool HasValue { get { return Value != null; } }
        public bool IsShared { get; internal set; }
        /// <summary>
        /// A parameter that is not shared gets its list position plus one as its id here, whereas
        /// Revit gives a built-in parameter the negative id of its BuiltInParameter value.
        /// </summary>
        public ElementId Id { get { return SharedElementId() ?? new ElementId(Element.ParameterList.IndexOf(this) + 1); } }
        internal object Value;

        public string AsString() { return StorageType == StorageType.String ? (string)Value : null; }
        public double AsDouble() { return StorageType == StorageType.Double && Value != null ? (double)Value : 0.0; }
        public int AsInteger() { return StorageType == StorageType.Integer && Value != null ? (int)Value : 0; }
        public ElementId AsElementId() { return StorageType == StorageType.ElementId && Value != null ? (ElementId)Value : ElementId.InvalidElementId; }
        public string AsValueString()
        {
            switch (StorageType)
            {
                // A double is printed as the raw internal number in invariant culture, with no
                // unit formatting, unlike Revit, which formats it in the project's display units.
                case StorageType.Double: return Value == null ? null : ((double)Value).ToString(System.Globalization.CultureInfo.InvariantCulture);
                case StorageType.Integer: return Value == null ? null : Value.ToString();
                case StorageType.ElementId:
                    var e = Element.Document.GetElement(AsElementId());
                    return e == null ? null : e.Name;
                default: return (string)Value;
            }
        }

        bool SetValue(StorageType type, object value)
        {
            if (IsReadOnly) throw new InvalidOperationException("The parameter is read-only.");
            if (type != StorageType) throw new ArgumentException("The parameter's storage type is " + StorageType);
            Element.Document.CheckModifiable();
            Value = value;
            return true;
        }
        public bool Set(string value) { return SetValue(StorageType.String, value); }
        public bool Set(double value) { return SetValue(StorageType.Double, value); }
        public bool Set(int value) { return SetValue(StorageType.Integer, value); }
        public bool Set(ElementId value) { return SetValue(StorageType.ElementId, value); }
        public bool SetValueString(string value)
        {
            switch (StorageType)
            {
                // The text is parsed as a plain number in internal units, unlike Revit, which
                // reads it in the project's display units; an ElementId parameter gives false
                // without parsing.
                case StorageType.Double: return Set(double.Parse(value, System.Globalization.CultureInfo.InvariantCulture));
                case StorageType.Integer: return Set(int.Parse(value));
                case StorageType.String: return Set(value);
                default: return false;
            }
        }
    }

    public partial class ParameterSet : IEnumerable<Parameter>
    {
        readonly List<Parameter> list;
        internal ParameterSet(List<Parameter> list) { this.list = list; }
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public IEnumerator<Parameter> GetEnumerator() { return new ParameterSetIterator(list); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class Category
    {
        internal Category(BuiltInCategory bic, string name) { BuiltInCategory = bic; Name = name; }
        internal BuiltInCategory BuiltInCategory { get; }
        public string Name { get; }
        public ElementId Id { get { return new ElementId((int)BuiltInCategory); } }
        public override bool Equals(object obj) { var c = obj as Category; return c != null && c.Name == Name; }
        public override int GetHashCode() { return Name.GetHashCode(); }
    }

    public partial class Element
    {
        public Element() { }
        public Document Document { get; internal set; }
        public ElementId Id { get; internal set; }
        /// <summary>
        /// The unique id is built from the integer id, unlike Revit's unique id, which joins a GUID
        /// with the element id in hex.
        /// </summary>
        public string UniqueId { get { return "stand-in-" + Id.IntegerValue; } }
        internal string name = "";
        public virtual string Name { get { return name; } set { Document.CheckModifiable(); if (string.IsNullOrEmpty(value)) throw new ArgumentException("The name cannot be empty."); name = value; } }
        public Category Category { get; internal set; }
        public ElementId LevelId { get; set; } = ElementId.InvalidElementId;
        public ElementId OwnerViewId { get; internal set; } = ElementId.InvalidElementId;
        internal ElementId TypeId = ElementId.InvalidElementId;
        public ElementId GetTypeId() { return TypeId; }
        public bool IsValidObject { get { return Document != null && Document.GetElement(Id) == this; } }
        /// <summary>The model file's other attributes of this element, kept and written back.</summary>
        internal readonly Dictionary<string, string> Attributes = new Dictionary<string, string>();
        internal readonly List<Parameter> ParameterList = new List<Parameter>();
        public ParameterSet Parameters { get { return new ParameterSet(ParameterList); } }

        public Parameter get_Parameter(string name) { return ParameterList.FirstOrDefault(p => p.Definition.Name == name); }
        public Parameter get_Parameter(BuiltInParameter bip)
        {
            return ParameterList.FirstOrDefault(p => ((InternalDefinition)p.Definition).BuiltInParameter == bip);
        }
        public Parameter get_Parameter(Definition definition) { return get_Parameter(definition.Name); }
        public Parameter LookupParameter(string name) { return get_Parameter(name); }

        /// <summary>Adds a parameter to this element (used when loading a model file and by element creation).</summary>
        internal Parameter AddParameter(string name, BuiltInParameter bip, StorageType type, object value, bool readOnly)
        {
            var p = new Parameter(this, name, bip, type, value, readOnly);
            ParameterList.Add(p);
            return p;
        }

        internal string Attr(string key) { string v; return Attributes.TryGetValue(key, out v) ? v : null; }
        internal virtual void Loaded() { }
    }

    public partial class ElementSet : IEnumerable<Element>
    {
        readonly List<Element> list = new List<Element>();
        public ElementSet() { }
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public bool Insert(Element e) { if (Contains(e)) return false; list.Add(e); return true; }
        public bool Contains(Element e) { return list.Any(x => x.Id == e.Id); }
        public int Erase(Element e) { return list.RemoveAll(x => x.Id == e.Id); }
        public void Clear() { list.Clear(); }
        // Over a copy, as Revit's set lets a caller erase members while it goes through them.
        public IEnumerator<Element> GetEnumerator() { return list.ToList().GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
        public ElementSetIterator ForwardIterator() { return new ElementSetIterator(list); }
    }

    public partial class ElementSetIterator : System.Collections.IEnumerator
    {
        readonly List<Element> list; int i = -1;
        internal ElementSetIterator(List<Element> list) { this.list = list; }
        public object Current { get { return list[i]; } }
        public bool MoveNext() { return ++i < list.Count; }
        public void Reset() { i = -1; }
    }

    public partial class ElementType : Element { }
}

namespace Autodesk.Revit.DB
{
    public partial class Element
    {
        /// <summary>Other child nodes of the element in the model file, kept and written back.</summary>
        internal readonly List<System.Xml.Linq.XElement> Children = new List<System.Xml.Linq.XElement>();
        /// <summary>Called before the element is written to the model file.</summary>
        internal virtual void Saving() { }
    }
}
