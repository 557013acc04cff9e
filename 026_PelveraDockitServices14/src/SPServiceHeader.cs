using System;
using System.Web.Services.Protocols;

namespace Pelvera.Dockit.Services14
{
    /// <summary>
    /// Summary description for SPServiceHeader
    /// </summary>
    public class SPServiceHeader : SoapHeader
    {
        /// <summary>
        /// Public fields of a SoapHeader subclass are serialized as child elements of the SOAP
        /// header, so renaming one changes the wire contract for every client.
        /// </summary>
        public string ServiceTicket;
        public string ServiceParity;
        public string ServiceVersion;
    }

    /// <summary>
    /// Summary description for SPMetadataUpdaterHeader
    /// </summary>
    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public string ServiceTicket;
        /// <summary>
        /// The updater header carries a request token alongside its own parity field rather than a
        /// version field.
        /// </summary>
        public string RequestToken;
        public string RequestParity;
    }

    /// <summary>
    /// Summary description for SPMetadataFetcherHeader
    /// </summary>
    public class SPMetadataFetcherHeader : SoapHeader
    {
        public string ServiceTicket;
        public string FetchRequestParity;
    }

    /// <summary>
    /// Summary description for LOB System SOAP Exception
    /// </summary>
    public class LobSystemSoapException : SoapException
    {
    }
}
