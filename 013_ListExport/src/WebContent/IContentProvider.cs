/*
 * Fetches content for a URL and resolves relative URLs against a base.
 */
namespace WebContent
{
    public interface IContentProvider
    {
        ContentResult GetContent(string url, ExportRequests.RequestManager requestManager);

        string GetAbsoluteUrl(string baseUrl, string url);
    }
}
