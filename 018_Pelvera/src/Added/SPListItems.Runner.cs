// More of the program's list, field, file, query and request result model (part 032's SPList, SPField,
// SPFieldCollection, SPFile, SPQuery, AttachmentRequestResult) under the names the main version's TaskRunnerCore partials
// read them by: missing from the first commit. Each hands on to what 032's classes already do. Callers: TaskRunnerCore.cs
// (GetProxyFile, SetFolder), .WorkflowFileRewrite (OpenBinaryStream, Length, OpenWriteStream), .ProcessList (ConvertLookupValuesToCAMLFormat),
// .UpdateItems (History), .ColumnValues (RemoveDefault, DefaultUser), .ExportProcess (Schema, FieldSchemaCollection, Field, ManageLookUpValue,
// GetItemAtIndex), .AssociateWorkflows2013 (SPList.Id), .Workflows2013 (SPListItem.List), .ExportControllers (SPListItem.Folder), .CreateSiteAndFolders (Template.webTemplateId).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.CompilerServices;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting
{
    internal static class SPListItemsRunnerMembers
    {
        /// <summary>The user a field gives as its default, where the run sets it (a CurrentUser default, .ColumnValues).</summary>
        private sealed class FieldDefaults
        {
            public string DefaultUser = string.Empty;
        }

        private static readonly ConditionalWeakTable<SPField, FieldDefaults> _fieldDefaults = new ConditionalWeakTable<SPField, FieldDefaults>();

        extension(SPField spField)
        {
            /// <summary>The field holds no default value of its own, so an empty value gets the run's configured default (.ColumnValues).</summary>
            public bool RemoveDefault => string.IsNullOrEmpty(spField.DefaultValue);

            /// <summary>The user the field takes as default for a CurrentUser default (.ColumnValues sets the source web's current user).</summary>
            public string DefaultUser
            {
                get => _fieldDefaults.GetOrCreateValue(spField).DefaultUser;
                set => _fieldDefaults.GetOrCreateValue(spField).DefaultUser = value ?? string.Empty;
            }
        }

        /// <summary>
        /// The lookup titles in the form the lookup field stores them (032's GetCompiledValue: "id;#title"); returns the
        /// warning text, empty when they fit.
        /// </summary>
        public static string ConvertLookupValuesToCAMLFormat(this SPField field, string value, ref string compiledValue, ref string compiledText, bool flag)
            => field.GetCompiledValue(value, ref compiledValue, ref compiledText);
        public static string ManageLookUpValue(this SPField field, string value, ref string compiledValue, ref string compiledText)
            => field.GetCompiledValue(value, ref compiledValue, ref compiledText);

        // The list's schema as .ExportProcess reads it: the list, its field collection and a field of it by internal name.
        extension(IXPlicaList list)
        {
            public SPList Schema => list.List;
        }

        extension(SPList spList)
        {
            public SPFieldCollection FieldSchemaCollection => spList.Fields;
            /// <summary>The list's id (.AssociateWorkflows2013 hands the destination's history and task lists' ids to the workflow association).</summary>
            public Guid Id => spList.ID;
        }

        extension(SPListItem spItem)
        {
            /// <summary>The item's list (.Workflows2013 enumerates the workflows of the item's list).</summary>
            public SPList List => spItem.ParentList;
            /// <summary>The folder the item is in (.ExportControllers recreates it at the destination).</summary>
            public SPFolder Folder => spItem.ParentFolder;
        }

        extension(Pelvera.SharePoint.Remoting.SiteManagement.Template template)
        {
            /// <summary>The site template's code (.CreateSiteAndFolders maps the task's template codes through it): its Name, as CreateSite takes it.</summary>
            public string webTemplateId => template.Name;
        }

        public static SPField Field(this SPFieldCollection fields, string internalName) => fields[internalName];

        /// <summary>The list's item whose value in the field is the given one (032's GetItemByReference).</summary>
        public static SPListItem GetItemAtIndex(this IXPlicaList list, SPField field, object value)
            => list.List.GetItemByReference(field, Convert.ToString(value, CultureInfo.InvariantCulture));

        /// <summary>
        /// The list's approval statuses, text to code (0 approved, 1 rejected, 2 pending, 3 draft, 4 scheduled), as the
        /// list names them (032's GetApprovalStatusText): .UpdateItems maps an item's status text through it.
        /// </summary>
        public static Dictionary<string, int> History(this SPList list)
        {
            Dictionary<string, int> statuses = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
            for (int status = 0; status <= 4; status++)
            {
                string text = list.GetApprovalStatusText(status);
                if (!string.IsNullOrEmpty(text) && !statuses.ContainsKey(text))
                    statuses.Add(text, status);
            }
            return statuses;
        }

        // The file's content (032's OpenBinary) and size, as .WorkflowFileRewrite reads a workflow file.
        public static Stream OpenBinaryStream(this SPFile file) => file.OpenBinary();
        public static Stream OpenWriteStream(this SPFile file, bool buffered, ApplicationProtocolLayerType protocol) => file.OpenBinary();
        public static double Length(this SPFile file) => file.Size;

        /// <summary>The attachment's URL (the attachment the request result names).</summary>
        public static string GetProxyFile(this AttachmentRequestResult result) => result.AttachmentUrl;

        /// <summary>
        /// The folder the query reads: 032's query always reads from the list's root folder, the only folder the
        /// runner sets (string.Empty), so there is nothing to keep.
        /// </summary>
        public static void SetFolder(this SPQuery query, string folderUrl)
        {
        }
    }
}
