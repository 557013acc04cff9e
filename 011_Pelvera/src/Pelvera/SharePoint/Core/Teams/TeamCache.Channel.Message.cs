/*
 * Wraps one Teams channel message, held as a dynamic JSON object, together with its attachments,
 * and pages through its replies from the Microsoft Graph beta endpoint. The constructor reads the
 * id, keeps the raw JSON text and builds an AttachmentCache for each attachment entry.
 * GetMessageRepliesAsync follows @odata.nextLink pages, wraps each reply in a new
 * ConversationCache that shares the same channel, and passes it to a caller callback that can stop
 * paging by returning false.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.Common.Logger;

namespace Pelvera.SharePoint.Core.Teams
{
    public class ConversationCache
    {
        List<AttachmentCache> _attachments;
        ChannelCache _channel;
        /// <summary>
        /// Held as dynamic so that members such as id and attachments are resolved at run time
        /// against the parsed JSON.
        /// </summary>
        dynamic _message;
        readonly string _messageSchemaJson;
        readonly string _id;

        public ConversationCache(ChannelCache channelCache, object messageObject)
        {
            _channel = channelCache;
            _message = messageObject;

            _id = _message.id;

            if (messageObject != null)
            {
                _messageSchemaJson = _message.ToString();
            }

            Initialize();
        }

        void Initialize()
        {
            _attachments = new List<AttachmentCache>();

            // Adds one AttachmentCache per entry in the message's attachments array, each given
            // this instance as its parent.
            foreach (var eachAttachment in _message.attachments)
            {
                var item = new AttachmentCache(this, eachAttachment);
                _attachments.Add(item);
            }
        }

        public string Id
        {
            get { return _id; }
        }
        public string MessageSchemaJson
        {
            get { return _messageSchemaJson; }
        }

        public List<AttachmentCache> Attachments
        {
            get { return _attachments; }
        }

        public async Task GetMessageRepliesAsync(Func<ConversationCache, Task<bool>> action)
        {
            try
            {
                // An empty nextLink marks the first page, so the URL is built from the parent team
                // id, the channel id and this message's id.
                var nextLink = string.Empty;

                do
                {
                    string absoluteUriString = string.Empty;

                    if (string.IsNullOrEmpty(nextLink))
                    {
                        absoluteUriString = $"https://graph.microsoft.com/beta/teams/{_channel.ParentTeam.ID}/channels/{_channel.Id}/messages/{_id}/replies";
                    }
                    else
                    {
                        absoluteUriString = nextLink;
                    }

                    var jsonString = await TeamContext.CurrentContext.GetResponseStringAsync(absoluteUriString, CancellationToken.None);
                    dynamic jResult = JObject.Parse(jsonString);

                    // This is null when Graph returns no further page, which ends the do-while.
                    nextLink = jResult["@odata.nextLink"];

                    foreach (var eachItem in jResult["value"])
                    {
                        try
                        {
                            // A false result clears nextLink and breaks, so no further reply or
                            // page is processed; an exception for one reply is logged and the loop
                            // moves on to the next.
                            if (!await action(new ConversationCache(_channel, eachItem)))
                            {
                                nextLink = string.Empty;

                                LogWriter.GetInstance().WriteWarning(Guid.Empty, "ChannelCache", "GetChannelMessagesAsync-Inner", "InnerLoop", "Cancellation Triggered");

                                break;
                            }
                        }
                        catch (Exception ex)
                        {
                            LogWriter.GetInstance().WriteError(Guid.Empty, "ChannelCache", "GetChannelMessagesAsync-Inner", ex.Message);
                        }
                    }
                }
                while (!string.IsNullOrWhiteSpace(nextLink));
            }
            catch (Exception ex)
            {
                // Errors from fetching or parsing a page are logged rather than rethrown, so the
                // returned task completes normally.
                LogWriter.GetInstance().WriteError(Guid.Empty, "ChannelCache", "GetMessageRepliesAsync", ex.Message);
            }
        }
    }
}
