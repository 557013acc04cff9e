using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.Serialization;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using SharePointServer;
using File = System.IO.File;
using RunTaskResult = Pelvera.DocKIT.RunTaskResult;

// The runner tests of this assembly share the data root, the site store, the schedule store and the error log.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Importer.Tests
{
    /// <summary>
    /// The ground of the importer's job tests: a site with a document library on the SharePoint stand-in server
    /// (127.0.0.1, a free port, a fresh store), the program's data, schedule and error-log folders under one temp
    /// root, a file share to import from, and the importer's runner (TaskRunner) as the program creates it, with the
    /// connection to the target handed in behind the request-parity check (the tests begin behind that check).
    /// </summary>
    public sealed class ImporterSite : IDisposable
    {
        public const string LibraryTitle = "Shared Documents";
        public const string LibraryUrl = "/sites/importer/Shared Documents";
        public static readonly NetworkCredential Admin = new NetworkCredential("admin", "admin-pw", "TEST");

        private readonly StandInServer _server;

        public string Root { get; }
        public string SiteUrl { get; }
        /// <summary>The full URL of the library (what a task's entries name as their destination).</summary>
        public string LibraryFullUrl => SiteUrl + "/" + LibraryTitle;
        /// <summary>The file share the tasks import from.</summary>
        public string Source { get; }
        /// <summary>The run's log folder (the progress form's activity-log folder).</summary>
        public string LogFolder { get; }

        public ImporterSite()
        {
            Root = Path.Combine(Path.GetTempPath(), "importer_run_" + Guid.NewGuid().ToString("N"));
            Source = Path.Combine(Root, "share");
            LogFolder = Path.Combine(Root, "run");
            Directory.CreateDirectory(Source);
            Directory.CreateDirectory(Path.Combine(Root, "log"));
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(Root, "data"));
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(Root, "sp"));
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, Path.Combine(Root, "schedule"));
            ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(Root, "log");
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            SiteUrl = "http://127.0.0.1:" + port + "/sites/importer";
            _server = new StandInServer(new ServerOptions { Port = port, Root = Path.Combine(Root, "sp"), Version = "14.0.0.7015" });
            StoreWeb web = SiteStore.EnsureWeb(SiteUrl, "Importer", "TEST\\admin");
            SiteStore.CreateList(web, LibraryTitle, 101);
            File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), Authenticator.AccountsFile),
                new JArray(new JObject { { "LoginName", "TEST\\admin" }, { "Password", Admin.Password }, { "Provider", "windows" } }).ToString());
            _server.Start();
        }

        public void Dispose()
        {
            _server.Dispose();
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            ErrorLog.ActiveErrorLogWriter = null;
            foreach (string variable in new[] { "PELVERA_DATA_ROOT", "SP_STANDIN_ROOT", VSSSCHEDULEMGR.JobScheduler.StoreVariable })
                Environment.SetEnvironmentVariable(variable, null);
            try { Directory.Delete(Root, true); } catch { }
        }

        #region The task and the share

        /// <summary>A task as the wizard saves it: its target site, missing folders created (not saved yet).</summary>
        public TaskSettings NewTask(string name, string type)
        {
            var task = new TaskSettings("", type);
            task.TaskName = name;
            task.Site.URL = SiteUrl;
            task.Site.Authentication = SPAuthenticationMode.Windows;
            task.FolderOptions.CreateUnavailableFolders = true;
            return task;
        }

        /// <summary>A file of the share (folders made on the way), with its text; returns its path.</summary>
        public string SourceFile(string relativePath, string text)
        {
            string path = Path.Combine(Source, relativePath);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, text);
            return path;
        }

        /// <summary>A list of entries (source path, destination URL) in the columns the runner reads them by.</summary>
        public static void WriteEntries(string file, params string[][] rows)
        {
            var lines = new List<string> { StringResource.SourcePathColumnName + "," + StringResource.DestinationUrlColumnName };
            lines.AddRange(rows.Select(row => "\"" + row[0] + "\",\"" + row[1] + "\""));
            File.WriteAllLines(file, lines);
        }

        #endregion

        #region The runner

        /// <summary>
        /// The importer's runner as the progress form creates it (its 9-argument constructor), with its connection to
        /// <paramref name="destinationUrl"/> (default: the library) handed in behind the request-parity check.
        /// </summary>
        public TaskRunner Runner(string name, string type, bool isReimport = false, string reimportPath = "", string destinationUrl = null)
        {
            var runner = new TaskRunner(name, type, "TEST\\admin", (int)SPAuthenticationMode.Windows, Admin, false, isReimport, reimportPath, null);
            Connect(runner, destinationUrl ?? LibraryFullUrl);
            return runner;
        }

        /// <summary>What the progress form does: open the run's activity log, then run the saved task.</summary>
        public RunTaskResult Run(string name, string type, bool isReimport = false, string reimportPath = "")
        {
            TaskRunner runner = Runner(name, type, isReimport, reimportPath);
            if (!runner.CreateTaskActivityPersistance(LogFolder))
                throw new InvalidOperationException("The run's activity log could not be opened.");
            return runner.RunTask(name, false);
        }

        /// <summary>The run's activity log (the file the progress form's log folder holds).</summary>
        public string ActivityLog => File.ReadAllText(Path.Combine(LogFolder, "TaskActivity.jet"));

        /// <summary>
        /// The connection the runner keeps to the library it imports to (TaskRunner.TargetConnectAndMigration reuses it while the
        /// destination stays in that library), made as the runner's own TargetConnectProcess makes it once the
        /// request-parity check (032's HttpRequestManager, hidden key values) has let it through: Windows credentials,
        /// the Default provider, multiple contexts; the web of the destination and its library.
        /// </summary>
        public static void Connect(TaskRunner runner, string destinationUrl)
        {
            SPRequestManager manager = CreateManager();
            string message = string.Empty;
            Pelvera.SharePoint.Lists.TargetWeb web = manager.RetrieveWebReference(destinationUrl, ref message, null);
            if (web == null)
                throw new InvalidOperationException("No web at " + message);
            Pelvera.SharePoint.Lists.List list = web.RetrieveListReference(destinationUrl);
            SetField(runner, "_destinationRequestManager", manager);
            SetField(runner, "_web", web);
            SetField(runner, "_list", list);
            SetField(runner, "_previousdestinationPath", destinationUrl.TrimEnd('/'));
        }

        /// <summary>
        /// The connection as SPRequestManager's constructor leaves it when the parity check passes: the fields of
        /// HttpRequestManager's plain constructor, then those the Windows sign-in sets, and its protocol managers.
        /// </summary>
        public static SPRequestManager CreateManager()
        {
            var manager = (SPRequestManager)FormatterServices.GetUninitializedObject(typeof(SPRequestManager));
            const BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            typeof(HttpRequestManager).GetConstructor(flags, null, Type.EmptyTypes, null).Invoke(manager, null);
            SetField(manager, "_credentials", Admin);
            SetField(manager, "_provider", StsProvider.Default);
            SetField(manager, "_isSharedWindowCreated", true);
            SetField(manager, "_isFormsAuthAcceptable", false);
            SetField(manager, "_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows);
            // The protocol managers take the connection's credentials when they are made.
            foreach (var kind in new[] { typeof(SoapRequestManager), typeof(RestRequestManager), typeof(CSOMRequestManager), typeof(RpcRequestManager) })
                SetField(manager, "_remoteManager" + kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, null, new object[] { manager }, null));
            manager.DoesAllowMultipleContext = true;
            manager.RequestProgressVisibility = false;
            return manager;
        }

        private static void SetField(object target, string name, object value)
        {
            Type type = target.GetType();
            FieldInfo field = null;
            while (field == null && type != null)
            {
                field = type.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.IgnoreCase);
                type = type.BaseType;
            }
            field.SetValue(target, value);
        }

        #endregion

        #region The site

        public void AddField(string schemaXml)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                context.Web.Lists.GetByTitle(LibraryTitle).Fields.AddFieldAsXml(schemaXml, true, AddFieldOptions.DefaultValue);
                context.ExecuteQuery();
            }
        }

        /// <summary>The text of a library file, or null when there is none.</summary>
        public string FileText(string serverRelativeUrl)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                Microsoft.SharePoint.Client.File file = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl);
                ClientResult<Stream> content = file.OpenBinaryStream();
                try { context.ExecuteQuery(); }
                catch (ServerException) { return null; }
                using (var reader = new StreamReader(content.Value))
                    return reader.ReadToEnd();
            }
        }

        /// <summary>Whether the library holds a folder at the URL.</summary>
        public bool FolderExists(string serverRelativeUrl)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                Folder folder = context.Web.GetFolderByServerRelativeUrl(serverRelativeUrl);
                context.Load(folder);
                try { context.ExecuteQuery(); }
                catch (ServerException) { return false; }
                return true;
            }
        }

        /// <summary>The value of a field of the item of a library file.</summary>
        public object FieldOf(string serverRelativeUrl, string field)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                ListItem item = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl).ListItemAllFields;
                context.Load(item);
                context.ExecuteQuery();
                return item[field];
            }
        }

        /// <summary>A library file put there before the run (an earlier import).</summary>
        public void UploadFile(string name, string text)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                Folder root = context.Web.GetFolderByServerRelativeUrl(LibraryUrl);
                root.Files.Add(new FileCreationInformation { Url = name, Content = System.Text.Encoding.UTF8.GetBytes(text), Overwrite = true });
                context.ExecuteQuery();
            }
        }

        #endregion
    }
}
