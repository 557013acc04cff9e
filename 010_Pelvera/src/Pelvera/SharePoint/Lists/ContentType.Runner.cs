// What the runner reads of the content type an item is imported with (missing from the first commit): TaskRunner.FieldValueAssignment's
// AssignMetadataValues and AssignExternalMetadataValues check only the content type's required columns
// (ContentTypes.FieldNames) for mandatory values. The content type is SharePoint's client library's (in this build the
// stand-in in stubs/Microsoft.SharePoint.Client), which AssignContentType (TaskRunner.TaxonomyAndContentType) leaves in the item's first
// default field; the project file names it ContentTypes and DocumentSetRemoteDAO, and TaskRunner.Main reads its id as
// ContentTypeId to tell a document set. The extensions stand in the runner's namespace, which all its files see.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public static class ContentTypeRunnerExtensions
    {
        private static readonly ConditionalWeakTable<SP.ContentType, HashSet<string>> RequiredFieldNames = new ConditionalWeakTable<SP.ContentType, HashSet<string>>();

        extension(SP.ContentType contentType)
        {
            /// <summary>The internal names of the content type's required columns (required in the content type or in
            /// the library), read once per content type.</summary>
            public ICollection<string> FieldNames => RequiredFieldNames.GetValue(contentType, ReadRequiredFieldNames);

            /// <summary>The content type's id ("0x0120D520…" for a document set).</summary>
            public string ContentTypeId => contentType.StringId;
        }

        private static HashSet<string> ReadRequiredFieldNames(SP.ContentType contentType)
        {
            SP.ClientRuntimeContext context = contentType.Context;
            SP.FieldCollection fields = contentType.Fields;
            SP.FieldLinkCollection links = contentType.FieldLinks;
            context.Load(fields);
            context.Load(links);
            context.ExecuteQuery();
            var requiredLinks = new HashSet<Guid>(links.Where(link => link.Required).Select(link => link.Id));
            return new HashSet<string>(fields.Where(field => field.Required || requiredLinks.Contains(field.Id)).Select(field => field.InternalName), StringComparer.OrdinalIgnoreCase);
        }
    }
}
