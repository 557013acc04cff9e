using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// Runs the SharePoint stand-in server on 127.0.0.1 over a fresh store with one site
    /// (/sites/test), a document library with a file (by alice), an earlier version of it and a list item with an attachment.
    /// </summary>
    public sealed class StandInSite : IDisposable
    {
        private readonly Process server;
        public readonly string Root;
        public readonly string WebUrl;
        public readonly NetworkCredential Credentials = new NetworkCredential("TEST\\alice", "secret");
        public readonly Guid LibraryId;
        public readonly Guid TasksId;

        public StandInSite()
        {
            Root = Path.Combine(Path.GetTempPath(), "spcore-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Root);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Root);
            int port = FreePort();
            WebUrl = "http://127.0.0.1:" + port + "/sites/test";

            var web = SiteStore.EnsureWeb(WebUrl, "Test Site", "TEST\\alice");
            File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), "_accounts.json"),
                "[{\"LoginName\":\"TEST\\\\alice\",\"Password\":\"secret\",\"Provider\":\"windows\"}]");
            SiteStore.EnsureWeb(WebUrl + "/sub", "Sub Site", "TEST\\alice");

            var library = SiteStore.CreateList(web, "Documents", 101, "Shared Documents");
            var file = library.NewItem(0, "/sites/test/Shared Documents/report.txt");
            ((JObject)file["Values"])["Title"] = "Quarterly report";
            JObject alice = web.Site.EnsureUser("TEST\\alice", null, null);
            ((JObject)file["Values"])["Author"] = new JObject { ["LookupId"] = alice["Id"], ["LookupValue"] = alice["Title"] };
            ((JArray)file["Versions"]).Add(new JObject { ["Label"] = "1.0", ["Created"] = DateTime.UtcNow.ToString("o"), ["Size"] = 5, ["Values"] = new JObject() });
            library.Save();
            string filePath = library.DiskPath("/sites/test/Shared Documents/report.txt");
            Directory.CreateDirectory(Path.GetDirectoryName(filePath));
            File.WriteAllText(filePath, "hello quarterly numbers");
            string history = SharePointServer.StoreAccess.HistoryPath(library, (int)file["Id"], "1.0");
            Directory.CreateDirectory(Path.GetDirectoryName(history));
            File.WriteAllText(history, "hello");
            LibraryId = library.Id;

            var tasks = SiteStore.CreateList(web, "Tasks", 107);
            var task = tasks.NewItem(0, "/sites/test/Lists/Tasks/1_.000");
            ((JObject)task["Values"])["Title"] = "Call supplier";
            tasks.Save();
            string attachment = Path.Combine(tasks.Folder, "Attachments", ((int)task["Id"]).ToString(), "notes.txt");
            Directory.CreateDirectory(Path.GetDirectoryName(attachment));
            File.WriteAllText(attachment, "notes");
            TasksId = tasks.Id;

            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharePointServer.exe");
            server = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" --port " + port + " --root \"" + Root + "\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            });
            WaitForPort(port);
        }

        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        private static void WaitForPort(int port)
        {
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(IPAddress.Loopback, port);
                        return;
                    }
                }
                catch (SocketException)
                {
                    Thread.Sleep(200);
                }
            }
            throw new InvalidOperationException("stand-in server did not start");
        }

        /// <summary>Points a proxy of this part at the site, signed in.</summary>
        public T Proxy<T>(string asmx) where T : System.Web.Services.Protocols.SoapHttpClientProtocol, new()
        {
            var proxy = new T { Url = WebUrl + "/_vti_bin/" + asmx, Credentials = Credentials, PreAuthenticate = true };
            return proxy;
        }

        public void Dispose()
        {
            try { if (!server.HasExited) server.Kill(); } catch (Exception) { }
            server.Dispose();
            try { Directory.Delete(Root, true); } catch (Exception) { }
        }
    }

    [CollectionDefinition("StandIn")]
    public sealed class StandInCollection : ICollectionFixture<StandInSite>
    {
    }
}
