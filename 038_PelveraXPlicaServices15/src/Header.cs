/*
 * Declares three SOAP header types that carry public string fields, and a SoapException subclass
 * that adds no members.
 */
using System.Web.Services.Protocols;
using System.Web.Services;

namespace Pelvera.XPlica.Services15
{
    public class SPServiceHeader : SoapHeader
    {
        public string ServiceTicket;
        public string ServiceParity;
        public string ServiceVersion;
    }

    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public string ServiceTicket;
        
        public string RequestToken;
        public string RequestParity;
    }

    public class SPMetadataFetcherHeader : SoapHeader
    {
        public string ServiceTicket;
        public string FetchRequestParity;
    }

    /// <summary>
    /// Only the implicit parameterless constructor exists, so no message or fault code can be
    /// passed in.
    /// </summary>
    public class LobSystemSoapException : SoapException
    {

    }

    
}
