// Part of the Revit stand-in: reads and writes the host example's hand-written XML model file, and tells what a
// run changed. Revit keeps its models in .rvt files; this plain XML takes their place here.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB;

namespace StandIn
{
    public static class ModelFile
    {
        static readonly string[] Known = { "id", "class", "name", "category", "level", "type", "owner", "point", "rotation", "curve" };
        static string F(double d) { return d.ToString("R", CultureInfo.InvariantCulture); }
        static string P(XYZ p) { return F(p.X) + "," + F(p.Y) + "," + F(p.Z); }
        // The classes that have one fixed category in Revit: an element of one gets it when the model file names none.
        static readonly Dictionary<string, BuiltInCategory> FixedCategory = new Dictionary<string, BuiltInCategory> {
            { "Level", BuiltInCategory.OST_Levels }, { "Wall", BuiltInCategory.OST_Walls }, { "Floor", BuiltInCategory.OST_Floors },
            { "Room", BuiltInCategory.OST_Rooms }, { "Space", BuiltInCategory.OST_MEPSpaces }, { "ViewSheet", BuiltInCategory.OST_Sheets },
            { "Phase", BuiltInCategory.OST_Phases }, { "ProjectInfo", BuiltInCategory.OST_ProjectInformation },
            { "RevitLinkInstance", BuiltInCategory.OST_RvtLinks }, { "ElectricalSystem", BuiltInCategory.OST_ElectricalCircuit } };
        static XYZ ParseXYZ(string s) { return Autodesk.Revit.UI.Selection.Selection.ParseXYZ(s); }
        static ElementId Id(string s) { return s == null ? ElementId.InvalidElementId : new ElementId(int.Parse(s)); }

