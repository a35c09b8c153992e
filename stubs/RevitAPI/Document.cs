// Stand-in for Revit's Autodesk.Revit.DB.Document and Transaction (RevitAPI.dll): an in-memory model whose
// transactions really commit or roll back.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        internal readonly SortedDictionary<int, Element> elements = new SortedDictionary<int, Element>();
        internal int nextId = 1;
        internal Transaction openTransaction;
        internal XElement openSnapshot;

        public Document() { }
        public string Title { get; set; } = "Project1";
        public string PathName { get; set; } = "";
        public bool IsFamilyDocument { get; set; }
        public bool IsModified { get; internal set; }
        public ApplicationServices.Application Application { get; internal set; }
        internal ElementId activeViewId = ElementId.InvalidElementId;
        public View ActiveView
        {
            get { return GetElement(activeViewId) as View; }
            set { activeViewId = value == null ? ElementId.InvalidElementId : value.Id; }
        }
        /// <summary>The host's selection (ids), as Selection reads it.</summary>
        public List<ElementId> SelectedIds { get; } = new List<ElementId>();
        /// <summary>Picks scripted in the model file, taken in order by Selection's Pick methods.</summary>
        public Queue<XElement> ScriptedPicks { get; } = new Queue<XElement>();
        /// <summary>The elements the active view was last asked to show (UIDocument.ShowElements).</summary>
        public List<ElementId> ShownElements { get; } = new List<ElementId>();

        public bool IsModifiable { get { return openTransaction != null; } }
        internal void CheckModifiable()
        {
            if (openTransaction == null)
                throw new Exceptions.ModificationOutsideTransactionException("Attempt to modify the model outside of transaction.");
        }

        public Element GetElement(ElementId id)
        {
            Element e;
            return id != null && elements.TryGetValue(id.IntegerValue, out e) ? e : null;
        }
        public Element GetElement(string uniqueId)
        {
            return elements.Values.FirstOrDefault(e => e.UniqueId == uniqueId);
        }
        public Element GetElement(Reference reference) { return reference == null ? null : GetElement(reference.ElementId); }

        internal IEnumerable<Element> AllElements { get { return elements.Values; } }

        /// <summary>Adds a new element to the model (creation calls go through here).</summary>
        internal T AddElement<T>(T e, string name, BuiltInCategory? category) where T : Element
        {
            CheckModifiable();
            return Insert(e, nextId, name, category);
        }
        internal T Insert<T>(T e, int id, string name, BuiltInCategory? category) where T : Element
        {
            e.Document = this;
            e.Id = new ElementId(id);
            e.name = name ?? "";
            if (category.HasValue) e.Category = Categories.Get(category.Value);
            elements[id] = e;
            if (id >= nextId) nextId = id + 1;
            IsModified = true;
            return e;
        }

        public ICollection<ElementId> Delete(ElementId id)
        {
            CheckModifiable();
            if (!elements.ContainsKey(id.IntegerValue)) throw new ArgumentException("The element does not exist in the document.");
            var gone = new List<ElementId> { id };
            // Elements hosted by, tagging or owned by the deleted one go with it.
            foreach (var e in elements.Values.ToList())
                if (e.Attr("host") == id.IntegerValue.ToString() || e.Attr("tagged") == id.IntegerValue.ToString() || e.OwnerViewId == id) gone.AddRange(Delete(e.Id));
            elements.Remove(id.IntegerValue);
            SelectedIds.Remove(id);
            IsModified = true;
            return gone;
        }
        public ICollection<ElementId> Delete(ICollection<ElementId> ids)
        {
            var gone = new List<ElementId>();
            foreach (var id in ids.ToList()) if (elements.ContainsKey(id.IntegerValue)) gone.AddRange(Delete(id));
            return gone;
        }
        public ICollection<ElementId> Delete(Element e) { return Delete(e.Id); }

        public Settings Settings { get { return new Settings(this); } }
        public void Regenerate() { }
    }

    public partial class Settings
    {
        readonly Document doc;
        internal Settings(Document doc) { this.doc = doc; }
        public Categories Categories { get { return new Categories { doc = doc }; } }
    }

    public enum TransactionStatus { Uninitialized, Started, RolledBack, Committed, Pending, Error, Proceed }

    public partial class Transaction : IDisposable
    {
        readonly Document doc;
        TransactionStatus status = TransactionStatus.Uninitialized;
        public Transaction(Document document) { doc = document; }
        public Transaction(Document document, string name) { doc = document; Name = name; }
        public string Name { get; set; }

        public TransactionStatus Start()
        {
            if (doc.openTransaction != null) throw new InvalidOperationException("Another transaction is already open.");
            doc.openTransaction = this;
            doc.openSnapshot = StandIn.ModelFile.Save(doc);
            status = TransactionStatus.Started;
            return status;
        }
        public TransactionStatus Start(string name) { Name = name; return Start(); }
        public TransactionStatus Commit()
        {
            if (status != TransactionStatus.Started) throw new InvalidOperationException("The transaction has not been started.");
            UpdaterRegistry.Committing(doc, doc.openSnapshot);
            // A commit that changed the model leaves the document modified (Close(True) then saves it).
            if (!System.Xml.Linq.XNode.DeepEquals(doc.openSnapshot, StandIn.ModelFile.Save(doc))) doc.IsModified = true;
            doc.openTransaction = null;
            doc.openSnapshot = null;
            status = TransactionStatus.Committed;
            return status;
        }
        public TransactionStatus RollBack()
        {
            if (status != TransactionStatus.Started) throw new InvalidOperationException("The transaction has not been started.");
            StandIn.ModelFile.Restore(doc, doc.openSnapshot);
            doc.openTransaction = null;
            doc.openSnapshot = null;
            status = TransactionStatus.RolledBack;
            return status;
        }
        public TransactionStatus GetStatus() { return status; }
        public bool HasStarted() { return status == TransactionStatus.Started; }
        public bool HasEnded() { return status == TransactionStatus.Committed || status == TransactionStatus.RolledBack; }
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }
}

namespace Autodesk.Revit.Exceptions
{
    public class ApplicationException : System.ApplicationException
    {
        public ApplicationException(string message) : base(message) { }
    }
    public class InvalidOperationException : ApplicationException
    {
        public InvalidOperationException(string message) : base(message) { }
    }
    public class ModificationOutsideTransactionException : InvalidOperationException
    {
        public ModificationOutsideTransactionException(string message) : base(message) { }
    }
    public class OperationCanceledException : ApplicationException
    {
        public OperationCanceledException(string message) : base(message) { }
    }
}
