// The client of the site's external-data resolve web service (/_vti_bin/BDCFieldsResolver.asmx) in the engine's proxy
// namespace, beside its ResolveStatus (missing from the first commit): TaskRunnerCore.BusinessDataValues's Resolve finds the entity instance
// of an external system whose column holds a value and takes the instance's identifier on a unique or multiple match.
// Part 010 (which references this part) holds the same contract under its own proxy namespace, with its own ResolveStatus.
// The stand-in server in stubs/ serves no such endpoint: there the call fails and Resolve logs it and returns no value.
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.BdcResolveManagement
{
    [WebServiceBinding(Name = "BDCFieldsResolverSoap", Namespace = BDCFieldsResolver.Ns)]
    public class BDCFieldsResolver : SoapHttpClientProtocol
    {
        internal const string Ns = "http://microsoft.com/webservices/SharePointPortalServer/BDCClientWS/";

        /// <param name="systemInstance">The external system instance (the field's entity namespace).</param>
        /// <param name="entityName">The entity.</param>
        /// <param name="value">The value to look for.</param>
        /// <param name="fieldName">The entity's column to look in.</param>
        [SoapDocumentMethod(Ns + "Resolve", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public ResolveResult Resolve(string systemInstance, string entityName, string value, string fieldName)
        {
            return (ResolveResult)Invoke("Resolve", new object[] { systemInstance, entityName, value, fieldName })[0];
        }
    }

    /// <summary>How a value matched (ResolveStatus) and the identifier of the instance it matched.</summary>
    [XmlType(Namespace = BDCFieldsResolver.Ns)]
    public class ResolveResult
    {
        public ResolveStatus Status { get; set; }

        public ResolveIdentifier Identifier { get; set; }
    }

    [XmlType(Namespace = BDCFieldsResolver.Ns)]
    public class ResolveIdentifier
    {
        public string Value { get; set; }
    }
}
