/*
 * Picks how the Web's properties will be loaded, based on the client's handler type, and keeps the
 * connector the Web came from.
 */
namespace App.Principals
{
    /// <summary>
    /// 	The <see cref="SiteMetadataLoader"/> provides the basic properties of the Web.
    /// </summary>
    public partial class SiteMetadataLoader
    {
        internal SiteMetadataLoader(SharePointClient webApiHandler)
        {
            this._WebApiHandler = webApiHandler;
            if (this._WebApiHandler.ApiHandlerType2 == Pelvera.SharePoint.Core.WebApiHandlerType.Rest)
                this.Retriever = new RestLoader(this);
            else
                this.Retriever = new ContextLoader(this);
        }

        /// <summary>
        /// The chained constructor picks the loader first and _Connector is set afterwards. This
        /// order works because the loaders read the connector only inside MountAsync.
        /// </summary>
        internal SiteMetadataLoader(DocumentConnector connector)
            : this(connector.Client)
        {
            this._Connector = connector;
        }
    }
}
