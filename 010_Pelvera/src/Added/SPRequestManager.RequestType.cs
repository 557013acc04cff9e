// The kind of requests a connection makes (missing from the first commit): TaskRunner.FileImportProcess compares it with
// RequestType.RemoteServer to choose how a file's content and metadata go up (at and above RemoteServer the
// metadata is staged and written with the upload, below it the web-service path writes it after the upload).
namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    public partial class SPRequestManager
    {
        /// <summary>RemoteServer when the connection talks to the server through the client object model
        /// (HttpRequestManager.UseCsomApi), ListItems when it uses the legacy lists web service.</summary>
        public RequestType RequestType
        {
            get { return UseCsomApi ? RequestType.RemoteServer : RequestType.ListItems; }
        }
    }
}
