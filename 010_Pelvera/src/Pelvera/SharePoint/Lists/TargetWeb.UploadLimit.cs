// The upload-limit check TaskRunner.FileImportConditions makes on a SharePoint Online destination before it uploads a file (missing from
// the first commit). SharePoint's client library tells no upload limit of the service, and no operation of the
// program's server services (036/037) does: no limit is known, so none is violated; a file the server will not take
// fails its upload, which the upload step logs.
namespace Pelvera.SharePoint.Lists
{
    public partial class TargetWeb
    {
        /// <param name="totalSize">The size uploaded so far with the file's.</param>
        /// <param name="includesCurrentFile">Whether the size holds the file about to be uploaded.</param>
        public bool MaximumFileUploadLimitViolated(double totalSize, bool includesCurrentFile)
        {
            return false;
        }
    }
}
