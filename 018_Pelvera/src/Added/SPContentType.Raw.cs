// The content type's schema as TaskRunnerCore.CreateContentTypes reads it (missing from the first commit): the raw attributes of the
// ContentType element the server returned (its Scope, Group, Description and ID, empty where the server sent none), the
// element itself, whose children (the field references) .CreateContentTypes walks, and the parent content type. They hand on to what
// part 032's SPContentType already holds (its Xml and Parent).
using System.Xml;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class SPContentTypeRawMembers
    {
        extension(SPContentType contentType)
        {
            /// <summary>The URL of the web or list the content type is defined in (the schema's Scope).</summary>
            public string RawScopeWebURL => Attribute(contentType, "Scope");
            public string RawGroup => Attribute(contentType, "Group");
            public string RawDescription => Attribute(contentType, "Description");
            public string RawId => Attribute(contentType, "ID");
            /// <summary>The ContentType element of the schema; its child elements hold the field references.</summary>
            public XmlElement RawFieldLinks => contentType.Xml;
            public SPContentType GetParent() => contentType.Parent;
        }

        private static string Attribute(SPContentType contentType, string name)
        {
            return contentType.Xml != null ? contentType.Xml.GetAttribute(name) : string.Empty;
        }
    }
}
