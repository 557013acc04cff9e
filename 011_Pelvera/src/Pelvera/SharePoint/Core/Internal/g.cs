/*
 * Provides a WCF client that passes WS-Trust February 2005 Issue calls straight to its channel
 * using the Begin/End asynchronous pattern. It also provides a BodyWriter that serializes a
 * RequestSecurityToken into a message body with a WSTrustRequestSerializer.
 */
using Microsoft.IdentityModel.Protocols.WSTrust;
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml;
using Pelvera.SharePoint.Core;

namespace Pelvera.SharePoint.Core.Internal
{
    internal class WSTrustFeb2005Client : ClientBase<IWSTrustFeb2005Contract>, IWSTrustFeb2005Contract
    {
        public WSTrustFeb2005Client(Binding binding, EndpointAddress remoteAddress)
            : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// EndIssue must later be called with the IAsyncResult returned here to obtain the reply
        /// message.
        /// </summary>
        public IAsyncResult BeginIssue(Message request, AsyncCallback callback, object state)
        {
            return this.Channel
                .BeginIssue(request, callback, state);
        }

        public Message EndIssue(IAsyncResult asyncResult)
        {
            return this.Channel.EndIssue(asyncResult);
        }
    }

    internal class RequestBodyWriter : BodyWriter
    {
        /// <summary>
        /// Passing false marks the body as not buffered, so it is written from the token on demand
        /// rather than cached. Only the serializer is null-checked.
        /// </summary>
        public RequestBodyWriter(WSTrustRequestSerializer serializer, RequestSecurityToken rst)
            : base(false)
        {
            if (serializer == null)
            {
                throw new ArgumentNullException("serializer");
            }
            this.serializer = serializer;
            this.requestToken = rst;
        }

        protected override void OnWriteBodyContents(XmlDictionaryWriter writer)
        {
            // A fresh WSTrustSerializationContext is created on every write.
            this.serializer.WriteXml(this.requestToken, writer, new WSTrustSerializationContext());
        }

        private WSTrustRequestSerializer serializer;
        private RequestSecurityToken requestToken;
    }
}
