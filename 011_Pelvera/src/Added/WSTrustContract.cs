// The WS-Trust (February 2005) Issue contract that Internal/g.cs's WSTrustFeb2005Client implements
// and calls through its channel; its own file does not hold it.
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;

namespace Pelvera.SharePoint.Core.Internal
{
    [ServiceContract]
    internal interface IWSTrustFeb2005Contract
    {
        [OperationContract(AsyncPattern = true, Action = "http://schemas.xmlsoap.org/ws/2005/02/trust/RST/Issue", ReplyAction = "http://schemas.xmlsoap.org/ws/2005/02/trust/RSTR/Issue")]
        IAsyncResult BeginIssue(Message request, AsyncCallback callback, object state);

        Message EndIssue(IAsyncResult asyncResult);
    }
}
