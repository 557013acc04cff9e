// Stand-in for a SharePoint server: the HTTP front end (IIS + SharePoint's request routing).
// Listens on 127.0.0.1, checks the caller (Basic "Windows" credentials or the forms sign-in
// cookie), finds the web that a URL belongs to and hands the request to the SOAP, RPC, REST or
// file handler.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using Microsoft.SharePoint.Client.StandIn;

namespace SharePointServer
{
    public sealed class StandInServer : IDisposable
    {
        private readonly ServerOptions _options;
        private HttpListener _listener;
        private Thread _loop;
        private volatile bool _stopping;

        public StandInServer(ServerOptions options)
        {
            _options = options;
            Store = new StoreAccess(options.Root);
            Auth = new Authenticator(Store);
        }

        public int Port => _options.Port;
        public string Version => _options.Version;
        public StoreAccess Store { get; }
        public Authenticator Auth { get; }

        public void Start()
        {
            _listener = new HttpListener();
            _listener.Prefixes.Add("http://127.0.0.1:" + _options.Port + "/");
            _listener.Start();
            _loop = new Thread(Loop) { IsBackground = true, Name = "sp-standin" };
            _loop.Start();
        }

        private void Loop()
        {
            while (!_stopping)
            {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); }
                catch { if (_stopping) return; continue; }
                ThreadPool.QueueUserWorkItem(_ => Handle(ctx));
            }
        }

        private void Handle(HttpListenerContext ctx)
        {
            var req = new StandInRequest(this, ctx);
            try
            {
                Route(req);
            }
            catch (SoapFaultException fault)
            {
                Soap.WriteFault(req, fault.Message, fault.Detail);
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine("{0} {1}: {2}", ctx.Request.HttpMethod, ctx.Request.Url, ex);
                try
                {
                    if (req.IsSoap) Soap.WriteFault(req, ex.Message, ex.Message);
                    else req.WriteText(500, "text/plain", ex.Message);
                }
                catch { }
            }
            finally
            {
                try { ctx.Response.Close(); } catch { }
            }
        }

        private void Route(StandInRequest req)
        {
            string path = req.Path;
            string lower = path.ToLowerInvariant();
            req.Response.Headers["MicrosoftSharePointTeamServices"] = _options.Version;

            // The authentication service answers anonymous callers: it is where forms users sign in.
            if (lower.EndsWith("/_vti_bin/authentication.asmx"))
            {
                Soap.Dispatch(req, "authentication.asmx");
                return;
            }
            if (lower == "/_vti_inf.html")
            {
                req.WriteText(200, "text/html", "<!-- FrontPage Configuration Information\n FPVersion=\"" + _options.Version + "\"\nFPShtmlScriptUrl=\"_vti_bin/shtml.dll/_vti_rpc\"\nFPAuthorScriptUrl=\"_vti_bin/_vti_aut/author.dll\"\nFPAdminScriptUrl=\"_vti_bin/_vti_adm/admin.dll\"\nTPScriptUrl=\"_vti_bin/owssvr.dll\"\n-->");
                return;
            }

            if (!Auth.Authorize(req))
            {
                Auth.Challenge(req);
                return;
            }

            if (req.Method == "OPTIONS")
            {
                req.Response.Headers["Allow"] = "GET, POST, OPTIONS, HEAD, PUT, DELETE";
                req.Response.Headers["DAV"] = "1,2";
                req.WriteText(200, "text/plain", "");
                return;
            }
            if (lower.EndsWith("/_vti_pvt/buildversion.cnf"))
            {
                req.WriteText(200, "text/plain", "vti_encoding:SR|utf8-nl\nvti_buildversion:SR|" + _options.Version + "\n");
                return;
            }
            int asmx = lower.IndexOf("/_vti_bin/", StringComparison.Ordinal);
            if (asmx < 0) asmx = lower.IndexOf("/_vti_adm/", StringComparison.Ordinal);
            if (asmx >= 0 && lower.EndsWith(".asmx"))
            {
                Soap.Dispatch(req, lower.Substring(lower.LastIndexOf('/') + 1));
                return;
            }
            if (lower.EndsWith("/_vti_bin/_vti_aut/author.dll") || lower.EndsWith("/_vti_bin/shtml.dll/_vti_rpc"))
            {
                Rpc.Handle(req);
                return;
            }
            if (lower.Contains("/_api/"))
            {
                Rest.Handle(req);
                return;
            }
            Files.Handle(req);
        }

        public void Dispose()
        {
            _stopping = true;
            try { _listener?.Stop(); } catch { }
            try { _listener?.Close(); } catch { }
        }
    }

    /// <summary>One request with its decoded path, body and the signed-in user.</summary>
    public sealed class StandInRequest
    {
        private byte[] _body;

        public StandInRequest(StandInServer server, HttpListenerContext ctx)
        {
            Server = server;
            Context = ctx;
            Method = ctx.Request.HttpMethod.ToUpperInvariant();
            Path = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath);
            if (Path.Length > 1 && Path.EndsWith("/")) Path = Path.TrimEnd('/');
            if (Path.Length == 0) Path = "/";
            Host = ctx.Request.Url.Host;
        }

        public StandInServer Server { get; }
        public HttpListenerContext Context { get; }
        public HttpListenerRequest Request => Context.Request;
        public HttpListenerResponse Response => Context.Response;
        public string Method { get; }
        /// <summary>Server-relative path, unescaped, without a trailing slash.</summary>
        public string Path { get; }
        public string Host { get; }
        public StoreUser User { get; set; }
        public bool IsSoap { get; set; }

        /// <summary>"http://127.0.0.1:PORT" – the address the caller used.</summary>
        public string Authority => Request.Url.GetLeftPart(UriPartial.Authority);

        public byte[] Body
        {
            get
            {
                if (_body == null)
                {
                    using (var ms = new MemoryStream())
                    {
                        if (Request.HasEntityBody) Request.InputStream.CopyTo(ms);
                        _body = ms.ToArray();
                    }
                }
                return _body;
            }
        }

        public string BodyText => Encoding.UTF8.GetString(Body);

        /// <summary>The web folder that holds the given server-relative path (deepest web first).</summary>
        public StoreWeb WebOf(string serverRelativePath) => Server.Store.FindWeb(Host, serverRelativePath);

        /// <summary>The web a service URL such as /sites/test/sub/_vti_bin/lists.asmx was called on.</summary>
        public StoreWeb ServiceWeb
        {
            get
            {
                string p = Path;
                int i = p.IndexOf("/_vti_", StringComparison.OrdinalIgnoreCase);
                if (i < 0) i = p.IndexOf("/_api", StringComparison.OrdinalIgnoreCase);
                if (i >= 0) p = p.Substring(0, i);
                if (p.Length == 0) p = "/";
                return WebOf(p);
            }
        }

        public void WriteText(int status, string contentType, string text)
        {
            WriteBytes(status, contentType, Encoding.UTF8.GetBytes(text ?? ""));
        }

        public void WriteBytes(int status, string contentType, byte[] data)
        {
            Response.StatusCode = status;
            Response.ContentType = contentType;
            Response.ContentLength64 = data.Length;
            if (Method != "HEAD" && data.Length > 0) Response.OutputStream.Write(data, 0, data.Length);
        }
    }
}
