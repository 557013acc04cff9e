using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.SharePoint.Lists;
using Pelvera.Windows.Application.Logging;
using Xunit;

namespace Importer.Tests
{
    /// <summary>
    /// How the runner matches the columns of a metadata sheet to the fields of the target library
    /// (ListDetailsCache over the library read from the SharePoint stand-in): the ground of an import with metadata.
    /// </summary>
    public class ListMappingTests : IDisposable, ICheckSumUpdater
    {
        private const string SiteUrl = "http://127.0.0.1/sites/importer";
        private readonly string _folder;
        private readonly List<string> _libraryActivities = new List<string>();

        public ListMappingTests()
        {
            _folder = Path.Combine(Path.GetTempPath(), "importer_map_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_folder);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_folder, "sp"));
            ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = _folder;
            // The runner registers itself as the recorder of the task's checks.
            TaskValidator.SetCheckSumUpdater(this);
        }

        public void Dispose()
        {
            TaskValidator.SetCheckSumUpdater(null);
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            ErrorLog.ActiveErrorLogWriter = null;
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", null);
            try { Directory.Delete(_folder, true); } catch { }
        }

        void ICheckSumUpdater.UpdateTaskActivity(TaskActivityType activityName, string activityValue)
        {
        }

        void ICheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue)
        {
            _libraryActivities.Add(libraryName);
        }

        [Fact]
        public void SheetColumnsMatchLibraryFieldsByNameAndUnmatchedRequiredFieldsAreReported()
        {
            var web = SiteStore.EnsureWeb(SiteUrl, "Importer", "TEST\\admin");
            SiteStore.CreateList(web, "Documents", 101);
            using (var context = new ClientContext(SiteUrl))
            {
                Microsoft.SharePoint.Client.List library = context.Web.Lists.GetByTitle("Documents");
                library.Fields.AddFieldAsXml("<Field Type=\"Text\" DisplayName=\"Doc Type\" Name=\"Doc_x0020_Type\" />", true, AddFieldOptions.DefaultValue);
                library.Fields.AddFieldAsXml("<Field Type=\"Text\" DisplayName=\"Owner\" Name=\"Owner\" Required=\"TRUE\" />", true, AddFieldOptions.DefaultValue);
                library.Fields.AddFieldAsXml("<Field Type=\"Text\" DisplayName=\"Path\" Name=\"PATH\" />", true, AddFieldOptions.DefaultValue);
                context.ExecuteQuery();

                var sheet = new DataTable();
                var columns = new List<DataColumn> { sheet.Columns.Add("PATH"), sheet.Columns.Add("doc type") };
                var task = new TaskSettings("", TaskTypes.SharepointOnlineImport);
                var target = new Pelvera.SharePoint.Lists.List(library, "Documents");

                var cache = new ListDetailsCache(target, columns, task.MappingMetadata, null, "", "");

                // "doc type" names the field Doc_x0020_Type (_x0020_ read as a space, case ignored); the PATH
                // column names the file, never a field.
                KeyValuePair<DataColumn, ListField> match = Assert.Single(cache.ValidExternalColumns);
                Assert.Equal("doc type", match.Key.ColumnName);
                Assert.Equal("Doc_x0020_Type", match.Value.Name);
                Assert.Contains(cache.UNMappedRequiredFields, f => f.Name == "Owner");
                Assert.DoesNotContain(cache.UNMappedRequiredFields, f => f.Name == "Doc_x0020_Type");
                Assert.All(_libraryActivities, name => Assert.Equal("Documents", name));
            }
        }

        [Fact]
        public void NoLibraryIsReportedAsNotReadInsteadOfFailing()
        {
            // Both versions of the field map take a missing library in their else branch.
            new App.Importing.MappingSet(null, null, null, null, "", "");
            new ListDetailsCache(null, null, null, null, "", "");
            Assert.Equal(new[] { "", "", "", "" }, _libraryActivities);
        }
    }
}
