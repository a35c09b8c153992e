// Stand-in for Revit's element classes (RevitAPI.dll): levels, views, sheets, families and instances, walls, links,
// rooms, spaces and circuits. Each reads what the model file gives it; members grow with the commands that call them.
using System;
using System.Globalization;

namespace Autodesk.Revit.DB
{
    public partial class Level : Element
    {
        public double Elevation { get { return double.Parse(Attr("elevation") ?? "0", CultureInfo.InvariantCulture); } }
    }

    public enum ViewType
    {
        Undefined, FloorPlan, CeilingPlan, Elevation, ThreeD, Schedule, DrawingSheet, ProjectBrowser, Report,
        DraftingView, Legend, EngineeringPlan, AreaPlan, Section, Detail, CostReport, LoadsReport, PresureLossReport,
        ColumnSchedule, PanelSchedule, Walkthrough, Rendering, SystemBrowser, Internal
    }

    public partial class View : Element
    {
        public ViewType ViewType
        {
            get { ViewType t; return Enum.TryParse(Attr("viewType"), out t) ? t : ViewType.Undefined; }
        }
        public string ViewName { get { return Name; } set { Name = value; } }
        public bool IsTemplate { get { return Attr("template") == "true"; } }
        public Level GenLevel { get { return Document.GetElement(LevelId) as Level; } }
    }

    public partial class View3D : View { }
    public partial class ViewPlan : View { }
    public partial class ViewSection : View { }
    public partial class ViewDrafting : View { }
    public partial class ViewSheet : View { } // SheetNumber: ProjectSetup.cs

    public partial class Family : Element { }

    public partial class FamilySymbol : ElementType
    {
        public Family Family { get { return Document.GetElement(new ElementId(int.Parse(Attr("family") ?? "-1"))) as Family; } }
    }

    public partial class FamilyInstance : Element
    {
        public FamilySymbol Symbol { get { return Document.GetElement(TypeId) as FamilySymbol; } set { TypeAs(value); } }
        public Element Host { get { return Document.GetElement(new ElementId(int.Parse(Attr("host") ?? "-1"))); } }
    }

    public partial class Wall : Element { }

    public partial class RevitLinkInstance : Instance { }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room : SpatialElement { } // Number: SpatialElement (ProjectSetup.cs)
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class Space : SpatialElement { } // Number: SpatialElement (ProjectSetup.cs)
}

namespace Autodesk.Revit.DB.Electrical
{
    public partial class ElectricalSystem : Element { }
}
