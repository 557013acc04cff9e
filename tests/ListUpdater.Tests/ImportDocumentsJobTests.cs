using System;
using System.IO;
using System.Reflection;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Pelvera.DocKIT.AllList;
using Pelvera.Dockit.AllList.Updating.ProcessManagement;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Usage;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// Job 4: an import-documents task copies the files that its lookup file names on disk into a library, each with its
    /// row's metadata; the folder tasks take the same route (TaskRunnerCore.FolderActions).
    /// </summary>
    public class ImportDocumentsJobTests
    {
        private const string TaskName = "ImportDocs";

        /// <summary>
        /// Hands the runner the connection it makes to its list once 032's request-parity check (hidden key values) has
        /// let it through: HttpRequestManager's plain constructor with Windows sign-in (the tests begin behind the check).
        /// </summary>
        internal static void ConnectBehindParity(TaskRunnerCore runner)
        {
            const BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            var manager = (HttpRequestManager)typeof(HttpRequestManager).GetConstructor(flags, null, Type.EmptyTypes, null).Invoke(null);
            typeof(HttpRequestManager).GetField("_provider", flags).SetValue(manager, StsProvider.Default);
            typeof(HttpRequestManager).GetField("_authenticationMode", flags).SetValue(manager, Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows);
            typeof(HttpRequestManager).GetField("_credentials", flags).SetValue(manager, UpdateRunnerJobTests.StandIn.SignIn());
            typeof(TaskRunnerBase).GetField("_destinationRequestManager", flags).SetValue(runner, manager);
        }

        [Fact]
        public void LookupFileRowsCopyDiskFilesIntoTheLibraryWithTheirMetadata()
        {
            using (var root = new DataRoot())
            {
                Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root.Path, "sp"));
                var web = SiteStore.EnsureWeb(UpdateRunnerJobTests.SiteUrl, "Updater", "TEST\\admin");
                SiteStore.CreateList(web, "Docs", 101);
                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    context.Web.Lists.GetByTitle("Docs").Fields.AddFieldAsXml("<Field Type=\"Text\" DisplayName=\"Status\" Name=\"Status\" />", true, AddFieldOptions.DefaultValue);
                    context.ExecuteQuery();
                }
                string source = Path.Combine(root.Path, "source");
                Directory.CreateDirectory(source);
                System.IO.File.WriteAllText(Path.Combine(source, "plan.txt"), "the plan");
                System.IO.File.WriteAllText(Path.Combine(source, "notes.txt"), "some notes");

                string lookupFile = Path.Combine(root.Path, "lookup.csv");
                System.IO.File.WriteAllText(lookupFile, "CSV_ID,FileOrFolderPath,Status\r\n"
                    + "1," + Path.Combine(source, "plan.txt") + ",Approved\r\n"
                    + "2," + Path.Combine(source, "notes.txt") + ",Draft\r\n");
                TaskSettings task = TaskSettings.CreateInstance("", ListManagement.LibraryTaskTypeName);
                task.TaskName = TaskName;
                task.DestinationSite.URL = UpdateRunnerJobTests.SiteUrl;
                task.DestinationSite.TargetLibraryUrl = "Docs";
                task.BatchOptions.BatchFileName = lookupFile;
                task.Lookup.MetadataFile = lookupFile;
                task.Metadata.ItemAction = ItemActionOptions.CreateNew;
                task.Paginate = true;
                Assert.True(task.Save(true));

                var runner = new TaskRunnerCore(TaskName, ListManagement.LibraryTaskTypeName, null, SPAuthenticationMode.Windows, null);
                Assert.True(runner.CreateTaskActivityPersistance(Path.Combine(root.Path, "run")));
                ConnectBehindParity(runner);
                Assert.Equal(RunTaskResult.Success, runner.RunTask(TaskName, false));
                runner.CloseTaskActivityPersistance();

                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    foreach (var expected in new[] { new[] { "plan.txt", "the plan", "Approved" }, new[] { "notes.txt", "some notes", "Draft" } })
                    {
                        Microsoft.SharePoint.Client.File file = context.Web.GetFileByServerRelativeUrl("/sites/updater/Docs/" + expected[0]);
                        ClientResult<Stream> content = file.OpenBinaryStream();
                        ListItem item = file.ListItemAllFields;
                        context.Load(item);
                        context.ExecuteQuery();
                        using (var reader = new StreamReader(content.Value))
                        {
                            Assert.Equal(expected[1], reader.ReadToEnd());
                        }
                        Assert.Equal(expected[2], (string)item["Status"]);
                    }
                }
            }
        }

        // A folder task's file that can't be copied (a new item over a file of the same name) is a failed row: the
        // library's file stays as it was, CopyAndMove keeps that source file and moves the others, and the run is not
        // complete.
        [Fact]
        public void CopyAndMoveKeepsTheFilesItCouldNotCopy()
        {
            using (var root = new DataRoot())
            {
                Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root.Path, "sp"));
                var web = SiteStore.EnsureWeb(UpdateRunnerJobTests.SiteUrl, "Updater", "TEST\\admin");
                SiteStore.CreateList(web, "Docs", 101);
                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    Microsoft.SharePoint.Client.Folder folder = context.Web.Lists.GetByTitle("Docs").RootFolder;
                    folder.Files.Add(new FileCreationInformation { Url = "plan.txt", Content = System.Text.Encoding.UTF8.GetBytes("the old plan") });
                    context.ExecuteQuery();
                }
                string source = Path.Combine(root.Path, "source");
                Directory.CreateDirectory(source);
                System.IO.File.WriteAllText(Path.Combine(source, "plan.txt"), "the plan");
                System.IO.File.WriteAllText(Path.Combine(source, "notes.txt"), "some notes");
                string lookupFile = Path.Combine(root.Path, "lookup.csv");
                System.IO.File.WriteAllText(lookupFile, "CSV_ID,Title\r\n1,plan.txt\r\n");
                TaskSettings task = TaskSettings.CreateInstance("", ListManagement.LibraryTaskTypeName);
                task.TaskName = TaskName;
                task.ActionType = BaseActionType.CopyAndMoveFolderFilesToDocLibrary;
                task.SourcePath = source;
                task.DestinationSite.URL = UpdateRunnerJobTests.SiteUrl;
                task.DestinationSite.TargetLibraryUrl = "Docs";
                task.BatchOptions.BatchFileName = lookupFile;
                task.Lookup.MetadataFile = lookupFile;
                task.Metadata.ReferenceOption = true;
                task.Metadata.ReferenceColumn = "Title";
                task.Metadata.ItemAction = ItemActionOptions.None;
                Assert.True(task.Save(true));

                var runner = new TaskRunnerCore(TaskName, ListManagement.LibraryTaskTypeName, null, SPAuthenticationMode.Windows, null);
                Assert.True(runner.CreateTaskActivityPersistance(Path.Combine(root.Path, "run")));
                ConnectBehindParity(runner);
                Assert.Equal(RunTaskResult.CouldntContinue, runner.RunTask(TaskName, false));
                runner.CloseTaskActivityPersistance();

                Assert.Equal(new[] { Path.Combine(source, "plan.txt") }, Directory.GetFiles(source));
                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    foreach (var expected in new[] { new[] { "plan.txt", "the old plan" }, new[] { "notes.txt", "some notes" } })
                    {
                        ClientResult<Stream> content = context.Web.GetFileByServerRelativeUrl("/sites/updater/Docs/" + expected[0]).OpenBinaryStream();
                        context.ExecuteQuery();
                        using (var reader = new StreamReader(content.Value))
                        {
                            Assert.Equal(expected[1], reader.ReadToEnd());
                        }
                    }
                }
            }
        }

        // The evaluation gate on the folder route: each copied file counts its size towards an evaluation edition's
        // allowance, and the run stops before the next file once it is spent (EvalLimitReached).
        [Fact]
        public void FolderTaskStopsOnceTheEvaluationAllowanceIsSpent()
        {
            EvalTypeEnum edition = Product.EvalType;
            double allowed = EvalRestrictor.MaximumAllowedFilesCount;
            try
            {
                using (var root = new DataRoot())
                {
                    Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root.Path, "sp"));
                    SiteStore.CreateList(SiteStore.EnsureWeb(UpdateRunnerJobTests.SiteUrl, "Updater", "TEST\\admin"), "Docs", 101);
                    string source = Path.Combine(root.Path, "source");
                    Directory.CreateDirectory(source);
                    System.IO.File.WriteAllText(Path.Combine(source, "plan.txt"), "the plan");
                    System.IO.File.WriteAllText(Path.Combine(source, "notes.txt"), "some notes");
                    string lookupFile = Path.Combine(root.Path, "lookup.csv");
                    System.IO.File.WriteAllText(lookupFile, "CSV_ID,Title\r\n1,plan.txt\r\n");
                    TaskSettings task = TaskSettings.CreateInstance("", ListManagement.LibraryTaskTypeName);
                    task.TaskName = TaskName;
                    task.ActionType = BaseActionType.CopyAndMoveFolderFilesToDocLibrary;
                    task.SourcePath = source;
                    task.DestinationSite.URL = UpdateRunnerJobTests.SiteUrl;
                    task.DestinationSite.TargetLibraryUrl = "Docs";
                    task.BatchOptions.BatchFileName = lookupFile;
                    task.Lookup.MetadataFile = lookupFile;
                    Assert.True(task.Save(true));

                    // An allowance (in GB, with its 5 % tolerance) that what was counted so far leaves open and one
                    // more file of 8 bytes or more spends.
                    ProductStatisticsManager.CreateInstance();
                    double counted = double.Parse(ProductStatisticsManager.ProductTotalDataTransferred) - ProductStatisticsManager.DataToExclude;
                    Product.EvalType = EvalTypeEnum.Eval;
                    EvalRestrictor.MaximumAllowedFilesCount = (counted + 4) / 1.05 / 1073741824;

                    var runner = new TaskRunnerCore(TaskName, ListManagement.LibraryTaskTypeName, null, SPAuthenticationMode.Windows, null);
                    Assert.True(runner.CreateTaskActivityPersistance(Path.Combine(root.Path, "run")));
                    ConnectBehindParity(runner);
                    Assert.Equal(RunTaskResult.EvalLimitReached, runner.RunTask(TaskName, false));
                    runner.CloseTaskActivityPersistance();

                    Assert.Single(Directory.GetFiles(source));
                    using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                    {
                        FileCollection files = context.Web.Lists.GetByTitle("Docs").RootFolder.Files;
                        context.Load(files);
                        context.ExecuteQuery();
                        Assert.Equal(1, files.Count);
                    }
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
