// Stand-in for Revit's RevitAPIUI.dll members for posting commands and picking a box (Autodesk.Revit.UI).
// A posted command is recorded (UIApplication.PostedCommands) for the host, which runs after the add-in in Revit;
// PickBox takes the next scripted <pick kind="box" min="x,y,z" max="x,y,z"/> of the model file.
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public enum PostableCommand { Default3DView, ScopeBox }

    public partial class RevitCommandId
    {
        RevitCommandId(PostableCommand c) { Name = "ID_" + c; }
        public string Name { get; }
        public static RevitCommandId LookupPostableCommandId(PostableCommand command) { return new RevitCommandId(command); }
    }

    public partial class UIApplication
    {
        /// <summary>The commands posted so far, in order.</summary>
        public List<RevitCommandId> PostedCommands { get; } = new List<RevitCommandId>();
        public void PostCommand(RevitCommandId id) { PostedCommands.Add(id); }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public enum PickBoxStyle { Directional, Enclosing, Crossing }

    public partial class PickedBox
    {
        public XYZ Min { get; set; }
        public XYZ Max { get; set; }
    }

    public partial class Selection
    {
        public PickedBox PickBox(PickBoxStyle style) { return PickBox(style, ""); }
        public PickedBox PickBox(PickBoxStyle style, string prompt)
        {
            var pick = NextPick("box", prompt);
            return new PickedBox { Min = ParseXYZ((string)pick.Attribute("min")), Max = ParseXYZ((string)pick.Attribute("max")) };
        }
    }
}
