// Stand-in for the Revit members the Parameter Linker calls (RevitAPI.dll / RevitAPIUI.dll): picking several
// elements and elements inside a linked model, and setting the selection through a SelElementSet.
// Scripted picks: <pick kind="object" id="link instance id" linked="element id in the linked model"/> for one
// linked element; <pick kind="objects" ids="5 6"/> (or ids="900/12 900/13" for linked elements) for several.
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB
{
    public partial class Reference
    {
        public ElementId LinkedElementId { get; internal set; } = ElementId.InvalidElementId;
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial class SelElementSet
    {
        public static SelElementSet Create() { return new SelElementSet(); }
    }

    public partial class Selection
    {
        public IList<Reference> PickObjects(ObjectType type, string prompt)
        {
            var pick = NextPick("objects", prompt);
            return ((string)pick.Attribute("ids")).Split(' ').Select(s => Ref(s.Split('/'))).ToList();
        }
        Reference Ref(string[] ids)
        {
            var e = doc.GetElement(new ElementId(int.Parse(ids[0])));
            if (e == null) throw new System.InvalidOperationException("The scripted pick " + ids[0] + " is not an element.");
            var r = new Reference(e);
            if (ids.Length > 1) r.LinkedElementId = new ElementId(int.Parse(ids[1]));
            return r;
        }
    }
}
