using System;
using System.IO;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Usage;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// The list updater's batch run through its engine TaskRunnerCore against the SharePoint stand-in: a saved batch task
    /// whose CSV file names each item by ID (CSV_ID) and gives its new field values.
    /// </summary>
    public class UpdateRunnerJobTests
    {
        internal static readonly string SiteUrl = "http://127.0.0.1:" + StandIn.Port + "/sites/updater";

        /// <summary>
        /// The stand-in server the engine's connection reaches (its Connect asks the site's version over HTTP), on a free
        /// port of this machine over the store of SP_STANDIN_ROOT, with one Windows account.
        /// </summary>
        internal static class StandIn
        {
            private static readonly SharePointServer.StandInServer Server = Start();

            internal static int Port { get { return Server.Port; } }

            private static SharePointServer.StandInServer Start()
            {
                var probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
                probe.Start();
                int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
                var server = new SharePointServer.StandInServer(new SharePointServer.ServerOptions { Port = port, Root = SiteStore.Root, Version = "15.0.4569.1000" });
                server.Start();
                return server;
            }

            /// <summary>The account's credentials, its entry written to the current store.</summary>
            internal static System.Net.NetworkCredential SignIn()
            {
                Directory.CreateDirectory(SiteStore.HostFolder("127.0.0.1"));
                System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
                    "[ { \"LoginName\": \"TEST\\\\admin\", \"Password\": \"admin-pw\", \"Provider\": \"windows\" } ]");
                return new System.Net.NetworkCredential("admin", "admin-pw", "TEST");
            }
        }
        private const string TaskName = "UpdateContacts";

        /// <summary>A list Contacts with a Status column and two items (IDs 1 and 2), and a saved batch task over it.</summary>
        private static void PrepareTask(DataRoot root, string batchCsv)
        {
            PrepareTask(root, batchCsv, null);
        }

        /// <summary>As above; configure sets the task's options before it is saved.</summary>
        internal static void PrepareTask(DataRoot root, string batchCsv, Action<TaskSettings> configure)
        {
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root.Path, "sp"));
            var web = SiteStore.EnsureWeb(SiteUrl, "Updater", "TEST\\admin");
            SiteStore.CreateList(web, "Contacts", 100);
            using (var context = new ClientContext(SiteUrl))
            {
                List list = context.Web.Lists.GetByTitle("Contacts");
                list.Fields.AddFieldAsXml("<Field Type=\"Text\" DisplayName=\"Status\" Name=\"Status\" />", true, AddFieldOptions.DefaultValue);
                foreach (string title in new[] { "Alpha", "Beta" })
                {
                    ListItem item = list.AddItem(new ListItemCreationInformation());
                    item["Title"] = title;
                    item["Status"] = "Open";
                    item.Update();
                }
                context.ExecuteQuery();
            }

            string batchFile = Path.Combine(root.Path, "batch.csv");
            System.IO.File.WriteAllText(batchFile, batchCsv);
            // As the library wizard saves it: its task type, the lookup file as the batch file, CSV_ID as the
            // reference column, "update" as the options page names it.
            TaskSettings task = TaskSettings.CreateInstance("", ListManagement.LibraryTaskTypeName);
            task.TaskName = TaskName;
            task.DestinationSite.URL = SiteUrl;
            task.DestinationSite.TargetLibraryUrl = "Lists/Contacts";
            task.BatchOptions.BatchFileName = batchFile;
            task.Lookup.MetadataFile = batchFile;
            task.Metadata.ReferenceOption = true;
            task.Metadata.ReferenceColumn = "CSV_ID";
            task.Metadata.ItemAction = ItemActionOptions.UpdateWithTracking;
            task.Paginate = true;
            if (configure != null)
                configure(task);
            Assert.True(task.Save(true));
        }

        internal static string StatusOf(int id)
        {
            using (var context = new ClientContext(SiteUrl))
            {
                ListItem item = context.Web.Lists.GetByTitle("Contacts").GetItemById(id);
                context.Load(item);
                context.ExecuteQuery();
                return (string)item["Status"];
            }
        }

        /// <summary>Runs the task with its run folder in root, or in runFolder (each run of a task has its own: the engine
        /// copies the task's settings there without overwriting).</summary>
        internal static RunTaskResult Run(DataRoot root, string runFolder = null)
        {
            var runner = new Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerCore(TaskName, ListManagement.LibraryTaskTypeName, null, SPAuthenticationMode.Windows, null);
            Assert.True(runner.CreateTaskActivityPersistance(runFolder ?? root.Path));
            ImportDocumentsJobTests.ConnectBehindParity(runner);
            try
            {
                return runner.RunTask(TaskName, false);
            }
            finally
            {
                runner.CloseTaskActivityPersistance();
            }
        }

        // Job 1: each row's values are written to the item that its CSV_ID names, and read back.
        [Fact]
        public void BatchFileRowsUpdateTheFieldsOfTheirItems()
        {
            using (var root = new DataRoot())
            {
                PrepareTask(root, "CSV_ID,Status\r\n2,Closed\r\n1,\"Done, checked\"\r\n");

                Assert.Equal(RunTaskResult.Success, Run(root));

                Assert.Equal("Done, checked", StatusOf(1));
                Assert.Equal("Closed", StatusOf(2));
            }
        }

        // Job 7: the run's activity log (ActivityLogFolder, as the results window reads it) holds one row per batch row; a row
        // whose ID names no item creates a new item in the list.
        [Fact]
        public void RunWritesItsResultsAndActivityLog()
        {
            using (var root = new DataRoot())
            {
                PrepareTask(root, "CSV_ID,Status\r\n1,Closed\r\n9,New\r\n");

                Assert.Equal(RunTaskResult.Success, Run(root));
                Assert.Equal("Closed", StatusOf(1));
                Assert.Equal("New", StatusOf(3));

                string logFolder = Path.Combine(root.Path, "ActivityLogFolder");
                Assert.Equal(3, System.IO.File.ReadAllLines(Path.Combine(logFolder, "ActivityLogTable")).Length);
                Assert.Single(System.IO.File.ReadAllLines(Path.Combine(logFolder, "ErrorActivityLogTable")));
            }
        }

        // A batch column that is no field of the list is skipped (the engine's SetMetadataValues passes a column
        // whose field is null): the row's other values are written, no row fails and the run completes.
        [Fact]
        public void UnknownColumnIsSkippedAndTheRowsOtherValuesApply()
        {
            using (var root = new DataRoot())
            {
                PrepareTask(root, "CSV_ID,Colour,Status\r\n1,Red,Closed\r\n");

                Assert.Equal(RunTaskResult.Success, Run(root));
                Assert.Equal("Closed", StatusOf(1));

                Assert.Single(System.IO.File.ReadAllLines(Path.Combine(root.Path, "ActivityLogFolder", "ErrorActivityLogTable")));
            }
        }

        // The evaluation gate: an evaluation edition with no allowance left stops the run before the first
        // row, and the run ends with EvalLimitReached (the engine's InCompleteByEvalLimit).
        [Fact]
        public void RunStopsAtTheEvaluationLimit()
        {
            EvalTypeEnum edition = Product.EvalType;
            double allowed = EvalRestrictor.MaximumAllowedFilesCount;
            try
            {
                using (var root = new DataRoot())
                {
                    PrepareTask(root, "CSV_ID,Status\r\n1,Closed\r\n");
                    Product.EvalType = EvalTypeEnum.Eval;
                    EvalRestrictor.MaximumAllowedFilesCount = 0;

                    Assert.Equal(RunTaskResult.EvalLimitReached, Run(root));
                    Assert.Equal("Open", StatusOf(1));
                }
            }
            finally
            {
                Product.EvalType = edition;
                EvalRestrictor.MaximumAllowedFilesCount = allowed;
            }
        }
    }
}
