// Stand-in for Revit's RevitAPIUI.dll (Autodesk.Revit.UI): the command and application interfaces, the UI
// application and document, and the ribbon classes, which only record what an add-in registers.
using System;
using System.Collections.Generic;
using System.Windows.Media;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public enum Result { Succeeded = 0, Failed = -1, Cancelled = 1 }

    public interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }

    public interface IExternalApplication
    {
        Result OnStartup(UIControlledApplication application);
        Result OnShutdown(UIControlledApplication application);
    }

    public partial class ExternalCommandData
    {
        public ExternalCommandData(UIApplication application) { Application = application; }
        public UIApplication Application { get; }
        public View View { get { return Application.ActiveUIDocument.ActiveView; } }
        public IDictionary<string, string> JournalData { get; } = new Dictionary<string, string>();
    }

    public partial class UIApplication
    {
        public UIApplication(ApplicationServices.Application application) { Application = application; }
        public ApplicationServices.Application Application { get; }
        public UIDocument ActiveUIDocument
        {
            get { return Application.ActiveDocument == null ? null : new UIDocument(Application.ActiveDocument); }
        }
    }

    public partial class UIDocument
    {
        public UIDocument(Document document) { Document = document; }
        public Document Document { get; }
        public Selection.Selection Selection { get { return new Selection.Selection(Document); } }
        public View ActiveView { get { return Document.ActiveView; } set { Document.ActiveView = value; } }

        /// <summary>Records the elements the view was asked to frame (Document.ShownElements).</summary>
        public void ShowElements(ElementSet elements)
        {
            Document.ShownElements.Clear();
            foreach (Element e in elements) Document.ShownElements.Add(e.Id);
        }
        public void ShowElements(ElementId id) { Document.ShownElements.Clear(); Document.ShownElements.Add(id); }
        /// <summary>
        /// Does nothing in this stub; Revit redraws the active view.
        /// </summary>
        public void RefreshActiveView() { }
    }

    /// <summary>
    /// Of the command-link results only CommandLink1 is defined here; Revit's enum also has
    /// CommandLink2 to CommandLink4.
    /// </summary>
    public enum TaskDialogResult { None = 0, Ok = 1, Cancel = 2, Retry = 4, Yes = 6, No = 7, Close = 8, CommandLink1 = 1001 }

    public partial class UIControlledApplication
    {
        public UIControlledApplication(ApplicationServices.ControlledApplication app) { ControlledApplication = app; }
        public ApplicationServices.ControlledApplication ControlledApplication { get; }
        public List<string> RibbonTabs { get; } = new List<string>();
        public List<RibbonPanel> RibbonPanels { get; } = new List<RibbonPanel>();
        public event EventHandler<Events.DialogBoxShowingEventArgs> DialogBoxShowing;

        public void CreateRibbonTab(string tabName)
        {
            if (RibbonTabs.Contains(tabName)) throw new ArgumentException("Tab " + tabName + " already exists.");
            RibbonTabs.Add(tabName);
        }
        public RibbonPanel CreateRibbonPanel(string tabName, string panelName)
        {
            if (!RibbonTabs.Contains(tabName)) throw new ArgumentException("No tab " + tabName);
            var panel = new RibbonPanel(tabName, panelName);
            RibbonPanels.Add(panel);
            return panel;
        }
        /// <summary>Revit raises this when a dialog is about to show.</summary>
        public void RaiseDialogBoxShowing(Events.DialogBoxShowingEventArgs args)
        {
            // Revit offers no public method to raise this event; this stub adds one so a host can
            // fire it.
            DialogBoxShowing?.Invoke(this, args);
        }
    }

    public enum ContextualHelpType { ChmFile, ContextId, Url, HelpFile }

    public class ContextualHelp
    {
        public ContextualHelp(ContextualHelpType type, string path) { HelpType = type; HelpPath = path; }
        public ContextualHelpType HelpType { get; }
        public string HelpPath { get; }
    }

    public abstract class RibbonItemData
    {
        protected RibbonItemData(string name, string text) { Name = name; Text = text; }
        public string Name { get; }
        public string Text { get; set; }
        public string ToolTip { get; set; }
        public ContextualHelp ContextualHelp { get; private set; }
        public void SetContextualHelp(ContextualHelp help) { ContextualHelp = help; }
    }

    public abstract class ButtonData : RibbonItemData
    {
        protected ButtonData(string name, string text) : base(name, text) { }
        // Kept as object: a field of a WPF type would stop the class from loading where WPF is missing.
        object image, largeImage;
        public ImageSource Image { get { return (ImageSource)image; } set { image = value; } }
        public ImageSource LargeImage { get { return (ImageSource)largeImage; } set { largeImage = value; } }
    }

    public class PushButtonData : ButtonData
    {
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name, text)
        {
            AssemblyName = assemblyName;
            ClassName = className;
        }
        public string AssemblyName { get; set; }
        public string ClassName { get; set; }
    }

    public class PulldownButtonData : ButtonData
    {
        public PulldownButtonData(string name, string text) : base(name, text) { }
    }

    public class RibbonItem
    {
        internal RibbonItem(RibbonItemData data) { Data = data; }
        public RibbonItemData Data { get; }
        public string Name { get { return Data.Name; } }
        public string ItemText { get { return Data.Text; } }
        public string ToolTip { get { return Data.ToolTip; } set { Data.ToolTip = value; } }
        public ContextualHelp ContextualHelp { get { return Data.ContextualHelp; } }
        public void SetContextualHelp(ContextualHelp help) { Data.SetContextualHelp(help); }
    }

    public class RibbonButton : RibbonItem
    {
        internal RibbonButton(ButtonData data) : base(data) { }
        public ImageSource Image { get { return ((ButtonData)Data).Image; } set { ((ButtonData)Data).Image = value; } }
        public ImageSource LargeImage { get { return ((ButtonData)Data).LargeImage; } set { ((ButtonData)Data).LargeImage = value; } }
    }

    public class PushButton : RibbonButton
    {
        internal PushButton(PushButtonData data) : base(data) { }
        public string AssemblyName { get { return ((PushButtonData)Data).AssemblyName; } }
        public string ClassName { get { return ((PushButtonData)Data).ClassName; } }
    }

    public class PulldownButton : RibbonButton
    {
        internal PulldownButton(PulldownButtonData data) : base(data) { }
        public List<PushButton> Buttons { get; } = new List<PushButton>();
        public PushButton AddPushButton(PushButtonData data)
        {
            var b = new PushButton(data);
            Buttons.Add(b);
            return b;
        }
    }

    public class RibbonPanel
    {
        internal RibbonPanel(string tab, string name) { Tab = tab; Name = name; }
        public string Tab { get; }
        public string Name { get; }
        public List<RibbonItem> Items { get; } = new List<RibbonItem>();

        static RibbonItem Make(RibbonItemData data)
        {
            if (data is PushButtonData) return new PushButton((PushButtonData)data);
            if (data is PulldownButtonData) return new PulldownButton((PulldownButtonData)data);
            // Only push and pulldown button data are accepted here; Revit's AddItem also takes
            // other kinds such as split buttons, combo boxes and text boxes.
            throw new ArgumentException("Unsupported ribbon item data");
        }
        public RibbonItem AddItem(RibbonItemData data)
        {
            var item = Make(data);
            Items.Add(item);
            return item;
        }
        public IList<RibbonItem> AddStackedItems(RibbonItemData item1, RibbonItemData item2)
        {
            // The items are added one after another to Items with no record that they share a
            // stack, whereas Revit shows them stacked in one column.
            return new List<RibbonItem> { AddItem(item1), AddItem(item2) };
        }
        public IList<RibbonItem> AddStackedItems(RibbonItemData item1, RibbonItemData item2, RibbonItemData item3)
        {
            return new List<RibbonItem> { AddItem(item1), AddItem(item2), AddItem(item3) };
        }
        /// <summary>
        /// Adds nothing to Items in this stub; Revit shows a separator on the panel.
        /// </summary>
        public void AddSeparator() { }
    }
}

namespace Autodesk.Revit.UI.Events
{
    public class DialogBoxShowingEventArgs : EventArgs
    {
        public DialogBoxShowingEventArgs(string dialogId) { DialogId = dialogId; }
        public string DialogId { get; }
        public int OverriddenResult { get; private set; } = -1;
        public bool OverrideResult(int resultCode) { OverriddenResult = resultCode; return true; }
    }

    public class TaskDialogShowingEventArgs : DialogBoxShowingEventArgs
    {
        public TaskDialogShowingEventArgs(string dialogId, string message) : base(dialogId) { Message = message; }
        public string Message { get; }
    }
}
