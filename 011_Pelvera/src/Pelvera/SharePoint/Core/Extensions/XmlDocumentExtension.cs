using System.Xml;

namespace Pelvera.SharePoint.Core.Extensions
{
    /// <summary>
    /// Defines extension methods for XmlDocument class
    /// </summary>
    public static class XmlDocumentExtension
    {
        /// <summary>
        /// Get the value of the attribute by name. If no attribute if found then returns Empty instead of NULL
        /// </summary>
        /// <param name="node"></param>
        /// <param name="name"></param>
        /// <returns></returns>
        public static string GetAttributeValueOrEmpty(this XmlElement node, string name)
        {
            // Checking first avoids a null reference from Attributes[name] when the attribute is
            // absent.
            if (node.HasAttribute(name))
            {
                return node.Attributes[name].Value;
            }
            else
            {
                // The whole element XML is logged, so large nodes produce large warnings.
                Logger.WriteWarning(System.Guid.Empty, nameof(XmlDocumentExtension), nameof(GetAttributeValueOrEmpty), name, @"Attribute is not found. Hence, empty value is provided as a substitute", node.OuterXml);
                // Callers cannot tell a missing attribute from one whose value is empty.
                return string.Empty;
            }
        }

    }
}
