// More of the run's list (IXPlicaList: RemoteObjectModel's list over 032's SPList) under the names the main version's
// TaskRunnerCore partials read it by: missing from the first commit. Each member hands on to the 032 list it wraps, its
// web or its connection. Callers: TaskRunnerCore.ExportListItem (IsMigratableListType), .ExportFolder (DataView, MigrateLinkFiles), .MigrateList
// (SPListSchema), .ProcessList (SetRequestCompleteDelegation), .FileImportSetup (TypedObject, DoesSupportContentApproval), .CreateSiteAndFolders
// (GetFileFolderObjectType), .ListViews (GetSPPlatformInformation, GetItemId), .MetadataValues (RootFolderType, IsMOSSSharePointVersion),
// .SystemDatesAndUsers (IsRoot), .CreateContentTypes (VersionFamily, GetRawBaseURL, CreateContentType), .AssociateWorkflows2013 (DefaultViewUrl), .TemplatesAndNavigation (GetJustURL,
// GetListTemplateName), .PauseWorkflows (GetServerControlDetails), .ExportControllers (OnPremsiseLists), .Export (GetStatus, GetCultureName,
// GetTimeZoneOffset).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting
{
    internal static class IXPlicaListRunnerMembers
    {
        extension(IXPlicaList list)
        {
            /// <summary>
            /// The list's document format class for .MetadataValues's form and library updates: a form library (template 115), a
            /// document library (base type 1) or a plain list.
            /// </summary>
            public XPlicaListManagement15.FolderType RootFolderType
                => list.List.ServerTemplate == 115 ? XPlicaListManagement15.FolderType.XMLFormLibrary
                    : (list.List.BaseType == 1 ? XPlicaListManagement15.FolderType.DocLib : XPlicaListManagement15.FolderType.List);

            /// <summary>True when the list's server is an on-premises one (the checkout path of .MetadataValues).</summary>
            public bool IsMOSSSharePointVersion => list.List.RequestManager.SharepointType == SharePointType.SharePointOnPremise;

            /// <summary>The list's field schema, as the CAML query of the item rules is built against it (CAMLSettings.GetCAMLProperties).</summary>
            public IEnumerable<SPField> DataView => list.List.Fields.Cast<SPField>();
            public IEnumerable<SPField> SPListSchema => list.List.Fields.Cast<SPField>();

            /// <summary>The list's field definitions (032's list XML) that .ExportControllers picks the on-premises export query by.</summary>
            public XmlElement OnPremsiseLists => list.List.fieldsXml;

            /// <summary>The address of the list's default view (.AssociateWorkflows2013 opens its client context there).</summary>
            public Uri DefaultViewUrl => new Uri(new Uri(list.List.ParentWeb.Url), list.List.DefaultViewUrl ?? string.Empty);

            /// <summary>The 032 list itself, whose template and base type .FileImportSetup writes to the rule row.</summary>
            public SPList TypedObject => list.List;
        }

        /// <summary>
        /// The marker .ListViews strips from a view's URL before it puts the connection's base URL in front: on-premises
        /// servers give views by absolute URL, so the marker is the connection's base URL; online lists answer the
        /// online platform name (their view URLs are server-relative already).
        /// </summary>
        public static string GetSPPlatformInformation(this IXPlicaList list)
            => list.List.RequestManager.SharepointType == SharePointType.SharePointOnline
                ? ProcessManagement.ResourceHelper.SharepointON
                : list.List.RequestManager.GetBaseURL();

        /// <summary>The list's template number (.Export compares it with 104, 107, 108, 119 and 544 to pick the columns it rewrites).</summary>
        public static int GetStatus(this IXPlicaList list) => list.List.ServerTemplate;

        /// <summary>The culture name of the list's locale (the dates of its columns are read and written in it).</summary>
        public static string GetCultureName(this IXPlicaList list) => new System.Globalization.CultureInfo(list.List.Locale).Name;

        /// <summary>The offset of the list's time zone in minutes (as CurrentTimeOffset), added to its UTC dates.</summary>
        public static int GetTimeZoneOffset(this IXPlicaList list) => list.List.TimeZone;

        /// <summary>Whether the list's items need approval (.FileImportSetup starts each file as a draft there).</summary>
        public static bool DoesSupportContentApproval(this IXPlicaList list) => list.List.EnableModeration;

        /// <summary>The list's URL, as .TemplatesAndNavigation matches a user's list template mapping by the source list's URL.</summary>
        public static string GetJustURL(this IXPlicaList list) => list.List.AbsoluteUrl;

        /// <summary>The name of the list's template among its web's list templates; empty when the web lists none of that number.</summary>
        public static string GetListTemplateName(this IXPlicaList list)
        {
            foreach (ListTemplate template in list.List.ParentWeb.GetListTemplates())
            {
                if (template.TemplateType == list.List.ServerTemplate)
                    return template.TemlateName ?? string.Empty;
            }
            return string.Empty;
        }

        /// <summary>The server family of the list's web (.CreateContentTypes picks how content types are created by it).</summary>
        public static SPVersionFamily VersionFamily(this IXPlicaList list) => list.List.ParentWeb.Version.Family;

        /// <summary>The list's URL, the base URL of the report rows (as GetTargetAbsoluteURL).</summary>
        public static string GetRawBaseURL(this IXPlicaList list) => list.List.AbsoluteUrl;

        /// <summary>The URL of the list's web, where .PauseWorkflows opens its client context.</summary>
        public static string GetServerControlDetails(this IXPlicaList list) => list.List.ParentWeb.Url;

        /// <summary>
        /// Creates the content type on the list's web and associates it with the list (.CreateContentTypes); returns the server's error
        /// text, empty when both succeeded.
        /// </summary>
        public static string CreateContentType(this IXPlicaList list, SPContentType contentType, ref string remarks)
        {
            string created = list.List.ContentTypes.CreateContentTypesCSOM(new List<SPContentType> { contentType });
            if (!string.IsNullOrEmpty(created))
                return created;
            return list.List.ContentTypes.AssociateContentTypesCSOM(new List<string> { contentType.Name }) ?? string.Empty;
        }

        /// <summary>
        /// The list's base type (1 for a document library, whose files take a column's default as RPC text: .CreateSiteAndFolders hands
        /// AddFileMetadata the second value the field builds then, the compiled value otherwise).
        /// </summary>
        public static int GetFileFolderObjectType(this IXPlicaList list) => list.List.BaseType;

        /// <summary>The id the view log rows give as the source item: the list's own id (as .ProcessList and .ListsAndMetadataFiles log lists).</summary>
        public static Guid GetItemId(this IXPlicaList list) => list.List.ID;

        /// <summary>
        /// Whether the list takes document versions by itself (.ExportListItem: otherwise the remark tells the user to enable
        /// versioning in the destination list's settings).
        /// </summary>
        public static bool IsMigratableListType(this IXPlicaList list) => list.List.EnableVersioning;

        /// <summary>Whether the list is a document library, and the address of its site collection (.UpdateSystemData opens its client context there).</summary>
        public static (bool isDocumentLibrary, string spReport) RetrieveDocumentLibraryInfo(this IXPlicaList list) => (list.IsDocumentLibrary(), list.GetSite().GetSharepointUrl());
        /// <summary>Whether the list has content approval (moderation) on (.UpdateSystemData).</summary>
        public static bool HasModerationAndIsFolder(this IXPlicaList list) => list.HasApprovalFeature();
        public static bool RetrieveContentApprovalStatus(this IXPlicaList list) => list.IsContentApprovalEnabled();

        /// <summary>Whether the list is in its site collection's top web (.SystemDatesAndUsers sets survey users only there).</summary>
        public static bool IsRoot(this IXPlicaList list) => list.IsInRootWeb();

        /// <summary>Hands each content type of the list to the handler, which creates and associates those the target lacks (.ProcessList).</summary>
        public static void SetRequestCompleteDelegation(this IXPlicaList list, ProcessManagement.IContentTypeRequestHandler handler)
        {
            foreach (SPContentType contentType in list.List.ContentTypes)
            {
                handler.OnCreateUnavailable(contentType);
            }
        }

        /// <summary>Adds a page or link file of the source web to the root folder of this list (.ExportFolder), from its content stream.</summary>
        public static string MigrateLinkFiles(this IXPlicaList list, IXPlicaList sourceList, string fileName, Stream content)
        {
            SPFile file = list.List.GetFastFile(fileName, list.List.ServerRelativeUrl.TrimEnd('/') + "/" + fileName);
            return file.CreateFile(content);
        }
    }
}
