using System;

namespace App.Principals
{
    public partial class SiteMetadataLoader
    {
        /// <summary>
        /// Gets the Title of the Web.
        /// </summary>
        /// 
        public string Title
        {
            // Null until MountAsync2 has run; the REST loader stores an empty string for a missing
            // node.
            get { return this.Retriever.Title; }
        }

        /// <summary>
        /// Gets the server relative URL of the web.
        /// </summary>
        public string RelativeUrl
        {
            get { return this.Retriever.RelativeUrl; }
        }

        /// <summary>
        /// Gets full path of the web.
        /// </summary>
        public string AbsoluteUrl
        {
            get { return this.Retriever.AbsoluteUrl; }
        }

        /// <summary>
        /// Gets the language value of the Web.
        /// </summary>
        public string Category
        {
            // Returns the loader's Version field, which both loaders fill from the language value,
            // not from the template.
            get { return this.Retriever.Version; }
        }

        /// <summary>
        /// Gets the Owner value of the Web.
        /// </summary>
        public string Owner
        {
            get { return this.Retriever.Owner; }
        }

        /// <summary>
        /// Gets the Web Id.
        /// </summary>
        public Guid Id
        {
            // Guid.Empty when the REST reply has no identifier or was never loaded.
            get
            {
                return this.Retriever.Id;
            }
        }

        /// <summary>
        /// Gets the connector the Web was created from.
        /// </summary>
        public DocumentConnector Context
        {
            // Null when this instance was built from the client alone.
            get { return this._Connector; }
        }
    }
}
