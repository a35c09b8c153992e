// Stand-in for Revit's RevitAPIUI (Autodesk.Revit.UI): only the members the add-ins call.
using System;
namespace Autodesk.Revit.UI
{
    public enum Result { Succeeded = 0, Failed = -1, Cancelled = 1 }
}
