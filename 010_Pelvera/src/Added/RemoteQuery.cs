// The view query a list-item request handler hands to the request (missing from the first commit), written from
// TaskRunner.RequestHandlers: the handler builds it empty and sets its view XML (CAML <View>) once.
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public class RemoteQuery
    {
        /// <summary>The CAML view (query, view fields, row limit) the request runs.</summary>
        public string ViewXml { get; private set; } = string.Empty;

        public void SetViewXml(string viewXml)
        {
            ViewXml = viewXml ?? string.Empty;
        }
    }
}
