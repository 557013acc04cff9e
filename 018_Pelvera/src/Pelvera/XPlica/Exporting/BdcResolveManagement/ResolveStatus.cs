namespace Pelvera.XPlica.Exporting.BdcResolveManagement
{
    using System;
    using System.CodeDom.Compiler;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [GeneratedCode("System.Xml", "4.7.2102.0"), Serializable, XmlType(Namespace="http://microsoft.com/webservices/SharePointPortalServer/BDCClientWS/")]
    public enum ResolveStatus
    {
        NoMatch,
        MultipleMatch,
        UniqueMatch,
        InvalidData
    }
}
