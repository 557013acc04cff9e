// Missing classes of this part that its own files call and do not hold, written from their callers.
using System;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// A value computed once by an asynchronous factory on first use and awaited directly.
    /// </summary>
    public sealed class AsyncLazy<T> : Lazy<Task<T>>
    {
        public AsyncLazy(Func<Task<T>> taskFactory) : base(taskFactory)
        {
        }

        public AsyncLazy(Func<Task<T>> taskFactory, LazyThreadSafetyMode mode) : base(taskFactory, mode)
        {
        }

        /// <summary>A value made by a synchronous factory, run on the thread pool on first use.</summary>
        public AsyncLazy(Func<T> valueFactory, LazyThreadSafetyMode mode) : base(() => Task.Run(valueFactory), mode)
        {
        }

        public TaskAwaiter<T> GetAwaiter()
        {
            return Value.GetAwaiter();
        }
    }

    /// <summary>SharePoint product generations that the readers tell apart.</summary>
    public enum SPVersionFamily
    {
        SharePoint2003 = 0,
        SharePoint2007 = 1,
        SharePoint2010 = 2,
        SharePoint2013 = 3,
        SharePoint2016 = 4,
        SharePointOnline = 5,
        // The same families under the names that 014's export engine uses.
        SP2007 = SharePoint2007,
        SP2010 = SharePoint2010,
        SP2013 = SharePoint2013,
        F2013 = SharePoint2013,
        WSS2013 = SharePoint2013,
        SP2016 = SharePoint2016,
        SPO = SharePointOnline,
    }

    /// <summary>Base type of a list (SharePoint's BaseType values).</summary>
    public enum SPBaseType
    {
        UnspecifiedBaseType = -1,
        GenericList = 0,
        DocumentLibrary = 1,
        Unused = 2,
        DiscussionBoard = 3,
        Survey = 4,
        Issue = 5,
    }

    /// <summary>List templates (SharePoint's ServerTemplate values) that the readers name.</summary>
    public enum SPListTemplateType
    {
        InvalidType = -1,
        GenericList = 100,
        DocumentLibrary = 101,
        Survey = 102,
        Links = 103,
        Announcements = 104,
        Contacts = 105,
        Events = 106,
        Tasks = 107,
        DiscussionBoard = 108,
        PictureLibrary = 109,
        XMLForm = 115,
        WebPageLibrary = 119,
    }
}

namespace App.Principals
{
    /// <summary>
    /// Base of the connected SharePoint clients. Its SOAP configuration is the one that the
    /// derived client declares (SharePointClient re-implements ISoapRequestConfigurator).
    /// </summary>
    public abstract class ConnectorBase : ISoapRequestConfigurator
    {
        void ISoapRequestConfigurator.Configure(System.Web.Services.Protocols.SoapHttpClientProtocol protocol)
        {
        }

        void ISoapRequestConfigurator.Configure(System.Net.WebRequest request)
        {
        }

        void ISoapRequestConfigurator.SetCookies(System.Web.Services.Protocols.SoapHttpClientProtocol protocol)
        {
        }
    }
}
