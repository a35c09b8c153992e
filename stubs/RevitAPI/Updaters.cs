// Stand-in for Revit's dynamic model update (RevitAPI.dll): IUpdater, UpdaterRegistry with its triggers, the
// add-in id, and the DocumentChanged event. When a transaction commits, the stand-in compares the model with the
// snapshot taken at its start; each registered updater whose triggers match a modified or added element runs
// inside that transaction (as in Revit), then DocumentChanged is raised.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public partial class AddInId
    {
        public AddInId(Guid guid) { Guid = guid; }
        public Guid Guid { get; }
        public override bool Equals(object obj) { var o = obj as AddInId; return o != null && o.Guid == Guid; }
        public override int GetHashCode() { return Guid.GetHashCode(); }
    }

    public partial class UpdaterId
    {
        public UpdaterId(AddInId addInId, Guid guid) { AddInId = addInId; Guid = guid; }
        public AddInId AddInId { get; }
        public Guid Guid { get; }
        public override bool Equals(object obj) { var o = obj as UpdaterId; return o != null && o.Guid == Guid && Equals(o.AddInId, AddInId); }
        public override int GetHashCode() { return Guid.GetHashCode(); }
    }

    public enum ChangePriority { GridsLevelsReferencePlanes, FloorsRoofsStructuralWalls, Annotations, MEPAccessoriesFittingsSegmentsWires, MEPFixtures, MEPSystems, Views, Structure }

    public interface IUpdater
    {
        void Execute(UpdaterData data);
        string GetAdditionalInformation();
        ChangePriority GetChangePriority();
        UpdaterId GetUpdaterId();
        string GetUpdaterName();
    }

    public partial class ChangeType
    {
        internal readonly bool addition;
        ChangeType(bool addition) { this.addition = addition; }
        internal static ChangeType Any = new ChangeType(false), Addition = new ChangeType(true);
    }

    public partial class Element
    {
        public static ChangeType GetChangeTypeAny() { return ChangeType.Any; }
        public static ChangeType GetChangeTypeElementAddition() { return ChangeType.Addition; }
    }

    public partial class UpdaterData
    {
        readonly Document doc; readonly List<ElementId> modified, added;
        internal UpdaterData(Document doc, List<ElementId> modified, List<ElementId> added)
        { this.doc = doc; this.modified = modified; this.added = added; }
        public Document GetDocument() { return doc; }
        public ICollection<ElementId> GetModifiedElementIds() { return modified.ToList(); }
        public ICollection<ElementId> GetAddedElementIds() { return added.ToList(); }
    }

    public static partial class UpdaterRegistry
    {
        class Trigger { public Document Doc; public ElementFilter Filter; public ICollection<ElementId> Ids; public ChangeType Change; }
        static readonly List<IUpdater> updaters = new List<IUpdater>();
        static readonly Dictionary<IUpdater, List<Trigger>> triggers = new Dictionary<IUpdater, List<Trigger>>();

        static IUpdater Find(UpdaterId id) { return updaters.FirstOrDefault(u => u.GetUpdaterId().Equals(id)); }
        public static bool IsUpdaterRegistered(UpdaterId id) { return Find(id) != null; }
        /// <summary>
        /// isOptional is ignored here; in Revit it decides whether a document can be edited without
        /// this updater's add-in present.
        /// </summary>
        public static void RegisterUpdater(IUpdater updater, bool isOptional)
        {
            if (Find(updater.GetUpdaterId()) != null) throw new ArgumentException("The updater is already registered.");
            updaters.Add(updater);
            triggers[updater] = new List<Trigger>();
        }
        public static void UnregisterUpdater(UpdaterId id)
        {
            var u = Find(id);
            if (u == null) throw new ArgumentException("The updater is not registered.");
            updaters.Remove(u);
            triggers.Remove(u);
        }
        static void Add(UpdaterId id, Trigger t)
        {
            var u = Find(id);
            if (u == null) throw new ArgumentException("The updater is not registered.");
            triggers[u].Add(t);
        }
        public static void AddTrigger(UpdaterId id, Document document, ElementFilter filter, ChangeType change)
        { Add(id, new Trigger { Doc = document, Filter = filter, Change = change }); }
        public static void AddTrigger(UpdaterId id, Document document, ICollection<ElementId> elementIds, ChangeType change)
        { Add(id, new Trigger { Doc = document, Ids = elementIds.ToList(), Change = change }); }

        static bool Matches(Trigger t, Element e, bool added)
        {
            if (t.Change.addition && !added) return false;
            return t.Ids != null ? t.Ids.Contains(e.Id) : t.Filter.Passes(e);
        }

        /// <summary>Called by Transaction.Commit: runs the updaters whose triggers match the transaction's changes,
        /// then raises DocumentChanged.</summary>
        internal static void Committing(Document doc, XElement snapshot)
        {
            var before = snapshot.Elements("element").ToDictionary(x => (int)x.Attribute("id"), x => x.ToString());
            var now = StandIn.ModelFile.Save(doc).Elements("element").ToDictionary(x => (int)x.Attribute("id"), x => x.ToString());
            // Deleted elements are not collected, so updaters never hear of deletions, whereas
            // Revit's UpdaterData also reports deleted ids.
            var added = now.Keys.Where(k => !before.ContainsKey(k)).Select(k => new ElementId(k)).ToList();
            var modified = now.Keys.Where(k => before.ContainsKey(k) && before[k] != now[k]).Select(k => new ElementId(k)).ToList();
            // Updaters run in registration order and their change priority is never read, whereas
            // Revit orders updaters by their change priority.
            foreach (var u in updaters.ToList())
            {
                var ts = triggers[u].Where(t => t.Doc == doc).ToList();
                var m = modified.Where(id => ts.Any(t => Matches(t, doc.GetElement(id), false))).ToList();
                var a = added.Where(id => ts.Any(t => Matches(t, doc.GetElement(id), true))).ToList();
                if (m.Count + a.Count > 0) u.Execute(new UpdaterData(doc, m, a));
            }
            if (doc.Application != null)
                doc.Application.RaiseDocumentChanged(new Events.DocumentChangedEventArgs(doc));
        }
    }
}

namespace Autodesk.Revit.DB.Events
{
    public partial class DocumentChangedEventArgs : EventArgs
    {
        readonly Document doc;
        internal DocumentChangedEventArgs(Document doc) { this.doc = doc; }
        public Document GetDocument() { return doc; }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        /// <summary>The id of the add-in whose command is running (the host's one add-in).</summary>
        public DB.AddInId ActiveAddInId { get; } = new DB.AddInId(new Guid("5D4CD3D6-0C76-4A2B-9F4C-2014ADD10000"));
        public event EventHandler<DB.Events.DocumentChangedEventArgs> DocumentChanged;
        internal void RaiseDocumentChanged(DB.Events.DocumentChangedEventArgs args)
        {
            var h = DocumentChanged;
            if (h != null) h(this, args);
        }
    }
}

namespace Autodesk.Revit.UI
{
    public partial class UIApplication
    {
        public DB.AddInId ActiveAddInId { get { return Application.ActiveAddInId; } }
    }
}
