// Stand-in for the ASP.NET host of a SharePoint front end (IIS), for the server web services (025, 036, 037) and the
// sandbox web part page (031). Mono's XSP (xsp4 4.2 from Debian) cannot start with Mono 6.8 here: its Server and
// XSPWebSource types reference Mono.Security.Protocol.Tls types that Mono.Security no longer has (TypeLoadException).
// So this host serves the same .asmx/.aspx entries and web.config of each part through System.Web's ApplicationHost
// and HttpRuntime, over HTTP on 127.0.0.1:
//   <site>/_vti_bin/<App>/<file>   -> the application folder sites/<App> (XPlica, XPlica14, DocKIT), mounted at
//                                     the virtual path "<site>/_vti_bin/<App>", so the service sees the site's URL;
//   <site>/PelveraPages/<file>      -> sites/SandBox (the sandbox web part page).
// Start: mono Pelvera.ServiceHost.exe [--port N] [--root <folder holding the application folders>] [--parent PID]
// (with --parent the host ends when that process ends).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Web.Hosting;

namespace Pelvera.ServiceHost
{
    public static class Program
    {
        private static readonly Dictionary<string, AppHost> Hosts = new Dictionary<string, AppHost>(StringComparer.OrdinalIgnoreCase);
        private static string _root;

