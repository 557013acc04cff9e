/*
 * Provides the list-specific scanner, which fulfils ListBase's abstract hooks for
 * unique-permission state, content types and fields by passing itself to the shared context for
 * retrieval.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.XPath;


namespace App.Principals
{
    public partial class ContentScanner
    {
        private sealed partial class ListContentScanner : ListBase, IDocumentSource<XPathNavigator>
        {
            private Pelvera.SharePoint.Core.SPListTemplateType listTemplate;

            internal ListContentScanner(ContentScanner owner) : base(owner) { }


            /// <summary>
            /// Each override awaits the context call and returns its result unchanged; no caching
            /// happens in this class.
            /// </summary>
            async protected override Task<bool> DoesHaveUniquePermissionsAsync()
            {
                return await context.GetHasUniquePermissionsAsync(this);
            }

            async protected override Task<IList<ContentType>> GetContentTypesAsync()
            {
                return await context.GetContentTypesAsync(this);
            }

            async protected override Task<IList<FieldDefinition>> GetFieldsAsync()
            {
                return await context.GetFieldsAsync(this);
            }
        }
    }
}
