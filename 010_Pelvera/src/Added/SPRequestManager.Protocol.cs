// The protocol a connection writes item values with (missing from the first commit): TaskRunner.FieldsAndBusinessData
// SetMetadataValueForBDC writes an external-data field's shown value as it stands above the web-service protocols
// (GetProtocolType() > 2) and with the business-data prefix below them; List.GetApiMode answers in the same terms.
namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    public partial class SPRequestManager
    {
        /// <summary>The protocols a connection writes item values with, oldest first.</summary>
        public enum RequestProtocol
        {
            FrontPageRpc = 1,
            WebServices = 2,
            ClientObjectModel = 3
        }

        /// <summary>The importer's items (Pelvera.SharePoint.Lists RemoteFile, RemoteFolder) take their values through
        /// the client object model.</summary>
        public RequestProtocol GetProtocolType()
        {
            return RequestProtocol.ClientObjectModel;
        }
    }
}
