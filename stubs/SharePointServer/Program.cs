// Stand-in for a SharePoint server: the start of the stand-in program.
// SharePoint itself can't be had here. This small server answers the SOAP (/_vti_bin/*.asmx),
// FrontPage RPC (/_vti_bin/_vti_aut/author.dll), REST (/_api/...) and plain file (GET/HEAD/PUT)
// requests that the program's own proxies and request managers send, on 127.0.0.1 only.
// Every answer is computed from the folder store that the client-library stand-in also uses
// (root from --root or the SP_STANDIN_ROOT environment variable), so a file uploaded through one is
// listed by the other.
//
// Start:  mono SharePointServer.exe --port 8181 [--root DIR] [--version 12.0.0.6421]
//         (port also from SP_STANDIN_PORT; version is the one reported in the
//          MicrosoftSharePointTeamServices header and /_vti_pvt/buildversion.cnf: the program's request
//          manager sends every call through SOAP/RPC for 6.x, through SOAP/RPC and CSOM for 12.x, and
//          mostly through CSOM for 14.x and later)
using System;
using System.Threading;

namespace SharePointServer
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            var options = ServerOptions.Parse(args);
            if (options == null)
            {
                Console.Error.WriteLine("usage: SharePointServer.exe --port N [--root DIR] [--version a.b.c.d]");
                return 2;
            }
            using (var server = new StandInServer(options))
            {
                server.Start();
                Console.WriteLine("SharePoint stand-in listening on http://127.0.0.1:{0}/ (store {1}, version {2})", server.Port, options.Root, options.Version);
                var stop = new ManualResetEvent(false);
                Console.CancelKeyPress += (s, e) => { e.Cancel = true; stop.Set(); };
                stop.WaitOne();
            }
            return 0;
        }
    }

    /// <summary>Settings of one server run: command line first, then environment variables.</summary>
    public sealed class ServerOptions
    {
        public int Port { get; set; }
        public string Root { get; set; }
        public string Version { get; set; } = "12.0.0.6421";

        public static ServerOptions Parse(string[] args)
        {
            var o = new ServerOptions();
            string port = Environment.GetEnvironmentVariable("SP_STANDIN_PORT");
            o.Root = Environment.GetEnvironmentVariable("SP_STANDIN_ROOT");
            for (int i = 0; i < args.Length; i++)
            {
                string a = args[i];
                string next = i + 1 < args.Length ? args[i + 1] : null;
                switch (a)
                {
                    case "--port": port = next; i++; break;
                    case "--root": o.Root = next; i++; break;
                    case "--version": o.Version = next; i++; break;
                    default:
                        int p;
                        if (int.TryParse(a, out p)) port = a; else return null;
                        break;
                }
            }
            int n;
            if (string.IsNullOrEmpty(port) || !int.TryParse(port, out n)) return null;
            o.Port = n;
            if (string.IsNullOrEmpty(o.Root))
                o.Root = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "sp-standin");
            return o;
        }
    }
}
