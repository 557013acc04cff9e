using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Xunit;
using Resource = Pelvera.XPlica.Exporting.XPlicaListManagement15.Resource;

// The test classes share the program's one error log (ErrorLog.ActiveErrorLogWriter): they run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Migrator.Tests
{
    // The migration rule checks of a list and its folders (TaskRunnerCore.RuleChecks's PrepareListExport and PrepareFolderExport,
    // as .ExportFolder calls them before it exports a folder), on a library of the SharePoint stand-in, with the rule table the run
    // builds (TaskRunnerCore.ImportedItemsAndRuleTables's PrepareMetadataRuleTableStructure).
    public class RuleExportTests : IDisposable
    {
        private const BindingFlags Flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        private readonly string _root = Path.Combine(Path.GetTempPath(), "migrator-rules-" + Guid.NewGuid().ToString("N"));
        private readonly SharePointServer.StandInServer _server;
        private readonly string _sourceUrl;

        public RuleExportTests()
        {
            Directory.CreateDirectory(_root);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"));
            ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = _root;
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            _sourceUrl = "http://127.0.0.1:" + port + "/sites/source";
            _server = new SharePointServer.StandInServer(new SharePointServer.ServerOptions { Port = port, Root = Path.Combine(_root, "store"), Version = "14.0.0.7015" });
            SiteStore.CreateList(SiteStore.EnsureWeb(_sourceUrl, "Source", "TEST\\admin"), "Docs", 101);
            System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
                new JArray(new JObject(new JProperty("LoginName", "TEST\\admin"), new JProperty("Password", "admin-pw"), new JProperty("Provider", "windows"))).ToString());
            _server.Start();
        }

        public void Dispose()
        {
            _server.Dispose();
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", null);
            try { Directory.Delete(_root, true); } catch (IOException) { }
        }

        /// <summary>Whether the folder at the path in the library is exported under the folder rule's condition.</summary>
        private bool ExportsFolder(string path, string condition, bool migrateIfRuleSatisfied, bool prepareRun = false)
        {
            SPList list = ListPermissionsTests.ConnectWeb(_sourceUrl).Lists["Docs"];
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            TaskSettings task = TaskSettings.CreateInstance("", "");
            task.FolderRuleSettings.ApplyMigrationCondition = true;
            task.FolderRuleSettings.MigrateIfRuleSatisfied = migrateIfRuleSatisfied;
            task.FolderMetadataRules.Add(new MigrationRules { InternalRule = condition });
            typeof(TaskRunnerCore).GetField("_taskSettings", Flags).SetValue(runner, task);
            if (prepareRun)
                Assert.True((bool)typeof(TaskRunnerCore).GetMethod("PrepareExportProcess", Flags).Invoke(runner, null));
            typeof(TaskRunnerCore).GetMethod("PrepareMetadataRuleTableStructure", Flags).Invoke(runner, null);
            // The rule table names its columns, and the rules join their conditions, by hidden strings (placeholders here):
            // the depth column is added under the name the rule row writes it by, and the condition is given as joined.
            ((DataTable)typeof(TaskRunnerCore).GetField("_metadataRuleTable", Flags).GetValue(runner)).Columns.Add(Resource.SOURCEDEPTH, typeof(double));
            typeof(TaskRunnerCore).GetField("folderRuleExpression", Flags).SetValue(runner, condition);
            SPFolder folder = path.Length == 0 ? list.Root : list.GetFolder(_sourceUrl + "/Docs/" + path);
            return runner.PrepareListExport(list) && runner.PrepareFolderExport(folder, folder.Url, path.Length == 0, 1);
        }

        // A folder is exported when the condition's result is the one the task migrates on: here, its depth below the
        // library's root folder.
        [Fact]
        public void FolderRuleKeepsOrSkipsAFolderByItsRow()
        {
            Assert.True(ExportsFolder("A/B", Resource.SOURCEDEPTH + " >= 1", true));
            Assert.False(ExportsFolder("A", Resource.SOURCEDEPTH + " >= 1", true));
            Assert.True(ExportsFolder("A", Resource.SOURCEDEPTH + " >= 1", false));
            Assert.False(ExportsFolder("A/B", Resource.SOURCEDEPTH + " >= 1", false));
        }

        // The run's preparation keeps a task's choice to migrate the folders whose rule is not satisfied.
        [Fact]
        public void PreparedRunKeepsMigratingTheFoldersWhoseRuleIsNotSatisfied()
        {
            Assert.True(ExportsFolder("A", Resource.SOURCEDEPTH + " >= 1", false, true));
            Assert.False(ExportsFolder("A/B", Resource.SOURCEDEPTH + " >= 1", false, true));
        }

        // A condition that can't be evaluated exports nothing, whichever result the task migrates on; the library's root
        // folder is exported whatever its rules say.
        [Fact]
        public void BrokenConditionExportsNothingButTheRootFolder()
        {
            Assert.False(ExportsFolder("A", Resource.SOURCEDEPTH + " >=", true));
            Assert.False(ExportsFolder("A", Resource.SOURCEDEPTH + " >=", false));
            Assert.True(ExportsFolder("", Resource.SOURCEDEPTH + " >=", true));
        }

        // CAML has no negated Contains: a does-not-contain rule gives no query condition (the rule is then checked on the
        // rule table), neither as the first condition nor joined to another, and never the Contains condition it negates.
        [Fact]
        public void DoesNotContainRuleBuildsNoContainsCondition()
        {
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            string notContain = LocalizedResources.Operator_NotContainOperator_Value();
            object first = typeof(TaskRunnerCore).GetMethod("CreateSimpleCAMLQueryString", Flags)
                .Invoke(runner, new object[] { notContain, "Title", "Text", "Draft", false });
            Criteria title = Criteria.Eq("Title", "Text", "Report");
            object joined = typeof(TaskRunnerCore).GetMethod("CreateComplexCAMLQueryString", Flags, null,
                    new[] { typeof(Criteria), typeof(string), typeof(string), typeof(string), typeof(string), typeof(string), typeof(bool) }, null)
                .Invoke(runner, new object[] { title, "and", notContain, "Title", "Text", "Draft", false });

            Assert.Null(first);
            Assert.Null(joined);
        }

        // A user rule on a column puts the wildcard where its operator says: before the value for ends-with, after it for
        // starts-with (.UserColumnRules's PrepareItemInternalRuleForUserDefinedColumn, on the library's Title column).
        [Fact]
        public void UserColumnRulePutsTheWildcardByItsOperator()
        {
            Func<string, string> condition = op =>
            {
                TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
                typeof(TaskRunnerCore).GetField("_taskSettings", Flags).SetValue(runner, TaskSettings.CreateInstance("", ""));
                typeof(TaskRunnerCore).GetField("_sourceList", Flags).SetValue(runner, new RemoteSiteModel.SiteList(ListPermissionsTests.ConnectWeb(_sourceUrl).Lists["Docs"]));
                MigrationRules rule = new MigrationRules { SubRules = new MetadataSubRules("Title", "Title", op, "abc", "Text", "") };
                typeof(TaskRunnerCore).GetMethod("PrepareItemInternalRuleForUserDefinedColumn", Flags).Invoke(runner, new object[] { new List<MigrationRules> { rule } });
                return (string)typeof(TaskRunnerCore).GetField("_itemConditionQuery", Flags).GetValue(runner);
            };
            Assert.Contains(StringFormat.Quotes(DataTypeOperatorConstants.ESCAPEVALUE + "abc"), condition(DataTypeOperatorConstants.ENDSWITH));
            Assert.Contains(StringFormat.Quotes("abc" + DataTypeOperatorConstants.ESCAPEVALUE), condition(DataTypeOperatorConstants.STARTSWITH));
        }
    }
}
