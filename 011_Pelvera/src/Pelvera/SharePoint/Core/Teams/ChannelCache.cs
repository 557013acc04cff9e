/*
 * Wraps one channel object from a Graph response, copying its id, name, description, email, web
 * address and JSON text into fields when it is constructed, and pages through that channel's
 * messages. The first message request is built from the parent team's ID and this channel's id.
 * Later requests follow each "@odata.nextLink", with JSON fetched through
 * TeamContext.CurrentContext. Each message is wrapped in a ConversationCache and passed to a
 * caller callback, whose false result ends paging. Failures are logged, not thrown.
 */
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using Pelvera.Common.Logging;

namespace Pelvera.SharePoint.Core.Teams
{
    public class ChannelCache
    {
        private string _webUrl;
        private string _email;
        private string _id;
        private string _name;
        private string _description;
        private readonly TeamCache _parentTeam;
        /// <summary>
        /// Kept after construction; its ToString text becomes ChannelSchemaJson.
        /// </summary>
        private dynamic _channelGraphResponse;
        private string _channelSchemaJson;

        internal ChannelCache(TeamCache parent, dynamic channelObj)
        {
            _parentTeam = parent;
            _channelGraphResponse = channelObj;
            // Runs before the constructor returns, so the properties are filled before any caller
            // sees the object.
            LoadProperties();
        }

        private void LoadProperties()
        {
            // Members are read in order, so an exception part way leaves every later field null.
            // The error is only logged and construction still completes.
            try
            {
                _channelSchemaJson = _channelGraphResponse.ToString();
                _id = _channelGraphResponse.id;
                _name = _channelGraphResponse.displayName;
                _description = _channelGraphResponse.description;
                _email = _channelGraphResponse.email;
                _webUrl = _channelGraphResponse.webUrl;
            }
            catch (Exception exc)
            {
                Logger.GetInstance().WriteError(Guid.Empty, nameof(ChannelCache),nameof(LoadProperties), exc.Message);
            }
            return;
        }

        /// <summary>
        /// The callback returns true to continue or false to stop after the current message. Each
        /// call gets a new ConversationCache whose parent is this channel.
        /// </summary>
        public async Task GetChannelMessagesAsync(Func<ConversationCache, Task<bool>> action)
        {
            try
            {
                // Empty only on the first pass, because the loop exits as soon as nextLink ends up
                // empty.
                var nextLink = string.Empty;

                while (true)
                {
                    var url = string.Empty;
                    if (string.IsNullOrEmpty(nextLink))
                    {
                        url = $"https://graph.microsoft.com/beta/teams/{_parentTeam.ID}/channels/{_id}/messages";
                    }
                    else
                    {
                        url = nextLink;
                    }

                    string json = await TeamContext.CurrentContext.GetResponseStringAsync(url, System.Threading.CancellationToken.None);
                    // An empty or whitespace reply clears nextLink, so paging stops whether it
                    // comes on the first request or on a later one.
                    if (!string.IsNullOrWhiteSpace(json))
                    {
                        dynamic response = JObject.Parse(json);
                        // On the last page the key is absent, so nextLink becomes null and the
                        // check after the page ends the loop.
                        nextLink = response["@odata.nextLink"];
                        foreach (dynamic messageObj in response["value"])
                        {
                            try
                            {
                                // An exception from building the wrapper or from the callback is
                                // logged, and the loop moves on to the next message.
                                bool actionResponse = await action(new ConversationCache(this, messageObj));
                                if (!actionResponse)
                                {
                                    // Break only leaves the foreach; clearing nextLink also makes
                                    // the check below end paging.
                                    nextLink = string.Empty;
                                    Logger.GetInstance().WriteWarning(Guid.Empty, nameof(ChannelCache),nameof(GetChannelMessagesAsync)+"-Inner", "InnerLoop", "Cancellation Triggered");
                                    break;
                                }
                            }
                            catch (Exception exc)
                            {
                                Logger.GetInstance().WriteError(Guid.Empty, nameof(ChannelCache),nameof(GetChannelMessagesAsync)+"-Inner", exc.Message);
                            }
                        }
                    }
                    else
                    {
                        nextLink = string.Empty;
                    }

                    if (string.IsNullOrWhiteSpace(nextLink))
                    {
                        break;
                    }
                };

            }
            catch (Exception exc)
            {
                // A failed request or parse ends paging silently, and the caller's await still
                // completes normally.
                Logger.GetInstance().WriteError(Guid.Empty, nameof(ChannelCache),nameof(GetChannelMessagesAsync), exc.Message);
            }
        }

        public TeamCache ParentTeam
        {
            get { return _parentTeam; }
        }

        public string Id
        {
            get
            {
                return _id;
            }
        }

        public string Name
        {
            get
            {
                return _name;
            }
        }

        public string Description
        {
            get
            {
                return _description;
            }
        }

        /// <summary>
        /// Null if reading the response failed during construction.
        /// </summary>
        public string ChannelSchemaJson
        {
            get { return _channelSchemaJson; }
        }
    }
}
