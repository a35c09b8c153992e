// Stand-in for Revit's dependent views (RevitAPI.dll): a dependent view names its primary view in the model
// file's primary="id" attribute.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class View
    {
        public ICollection<ElementId> GetDependentViewIds()
        {
            return Document.AllElements.OfType<View>().Where(v => v.Attr("primary") == Id.IntegerValue.ToString()).Select(v => v.Id).ToList();
        }
    }
}
