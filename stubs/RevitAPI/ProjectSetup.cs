// Stand-in for Revit's members that Project Setup calls (RevitAPI.dll): sheets with title blocks and placeholders,
// plan/drafting view creation, view templates, dependent views, crop boxes, copying elements between documents,
// linked models (open documents titled as the link type is named; ModelFile opens a link type's file="..."), rooms,
// spaces, phases and room tags. Settings are kept as attributes of the element in the model file.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;

namespace Autodesk.Revit.DB
{
    public enum ViewDuplicateOption { Duplicate, AsDependent, WithDetailing }
    public enum DisplayUnit { IMPERIAL, METRIC }
    public partial class CopyPasteOptions { }
    public partial class Phase : Element { }
    public partial class ModelPath
    {
        /// <summary>The server of a server-based central model (RSN://server/...); empty for a file path.</summary>
        public string CentralServerPath { get { return path.StartsWith("RSN://") ? path.Substring(6).Split('/')[0] : ""; } }
    }

    public partial class Document
    {
        public DisplayUnit DisplayUnitSystem
        {
            get { var d = GetUnits().GetDisplayUnitType(); return d <= DisplayUnitType.DUT_MILLIMETERS || d == DisplayUnitType.DUT_METERS_CENTIMETERS || d == DisplayUnitType.DUT_DECIMETERS ? DisplayUnit.METRIC : DisplayUnit.IMPERIAL; }
        }
        public FamilySymbolSet TitleBlocks
        {
            get { var s = new FamilySymbolSet(); foreach (var f in AllElements.OfType<FamilySymbol>().Where(f => f.Category != null && f.Category.BuiltInCategory == BuiltInCategory.OST_TitleBlocks)) s.Insert(f); return s; }
        }
        internal string UniqueName(string name, Func<int, string> nth)
        {
            if (!AllElements.Any(e => e is View && e.Name == name)) return name;
            int n = 1;
            while (AllElements.Any(e => e is View && e.Name == nth(n))) n++;
            return nth(n);
        }
        /// <summary>The open document a link instance or link type shows (by the type's name).</summary>
        internal Document LinkDocument(Element link)
        {
            var type = link is RevitLinkType ? link : GetElement(link.GetTypeId());
            return type == null || Application == null ? null : Application.Documents.FirstOrDefault(d => d != this && d.Title == type.Name);
        }
    }

