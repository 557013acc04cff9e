/*
 * Serializable enum for a page's customization state, typed by XmlType into the SharePoint SOAP
 * namespace so its names match the service's XML.
 */
namespace Pelvera.XPlica.Exporting.WebManagement
{
    using System;
    using System.CodeDom.Compiler;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [Serializable, GeneratedCode("System.Xml", "4.7.2102.0"), XmlType(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public enum CustomizedPageStatus
    {
        None,
        Uncustomized,
        Customized
    }
}
