// Stand-in for the server-side parts that the services call beside the core object model: workflow associations,
// the farm, audiences (Microsoft.Office.Server.Audience), the Business Data Catalog of SharePoint 2007
// (Microsoft.Office.Server.ApplicationRegistry) and 2010 (Microsoft.BusinessData, Microsoft.SharePoint.BusinessData),
// document sets, records, meetings and utilities. These are engines of the SharePoint server: the stand-in holds no
// workflows, audiences or external systems (empty collections) so that the services' code runs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint;

namespace Microsoft.SharePoint.Workflow
{
    public class SPWorkflowTemplate
    {
        public Guid Id { get; set; }
        public string Name { get; set; }
        public Guid BaseId { get { return Id; } }
    }

    public class SPWorkflowTemplateCollection : List<SPWorkflowTemplate>
    {
        public SPWorkflowTemplate this[Guid id] { get { return this.FirstOrDefault(t => t.Id == id); } }
        public SPWorkflowTemplate GetTemplateByName(string name, System.Globalization.CultureInfo culture) { return this.FirstOrDefault(t => t.Name == name); }
    }

    public class SPWorkflowAssociation
    {
        public Guid Id { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public Guid BaseId { get; set; }
        public bool Enabled { get; set; }
        public bool AllowManual { get; set; }
        public bool AutoStartChange { get; set; }
        public bool AutoStartCreate { get; set; }
        public string AssociationData { get; set; }
        public string TaskListTitle { get; set; }
        public string HistoryListTitle { get; set; }
        public Guid TaskListId { get; set; }
        public Guid HistoryListId { get; set; }
        public SPWorkflowTemplate BaseTemplate { get; set; }
        public bool IsDeclarative { get; set; }
        public int RunningInstances { get { return 0; } }

        public static SPWorkflowAssociation CreateListAssociation(SPWorkflowTemplate baseTemplate, string name, SPList taskList, SPList historyList)
        { return new SPWorkflowAssociation { Id = Guid.NewGuid(), Name = name, BaseId = baseTemplate.Id, BaseTemplate = baseTemplate, Enabled = true }; }
        public static SPWorkflowAssociation CreateListContentTypeAssociation(SPWorkflowTemplate baseTemplate, string name, SPList taskList, SPList historyList)
        { return CreateListAssociation(baseTemplate, name, taskList, historyList); }
        public static SPWorkflowAssociation CreateSiteContentTypeAssociation(SPWorkflowTemplate baseTemplate, string name, string strTaskList, string strHistoryList)
        { return new SPWorkflowAssociation { Id = Guid.NewGuid(), Name = name, BaseId = baseTemplate.Id, BaseTemplate = baseTemplate, Enabled = true, TaskListTitle = strTaskList, HistoryListTitle = strHistoryList }; }
    }

    public class SPWorkflowAssociationCollection : List<SPWorkflowAssociation>
    {
        public SPWorkflowAssociation this[Guid id] { get { return this.FirstOrDefault(a => a.Id == id); } }
        public SPWorkflowAssociation GetAssociationByName(string name, System.Globalization.CultureInfo culture) { return this.FirstOrDefault(a => a.Name == name); }
        public SPWorkflowAssociation GetAssociationByBaseID(Guid baseId) { return this.FirstOrDefault(a => a.BaseId == baseId); }
        public new SPWorkflowAssociation Add(SPWorkflowAssociation association) { base.Add(association); return association; }
        public void Update(SPWorkflowAssociation association) { }
        public void Remove(Guid id) { RemoveAll(a => a.Id == id); }
    }

    public class SPWorkflow { public Guid Id { get; set; } public Guid AssociationId { get; set; } }
    public class SPWorkflowCollection : List<SPWorkflow> { }
}

namespace Microsoft.SharePoint.Administration
{
    public class SPFarm
    {
        public static SPFarm Local { get { return new SPFarm(); } }
        public SPServiceCollection Services { get { return new SPServiceCollection(); } }
        public SPFeatureDefinitionCollection FeatureDefinitions { get { return new SPFeatureDefinitionCollection(); } }
    }

    public class SPWebService { }