        public static int Main(string[] args)
        {
            int port = 8090;
            _root = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sites");
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[i + 1]);
                if (args[i] == "--root") _root = Path.GetFullPath(args[i + 1]);
                if (args[i] == "--parent") WatchParent(int.Parse(args[i + 1]));
            }
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Listening on http://127.0.0.1:" + port + "/ (applications in " + _root + ")");
            Console.Out.Flush();
            while (true)
            {
                var ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Serve(ctx));
            }
        }

        private static void WatchParent(int pid)
        {
            new Thread(() =>
            {
                while (true)
                {
                    Thread.Sleep(1000);
                    try { if (System.Diagnostics.Process.GetProcessById(pid).HasExited) Environment.Exit(0); }
                    catch (ArgumentException) { Environment.Exit(0); }
                }
            }) { IsBackground = true }.Start();
        }

        /// <summary>Finds the application of a request path: its virtual path and folder, or null.</summary>
        internal static Tuple<string, string> Route(string path)
        {
            var segs = path.Split('/');
            for (int i = 0; i < segs.Length - 1; i++)
            {
                if (string.Equals(segs[i], "_vti_bin", StringComparison.OrdinalIgnoreCase))
                {
                    var dir = Path.Combine(_root, segs[i + 1]);
                    if (Directory.Exists(dir)) return Tuple.Create(string.Join("/", segs.Take(i + 2)), dir);
                }
                if (string.Equals(segs[i], "PelveraPages", StringComparison.OrdinalIgnoreCase))
                    return Tuple.Create(string.Join("/", segs.Take(i + 1)), Path.Combine(_root, "SandBox"));
            }
            return null;
        }

        private static void Serve(HttpListenerContext ctx)
        {
            try
            {
                var path = ctx.Request.Url.AbsolutePath;
                var route = Route(path);
                if (route == null)
                {
                    ctx.Response.StatusCode = 404;
                    ctx.Response.Close();
                    return;
                }
                AppHost host;
                lock (Hosts)
                {
                    if (!Hosts.TryGetValue(route.Item1, out host))
                    {
                        host = (AppHost)ApplicationHost.CreateApplicationHost(typeof(AppHost), route.Item1, route.Item2);
                        Hosts[route.Item1] = host;
                    }
                }
                var body = new MemoryStream();
                ctx.Request.InputStream.CopyTo(body);
                var request = new RequestData
                {
                    Verb = ctx.Request.HttpMethod,
                    Page = path.Substring(route.Item1.Length).TrimStart('/'),
                    Query = ctx.Request.Url.Query.TrimStart('?'),
                    Headers = ctx.Request.Headers.AllKeys.Select(k => new[] { k, ctx.Request.Headers[k] }).ToArray(),
                    Body = body.ToArray(),
                    Host = ctx.Request.Url.Host,
                    Port = ctx.Request.Url.Port
                };
                var response = host.Process(request);
                ctx.Response.StatusCode = response.Status;
                foreach (var h in response.Headers)
                {
                    if (string.Equals(h[0], "Content-Length", StringComparison.OrdinalIgnoreCase)) continue;
                    if (string.Equals(h[0], "Content-Type", StringComparison.OrdinalIgnoreCase)) ctx.Response.ContentType = h[1];
                    else ctx.Response.Headers[h[0]] = h[1];
                }
                ctx.Response.ContentLength64 = response.Body.Length;
                ctx.Response.OutputStream.Write(response.Body, 0, response.Body.Length);
                ctx.Response.Close();
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                try { ctx.Response.StatusCode = 500; ctx.Response.Close(); } catch { }
            }
        }
    }

    [Serializable]
    public class RequestData
    {
        public string Verb, Page, Query, Host;
        public int Port;
        public string[][] Headers;
        public byte[] Body;
    }

    [Serializable]
    public class ResponseData
    {
        public int Status = 200;
        public List<string[]> Headers = new List<string[]>();
        public byte[] Body = new byte[0];
    }

    /// <summary>Lives in the application's domain and runs requests through HttpRuntime.</summary>
    public class AppHost : MarshalByRefObject
    {
        public override object InitializeLifetimeService() { return null; }

        public ResponseData Process(RequestData request)
        {
            var worker = new Worker(request);
            System.Web.HttpRuntime.ProcessRequest(worker);
            worker.Done.WaitOne(TimeSpan.FromMinutes(2));
            worker.Response.Body = worker.Output.ToArray();
            return worker.Response;
        }
    }

    internal class Worker : SimpleWorkerRequest
    {
        private readonly RequestData _r;
        internal readonly ResponseData Response = new ResponseData();
        internal readonly MemoryStream Output = new MemoryStream();
        internal readonly ManualResetEvent Done = new ManualResetEvent(false);

        internal Worker(RequestData r) : base(r.Page, r.Query, TextWriter.Null) { _r = r; }

        private string Header(string name)
        {
            var h = _r.Headers.FirstOrDefault(x => string.Equals(x[0], name, StringComparison.OrdinalIgnoreCase));
            return h == null ? null : h[1];
        }

        public override string GetHttpVerbName() { return _r.Verb; }
        public override string GetServerName() { return _r.Host; }
        public override string GetLocalAddress() { return "127.0.0.1"; }
        public override int GetLocalPort() { return _r.Port; }
        public override string GetKnownRequestHeader(int index)
        {
            if (index == HeaderContentLength) return _r.Body.Length.ToString();
            return Header(GetKnownRequestHeaderName(index));
        }
        public override string GetUnknownRequestHeader(string name) { return Header(name); }
        public override string[][] GetUnknownRequestHeaders()
        {
            return _r.Headers.Where(h => GetKnownRequestHeaderIndex(h[0]) < 0).ToArray();
        }
        public override byte[] GetPreloadedEntityBody() { return _r.Body; }
        public override int GetPreloadedEntityBodyLength() { return _r.Body.Length; }
        public override int GetTotalEntityBodyLength() { return _r.Body.Length; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override void SendStatus(int statusCode, string statusDescription) { Response.Status = statusCode; }
        public override void SendKnownResponseHeader(int index, string value) { Response.Headers.Add(new[] { GetKnownResponseHeaderName(index), value }); }
        public override void SendUnknownResponseHeader(string name, string value) { Response.Headers.Add(new[] { name, value }); }
        public override void SendResponseFromMemory(byte[] data, int length) { Output.Write(data, 0, length); }
        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var f = File.OpenRead(filename)) { f.Seek(offset, SeekOrigin.Begin); var b = new byte[length]; f.Read(b, 0, b.Length); Output.Write(b, 0, b.Length); }
        }
        public override void FlushResponse(bool finalFlush) { }
        public override void EndOfRequest() { Done.Set(); }
    }
}
