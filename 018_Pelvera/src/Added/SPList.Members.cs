// 032's list (SPList) and list query (SPQuery) under the names the main version's TaskRunnerCore partials read them by
// where they hold them directly (.CreateList's list creation details, .ExportFolder's folder lists, .CreateNewItem's item lists, .ListsAndMetadataFiles's list settings,
// .ExportWeb/.ListWebParts's web part lists, TaskRunnerCore.cs's item query). Missing from the first commit; each member hands on to a
// property or method the list or query already has.
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting
{
    internal static class SPListMembers
    {
        /// <summary>The title of a list of the client object model (.WorkflowFileRewrite maps list ids between webs by it).</summary>
        public static string GetTitle(this Microsoft.SharePoint.Client.List list) => list.Title;

        extension(SPList list)
        {
            public int BaseTemplate => list.ServerTemplate;
            public int TemplateID => list.ServerTemplate;
            public int BaseTypeID => list.BaseType;
            public bool ContentTypesEnabled => list.AllowContentTypes;
            public string DocumentTemplateUrl => list.DocTemplateUrl;
            public int DraftMajorVersionsLimit => list.MajorWithMinorVersionsLimit;
            public bool EnableMinorVersions => list.EnableMinorVersion;
            public bool ForceCheckout => list.RequireCheckOut;
            public bool RequireModeration => list.EnableModeration;
            public bool ShowQuickLaunchLink => list.OnQuickLaunch;
            /// <summary>The entity of an external list (its external data source).</summary>
            public string ExternalDataSourceName => list.EntityName;
            public string Url => list.AbsoluteUrl;
            public string URL => list.AbsoluteUrl;
            public string ListName => list.Title;
            public Guid ListId => list.ID;
            public SPWeb ParentSite => list.ParentWeb;
            /// <summary>The list's root folder, whose URL the log rows show as the list's base URL.</summary>
            public SPFolder BaseURL => list.Root;
            public int ListTemplateLocale => list.Locale;
            /// <summary>The list's time zone offset in minutes.</summary>
            public int TimeZoneBias => list.TimeZone;

            /// <summary>True when one of the list's content types is a document set (its id derives from 0x0120D520).</summary>
            public bool IsDocumentSetLibrary => SPContentTypeMembers.HasDocumentSet(list);
            public bool DoesContainDocumentSetItems => SPContentTypeMembers.HasDocumentSet(list);

            /// <summary>True when the list holds more items than one operation may touch (the list view threshold).</summary>
            public bool IsThrottledList => list.MaxItemsPerThrottledOperation > 0 && list.ItemCount > list.MaxItemsPerThrottledOperation;
        }

        // The list query (032's SPQuery) as TaskRunnerCore.cs's request handler fills it: the fields to read (view
        // fields) and the CAML where part (the query).
        public static void SetGetFields(this SPQuery query, string viewFields) => query.ViewFields = viewFields;
        public static void SetWherePart(this SPQuery query, string where) => query.Query = where;

        public static bool CanCreateFolder(this SPList list) => list.EnableFolderCreation;
        public static bool CanForceCheckOut(this SPList list) => list.RequireCheckOut;
        public static bool CanMinorVersion(this SPList list) => list.EnableMinorVersion;
        public static bool CanModerate(this SPList list) => list.EnableModeration;
        public static bool CanVersion(this SPList list) => list.EnableVersioning;
        public static string GetUrl(this SPList list) => list.AbsoluteUrl;
        public static SPWeb GetStore(this SPList list) => list.ParentWeb;
        public static Guid GetGuid(this SPList list) => list.ID;
        public static int RetrieveBaseType(this SPList list) => list.BaseType;
        /// <summary>How the list's date values are written (the DateTimeKind number: 1 UTC, 2 local).</summary>
        public static int RetrieveTimezoneMode(this SPList list) => (int)list.DateTimeMetadataValueKind;
        public static bool IsVersioningEnabled(this SPList list) => list.EnableVersioning;
        public static int GetTemplateType(this SPList list) => list.ServerTemplate;
        /// <summary>The list's form pages (the pages whose web parts .ListWebParts migrates).</summary>
        public static List<string> GetFormPageSWPFiles(this SPList list) => list.GetFormPages();
        public static List<string> RetrieveFormUrlsByContentType(this SPList list) => list.GetFormPages();
        /// <summary>The web parts of a page of the list's web (the page's web part XML).</summary>
        public static System.Xml.XmlNode GetFileXmlNode(this SPList list, string pageUrl) => list.GetListViewWebParts(pageUrl);
        public static System.Xml.XmlNode GetOfflineWebPartXml(this SPList list, string pageUrl) => list.GetListViewWebParts(pageUrl);
        /// <summary>The file at this URL (032's handle, which reports whether the file exists).</summary>
        public static SPFile GetFileByName(this SPList list, string fileName, string serverRelativeUrl, bool isNew) => list.GetFastFile(fileName, serverRelativeUrl);
        public static SPFile GetFileByContentType(this SPList list, string fileName, string serverRelativeUrl, bool isNew) => list.GetFastFile(fileName, serverRelativeUrl);
        /// <summary>Marks the list as the web's drop-off (media base) library or not.</summary>
        public static void SetMediaBaseItemProperty(this SPList list, bool isDropOffLibrary) => list.IsDropOffLibrary = isDropOffLibrary;

        // The mask the list's date values are read with, set in halves as on the run's lists (IXPlicaListMembers).
        public static void SetDateFormat(this SPList list, string format) => IXPlicaListMembers.SetMask(list, format ?? string.Empty, null);
        public static void SetTimeFormat(this SPList list, string format) => IXPlicaListMembers.SetMask(list, null, format ?? string.Empty);
        /// <summary>How the list's user values are resolved.</summary>
        public static void SetAllUserMigrationOption(this SPList list, UserIDQueryType queryType) => list.UserValueType = queryType;
        /// <summary>Whether new choice values are added to fill-in fields (the task's option, same members as 032's).</summary>
        public static void SetFillInFieldAppendOption(this SPList list, Model.FillInFieldAppendType option) => list.FillInFieldAppend = (Pelvera.SharePoint.Remoting.FillInFieldAppendType)(int)option;
    }
}
