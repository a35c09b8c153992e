// Stand-in for Revit's Autodesk.Revit.DB.FilteredElementCollector (RevitAPI.dll): really filters the in-memory model.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class FilteredElementCollector : IEnumerable<Element>
    {
        readonly Document doc;
        IEnumerable<Element> items;
        public FilteredElementCollector(Document document) { doc = document; items = document.AllElements; }
        /// <summary>
        /// Revit's view collector gives the elements visible in the view; this stub chooses them by
        /// level and owner view only, with no check of visibility, crop or view range.
        /// </summary>
        public FilteredElementCollector(Document document, ElementId viewId)
        {
            doc = document;
            var view = document.GetElement(viewId) as View;
            if (view is ViewSchedule) { items = ((ViewSchedule)view).ShownElements(); return; }
            // Elements of the view's level (or of no level) that are not views, plus those owned by the view.
            items = document.AllElements.Where(e => !(e is View) && !(e is ElementType) &&
                (e.OwnerViewId == viewId || (e.OwnerViewId == ElementId.InvalidElementId &&
                 (view == null || view.LevelId == ElementId.InvalidElementId || e.LevelId == ElementId.InvalidElementId || e.LevelId == view.LevelId))));
        }
        public FilteredElementCollector(Document document, ICollection<ElementId> ids)
        {
            doc = document;
            items = ids.Select(document.GetElement).Where(e => e != null);
        }

        FilteredElementCollector Where(Func<Element, bool> f) { items = items.Where(f).ToList(); return this; }
        public FilteredElementCollector OfClass(Type type) { return Where(e => type.IsInstanceOfType(e)); }
        public FilteredElementCollector OfCategory(BuiltInCategory category)
        {
            return Where(e => e.Category != null && e.Category.BuiltInCategory == category);
        }
        public FilteredElementCollector OfCategoryId(ElementId categoryId)
        {
            return Where(e => e.Category != null && e.Category.Id == categoryId);
        }
        public FilteredElementCollector WhereElementIsNotElementType() { return Where(e => !(e is ElementType)); }
        public FilteredElementCollector WhereElementIsElementType() { return Where(e => e is ElementType); }
        public FilteredElementCollector OwnedByView(ElementId viewId) { return Where(e => e.OwnerViewId == viewId); }
        /// <summary>
        /// This stub returns elements even when no filter has been applied; Revit throws when a
        /// collector with no filter is iterated or extracted.
        /// </summary>
        public IList<Element> ToElements() { return items.ToList(); }
        public ICollection<ElementId> ToElementIds() { return items.Select(e => e.Id).ToList(); }
        public Element FirstElement() { return items.FirstOrDefault(); }
        public ElementId FirstElementId() { var e = items.FirstOrDefault(); return e == null ? ElementId.InvalidElementId : e.Id; }
        public int GetElementCount() { return items.Count(); }
        public IEnumerator<Element> GetEnumerator() { return items.ToList().GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
