// 032's field (SPField), field collection and content type, and RemoteObjectModel's field of a list, under the names
// the main version's TaskRunnerCore partials and CAMLSettings read them by (.EnumerateList, .ProcessList, .BusinessDataValues and .MetadataValues/.ColumnValues set and compile metadata
// values, .CreateSiteAndFolders/.SystemDates, .SystemDatesAndUsers, .SystemUserMapping/.MetadataRuleRows read columns by their internal names, .ContentTypeAndComments checks required fields, .InventoryProcess walks content type
// hierarchies, .ListsAndMetadataFiles copies list field settings, .MigratePermissions/.UserColumnRules look fields up). Missing from the first commit; each member hands
// on to what those classes already hold (the content type's web ids are in 032's SPContentType.Runner.vb).
using System;
using System.Collections.Generic;
using System.Xml;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting
{
    internal static class SPFieldMembers
    {
        extension(SPField spField)
        {
            public string TypeAsString => spField.Type;
            public string SPType => spField.Type;
            public Guid Id => spField.ID;
            public bool IsHidden => spField.Hidden;
            public bool IsReadOnly => spField.ReadOnlyField;
            public bool IsPercentType => spField.Percentage;
            /// <summary>The name a reference column is addressed by (its internal name).</summary>
            public string ReferenceName => spField.InternalName;
            /// <summary>The name .UpdateSystemData records a date value's kind under (the internal name its value is set under).</summary>
            public string Name => spField.InternalName;
            /// <summary>The field's internal name, as the RPC property tables are keyed (.SystemUserMapping).</summary>
            public string FieldName => spField.InternalName;
            /// <summary>The id of a taxonomy field's hidden note field (empty when it has none).</summary>
            public Guid TaxonomyHiddenFieldID => Guid.TryParse(spField.TaxonomyHiddenNoteFieldID, out Guid id) ? id : Guid.Empty;

            /// <summary>The field's validation formula (its schema's Validation element); empty when it has none.</summary>
            public string ValidationCondition
            {
                get
                {
                    XmlNode validation = spField.FieldNode != null ? spField.FieldNode.SelectSingleNode("Validation") : null;
                    return validation != null ? validation.InnerText : string.Empty;
                }
            }
        }

        public static string GetTitle(this SPField field) => field.Title;
        /// <summary>True for a field of the list's base type (the server's own columns).</summary>
        public static bool IsSystemReservedField(this SPField field) => field.FromBaseType;
        /// <summary>The value in the form the field stores it, as the run reports it.</summary>
        public static string GetActualValue(this SPField field, string value)
        {
            string compiledValue = string.Empty;
            string compiledText = string.Empty;
            field.GetCompiledValue(value, ref compiledValue, ref compiledText);
            return compiledValue;
        }
        public static Guid GetId(this SPField field) => field.ID;
        public static Guid GetID(this SPField field) => field.ID;
        /// <summary>The lookup field's target list as its schema names it (the List attribute: an id or a URL).</summary>
        public static string LookupList(this SPField field) => field.FieldNode != null ? field.FieldNode.GetAttribute("List") : string.Empty;
        /// <summary>A calculated field's value without the result type the list service puts before it ("float;#1.5").</summary>
        public static string FormatCalculatedValue(this SPField field, string value)
        {
            int separator = value != null ? value.IndexOf(";#", StringComparison.Ordinal) : -1;
            return separator >= 0 ? value.Substring(separator + 2) : value;
        }
        public static string GetDisplayName(this SPField field) => field.DisplayName;
        public static string GetInternalName(this SPField field) => field.InternalName;
        // The name a view's FieldRef names the field by.
        public static string GetName(this SPField field) => field.InternalName;
        /// <summary>The field's title, else the id of the source it came from.</summary>
        public static string GetTitleOrSource(this SPField field) => string.IsNullOrEmpty(field.Title) ? field.SourceID : field.Title;
        /// <summary>The field's schema element, whose attributes .ListsAndMetadataFiles compares and copies.</summary>
        public static XmlElement GetResultantXml(this SPField field) => field.FieldNode;
        public static void AddXmlAttribute(this SPField field, string name, string value) => field.FieldNode.SetAttribute(name, value);
        /// <summary>Writes the field's changed schema to the server.</summary>
        public static bool CommitChanges(this SPField field) => field.Update();
        /// <summary>Builds the field's local caches of lookup and reference values under this path, where the field needs them.</summary>
        public static void DownloadLocalFieldCacheData(this SPField field, string localCachePath)
        {
            if (field.IsLookupCachingRequired) field.CacheLookupLocally(localCachePath);
            if (field.IsReferenceCachingRequired) field.CacheReferenceLocally(localCachePath);
        }
        public static void SetRequire(this SPField field, bool required) => field.Required = required;
        public static void SetRequired(this SPField field, bool required) => field.Required = required;

        // The business data (BDC) column's parts.
        public static string GetBdcFieldName(this SPField field) => field.BdcField;
        /// <summary>The business data column's identity field (its RelatedField), which holds the entity's id.</summary>
        public static string GetPrimaryFieldInternalName(this SPField field) => field.RelatedField;
        public static string GetSystemInstanceName(this SPField field) => field.LobSystemInstance;
        public static string GetEntityName(this SPField field) => field.LobEntityName;
        public static Dictionary<string, string> GetSecondaryFieldNames(this SPField field) => field.BdcSecondaryFields ?? new Dictionary<string, string>();

        /// <summary>
        /// The value in the form the field stores it (032's GetCompiledValue); returns the warning text, empty when the
        /// value fits. 032 compiles without the caller's last flag.
        /// </summary>
        public static string CompileValue(this SPField field, string value, ref string compiledValue, ref string compiledText, bool flag) => field.GetCompiledValue(value, ref compiledValue, ref compiledText);
        /// <summary>Checks a value against the field (by compiling it); returns the warning text, empty when it fits.</summary>
        public static string IsValid(this SPField field, string value, ref string compiledValue, ref string compiledText, bool flag) => field.GetCompiledValue(value, ref compiledValue, ref compiledText);
    }

    internal static class RemoteFieldMembers
    {
        extension(RemoteSiteModel.RemoteListField remoteField)
        {
            /// <summary>The regional settings the field's values are read with: its list's locale, calendar and time zone.</summary>
            public SPList RegionalSettings => remoteField.Field.ParentList;
            // The field's internal name, as the RPC property tables are keyed (RpcText.GetRpcInternalName) and the
            // messages and rule rows name it (.CreateSiteAndFolders, .SystemDates, .SystemDatesAndUsers, .MetadataRuleRows).
            public string FieldName => remoteField.Field.InternalName;
            public string RpcName => remoteField.Field.InternalName;
            public string MetadataName => remoteField.Field.DisplayName;
            public string InternalColumnName => remoteField.Field.InternalName;
            public string FieldType => remoteField.Field.Type;
        }

        // The field as .CreateSiteAndFolders reads a list's column settings.
        public static bool isRequired(this RemoteSiteModel.RemoteListField remoteField) => remoteField.Field.Required;
        /// <summary>The column's header (its display name).</summary>
        public static string ExportSettingsColumnHeader(this RemoteSiteModel.RemoteListField remoteField) => remoteField.Field.DisplayName;
    }

    internal static class SPFieldCollectionMembers
    {
        public static SPField GetField(this SPFieldCollection fields, string internalName) => fields[internalName];
        public static SPField GetField(this SPFieldCollection fields, Guid id) => fields[id];
        public static SPField GetByInternalName(this SPFieldCollection fields, string internalName) => fields[internalName];
        public static SPField GetFieldByInternalName(this SPFieldCollection fields, string internalName) => fields[internalName];
        public static SPField Item(this SPFieldCollection fields, Guid id) => fields[id];
        public static SPField GetByTitle(this SPFieldCollection fields, string title) => fields.get_GetByDisplayName(title);
    }

    internal static class SPContentTypeMembers
    {
        extension(SPContentType contentType)
        {
            public string Id => contentType.ID;
            public string ContentTypeName => contentType.Name;
            public string ContentTypeId => contentType.ID;
            /// <summary>The ids of the content type's columns.</summary>
            public List<string> FieldIds => contentType.AssociatedColumns;
            /// <summary>True for a document set content type (its id derives from 0x0120D520).</summary>
            public bool IsDocumentSet => IsDocumentSetId(contentType.ID);
            /// <summary>The internal names of the content type's required columns.</summary>
            public List<string> RequiredFieldCollection => contentType.RequiredColumns;
            /// <summary>The internal names of all the content type's columns (the Name of each field of its schema).</summary>
            public List<string> FieldInternalNameColl => FieldNames(contentType);
            public List<string> FieldLinks => FieldNames(contentType);
        }

        private static List<string> FieldNames(SPContentType contentType)
        {
            List<string> names = new List<string>();
            XmlElement fields = contentType.Xml != null ? contentType.Xml["Fields"] : null;
            if (fields != null)
            {
                foreach (XmlNode field in fields.ChildNodes)
                {
                    XmlElement element = field as XmlElement;
                    if (element != null && element.HasAttribute("Name"))
                    {
                        names.Add(element.GetAttribute("Name"));
                    }
                }
            }
            return names;
        }

        private static bool IsDocumentSetId(string id) => id != null && id.StartsWith("0x0120D520", StringComparison.OrdinalIgnoreCase);

        internal static bool HasDocumentSet(SPList list)
        {
            foreach (SPContentType contentType in list.ContentTypes)
            {
                if (IsDocumentSetId(contentType.ID)) return true;
            }
            return false;
        }

        public static SPContentType GetParent(this SPContentType contentType) => contentType.Parent;
        public static string GetContentTypeID(this SPContentType contentType) => contentType.ID;
    }
}
