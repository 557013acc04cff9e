using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Xunit;
using AssociationType = Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType;
using IXPlicaList = RemoteSiteModel.SiteList;
using WorkflowDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.WorkflowDetails;

namespace Migrator.Tests
{
    // The engine's list permission step (MetadataImporter.ListPermissions's MigrateListPermissions, which TaskRunnerCore.MigratePermissions calls when
    // the task migrates list permissions): between two sites of the SharePoint stand-in (127.0.0.1, a free port), with the
    // runner's lists and webs as its run sets them.
    public class ListPermissionsTests : IDisposable
    {
        private const BindingFlags Flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.IgnoreCase;
        private readonly string _root = Path.Combine(Path.GetTempPath(), "migrator-permissions-" + Guid.NewGuid().ToString("N"));
        private readonly SharePointServer.StandInServer _server;
        private readonly string _sourceUrl;
        private readonly string _destinationUrl;

        public ListPermissionsTests()
        {
            Directory.CreateDirectory(_root);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"));
            ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = _root;
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            _sourceUrl = "http://127.0.0.1:" + port + "/sites/source";
            _destinationUrl = "http://127.0.0.1:" + port + "/sites/target";
            _server = new SharePointServer.StandInServer(new SharePointServer.ServerOptions { Port = port, Root = Path.Combine(_root, "store"), Version = "14.0.0.7015" });
            SiteStore.CreateList(SiteStore.EnsureWeb(_sourceUrl, "Source", "TEST\\admin"), "Contracts", 100);
            SiteStore.CreateList(SiteStore.EnsureWeb(_destinationUrl, "Target", "TEST\\admin"), "Contracts", 100);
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

        /// <summary>A web as the task's connection leaves it (the test begins behind 032's request-parity check).</summary>
        internal static SPWeb ConnectWeb(string url)
        {
            HttpRequestManager manager = (HttpRequestManager)Activator.CreateInstance(typeof(HttpRequestManager), true);
            Action<string, object> set = (name, value) => typeof(HttpRequestManager).GetField(name, Flags).SetValue(manager, value);
            set("_credentials", new NetworkCredential("admin", "admin-pw", "TEST"));
            set("_provider", StsProvider.Default);
            set("_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows);
            foreach (string kind in new[] { "Soap", "Rest", "CSOM", "Rpc" })
            {
                Type type = typeof(HttpRequestManager).Assembly.GetType("Pelvera.SharePoint.Remoting.RequestManagement." + kind + "RequestManager");
                set("_remoteManager" + kind, Activator.CreateInstance(type, Flags, null, new object[] { manager }, null));
            }
            string fileUrl = string.Empty;
            return manager.Connect(url, ref fileUrl, null);
        }

        private ClientContext Context(string url)
        {
            return new ClientContext(url) { Credentials = new NetworkCredential("admin", "admin-pw", "TEST") };
        }

        /// <summary>Runs the step with the task's inheritance option, the runner's lists and webs set as its run sets them.</summary>
        private void MigrateListPermissions(SPPermissionSettings.ListInheritanceOption inheritance)
        {
            SPWeb sourceWeb = ConnectWeb(_sourceUrl);
            SPWeb destinationWeb = ConnectWeb(_destinationUrl);
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            TaskSettings task = TaskSettings.CreateInstance("", "");
            task.PermissionSettings.migratePermissionsRegardLessOfInheritance = inheritance;
            Action<string, object> set = (name, value) => typeof(TaskRunnerCore).GetField(name, Flags).SetValue(runner, value);
            set("_taskSettings", task);
            // The permission mapping the run loads from the task's template (TaskRunnerCore.BeginExportProcess): none here.
            set("_permissionMappingSettings", Pelvera.XPlica.UserMappingSettings.CreateInstance(task.Lookup.PermissionMappingTemplate, false, false, true, false));
            set("_sourceWeb", sourceWeb);
            set("_destinationWeb", destinationWeb);
            set("_sourceList", new IXPlicaList(sourceWeb.Lists["Contracts"]));
            set("_destinationList", new IXPlicaList(destinationWeb.Lists["Contracts"]));
            set("_destinationRequestManager", destinationWeb.RequestManager);
            typeof(TaskRunnerCore).GetMethod("MigrateListPermissions", Flags).Invoke(runner, null);
        }

        private bool HasUniqueRoleAssignments(string url)
        {
            using (ClientContext context = Context(url))
            {
                List list = context.Web.Lists.GetByTitle("Contracts");
                context.Load(list, l => l.HasUniqueRoleAssignments);
                context.ExecuteQuery();
                return list.HasUniqueRoleAssignments;
            }
        }

        // The task breaks inheritance: the destination list gets its own permissions.
        [Fact]
        public void BreakInheritanceGivesTheDestinationListItsOwnPermissions()
        {
            Assert.False(HasUniqueRoleAssignments(_destinationUrl));

            MigrateListPermissions(SPPermissionSettings.ListInheritanceOption.BreakInheritance);

            Assert.True(HasUniqueRoleAssignments(_destinationUrl));
        }

        // The task lets the list inherit: a destination list with its own permissions is set back to inherit them, and
        // one whose source keeps its own is broken only when the task keeps the source's state.
        [Fact]
        public void InheritResetsTheDestinationAndAsInSourceFollowsTheSource()
        {
            using (ClientContext context = Context(_destinationUrl))
            {
                context.Web.Lists.GetByTitle("Contracts").BreakRoleInheritance(false, false);
                context.ExecuteQuery();
            }
            MigrateListPermissions(SPPermissionSettings.ListInheritanceOption.Inherit);
            Assert.False(HasUniqueRoleAssignments(_destinationUrl));

            using (ClientContext context = Context(_sourceUrl))
            {
                context.Web.Lists.GetByTitle("Contracts").BreakRoleInheritance(true, false);
                context.ExecuteQuery();
            }
            MigrateListPermissions(SPPermissionSettings.ListInheritanceOption.AsInSource);
            Assert.True(HasUniqueRoleAssignments(_destinationUrl));
        }

        // A workflow whose replacement template is missing on the destination (a 2010 source's approval workflow on a 2013
        // destination) fails alone: the next workflow of the list is still associated.
        [Fact]
        public void WorkflowWithoutReplacementTemplateLeavesTheNextOneAssociated()
        {
            using (ClientContext context = Context(_sourceUrl))
            {
                context.Web.Lists.Add(new ListCreationInformation { Title = "Workflow History", TemplateType = (int)ListTemplateType.WorkflowHistory });
                context.Web.Lists.Add(new ListCreationInformation { Title = "Workflow Tasks", TemplateType = (int)ListTemplateType.WorkflowTask });
                context.ExecuteQuery();
            }
            SPWeb sourceWeb = ConnectWeb(_sourceUrl);
            SPWeb destinationWeb = ConnectWeb(_destinationUrl);
            typeof(HttpRequestManager).GetField("_sharepointAuthenticationType", Flags).SetValue(sourceWeb.RequestManager, SPVersionFamily.SharePoint2010);
            typeof(HttpRequestManager).GetField("_sharepointAuthenticationType", Flags).SetValue(destinationWeb.RequestManager, SPVersionFamily.SharePoint2013);
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            Action<string, object> set = (name, value) => typeof(TaskRunnerCore).GetField(name, Flags).SetValue(runner, value);
            set("_taskSettings", TaskSettings.CreateInstance("", ""));
            set("_sourceWeb", sourceWeb);
            set("_destinationWeb", destinationWeb);
            set("_sourceRequestManager", sourceWeb.RequestManager);
            set("_destinationRequestManager", destinationWeb.RequestManager);
            set("_destinationList", new IXPlicaList(destinationWeb.Lists["Contracts"]));
            var workflows = new System.Collections.Generic.List<WorkflowDetails>
            {
                new WorkflowDetails { Type = AssociationType.Site, Name = "Approve",
                    BaseTemplateName = "Approval - SharePoint 2010", TemplateId = new Guid("c6964bff-bf8d-41ac-ad5e-b61ec111731a"), HistoryListTitle = "Workflow History", TaskListTitle = "Workflow Tasks" },
                new WorkflowDetails { Type = AssociationType.Site, Name = "Feedback",
                    BaseTemplateName = "Collect Feedback - SharePoint 2010", TemplateId = new Guid("46c389a4-6e18-476c-aa17-289b0c79fb8f"), HistoryListTitle = "Workflow History", TaskListTitle = "Workflow Tasks" },
            };

            typeof(TaskRunnerCore).GetMethod("AssociateWorkflows", Flags, null, new[] { workflows.GetType(), typeof(Web) }, null).Invoke(runner, new object[] { workflows, null });

            using (ClientContext context = Context(_destinationUrl))
            {
                var associations = context.LoadQuery(context.Web.WorkflowAssociations.Include(wf => wf.Name));
                context.ExecuteQuery();
                Assert.Contains("Feedback", associations.Select(wf => wf.Name));
            }
        }

        // The task leaves two views out: the list cache takes neither of them for the destination, and each other view once.
        [Fact]
        public void ExcludedViewsAreLeftOutAndEachOtherViewTakenOnce()
        {
            using (ClientContext context = Context(_sourceUrl))
            {
                foreach (string title in new[] { "Open", "Closed" })
                    context.Web.Lists.GetByTitle("Contracts").Views.Add(new ViewCreationInformation { Title = title, ViewFields = new[] { "LinkTitle" } });
                context.ExecuteQuery();
            }
            SPWeb sourceWeb = ConnectWeb(_sourceUrl);
            SPWeb destinationWeb = ConnectWeb(_destinationUrl);
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            TaskSettings task = TaskSettings.CreateInstance("", "");
            task.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.DoNotExportExcluded;
            task.Metadata.Views.Add("Open");
            task.Metadata.Views.Add("Closed");

            ListDetailsCache cache = new ListDetailsCache(new IXPlicaList(sourceWeb.Lists["Contracts"]), new IXPlicaList(destinationWeb.Lists["Contracts"]), task,
                new System.Collections.Generic.List<System.Data.DataColumn>(), null, false, destinationWeb, runner, false);

            Assert.Equal(new[] { "All Items" }, cache.DestinationListCreateViews.Select(view => view.Title));
        }
    }
}