    public partial class FamilySymbolSet : IEnumerable<FamilySymbol>
    {
        readonly List<FamilySymbol> list = new List<FamilySymbol>();
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public bool Insert(FamilySymbol f) { if (list.Contains(f)) return false; list.Add(f); return true; }
        public IEnumerator<FamilySymbol> GetEnumerator() { return list.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class View
    {
        void SetAttr(string key, string value) { Document.CheckModifiable(); Attributes[key] = value; }
        static string P(XYZ p) { return string.Join(",", new[] { p.X, p.Y, p.Z }.Select(d => d.ToString("R", CultureInfo.InvariantCulture))); }
        public Level Level { get { return GenLevel; } }
        /// <summary>A view's name is its View Name parameter when it has one.</summary>
        public override string Name
        {
            get { var p = get_Parameter(BuiltInParameter.VIEW_NAME); return p == null ? name : p.AsString(); }
            set { base.Name = value; var p = get_Parameter(BuiltInParameter.VIEW_NAME); if (p != null) p.Set(value); }
        }
        public ElementId ViewTemplateId
        {
            get { return new ElementId(int.Parse(Attr("viewTemplate") ?? "-1")); }
            set { SetAttr("viewTemplate", value.IntegerValue.ToString()); }
        }
        /// <summary>Copies the template's settings (scale, detail level, discipline, style) and its writable parameters of the same name.</summary>
        public void ApplyViewTemplateParameters(View template)
        {
            Document.CheckModifiable();
            foreach (var k in new[] { "scale", "detailLevel", "discipline", "displayStyle" }) if (template.Attr(k) != null) Attributes[k] = template.Attr(k);
            foreach (var tp in template.ParameterList)
            {
                var p = get_Parameter(tp.Definition.Name);
                if (p != null && !p.IsReadOnly && p.StorageType == tp.StorageType && tp.Definition.Name != "View Name") p.Value = tp.Value;
            }
        }
        public BoundingBoxXYZ CropBox
        {
            get { var b = get_BoundingBox(null) ?? new BoundingBoxXYZ(); return Attr("cropMin") == null ? b : new BoundingBoxXYZ { Min = UI.Selection.Selection.ParseXYZ(Attr("cropMin")), Max = UI.Selection.Selection.ParseXYZ(Attr("cropMax")) }; }
            set { SetAttr("cropMin", P(value.Min)); SetAttr("cropMax", P(value.Max)); }
        }
        /// <summary>A copy of the view (a dependent one names its primary view: attribute primary, Revisions.cs).</summary>
        public ElementId Duplicate(ViewDuplicateOption option)
        {
            // Any view is duplicated with any option here, whereas Revit throws when a view cannot
            // be duplicated that way, for example a sheet or a schedule as a dependent.
            var name = option == ViewDuplicateOption.AsDependent ? Document.UniqueName("Dependent on " + Name, n => "Dependent (" + n + ") on " + Name)
                : Document.UniqueName(Name + " Copy 1", n => Name + " Copy " + n);
            var v = (View)Activator.CreateInstance(GetType());
            Document.AddElement(v, name, Category == null ? (BuiltInCategory?)null : Category.BuiltInCategory);
            v.LevelId = LevelId; v.TypeId = TypeId; v.box = box;
            foreach (var a in Attributes) v.Attributes[a.Key] = a.Value;
            foreach (var p in ParameterList) v.AddParameter(p.Definition.Name, ((InternalDefinition)p.Definition).BuiltInParameter, p.StorageType, p.Value, p.IsReadOnly);
            if (option == ViewDuplicateOption.AsDependent) v.Attributes["primary"] = Id.IntegerValue.ToString();
            var dep = v.get_Parameter(BuiltInParameter.VIEW_DEPENDENCY);
            if (dep != null) dep.Value = option == ViewDuplicateOption.AsDependent ? "Dependent on " + Name : "Independent";
            var vn = v.get_Parameter(BuiltInParameter.VIEW_NAME);
            if (vn != null) vn.Value = name;
            if (option == ViewDuplicateOption.WithDetailing)
                foreach (var e in Document.AllElements.Where(e => e.OwnerViewId == Id && !(e is View)).ToList())
                    ElementTransformUtils.CopyOne(Document, e, Document).OwnerViewId = v.Id;
            return v.Id;
        }
        /// <summary>The parameters Revit gives a new view.</summary>
        internal T Made<T>(T v, ViewType type) where T : View
        {
            v.Attributes["viewType"] = type.ToString();
            v.AddParameter("View Name", BuiltInParameter.VIEW_NAME, StorageType.String, v.Name, false);
            v.AddParameter("Title on Sheet", BuiltInParameter.VIEW_DESCRIPTION, StorageType.String, "", false);
            v.AddParameter("Dependency", BuiltInParameter.VIEW_DEPENDENCY, StorageType.String, "Independent", true);
            v.AddParameter("Sheet Number", BuiltInParameter.VIEWPORT_SHEET_NUMBER, StorageType.String, "", true);
            if (type != ViewType.DraftingView)
            {
                v.AddParameter("Scope Box", BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP, StorageType.ElementId, ElementId.InvalidElementId, false);
                v.AddParameter("Phase", BuiltInParameter.VIEW_PHASE, StorageType.ElementId, Document.AllElements.OfType<Phase>().Select(p => p.Id).LastOrDefault() ?? ElementId.InvalidElementId, false);
                v.AddParameter("Phase Filter", BuiltInParameter.VIEW_PHASE_FILTER, StorageType.ElementId, ElementId.InvalidElementId, false);
            }
            return v;
        }
    }

    public partial class ViewPlan
    {
        public static ViewPlan Create(Document document, ElementId viewFamilyTypeId, ElementId levelId)
        {
            var type = document.GetElement(viewFamilyTypeId) as ViewFamilyType;
            var level = document.GetElement(levelId) as Level;
            if (type == null || level == null) throw new ArgumentException("Not a view family type and a level.");
            var vt = type.ViewFamily == ViewFamily.FloorPlan ? ViewType.FloorPlan : type.ViewFamily == ViewFamily.CeilingPlan ? ViewType.CeilingPlan
                : type.ViewFamily == ViewFamily.AreaPlan ? ViewType.AreaPlan : type.ViewFamily == ViewFamily.StructuralPlan ? ViewType.EngineeringPlan : ViewType.Undefined;
            if (vt == ViewType.Undefined) throw new ArgumentException("The view family type is not of a plan.");
            var v = document.AddElement(new ViewPlan(), document.UniqueName(level.Name, n => level.Name + "(" + n + ")"), BuiltInCategory.OST_Views);
            v.TypeId = viewFamilyTypeId; v.LevelId = levelId;
            return v.Made(v, vt);
        }
    }

    public partial class ViewSheet
    {
        public string SheetNumber
        {
            get { var p = get_Parameter(BuiltInParameter.SHEET_NUMBER); return p == null ? Attr("number") : p.AsString(); }
            set
            {
                if (Document.AllElements.OfType<ViewSheet>().Any(s => s != this && s.SheetNumber == value)) throw new ArgumentException("Sheet number is already in use.");
                var p = get_Parameter(BuiltInParameter.SHEET_NUMBER);
                if (p != null) p.Set(value); else { Document.CheckModifiable(); Attributes["number"] = value; }
            }
        }
        /// <summary>A sheet's name is its Sheet Name parameter when it has one.</summary>
        public override string Name
        {
            get { var p = get_Parameter(BuiltInParameter.SHEET_NAME); return p == null ? name : p.AsString(); }
            set { base.Name = value; var p = get_Parameter(BuiltInParameter.SHEET_NAME); if (p != null) p.Set(value); }
        }
        public bool IsPlaceholder { get { var p = get_Parameter(BuiltInParameter.SHEET_IS_PLACEHOLDER); return p != null && p.AsInteger() == 1; } }
        public static ViewSheet Create(Document document, ElementId titleBlockTypeId)
        {
            var s = CreatePlaceholder(document);
            s.get_Parameter(BuiltInParameter.SHEET_IS_PLACEHOLDER).Value = 0;
            s.AddTitleBlock(titleBlockTypeId);
            return s;
        }
        public static ViewSheet CreatePlaceholder(Document document)
        {
            int n = 101;
            while (document.AllElements.OfType<ViewSheet>().Any(x => x.SheetNumber == "A" + n)) n++;
            var s = document.AddElement(new ViewSheet(), "Unnamed", BuiltInCategory.OST_Sheets);
            s.Attributes["viewType"] = ViewType.DrawingSheet.ToString();
            s.AddParameter("Sheet Number", BuiltInParameter.SHEET_NUMBER, StorageType.String, "A" + n, false);
            s.AddParameter("Sheet Name", BuiltInParameter.SHEET_NAME, StorageType.String, "Unnamed", false);
            s.AddParameter("Placeholder", BuiltInParameter.SHEET_IS_PLACEHOLDER, StorageType.Integer, 1, true);
            s.AddParameter("Appears In Sheet List", BuiltInParameter.SHEET_SCHEDULED, StorageType.Integer, 1, false);
            return s;
        }
        public void ConvertToRealSheet(ElementId titleBlockTypeId)
        {
            if (!IsPlaceholder) throw new ArgumentException("The sheet is not a placeholder.");
            Document.CheckModifiable();
            get_Parameter(BuiltInParameter.SHEET_IS_PLACEHOLDER).Value = 0;
            AddTitleBlock(titleBlockTypeId);
        }
        void AddTitleBlock(ElementId typeId)
        {
            if (typeId == null || typeId == ElementId.InvalidElementId) return;
            var tb = Document.AddElement(new FamilyInstance(), Document.GetElement(typeId).Name, BuiltInCategory.OST_TitleBlocks);
            tb.TypeId = typeId; tb.OwnerViewId = Id;
        }
    }

    public partial class LinkElementId
    {
        public LinkElementId(ElementId hostElementId) { HostElementId = hostElementId; LinkInstanceId = LinkedElementId = ElementId.InvalidElementId; }
        public LinkElementId(ElementId linkInstanceId, ElementId linkedElementId) { LinkInstanceId = linkInstanceId; LinkedElementId = linkedElementId; HostElementId = ElementId.InvalidElementId; }
        public ElementId HostElementId { get; }
        public ElementId LinkInstanceId { get; }
        public ElementId LinkedElementId { get; }
    }

    public static partial class ElementTransformUtils
    {
        /// <summary>Copies elements to another document (their family and type come along, matched by name when already there).</summary>
        public static ICollection<ElementId> CopyElements(Document source, ICollection<ElementId> ids, Document destination, Transform transform, CopyPasteOptions options)
        {
            // The transform and the paste options are ignored, so each copy keeps the source
            // element's location, whereas Revit moves every copy by the transform.
            destination.CheckModifiable();
            return ids.Select(id => CopyOne(source, source.GetElement(id), destination).Id).ToList();
        }
        internal static Element CopyOne(Document src, Element e, Document dst)
        {
            // A document has one Project Information: a copied one gives its values to it.
            var info = e is ProjectInfo && src != dst ? dst.AllElements.OfType<ProjectInfo>().FirstOrDefault() : null;
            if (info != null)
            {
                foreach (var p in e.ParameterList)
                    if (info.get_Parameter(p.Definition.Name) != null) info.get_Parameter(p.Definition.Name).Value = p.Value;
                    else info.AddParameter(p.Definition.Name, ((InternalDefinition)p.Definition).BuiltInParameter, p.StorageType, p.Value, p.IsReadOnly);
                return info;
            }
            var c = (Element)Activator.CreateInstance(e.GetType());
            dst.AddElement(c, e.Name, e.Category == null ? (BuiltInCategory?)null : e.Category.BuiltInCategory);
            foreach (var a in e.Attributes) c.Attributes[a.Key] = a.Value;
            foreach (var p in e.ParameterList) c.AddParameter(p.Definition.Name, ((InternalDefinition)p.Definition).BuiltInParameter, p.StorageType, p.Value, p.IsReadOnly);
            c.box = e.box; c.boxAt = e.boxAt;
            var lp = e.location as LocationPoint;
            if (lp != null) c.location = new LocationPoint { owner = c, point = lp.Point, Rotation = lp.Rotation };
            if (src == dst) { c.LevelId = e.LevelId; c.TypeId = e.TypeId; return c; }
            var level = src.GetElement(e.LevelId);
            if (level != null) c.LevelId = dst.AllElements.OfType<Level>().Where(l => l.Name == level.Name).Select(l => l.Id).FirstOrDefault() ?? ElementId.InvalidElementId;
            Func<Element, ElementId> match = r => r == null ? ElementId.InvalidElementId
                : (dst.AllElements.FirstOrDefault(x => x.GetType() == r.GetType() && x.Name == r.Name) ?? CopyOne(src, r, dst)).Id;
            c.TypeId = match(src.GetElement(e.TypeId));
            if (e.Attr("family") != null) c.Attributes["family"] = match(src.GetElement(new ElementId(int.Parse(e.Attr("family"))))).IntegerValue.ToString();
            return c;
        }
    }

    /// <summary>Room or space: level, limits and number.</summary>
    public partial class SpatialElement : Element
    {
        double D(string key) { return double.Parse(Attr(key) ?? "0", CultureInfo.InvariantCulture); }
        void D(string key, double v) { Document.CheckModifiable(); Attributes[key] = v.ToString("R", CultureInfo.InvariantCulture); }
        public Level Level { get { return Document.GetElement(LevelId) as Level; } }
        /// <summary>The name is the Name parameter (ROOM_NAME) when there is one.</summary>
        public override string Name
        {
            get { var p = get_Parameter(BuiltInParameter.ROOM_NAME); return p == null ? name : p.AsString(); }
            set { base.Name = value; var p = get_Parameter(BuiltInParameter.ROOM_NAME); if (p != null) p.Set(value); }
        }
        public Level UpperLimit
        {
            get { return Document.GetElement(new ElementId(int.Parse(Attr("upperLimit") ?? "-1"))) as Level; }
            set { Document.CheckModifiable(); Attributes["upperLimit"] = value.Id.IntegerValue.ToString(); }
        }
        public double BaseOffset { get { return D("baseOffset"); } set { D("baseOffset", value); } }
        public double LimitOffset { get { return D("limitOffset"); } set { D("limitOffset", value); } }
        public string Number
        {
            get { var p = get_Parameter(BuiltInParameter.ROOM_NUMBER); return p == null ? null : p.AsString(); }
            set { var p = get_Parameter(BuiltInParameter.ROOM_NUMBER); if (p != null) p.Set(value); else AddParameter("Number", BuiltInParameter.ROOM_NUMBER, StorageType.String, value, false); }
        }
        /// <summary>A new room or space: number (next free), name, level and the box of the room it stands in.</summary>
        internal static T Make<T>(Document doc, T e, string name, Level level, XYZ at, BuiltInCategory cat) where T : SpatialElement
        {
            int n = 1;
            while (doc.AllElements.OfType<T>().Any(x => x.Number == n.ToString())) n++;
            doc.AddElement(e, name, cat);
            e.AddParameter("Number", BuiltInParameter.ROOM_NUMBER, StorageType.String, n.ToString(), false);
            e.AddParameter("Name", BuiltInParameter.ROOM_NAME, StorageType.String, name, false);
            if (level != null) e.LevelId = level.Id;
            if (at == null) return e;
            e.location = new LocationPoint { owner = e, point = at };
            var box = BoxAt(doc, at);
            if (box != null) { e.box = box; e.boxAt = at; }
            return e;
        }
        /// <summary>The box of the room at the point, in this document or a link (moved by the link's place).</summary>
        static BoundingBoxXYZ BoxAt(Document doc, XYZ p)
        {
            var r = At<Room>(doc, p);
            if (r != null) return r.get_BoundingBox(null);
            foreach (var li in doc.AllElements.OfType<RevitLinkInstance>())
            {
                var ld = doc.LinkDocument(li);
                if (ld == null) continue;
                var o = li.GetTotalTransform().Origin;
                r = At<Room>(ld, p.Subtract(o));
                if (r != null) { var b = r.get_BoundingBox(null); return new BoundingBoxXYZ { Min = b.Min.Add(o), Max = b.Max.Add(o) }; }
            }
            return null;
        }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public enum ConditionType { Heated, Cooled, HeatedAndCooled, Unconditioned, Vented, NaturallyVentedOnly }
    public enum SpaceType { NoSpaceType = -1 }
    public enum LoadUnit { WattsPerSquareFoot, Watts }
    public enum OccupancyUnit { AreaperPerson, NumberOfPeople }

    public partial class Space
    {
        double D(string key) { return double.Parse(Attr(key) ?? "0", CultureInfo.InvariantCulture); }
        void D(string key, double v) { Document.CheckModifiable(); Attributes[key] = v.ToString("R", CultureInfo.InvariantCulture); }
        T E<T>(string key) where T : struct { T v; Enum.TryParse(Attr(key) ?? "", out v); return v; }
        void E(string key, object v) { Document.CheckModifiable(); Attributes[key] = v.ToString(); }
        /// <summary>
        /// Only the space's bounding box is tested, so a point inside the box but outside an
        /// L-shaped space still counts as inside, whereas Revit tests against the space's own
        /// volume.
        /// </summary>
        public bool IsPointInSpace(XYZ p) { var b = get_BoundingBox(null); return b != null && p.X >= b.Min.X && p.X <= b.Max.X && p.Y >= b.Min.Y && p.Y <= b.Max.Y && p.Z >= b.Min.Z - 1e-9 && p.Z <= b.Max.Z; }
        public double CeilingReflectance { get { return D("ceilingReflectance"); } set { D("ceilingReflectance", value); } }
        public double FloorReflectance { get { return D("floorReflectance"); } set { D("floorReflectance", value); } }
        public double WallReflectance { get { return D("wallReflectance"); } set { D("wallReflectance", value); } }
        public double DesignCoolingLoad { get { return D("designCoolingLoad"); } set { D("designCoolingLoad", value); } }
        public double DesignExhaustAirflow { get { return D("designExhaustAirflow"); } set { D("designExhaustAirflow", value); } }
        public double DesignHVACLoadperArea { get { return D("designHVACLoadperArea"); } set { D("designHVACLoadperArea", value); } }
        public double DesignOtherLoadperArea { get { return D("designOtherLoadperArea"); } set { D("designOtherLoadperArea", value); } }
        public double DesignReturnAirflow { get { return D("designReturnAirflow"); } set { D("designReturnAirflow", value); } }
        public double DesignSupplyAirflow { get { return D("designSupplyAirflow"); } set { D("designSupplyAirflow", value); } }
        public double ReturnAirflow { get { return D("returnAirflow"); } set { D("returnAirflow", value); } }
        public double LightingCalculationWorkplane { get { return D("lightingCalculationWorkplane"); } set { D("lightingCalculationWorkplane", value); } }
        public double AreaperPerson { get { return D("areaperPerson"); } set { D("areaperPerson", value); } }
        public double NumberofPeople { get { return D("numberofPeople"); } set { D("numberofPeople", value); } }
        public double DesignPowerLoad { get { return D("designPowerLoad"); } set { D("designPowerLoad", value); } }
        public double LatentHeatGainperPerson { get { return D("latentHeatGainperPerson"); } set { D("latentHeatGainperPerson", value); } }
        public double SensibleHeatGainperPerson { get { return D("sensibleHeatGainperPerson"); } set { D("sensibleHeatGainperPerson", value); } }
        public ConditionType ConditionType { get { return E<ConditionType>("conditionType"); } set { E("conditionType", value); } }
        public SpaceType SpaceType { get { return E<SpaceType>("spaceType"); } set { E("spaceType", value); } }
        public LoadUnit LightingLoadUnit { get { return E<LoadUnit>("lightingLoadUnit"); } set { E("lightingLoadUnit", value); } }
        public LoadUnit PowerLoadUnit { get { return E<LoadUnit>("powerLoadUnit"); } set { E("powerLoadUnit", value); } }
        public OccupancyUnit OccupancyUnit { get { return E<OccupancyUnit>("occupancyUnit"); } set { E("occupancyUnit", value); } }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public partial class Document
    {
        public ViewSheet NewViewSheet(FamilySymbol titleBlock) { return ViewSheet.Create(doc, titleBlock == null ? null : titleBlock.Id); }
        public Space NewSpace(Level level, UV point) { return SpatialElement.Make(doc, new Space(), "Space", level, new XYZ(point.U, point.V, level.Elevation), BuiltInCategory.OST_MEPSpaces); }
        /// <summary>An unplaced room of the phase.</summary>
        public Room NewRoom(Phase phase)
        {
            var r = SpatialElement.Make(doc, new Room(), "Room", null, null, BuiltInCategory.OST_Rooms);
            r.Attributes["phase"] = phase.Id.IntegerValue.ToString();
            return r;
        }
        /// <summary>A space in every room of the level (this model's, and of room-bounding links at the level's height) that has none.</summary>
        public ICollection<ElementId> NewSpaces2(Level level, Phase phase, View view)
        {
            // Phase and view are ignored, and spaces are made only at room location points,
            // whereas Revit makes a space in each enclosed, unoccupied region of the level,
            // whether or not a room stands there.
            var points = doc.AllElements.OfType<Room>().Where(r => r.LevelId == level.Id).Select(r => r.LocationXYZ).ToList();
            foreach (var li in doc.AllElements.OfType<RevitLinkInstance>())
            {
                var type = doc.GetElement(li.GetTypeId()); var ld = doc.LinkDocument(li);
                var rb = type == null ? null : type.get_Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING);
                if (ld == null || rb == null || rb.AsInteger() != 1) continue;
                var o = li.GetTotalTransform().Origin;
                points.AddRange(ld.AllElements.OfType<Room>().Where(r => r.Level != null && Math.Abs(r.Level.Elevation + o.Z - level.Elevation) < 1e-6 && r.LocationXYZ != null).Select(r => r.LocationXYZ.Add(o)));
            }
            var made = new List<ElementId>();
            foreach (var p in points.Where(p => p != null))
                if (!doc.AllElements.OfType<Space>().Any(s => s.LevelId == level.Id && s.IsPointInSpace(new XYZ(p.X, p.Y, level.Elevation))))
                    made.Add(NewSpace(level, new UV(p.X, p.Y)).Id);
            return made;
        }
        public RoomTag NewRoomTag(LinkElementId roomId, UV point, ElementId viewId)
        {
            var t = doc.AddElement(new RoomTag(), "Room Tag", BuiltInCategory.OST_RoomTags);
            t.OwnerViewId = viewId;
            t.Attributes["room"] = (roomId.HostElementId != ElementId.InvalidElementId ? roomId.HostElementId : roomId.LinkedElementId).IntegerValue.ToString();
            if (roomId.LinkInstanceId != ElementId.InvalidElementId) t.Attributes["link"] = roomId.LinkInstanceId.IntegerValue.ToString();
            t.location = new LocationPoint { owner = t, point = new XYZ(point.U, point.V, 0) };
            t.TypeId = doc.AllElements.OfType<FamilySymbol>().Where(s => s.Category != null && s.Category.BuiltInCategory == BuiltInCategory.OST_RoomTags).Select(s => s.Id).FirstOrDefault() ?? ElementId.InvalidElementId;
            return t;
        }
    }
}
