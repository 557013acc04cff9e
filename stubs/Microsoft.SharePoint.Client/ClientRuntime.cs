// Stand-in for SharePoint's client library (CSOM): client context, client objects, request queue.
// Load/LoadQuery and the object methods queue requests; ExecuteQuery performs them against the site store
// (see StandIn/SiteStore.cs) in the order they were queued.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Net;
using System.Security;
using Microsoft.SharePoint.Client.StandIn;

namespace Microsoft.SharePoint.Client
{
    public enum ClientAuthenticationMode { Default = 0, FormsAuthentication = 1, Anonymous = 2 }

    public class FormsAuthenticationLoginInfo
    {
        public FormsAuthenticationLoginInfo() { }
        public FormsAuthenticationLoginInfo(string loginName, string password) { LoginName = loginName; Password = password; }
        public string LoginName { get; set; }
        public string Password { get; set; }
    }

    /// <summary>Credentials of a cloud login; the stand-in keeps the user name as the caller's identity.</summary>
    public class SharePointOnlineCredentials : ICredentials
    {
        public SharePointOnlineCredentials(string username, SecureString password) { UserName = username; Password = password; }
        public string UserName { get; private set; }
        internal SecureString Password { get; private set; }
        public NetworkCredential GetCredential(Uri uri, string authType) { return new NetworkCredential(UserName, Password); }
        public string GetAuthenticationCookie(Uri url) { return "SPOIDCRL=" + Uri.EscapeDataString(UserName ?? ""); }
    }

    public class ServerException : Exception
    {
        public ServerException(string message) : this(message, null, -2146232832, "Microsoft.SharePoint.SPException") { }
        public ServerException(string message, string serverErrorValue, int serverErrorCode, string serverErrorTypeName) : base(message)
        {
            ServerErrorValue = serverErrorValue; ServerErrorCode = serverErrorCode; ServerErrorTypeName = serverErrorTypeName;
        }
        public string ServerErrorValue { get; private set; }
        public int ServerErrorCode { get; private set; }
        public string ServerErrorTypeName { get; private set; }
        public string ServerStackTrace { get { return ""; } }
        public Guid ServerErrorTraceCorrelationId { get; internal set; }

        internal static ServerException NotFound(string what)
        {
            return new ServerException(what, null, -2147024894, "System.IO.FileNotFoundException");
        }
        internal static ServerException Argument(string message)
        {
            return new ServerException(message, null, -2147024809, "System.ArgumentException");
        }
    }

    public class PropertyOrFieldNotInitializedException : InvalidOperationException
    {
        public PropertyOrFieldNotInitializedException() : base("The property or field has not been initialized. It has not been requested or the request has not been executed.") { }
    }

    public class WebRequestEventArgs : EventArgs
    {
        public WebRequestEventArgs(WebRequestExecutor executor) { WebRequestExecutor = executor; }
        public WebRequestExecutor WebRequestExecutor { get; private set; }
    }

    /// <summary>Carries one request; the stand-in builds it so that handlers can set it up, but answers from the store.</summary>
    public abstract class WebRequestExecutor : IDisposable
    {
        public abstract HttpWebRequest WebRequest { get; }
        public abstract string RequestContentType { get; set; }
        public abstract WebHeaderCollection RequestHeaders { get; }
        public abstract string RequestMethod { get; set; }
        public virtual bool RequestKeepAlive { get; set; }
        public abstract Stream GetRequestStream();
        public abstract void Execute();
        public abstract HttpStatusCode StatusCode { get; }
        public abstract string ResponseContentType { get; }
        public virtual WebHeaderCollection ResponseHeaders { get { return new WebHeaderCollection(); } }
        public abstract Stream GetResponseStream();
        public virtual void Dispose() { }
    }

    public abstract class WebRequestExecutorFactory
    {
        public abstract WebRequestExecutor CreateWebRequestExecutor(ClientRuntimeContext context, string requestUrl);
    }

