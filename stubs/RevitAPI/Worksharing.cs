// Stand-in for Revit's worksharing, model paths and external file references (RevitAPI.dll). The model file keeps
// what Revit keeps for the document on its ProjectInfo element: central="path of the central model" (workshared),
// units="DUT_...", and <workset id=".." name=".." kind="UserWorkset"/> children. Element ownership is the
// element's ownedBy / createdBy / lastChangedBy attributes. A file reference is a type element with path="...".
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class ProjectInfo : Element { }

    public partial class Document
    {
        string Central { get { var i = AllElements.OfType<ProjectInfo>().FirstOrDefault(); return i == null ? null : i.Attr("central"); } }
        public bool IsWorkshared { get { return Central != null; } }
        public ModelPath GetWorksharingCentralModelPath() { return IsWorkshared ? new ModelPath(Central) : null; }
    }

    public partial class ModelPath
    {
        internal readonly string path;
        internal ModelPath(string path) { this.path = path; }
    }
    public static partial class ModelPathUtils
    {
        public static string ConvertModelPathToUserVisiblePath(ModelPath path) { return path.path; }
    }

    public enum WorksetKind { OtherWorkset = 0, UserWorkset = 1, FamilyWorkset = 2, StandardWorkset = 3, ViewWorkset = 4 }
    public enum WorksetVisibility { Visible, Hidden, UseGlobalSetting }

    public partial class WorksetId
    {
        public WorksetId(int id) { IntegerValue = id; }
        public int IntegerValue { get; }
    }
    public partial class Workset
    {
        internal Workset(int id, string name, WorksetKind kind) { Id = new WorksetId(id); Name = name; Kind = kind; }
        public WorksetId Id { get; }
        public string Name { get; }
        public WorksetKind Kind { get; }
    }
    public partial class FilteredWorksetCollector : IEnumerable<Workset>
    {
        IEnumerable<Workset> items;
        public FilteredWorksetCollector(Document document)
        {
            var info = document.AllElements.OfType<ProjectInfo>().FirstOrDefault();
            items = info == null ? new List<Workset>() : info.Children.Where(c => c.Name == "workset").Select(c =>
                new Workset((int)c.Attribute("id"), (string)c.Attribute("name"), (WorksetKind)Enum.Parse(typeof(WorksetKind), (string)c.Attribute("kind") ?? "UserWorkset"))).ToList();
        }
        public FilteredWorksetCollector OfKind(WorksetKind kind) { items = items.Where(w => w.Kind == kind).ToList(); return this; }
        public IEnumerator<Workset> GetEnumerator() { return items.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public partial class WorksharingTooltipInfo
    {
        public string Creator { get; internal set; }
        public string Owner { get; internal set; }
        public string LastChangedBy { get; internal set; }
    }
    public static partial class WorksharingUtils
    {
        /// <summary>Takes ownership of the elements no other user owns; returns those the current user now owns.</summary>
        public static ICollection<ElementId> CheckoutElements(Document document, ICollection<ElementId> ids)
        {
            var user = document.Application == null ? Environment.UserName : document.Application.Username;
            var mine = new List<ElementId>();
            foreach (var e in ids.Select(document.GetElement).Where(e => e != null))
            {
                var owner = e.Attr("ownedBy");
                if (string.IsNullOrEmpty(owner)) { e.Attributes["ownedBy"] = user; owner = user; }
                if (owner == user) mine.Add(e.Id);
            }
            return mine;
        }
        public static WorksharingTooltipInfo GetWorksharingTooltipInfo(Document document, ElementId id)
        {
            if (!document.IsWorkshared) throw new ArgumentException("The document is not workshared.");
            var e = document.GetElement(id);
            return new WorksharingTooltipInfo { Creator = e.Attr("createdBy") ?? "", Owner = e.Attr("ownedBy") ?? "", LastChangedBy = e.Attr("lastChangedBy") ?? "" };
        }
    }

    public enum ExternalFileReferenceType { CADLink, DWFMarkup, Decal, RevitLink, KeynoteTable, AssemblyCodeTable }

    public partial class CADLinkType : ElementType { }
    public partial class ImportInstance : Element { }
    public partial class RevitLinkType : ElementType { }

    public partial class ExternalFileReference
    {
        readonly Element type;
        internal ExternalFileReference(Element type) { this.type = type; }
        public ExternalFileReferenceType ExternalFileReferenceType
        {
            // Any element type other than RevitLinkType is reported as a CAD link here. Revit
            // reports the reference's own kind, such as a keynote table or a DWF markup.
            get { return type is RevitLinkType ? ExternalFileReferenceType.RevitLink : ExternalFileReferenceType.CADLink; }
        }
        public ModelPath GetAbsolutePath() { return new ModelPath(type.Attr("path")); }
    }
    public static partial class ExternalFileUtils
    {
        public static ICollection<ElementId> GetAllExternalFileReferences(Document document)
        {
            return document.AllElements.Where(e => e.Attr("path") != null).Select(e => e.Id).ToList();
        }
        public static ExternalFileReference GetExternalFileReference(Document document, ElementId id)
        {
            var e = document.GetElement(id);
            return e == null || e.Attr("path") == null ? null : new ExternalFileReference(e);
        }
    }
}
