using Newtonsoft.Json;

namespace Pelvera.SharePoint.Core.Teams
{
	/// <summary>
	/// Internal class used to store attachments information
	/// </summary>
	public class AttachmentCache
    {
		/// <summary>
		/// Teams context information.
		/// </summary>
        private ConversationCache conversation;

		/// <summary>
		/// JSON ID property value
		/// </summary>
        private string id;

		/// <summary>
		/// JSON content type property value.
		/// </summary>
        private string contentType;

		/// <summary>
		/// JSON content URL.
		/// </summary>
        private string contentUrl;

		/// <summary>
		/// JSON the name property.
		/// </summary>
        private string name;

		/// <summary>
		/// The JSON reference.
		/// </summary>
        private dynamic json;

		/// <summary>
		/// Internal parameter constructor
		/// </summary>
        internal AttachmentCache(ConversationCache conversation, object attachment)
		{
			this.conversation = conversation;
			json = attachment;
			Initialize();
		}

		/// <summary>
		/// Initializes this instance.
		/// </summary>
        private void Initialize()
		{
			id = json.id;
			contentType = json.contentType;
			contentUrl = json.contentUrl;
			name = json.name;
		}

		/// <summary>
		/// Gets the ID.
		/// </summary>
		/// <value>
		/// The ID.
		/// </value>
        public string Id => id;

		/// <summary>
		/// Gets the type of the content.
		/// </summary>
		/// <value>
		/// The type of the content.
		/// </value>
        public string ContentType => contentType;

		/// <summary>
		/// Gets the content URL.
		/// </summary>
		/// <value>
		/// The content URL.
		/// </value>
        public string ContentUrl => contentUrl;

		/// <summary>
		/// Gets the name.
		/// </summary>
		/// <value>
		/// The name.
		/// </value>
        public string Name => name;
    }
}
