using System;
using System.Collections.Generic;
using CallbackContracts;
using RemoteSiteModel;

namespace App.Importing
{
    public partial class CallContext
    {
        string title = string.Empty;
        int count;
        string source = string.Empty;
        string target = string.Empty;
        string mode = string.Empty;
        string summary = string.Empty;
        double weight;
        /// <summary>
        /// Timestamp is captured in local time when the instance is created, not when the call is
        /// made.
        /// </summary>
        System.DateTime timestamp = System.DateTime.Now;
        bool isEncrypted;
        /// <summary>
        /// Parameters starts as an empty dictionary so callers can add to it directly; the setter
        /// accepts null, which removes that guarantee.
        /// </summary>
        System.Collections.Generic.Dictionary<string, object> parameters = new System.Collections.Generic.Dictionary<string, object>();
        bool isAsync;
        /// <summary>
        /// Response stays null until a result is assigned.
        /// </summary>
        ItemInfo response;
        ///<summary>
        /// Initializes a new instance of the CallContext class.
        ///</summary>
        public CallContext()
        { }
        public string Title
        {
            get { return title; }
            set { title = value; }
        }
        public string Source
        {
            get { return source; }
            set { source = value; }
        }
        public string Target
        {
            get { return target; }
            set { target = value; }
        }
        public string Mode
        {
            get { return mode; }
            set { mode = value; }
        }
        public string Summary
        {
            get { return summary; }
            set { summary = value; }
        }
        public Dictionary<string, object> Parameters
        {
            get { return parameters; }
            set { parameters = value; }
        }
        public int Count
        {
            get { return count; }
            set { count = value; }
        }
        public double Weight
        {
            get { return weight; }
            set { weight = value; }
        }

        public bool IsAsync
        {
            get { return isAsync; }
            set { isAsync = value; }
        }

        /// <summary>
        /// Request and Options use fields declared in another part of this partial class.
        /// </summary>
        public CallbackContracts.ImportContext Request
        {
            get { return request; }
            set { request = value; }
        }
        public ItemInfo Response
        {
            get { return response; }
            set { response = value; }
        }
        public RemoteSiteModel.ContentItem Options
        {
            get { return options; }
            set { options = value; }
        }
        public bool IsEncrypted
        {
            get { return isEncrypted; }
            set { isEncrypted = value; }
        }

    }
}
