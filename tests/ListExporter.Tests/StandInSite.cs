using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using SharePointServer;

namespace ListExporter.Tests
{
    /// <summary>
    /// A SharePoint 2010 site on the stand-in server (127.0.0.1, free port, fresh store under SP_STANDIN_ROOT)
    /// with a versioned library holding one document (an earlier version 1.0 and the current 2.0) and a task list with two items, one of them with a due date.
    /// </summary>
    public sealed class StandInSite : IDisposable
    {
        public const string Login = "alice";
        public const string Domain = "TEST";
        public const string Password = "alice-pw";
        public const string LibraryTitle = "Shared Documents";
        public const string ListTitle = "Tasks";

        private readonly StandInServer server;
        private readonly string previousRoot;

        public string Root { get; }
        public string SiteUrl { get; }

        public StandInSite()
        {
            Root = Path.Combine(Path.GetTempPath(), "listexporter-tests-" + Guid.NewGuid().ToString("N"));
            previousRoot = Environment.GetEnvironmentVariable("SP_STANDIN_ROOT");
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Root);
            int port = FreePort();
            SiteUrl = "http://127.0.0.1:" + port + "/sites/test";
            server = new StandInServer(new ServerOptions { Port = port, Root = Root, Version = "14.0.0.7015" });

            SiteStore.EnsureWeb(SiteUrl, "Test Site", Domain + "\\" + Login);
            System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), Authenticator.AccountsFile),
                new JArray(new JObject { { "LoginName", Domain + "\\" + Login }, { "Password", Password }, { "Provider", "windows" } }).ToString());
            Seed();
            server.Start();

            string logFolder = Path.Combine(Root, "_log");
            Directory.CreateDirectory(logFolder);
            IErrorLogWriter writer = ErrorLog.CreateErrorLogWriter(LogFileType.Text);
            writer.ProductName = "ListExporter.Tests";
            writer.ProductLongName = "List exporter tests";
            writer.ProductVersion = "1.0";
            writer.ErrorLogPath = logFolder;
        }

        private void Seed()
        {
            using (var context = new ClientContext(SiteUrl))
            {
                context.Credentials = new NetworkCredential(Login, Password, Domain);
                List library = context.Web.Lists.Add(new ListCreationInformation { Title = LibraryTitle, TemplateType = 101 });
                List tasks = context.Web.Lists.Add(new ListCreationInformation { Title = ListTitle, TemplateType = 100 });
                context.ExecuteQuery();

                tasks.Fields.AddFieldAsXml("<Field Type=\"DateTime\" DisplayName=\"Due Date\" Name=\"DueDate\" />", true, AddFieldOptions.DefaultValue);
                context.ExecuteQuery();

                library.EnableVersioning = true;
                library.Update();
                library.RootFolder.Files.Add(new FileCreationInformation { Url = "readme.txt", Content = Encoding.UTF8.GetBytes("first draft"), Overwrite = true });
                context.ExecuteQuery();
                // The second upload makes the first an earlier version (1.0) of the document.
                library.RootFolder.Files.Add(new FileCreationInformation { Url = "readme.txt", Content = Encoding.UTF8.GetBytes("seeded text"), Overwrite = true });
                ListItem first = tasks.AddItem(new ListItemCreationInformation());
                first["Title"] = "Prepare budget";
                first["DueDate"] = new DateTime(2026, 1, 15);
                first.Update();
                ListItem second = tasks.AddItem(new ListItemCreationInformation());
                second["Title"] = "Review contract";
                second.Update();
                context.ExecuteQuery();
            }
        }

        /// <summary>Runs a CAML Where clause on a list of the site and returns the titles of the items found.</summary>
        public string[] QueryTitles(string listTitle, string where)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                context.Credentials = new NetworkCredential(Login, Password, Domain);
                List list = context.Web.Lists.GetByTitle(listTitle);
                ListItemCollection items = list.GetItems(new CamlQuery { ViewXml = "<View><Query>" + where + "</Query></View>" });
                context.Load(items);
                context.ExecuteQuery();
                var titles = new System.Collections.Generic.List<string>();
                foreach (ListItem item in items) titles.Add(Convert.ToString(item["Title"]));
                return titles.ToArray();
            }
        }

        internal static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        /// <summary>
        /// The request manager as the program's public constructor leaves it once its request-parity check has
        /// passed (tests begin behind that check): Windows credentials, the Default provider and its managers.
        /// </summary>
        public HttpRequestManager CreateManager()
        {
            var manager = (HttpRequestManager)Activator.CreateInstance(typeof(HttpRequestManager), true);
            SetField(manager, "_credentials", new NetworkCredential(Login, Password, Domain));
            SetField(manager, "_provider", StsProvider.Default);
            SetField(manager, "_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows);
            const BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            SetField(manager, "_remoteManagerSoap", Activator.CreateInstance(typeof(SoapRequestManager), flags, null, new object[] { manager }, null));
            SetField(manager, "_remoteManagerRest", Activator.CreateInstance(typeof(RestRequestManager), flags, null, new object[] { manager }, null));
            SetField(manager, "_remoteManagerCsom", Activator.CreateInstance(typeof(CSOMRequestManager), flags, null, new object[] { manager }, null));
            SetField(manager, "_remoteManagerRpc", Activator.CreateInstance(typeof(RpcRequestManager), flags, null, new object[] { manager }, null));
            return manager;
        }

        private static void SetField(object target, string name, object value)
        {
            typeof(HttpRequestManager).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(target, value);
        }

        public void Dispose()
        {
            server.Dispose();
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", previousRoot);
            try { Directory.Delete(Root, true); } catch (IOException) { }
        }
    }
}
