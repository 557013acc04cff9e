// The run's list, field, content type, folder, file, item and web (RemoteObjectModel's list and field classes over
// 032's SPList/SPField; 032's SPContentType, SPFolder, SPFile, SPListItem, SPWeb, SPVersion) under the hashed names the
// content-type update partial (TaskRunnerCore.ContentTypeAndApproval) reads them by: missing from the first commit. Each is named for
// what its callers do with it and hands on to the 032 member that does it (RemoteObjectModel already gives the same
// hashed names to its field's names, e.g. GetInternalName, and to the list's URL, GetFullUrl). Also the field's
// key, log name and destination type as TaskRunnerCore.Export and .MetadataRuleRows read them, and its value forms for .CreateSiteAndFolders and .SpecificValues.
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using ListField = RemoteSiteModel.RemoteListField;

namespace Pelvera.XPlica.Exporting
{
    internal static class RemoteModelHashedMembers
    {
        extension(SPContentType contentType)
        {
            /// <summary>The content type's name (written to the item's content type column, listed for association).</summary>
            public string __ne4a280d20f0fb19bff4121a7 => contentType.Name;
        }

        // The list.
        /// <summary>The list's content type of that name (null when the list has none).</summary>
        public static SPContentType FindContentType(this IXPlicaList list, string name) => list.List.ContentTypes[name];

        /// <summary>
        /// Associates the (source) content type with the list, under its name; returns the server's error text, empty
        /// when it was associated.
        /// </summary>
        public static string AssociateListContentType(this IXPlicaList list, SPContentType contentType, ref string associatedName)
        {
            if (contentType == null)
                return string.Empty;
            associatedName = contentType.Name;
            return list.List.ContentTypes.AssociateContentTypesCSOM(new List<string> { contentType.Name }) ?? string.Empty;
        }

        /// <summary>Drops the list's content types read so far, so the next lookup reads the newly associated ones.</summary>
        public static void ClearCachedContentTypes(this IXPlicaList list) => list.List.ResetContentTypes();

        /// <summary>The list's name, as the server-service client's content type association names the list.</summary>
        public static string GetServiceListName(this IXPlicaList list) => list.List.Title;

        /// <summary>The list's id (the source item id of the report row).</summary>
        public static Guid GetObjectId(this IXPlicaList list) => list.List.ID;

        /// <summary>Whether the list keeps drafts (minor versions): a new file then starts as a draft rather than pending.</summary>
        public static bool __n1c5b1d8e326d96069b1abf1a(this IXPlicaList list) => list.List.EnableMinorVersion;

        // The field: the value in the form the field stores it (032's GetCompiledValue); returns the warning text, empty when it fits.
        public static string GetCompiledValue(this ListField field, string value, ref string compiledValue, ref string compiledText, bool flag)
            => field.Field.GetCompiledValue(value, ref compiledValue, ref compiledText);

        // The field's value for a column default (.CreateSiteAndFolders: the compiled value and its RPC text) and a value of an old
        // (2003) server in the form the field stores it (.SpecificValues), both by 032's GetCompiledValue.
        public static string BuildSPMetadataHandlerSettings(this ListField field, string value, ref string compiledValue, ref string compiledText, bool flag)
            => field.Field.GetCompiledValue(value, ref compiledValue, ref compiledText);
        public static string NormalizeValue(this ListField field, string value)
        {
            string compiledValue = string.Empty;
            string compiledText = string.Empty;
            field.Field.GetCompiledValue(value, ref compiledValue, ref compiledText);
            return string.IsNullOrEmpty(compiledValue) ? value : compiledValue;
        }

        // The field's key and name in the export's per-version metadata (TaskRunnerCore.Export): its internal name, and
        // the name the error log gives it; and the type it has at the destination (.MetadataRuleRows), which the migration creates
        // the column with: its own type.
        public static string GetKey(this ListField field) => field.Field.InternalName;
        /// <summary>The field's list (.Export tests its template number).</summary>
        public static IXPlicaList GetList(this ListField field) => new IXPlicaList(field.Field.ParentList);
        public static string ConnectText(this ListField field) => field.Field.DisplayName;
        extension(ListField column)
        {
            public string DestinationFieldType => column.Field.Type;
        }

        // The folder.
        /// <summary>The folder's URL.</summary>
        public static string GetFullUrl(this SPFolder folder) => folder.AbsoluteUrl;
        /// <summary>The folder's list (whose URL is the report row's base URL).</summary>
        public static IXPlicaList __nd8854e557838932bfe799d76(this SPFolder folder) => new IXPlicaList(folder.ContainingList);
        /// <summary>The folder's item id.</summary>
        public static int GetObjectId(this SPFolder folder) => folder.ID;

        /// <summary>Saves the folder's metadata set so far; false when the server refused it.</summary>
        public static bool SaveMetadata(this SPFolder folder)
        {
            string errorMessage = string.Empty;
            return folder.UpdateMetadata(ref errorMessage);
        }

        // A metadata value set on the object before it is saved (032's SetMetadataValue); returns the warning text.
        public static string StageMetadataValue(this SPFolder folder, string internalName, string value) => folder.SetMetadataValue(internalName, value);
        public static string StageMetadataValue(this SPFile file, string internalName, string value) => file.SetMetadataValue(internalName, value);
        public static string StageMetadataValue(this SPListItem item, string internalName, string value) => item.SetMetadataValue(internalName, value);

        // The web's server version, and its family (.ContentTypeAndApproval compares it as a number: above 1 is 2010 or later).
        public static SPVersion GetObjectVersion(this SPWeb web) => web.Version;
        public static SPVersionFamily GetServerFamily(this SPVersion version) => version.Family;
    }
}