    internal sealed class DefaultWebRequestExecutor : WebRequestExecutor
    {
        private readonly HttpWebRequest _request;
        public DefaultWebRequestExecutor(string url) { _request = (HttpWebRequest)System.Net.WebRequest.Create(url); _request.Method = "POST"; }
        public override HttpWebRequest WebRequest { get { return _request; } }
        public override string RequestContentType { get { return _request.ContentType; } set { _request.ContentType = value; } }
        public override WebHeaderCollection RequestHeaders { get { return _request.Headers; } }
        public override string RequestMethod { get { return _request.Method; } set { _request.Method = value; } }
        public override Stream GetRequestStream() { return new MemoryStream(); }
        public override void Execute() { }
        public override HttpStatusCode StatusCode { get { return HttpStatusCode.OK; } }
        public override string ResponseContentType { get { return "application/json"; } }
        public override Stream GetResponseStream() { return new MemoryStream(); }
    }

    internal sealed class DefaultWebRequestExecutorFactory : WebRequestExecutorFactory
    {
        public override WebRequestExecutor CreateWebRequestExecutor(ClientRuntimeContext context, string requestUrl)
        {
            return new DefaultWebRequestExecutor(requestUrl);
        }
    }

    public class ClientRuntimeContext : IDisposable
    {
        private readonly List<Action> _queue = new List<Action>();
        private WebRequestExecutorFactory _factory;

        public ClientRuntimeContext(string webFullUrl)
        {
            if (string.IsNullOrEmpty(webFullUrl)) throw new ArgumentNullException("webFullUrl");
            Url = webFullUrl.TrimEnd('/');
            RequestTimeout = 180000;
        }

        public string Url { get; private set; }
        public ICredentials Credentials { get; set; }
        public int RequestTimeout { get; set; }
        public FormsAuthenticationLoginInfo FormsAuthenticationLoginInfo { get; set; }
        public string ApplicationName { get; set; }
        public string ClientTag { get; set; }
        public object Tag { get; set; }
        public Version ServerVersion { get { return new Version(16, 0, 0, 0); } }
        public Version ServerSchemaVersion { get { return new Version(15, 0, 0, 0); } }
        public bool HasPendingRequest { get { return _queue.Count > 0; } }
        public Dictionary<string, object> StaticObjects { get; } = new Dictionary<string, object>();

        public WebRequestExecutorFactory WebRequestExecutorFactory
        {
            get { return _factory ?? (_factory = new DefaultWebRequestExecutorFactory()); }
            set { _factory = value; }
        }

        public event EventHandler<WebRequestEventArgs> ExecutingWebRequest;

        protected virtual void OnExecutingWebRequest(WebRequestEventArgs args)
        {
            var h = ExecutingWebRequest;
            if (h != null) h(this, args);
        }

        /// <summary>Hands the context's credentials to a request.</summary>
        public static void SetupRequestCredential(ClientRuntimeContext context, HttpWebRequest request)
        {
            if (context == null || request == null) return;
            if (context.Credentials != null) request.Credentials = context.Credentials;
        }

        internal void Enqueue(Action action) { _queue.Add(action); }
        internal int QueueCount { get { return _queue.Count; } }

        /// <summary>Removes and returns the requests queued from the index on.</summary>
        internal List<Action> TakeQueue(int from)
        {
            var taken = _queue.Skip(from).ToList();
            _queue.RemoveRange(from, _queue.Count - from);
            return taken;
        }

        public bool FormDigestHandlingEnabled { get; set; }
        public bool DisableReturnValueCache { get; set; }

        public System.Threading.Tasks.Task ExecuteQueryAsync()
        {
            return System.Threading.Tasks.Task.Run(() => ExecuteQuery());
        }

        public void Load<T>(T clientObject, params Expression<Func<T, object>>[] retrievals) where T : ClientObject
        {
            if (clientObject == null) throw new ArgumentNullException("clientObject");
            var compiled = (retrievals ?? new Expression<Func<T, object>>[0]).Select(r => r.Compile()).ToList();
            Enqueue(() =>
            {
                clientObject.Refresh();
                foreach (var r in compiled)
                {
                    var child = r(clientObject) as ClientObject;
                    if (child != null) child.Refresh();
                }
            });
        }

        public IEnumerable<T> LoadQuery<T>(ClientObjectCollection<T> clientObjects) where T : ClientObject
        {
            return LoadQuery<T>((IQueryable<T>)clientObjects);
        }

