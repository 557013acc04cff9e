/*
 * State shared by the partial class: the chosen loader, the client and the connector, each
 * assigned only in the constructors.
 */
namespace App.Principals
{
    public partial class SiteMetadataLoader
    {
        private readonly LoaderBase Retriever;
        private readonly SharePointClient _WebApiHandler;
        private readonly DocumentConnector _Connector;
    }
}
