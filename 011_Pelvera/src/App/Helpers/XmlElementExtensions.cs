/*
 * Reads an XML attribute and returns an empty string when it is absent, logging a warning with the
 * element's markup through LogHost.Trace. An attribute that is present but empty also yields
 * empty, with no warning.
 */
using System;
using System.Xml;
using System.Xml.XPath;
using Diagnostics2;

namespace App.Helpers
{
    public static class XmlElementExtensions
    {
        public static string GetAttributeOrWarn(this System.Xml.XmlElement element, string attributeName)
        {
            if (element.HasAttribute(attributeName))
                return element.Attributes[attributeName].Value;

            LogHost.Trace(()
                => LogHost.GetActiveLogWriter().WriteWarning(
                    Guid.Empty,
                    ResourceStrings.eze(),
                    ResourceStrings.ezf(),
                    new string[] { attributeName, ResourceStrings.ezg(), element.OuterXml }));

            return string.Empty;
        }
    }
}