        public static Document Load(string path, Autodesk.Revit.ApplicationServices.Application app)
        {
            var root = XElement.Load(path);
            var doc = new Document { Application = app };
            doc.Title = (string)root.Attribute("title") ?? System.IO.Path.GetFileNameWithoutExtension(path);
            doc.PathName = (string)root.Attribute("path") ?? "";
            // The family attribute alone marks a family document here, whereas in Revit a family
            // is its own .rfa file.
            doc.IsFamilyDocument = (string)root.Attribute("family") == "true";
            Restore(doc, root);
            doc.activeViewId = Id((string)root.Attribute("activeView"));
            foreach (var s in ((string)root.Attribute("selection") ?? "").Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries))
                doc.SelectedIds.Add(new ElementId(int.Parse(s)));
            // Each pick element is queued so that later selection calls take their answers from
            // the file, where Revit would wait for the user to click in the model.
            foreach (var pick in root.Elements("pick")) doc.ScriptedPicks.Enqueue(pick);
            doc.IsModified = false;
            app.Documents.Insert(doc);
            if (app.ActiveDocument == null) app.ActiveDocument = doc;
            // A linked model: its link type names the model file (file="..", beside this one) that Revit would open with it.
            foreach (var file in root.Elements("element").Select(x => (string)x.Attribute("file")).Where(f => f != null))
                Load(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path)), file), app);
            return doc;
        }

        static Type ClassOf(string name)
        {
            return typeof(Element).Assembly.GetTypes().FirstOrDefault(t => t.Name == name && typeof(Element).IsAssignableFrom(t)) ?? typeof(Element);
        }

        /// <summary>Replaces the document's elements by those of the given XML (a model file or a snapshot).</summary>
        public static void Restore(Document doc, XElement root)
        {
            doc.elements.Clear();
            foreach (var x in root.Elements("element"))
            {
                var e = (Element)Activator.CreateInstance(ClassOf((string)x.Attribute("class") ?? "Element"));
                var cat = (string)x.Attribute("category");
                // Each element keeps the id written in the model file, whereas Revit assigns
                // element ids itself and offers no way to choose one.
                doc.Insert(e, (int)x.Attribute("id"), (string)x.Attribute("name"), null);
                if (cat != null) e.Category = Categories.Find(cat);
                else if (FixedCategory.ContainsKey(e.GetType().Name)) e.Category = Categories.Get(FixedCategory[e.GetType().Name]);
                e.LevelId = Id((string)x.Attribute("level"));
                e.TypeId = Id((string)x.Attribute("type"));
                e.OwnerViewId = Id((string)x.Attribute("owner"));
                if (x.Attribute("point") != null)
                    e.location = new LocationPoint { owner = e, point = ParseXYZ((string)x.Attribute("point")), Rotation = (double?)x.Attribute("rotation") ?? 0 };
                if (x.Attribute("curve") != null)
                {
                    var ends = ((string)x.Attribute("curve")).Split(' ');
                    e.location = new LocationCurve { owner = e, curve = Line.CreateBound(ParseXYZ(ends[0]), ParseXYZ(ends[1])) };
                }
                foreach (var a in x.Attributes().Where(a => !Known.Contains(a.Name.LocalName)))
                    e.Attributes[a.Name.LocalName] = a.Value;
                var box = x.Element("box");
                if (box != null)
                {
                    e.box = new BoundingBoxXYZ { Min = ParseXYZ((string)box.Attribute("min")), Max = ParseXYZ((string)box.Attribute("max")) };
                    e.boxAt = box.Attribute("at") != null ? ParseXYZ((string)box.Attribute("at")) : (e.location as LocationPoint)?.point;
                }
                foreach (var p in x.Elements("param"))
                {
                    var type = (StorageType)Enum.Parse(typeof(StorageType), (string)p.Attribute("type") ?? "String");
                    BuiltInParameter bip;
                    if (!Enum.TryParse((string)p.Attribute("bip") ?? "", out bip)) bip = BuiltInParameter.INVALID;
                    var v = (string)p.Attribute("value");
                    object value = v == null ? null
                        : type == StorageType.Double ? double.Parse(v, CultureInfo.InvariantCulture)
                        : type == StorageType.Integer ? int.Parse(v)
                        : type == StorageType.ElementId ? new ElementId(int.Parse(v))
                        : (object)v;
                    var prm = e.AddParameter((string)p.Attribute("name"), bip, type, value, (string)p.Attribute("readonly") == "true");
                    prm.IsShared = (string)p.Attribute("shared") == "true";
                    prm.guid = (string)p.Attribute("guid");
                }
                foreach (var child in x.Elements().Where(c => c.Name != "param" && c.Name != "box")) e.Children.Add(new XElement(child));
            }
            foreach (var e in doc.elements.Values) e.Loaded();
        }

        /// <summary>The document as model-file XML.</summary>
        public static XElement Save(Document doc)
        {
            var root = new XElement("model", new XAttribute("title", doc.Title), new XAttribute("path", doc.PathName));
            if (doc.IsFamilyDocument) root.Add(new XAttribute("family", "true"));
            if (doc.activeViewId != ElementId.InvalidElementId) root.Add(new XAttribute("activeView", doc.activeViewId.IntegerValue));
            if (doc.SelectedIds.Count > 0) root.Add(new XAttribute("selection", string.Join(" ", doc.SelectedIds.Select(i => i.IntegerValue))));
            foreach (var e in doc.elements.Values)
            {
                e.Saving();
                var x = new XElement("element", new XAttribute("id", e.Id.IntegerValue), new XAttribute("class", e.GetType().Name));
                if (e.Name != "") x.Add(new XAttribute("name", e.Name));
                if (e.Category != null) x.Add(new XAttribute("category", e.Category.BuiltInCategory != BuiltInCategory.INVALID ? e.Category.BuiltInCategory.ToString() : e.Category.Name));
                if (e.LevelId != ElementId.InvalidElementId) x.Add(new XAttribute("level", e.LevelId.IntegerValue));
                if (e.TypeId != ElementId.InvalidElementId) x.Add(new XAttribute("type", e.TypeId.IntegerValue));
                if (e.OwnerViewId != ElementId.InvalidElementId) x.Add(new XAttribute("owner", e.OwnerViewId.IntegerValue));
                var lp = e.location as LocationPoint;
                var lc = e.location as LocationCurve;
                if (lp != null) { x.Add(new XAttribute("point", P(lp.point))); if (lp.Rotation != 0) x.Add(new XAttribute("rotation", F(lp.Rotation))); }
                if (lc != null) x.Add(new XAttribute("curve", P(lc.curve.GetEndPoint(0)) + " " + P(lc.curve.GetEndPoint(1))));
                foreach (var a in e.Attributes) x.Add(new XAttribute(a.Key, a.Value));
                if (e.box != null)
                {
                    var bx = new XElement("box", new XAttribute("min", P(e.box.Min)), new XAttribute("max", P(e.box.Max)));
                    if (e.boxAt != null) bx.Add(new XAttribute("at", P(e.boxAt)));
                    x.Add(bx);
                }
                foreach (var p in e.ParameterList)
                {
                    var px = new XElement("param", new XAttribute("name", p.Definition.Name), new XAttribute("type", p.StorageType));
                    var bip = ((InternalDefinition)p.Definition).BuiltInParameter;
                    if (bip != BuiltInParameter.INVALID) px.Add(new XAttribute("bip", bip));
                    if (p.Value != null)
                        px.Add(new XAttribute("value", p.Value is double ? F((double)p.Value) : p.Value.ToString()));
                    if (p.IsReadOnly) px.Add(new XAttribute("readonly", "true"));
                    if (p.IsShared) px.Add(new XAttribute("shared", "true"));
                    if (p.guid != null) px.Add(new XAttribute("guid", p.guid));
                    x.Add(px);
                }
                foreach (var c in e.Children) x.Add(new XElement(c));
                root.Add(x);
            }
            return root;
        }

        /// <summary>What changed between two saves of a model: elements added and removed, parameters and names changed.</summary>
        public static List<string> Changes(XElement before, XElement after)
        {
            var lines = new List<string>();
            Func<XElement, Dictionary<string, XElement>> byId = r => r.Elements("element").ToDictionary(e => (string)e.Attribute("id"));
            var b = byId(before); var a = byId(after);
            Func<XElement, string> describe = e => (string)e.Attribute("class") + " " + (string)e.Attribute("id") + " \"" + (string)e.Attribute("name") + "\"";
            foreach (var kv in a.Where(kv => !b.ContainsKey(kv.Key)))
            {
                var cls = (string)kv.Value.Attribute("class");
                lines.Add((cls == "ViewSheet" ? "sheet made: " : cls.StartsWith("View") ? "view made: " : "added: ") + describe(kv.Value));
            }
            foreach (var kv in b.Where(kv => !a.ContainsKey(kv.Key))) lines.Add("removed: " + describe(kv.Value));
            foreach (var kv in a.Where(kv => b.ContainsKey(kv.Key)))
            {
                var old = b[kv.Key];
                foreach (var attr in kv.Value.Attributes().Concat(old.Attributes()).Select(x => x.Name).Distinct())
                    if ((string)old.Attribute(attr) != (string)kv.Value.Attribute(attr))
                        lines.Add("changed: " + describe(kv.Value) + " " + attr + ": " + ((string)old.Attribute(attr) ?? "(none)") + " -> " + ((string)kv.Value.Attribute(attr) ?? "(none)"));
                Func<XElement, Dictionary<string, string>> pars = e => e.Elements("param").GroupBy(p => (string)p.Attribute("name")).ToDictionary(g => g.Key, g => (string)g.First().Attribute("value"));
                var pb = pars(old); var pa = pars(kv.Value);
                foreach (var p in pa.Keys.Union(pb.Keys))
                {
                    string vb, va;
                    pb.TryGetValue(p, out vb); pa.TryGetValue(p, out va);
                    if (vb != va) lines.Add("changed: " + describe(kv.Value) + " parameter " + p + ": " + (vb ?? "(none)") + " -> " + (va ?? "(none)"));
                }
                var boxB = old.Element("box")?.ToString(); var boxA = kv.Value.Element("box")?.ToString();
                if (boxB != boxA) lines.Add("changed: " + describe(kv.Value) + " box");
                // The element's other children (family parameters, family types and their values, bindings, ...), by kind and name.
                Func<XElement, string> key = c => c.Name + ((string)c.Attribute("name") == null ? "" : " " + (string)c.Attribute("name"));
                Func<XElement, Dictionary<string, string>> kids = e => e.Elements().Where(c => c.Name != "param" && c.Name != "box")
                    .SelectMany(c => new[] { c }.Concat(c.Elements()).Select(d => new { k = d == c ? key(c) : key(c) + " " + key(d), d }))
                    .GroupBy(k => k.k).ToDictionary(g => g.Key, g => string.Join(" ", g.First().d.Attributes().Select(x => x.Name + "=" + x.Value)));
                var kb = kids(old); var ka = kids(kv.Value);
                foreach (var k in ka.Keys.Union(kb.Keys))
                {
                    string vb, va;
                    kb.TryGetValue(k, out vb); ka.TryGetValue(k, out va);
                    if (vb != va) lines.Add("changed: " + describe(kv.Value) + " " + k + ": " + (vb ?? "(none)") + " -> " + (va ?? "(none)"));
                }
            }
            return lines;
        }
    }
}
