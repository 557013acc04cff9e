using System.Collections.Generic;
using CallbackContracts;
using RemoteSiteModel;

namespace App.Importing
{
    public partial class ResponseState
    {
        bool isSuccess;

        public bool IsSuccess
        {
            get { return isSuccess; }
            set { isSuccess = value; }
        }

        /// <summary>
        /// Headers starts empty, but title and message default to null, unlike the other holders,
        /// so text checks need null handling.
        /// </summary>
        bool hasBody;
        bool isComplete;
        bool isRedirect;
        int statusCode;
        System.Collections.Generic.Dictionary<string, object> headers = new System.Collections.Generic.Dictionary<string, object>();
        string title;
        string message;
        ///<summary>
        /// Initializes a new instance of the ResponseState class.
        ///</summary>
        public ResponseState()
        { }
        public bool HasBody
        {
            get { return hasBody; }
            set { hasBody = value; }
        }
        public bool IsComplete
        {
            get { return isComplete; }
            set { isComplete = value; }
        }
        public string Title
        {
            get { return title; }
            set { title = value; }
        }
        public string Message
        {
            get { return message; }
            set { message = value; }
        }
        public Dictionary<string, object> Headers
        {
            get { return headers; }
            set { headers = value; }
        }
        public int StatusCode
        {
            get { return statusCode; }
            set { statusCode = value; }
        }
        public bool IsRedirect
        {
            get { return isRedirect; }
            set { isRedirect = value; }
        }
        /// <summary>
        /// Request, Body and Options use fields declared in another part of this partial class.
        /// </summary>
        public RemoteSiteModel.ContentItem Request
        {
            get { return request; }
            set { request = value; }
        }
        public FileIdentity Body
        {
            get { return body; }
            set { body = value; }
        }
        public RemoteSiteModel.ContentItem Options
        {
            get { return options; }
            set { options = value; }
        }
    }
}