    public class SPServiceCollection
    {
        public T GetValue<T>() where T : class, new() { return new T(); }
    }
}

namespace Microsoft.SharePoint.Security { internal static class Placeholder { } }

namespace Microsoft.SharePoint.Utilities
{
    public static class SPUtility
    {
        public static string GetFullUrl(SPSite site, string webUrl) { return site.Url + webUrl; }
    }
}

namespace Microsoft.SharePoint.Meetings
{
    public class SPMeeting
    {
        public static SPMeeting GetMeetingInformation(SPWeb web) { return new SPMeeting(); }
        public int InstanceId { get { return 0; } }
        public bool IsRecurring { get { return false; } }
        public int MeetingCount { get { return 0; } }
        public string LinkWithEvent(SPWeb eventWeb, string strEventListId, int eventId, string strEventItemField, string strEventListField) { return string.Empty; }
    }
}

namespace Microsoft.SharePoint.Publishing { public class PublishingWeb { } }
namespace Microsoft.SharePoint.WebPartPages { public class SPLimitedWebPartManager { } }
namespace Microsoft.Office.Server.UserProfiles
{
    /// <summary>Profile search of the user profile service: the stand-in has no profiles.</summary>
    public class ProfileSearchManager
    {
        public static ProfileSearchManager GetProfileSearchManager(SPServiceContext context) { return new ProfileSearchManager(); }
        public ProfileBase[] Search(string[] searchPattern, ProfileSearchFlags flags) { return new ProfileBase[0]; }
    }
    [Flags] public enum ProfileSearchFlags { None = 0, User = 1, Groups = 2 }
    public abstract class ProfileBase { }
    public class MemberGroup : ProfileBase { public string Url { get; set; } public string DisplayName { get; set; } public string SourceReference { get; set; } }
}

namespace Microsoft.SharePoint.Portal.WebControls
{
    /// <summary>A Business Data column of SharePoint 2007 (the same schema attributes as SPBusinessDataField).</summary>
    public class BusinessDataField : SPBusinessDataField
    {
        internal BusinessDataField(SPFieldCollection owner, System.Xml.Linq.XElement schema) : base(owner, schema) { }
    }
}

namespace Microsoft.Office.Server.Audience
{
    public class Audience
    {
        public string AudienceName { get; set; }
        public Guid AudienceID { get; set; }
    }

    public class AudienceCollection : List<Audience> { }

    /// <summary>Audiences of the user profile service: the stand-in has none, and no directory to read.</summary>
    public class AudienceManager
    {
        public AudienceManager() { }
        public AudienceManager(SPServiceContext context) { }
        public AudienceCollection Audiences { get { return new AudienceCollection(); } }
        public static ArrayList SGetADsProp(string path, string propName, ref string[] properties)
        {
            throw new InvalidOperationException("No directory service is available.");
        }
    }
}

namespace Microsoft.Office.DocumentManagement
{
    /// <summary>Document ids: the stand-in gives no document ids, so no URL is found for one.</summary>
    public static class DocumentId
    {
        public static string[] FindUrlsById(SPSite site, string documentId) { return new string[0]; }
    }
}

namespace Microsoft.Office.DocumentManagement.DocumentSets
{
    /// <summary>A document set: a folder of a library made with a document-set content type.</summary>
    public class DocumentSet
    {
        private readonly SPFolder _folder;
        private DocumentSet(SPFolder folder) { _folder = folder; }
        public SPFolder Folder { get { return _folder; } }
        public SPListItem Item { get { return _folder.Item; } }
        public DocumentSetVersionCollection VersionCollection { get { return new DocumentSetVersionCollection(this); } }

        public static DocumentSet Create(SPFolder parentFolder, string name, SPContentTypeId ctid, System.Collections.Hashtable properties, bool provisionDefaultContent)
        {
            var folder = parentFolder.SubFolders.Add(name);
            var list = parentFolder.Web.ListAt(folder.ServerRelativeUrl);
            if (list != null && folder.Item == null)
            {
                var item = list.AddItem(parentFolder.ServerRelativeUrl, SPFileSystemObjectType.Folder, name);
                item["ContentTypeId"] = ctid.ToString();
                item.Update();
            }
            return new DocumentSet(folder);
        }

        public static DocumentSet GetDocumentSet(SPFolder folder) { return folder != null && folder.Exists ? new DocumentSet(folder) : null; }
    }

    /// <summary>Captured versions of a document set, kept as the folder item's versions.</summary>
    public class DocumentSetVersionCollection
    {
        private readonly DocumentSet _set;
        internal DocumentSetVersionCollection(DocumentSet set) { _set = set; }
        public void Add(bool major, string comment)
        {
            var item = _set.Item;
            if (item == null) throw new InvalidOperationException("The document set has no list item.");
            item["_CheckinComment"] = comment ?? "";
            item.Update();
        }
    }
}

namespace Microsoft.Office.RecordsManagement.RecordsRepository
{
    /// <summary>Content organizer settings of a web: the stand-in has no drop-off library.</summary>
    public class EcmDocumentRoutingWeb
    {
        public EcmDocumentRoutingWeb(SPWeb web) { }
        public string DropOffZoneUrl { get { throw new InvalidOperationException("The content organizer is not enabled on this site."); } }
        public EcmDocumentRouter Router { get { throw new InvalidOperationException("The content organizer is not enabled on this site."); } }
    }

    public class EcmDocumentRouter
    {
        public string GetFinalRoutingDestinationFolderUrl(SPListItem item) { return null; }
    }
}