        public IEnumerable<T> LoadQuery<T>(IQueryable<T> clientObjects) where T : ClientObject
        {
            var result = new QueryResult<T>();
            Enqueue(() =>
            {
                var source = ClientObjectCollection<T>.SourceOf(clientObjects);
                if (source != null) source.Refresh();
                result.Fill(clientObjects.ToList());
                foreach (var item in result)
                    foreach (var r in ClientObjectCollection<T>.RetrievalsOf(clientObjects))
                    {
                        var child = r(item) as ClientObject;
                        if (child != null) child.Refresh();
                    }
            });
            return result;
        }

        public virtual void ExecuteQuery()
        {
            var pending = _queue.ToList();
            _queue.Clear();
            Run(pending);
        }

        /// <summary>Sends a request again that failed with a WebException (its wrapper is in the exception's Data["ClientRequest"]).</summary>
        public void RetryQuery(ClientRequest request)
        {
            if (request == null) throw new ArgumentNullException("request");
            Run(request.Actions);
        }

        private void Run(List<Action> pending)
        {
            try
            {
                RunActions(pending);
            }
            catch (WebException ex)
            {
                ex.Data["ClientRequest"] = new ClientRequestWrapper(new ClientRequest(pending));
                throw;
            }
        }

        private void RunActions(List<Action> pending)
        {
            var executor = WebRequestExecutorFactory.CreateWebRequestExecutor(this, Url + "/_vti_bin/client.svc/ProcessQuery");
            if (executor != null)
            {
                SetupRequestCredential(this, executor.WebRequest);
                OnExecutingWebRequest(new WebRequestEventArgs(executor));
            }
            lock (SiteStore.Lock)
            {
                foreach (var action in pending)
                {
                    try
                    {
                        action();
                    }
                    catch (ServerException) { throw; }
                    catch (WebException) { throw; }
                    catch (Exception ex)
                    {
                        throw new ServerException(ex.Message, null, -2146233088, ex.GetType().FullName);
                    }
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>Drops queued requests; the context stays usable, as callers share one context.</summary>
        protected virtual void Dispose(bool disposing)
        {
            _queue.Clear();
        }

        public T CastTo<T>(ClientObject obj) where T : ClientObject
        {
            return (T)obj;
        }

        // ---- helpers for the client objects ----

        internal Uri SiteUri { get { return new Uri(Url); } }
        internal string Host { get { return SiteUri.Host; } }
        internal string WebServerRelativeUrl { get { return SiteStore.NormalizeUrl(SiteUri.AbsolutePath); } }

        internal StoreWeb OpenWeb()
        {
            var web = SiteStore.OpenWeb(Host, WebServerRelativeUrl);
            if (web == null) throw new WebException("The remote server returned an error: (404) Not Found. No site at " + Url, WebExceptionStatus.ProtocolError);
            return web;
        }

        /// <summary>The login name of the caller, from the credentials of the context.</summary>
        internal string CurrentLogin
        {
            get
            {
                if (FormsAuthenticationLoginInfo != null && !string.IsNullOrEmpty(FormsAuthenticationLoginInfo.LoginName))
                    return FormsAuthenticationLoginInfo.LoginName;
                var online = Credentials as SharePointOnlineCredentials;
                if (online != null) return online.UserName;
                var nc = Credentials as NetworkCredential;
                if (nc == null && Credentials != null)
                {
                    try { nc = Credentials.GetCredential(SiteUri, "NTLM"); } catch { nc = null; }
                }
                if (nc != null && !string.IsNullOrEmpty(nc.UserName))
                    return string.IsNullOrEmpty(nc.Domain) ? nc.UserName : nc.Domain + "\\" + nc.UserName;
                return Environment.UserDomainName + "\\" + Environment.UserName;
            }
        }

        /// <summary>The caller as a site user (added on first use).</summary>
        internal Newtonsoft.Json.Linq.JObject CurrentUser(StoreSite site)
        {
            return site.EnsureUser(CurrentLogin, null, null);
        }
    }

    /// <summary>A batch of queued requests.</summary>
    public class ClientRequest
    {
        internal ClientRequest(List<Action> actions) { Actions = actions; }
        internal List<Action> Actions { get; private set; }
    }

    public class ClientRequestWrapper
    {
        internal ClientRequestWrapper(ClientRequest value) { Value = value; }
        public ClientRequest Value { get; private set; }
    }

    public class ClientContext : ClientRuntimeContext
    {
        private Web _web;
        private Site _site;

        public ClientContext(string webFullUrl) : base(webFullUrl) { }
        public ClientContext(Uri webFullUrl) : base(webFullUrl.AbsoluteUri) { }

        public ClientAuthenticationMode AuthenticationMode { get; set; }

        public Web Web { get { return _web ?? (_web = new Web(this, null)); } }
        public Site Site { get { return _site ?? (_site = new Site(this)); } }

        public void ExecuteQueryRetry() { ExecuteQuery(); }
    }

    internal sealed class QueryResult<T> : IEnumerable<T>
    {
        private List<T> _items = new List<T>();
        internal void Fill(IEnumerable<T> items) { _items = items.ToList(); }
        public IEnumerator<T> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>Base of every client object: property values read from the store, changes written back on Update.</summary>
    public abstract class ClientObject
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal readonly HashSet<string> Dirty = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        internal bool Loaded;

        protected ClientObject(ClientRuntimeContext context) { Context = context; }

        public ClientRuntimeContext Context { get; private set; }
        public object Tag { get; set; }
        public string TypedObjectPath { get { return GetType().Name; } }
        /// <summary>False once the object was read from the store; unknown (null) before it is loaded.</summary>
        public bool? ServerObjectIsNull { get { return Loaded ? (bool?)false : null; } }

        internal ClientContext Ctx { get { return (ClientContext)Context; } }

        /// <summary>Reads the object's current state from the store. Throws ServerException when it does not exist.</summary>
        internal abstract void Refresh();

        internal void SetLoaded(IDictionary<string, object> values)
        {
            foreach (var kv in values)
                if (!Dirty.Contains(kv.Key)) Values[kv.Key] = kv.Value;
            Loaded = true;
        }

        /// <summary>Properties not loaded yet are read from the store when first asked for.</summary>
        internal void EnsureLoaded()
        {
            if (Loaded) return;
            try
            {
                lock (SiteStore.Lock) Refresh();
            }
            catch (ServerException) { }
            catch (WebException) { }
            Loaded = true;
        }

        protected T Get<T>(string name)
        {
            object v;
            if (!Values.TryGetValue(name, out v)) { EnsureLoaded(); Values.TryGetValue(name, out v); }
            if (v == null) return default(T);
            if (v is T) return (T)v;
            try
            {
                if (typeof(T).IsEnum) return (T)Enum.ToObject(typeof(T), Convert.ToInt64(v));
                var target = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
                if (target == typeof(Guid)) return (T)(object)Guid.Parse(v.ToString());
                if (target == typeof(DateTime)) return (T)(object)Convert.ToDateTime(v, System.Globalization.CultureInfo.InvariantCulture);
                return (T)Convert.ChangeType(v, target, System.Globalization.CultureInfo.InvariantCulture);
            }
            catch { return default(T); }
        }

        protected void Set(string name, object value)
        {
            Values[name] = value;
            Dirty.Add(name);
        }

        public bool IsPropertyAvailable(string propertyName) { return Loaded || Values.ContainsKey(propertyName); }
        public bool IsObjectPropertyInstantiated(string propertyName) { return true; }

        public void RefreshLoad() { Context.Enqueue(Refresh); }
        public void Retrieve() { RefreshLoad(); }
        public void Retrieve(params string[] propertyNames) { RefreshLoad(); }
    }

    /// <summary>A collection of client objects; filled from the store when loaded (or first enumerated).</summary>
    public abstract class ClientObjectCollection<T> : ClientObject, IQueryable<T> where T : ClientObject
    {
        protected List<T> Items = new List<T>();
        private List<Func<T, object>> _retrievals = new List<Func<T, object>>();

        protected ClientObjectCollection(ClientRuntimeContext context) : base(context) { }

        /// <summary>Reads the members from the store.</summary>
        protected abstract IEnumerable<T> Fetch();

        internal override void Refresh()
        {
            var fresh = Fetch().ToList();
            Items = fresh;
            Loaded = true;
        }

        internal void AddLocal(T item) { if (Loaded) Items.Add(item); }
        internal void RemoveLocal(T item) { Items.Remove(item); }

        public int Count { get { EnsureLoaded(); return Items.Count; } }
        public T this[int index] { get { EnsureLoaded(); return Items[index]; } }
        public bool AreItemsAvailable { get { return Loaded; } }

        public IEnumerator<T> GetEnumerator() { EnsureLoaded(); return Items.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        public T[] ToArray() { return this.AsEnumerable().ToArray(); }

        public IQueryable<T> Include(params Expression<Func<T, object>>[] retrievals)
        {
            _retrievals = (retrievals ?? new Expression<Func<T, object>>[0]).Select(r => r.Compile()).ToList();
            return this;
        }

        public IQueryable<T> IncludeWithDefaultProperties(params Expression<Func<T, object>>[] retrievals) { return Include(retrievals); }

        /// <summary>The collection as a plain sequence, so that LINQ over it runs on LINQ to Objects.</summary>
        private sealed class Source : IEnumerable<T>
        {
            internal readonly ClientObjectCollection<T> Owner;
            internal Source(ClientObjectCollection<T> owner) { Owner = owner; }
            public IEnumerator<T> GetEnumerator() { return Owner.GetEnumerator(); }
            IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        }

        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<object, ClientObjectCollection<T>> Queries =
            new System.Runtime.CompilerServices.ConditionalWeakTable<object, ClientObjectCollection<T>>();
        private EnumerableQuery<T> _query;

        private EnumerableQuery<T> Query
        {
            get
            {
                if (_query == null)
                {
                    _query = new EnumerableQuery<T>(new Source(this));
                    Queries.Add(_query, this);
                }
                return _query;
            }
        }

        internal static ClientObjectCollection<T> SourceOf(IQueryable<T> query)
        {
            var direct = query as ClientObjectCollection<T>;
            if (direct != null) return direct;
            ClientObjectCollection<T> owner;
            if (Queries.TryGetValue(query, out owner)) return owner;
            return FindConstant(query.Expression);
        }

        internal static IEnumerable<Func<T, object>> RetrievalsOf(IQueryable<T> query)
        {
            var src = SourceOf(query);
            return src != null ? src._retrievals : Enumerable.Empty<Func<T, object>>();
        }

        private static ClientObjectCollection<T> FindConstant(Expression e)
        {
            if (e == null) return null;
            var c = e as ConstantExpression;
            if (c != null)
            {
                var coll = c.Value as ClientObjectCollection<T>;
                if (coll != null) return coll;
                ClientObjectCollection<T> owner;
                if (c.Value != null && Queries.TryGetValue(c.Value, out owner)) return owner;
                return null;
            }
            var m = e as MethodCallExpression;
            if (m != null)
            {
                foreach (var a in m.Arguments)
                {
                    var r = FindConstant(a);
                    if (r != null) return r;
                }
            }
            return null;
        }

        Type IQueryable.ElementType { get { return typeof(T); } }
        Expression IQueryable.Expression { get { return Expression.Constant(Query); } }
        IQueryProvider IQueryable.Provider { get { return ((IQueryable)Query).Provider; } }
    }

    /// <summary>Value objects (field values and the like).</summary>
    public abstract class ClientValueObject
    {
        public virtual string TypeId { get { return GetType().FullName; } }
    }

    public class ClientResult<T>
    {
        internal ClientResult() { }
        internal ClientResult(T value) { Value = value; }
        public T Value { get; internal set; }
    }

    public static class ClientObjectQueryableExtension
    {
        public static IQueryable<T> Include<T>(this IQueryable<T> clientObjects, params Expression<Func<T, object>>[] retrievals) where T : ClientObject
        {
            var src = ClientObjectCollection<T>.SourceOf(clientObjects);
            if (src != null) src.Include(retrievals);
            return clientObjects;
        }
    }
}

namespace Microsoft.SharePoint.Client.Application
{
    /// <summary>Authentication modes that a web application uses.</summary>
    public enum AuthenticationMode { Default = 0, FormsAuthentication = 1, Anonymous = 2, FBA = 1, Windows = 0 }
}
