using System.IO;
using System.Linq;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.DocKIT.AllList.Updating.Schema;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// Job 7, the result viewer's side: a run of the engine saves its process counts and the list it worked on (by its title) beside the
    /// activity log, and a runner built with empty arguments reads them back, as 022's UpdateTaskActivityViewer
    /// does (ListItemProcessCountSet / LibrarySettingsSet.ReadXml).
    /// </summary>
    public class ResultViewerTests
    {
        [Fact]
        public void ViewerReadsTheCountsAndListOfARun()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Status\r\n1,\r\n7,\r\n",
                    t => t.Metadata.ItemAction = ItemActionOptions.Delete);
                UpdateRunnerJobTests.Run(root);

                string logFolder = Path.Combine(root.Path, "ActivityLogFolder");
                var viewer = new Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerCore("", "", null, SPAuthenticationMode.Claims, null);
                viewer.ListItemProcessCountSet.ReadXml(Path.Combine(logFolder, "ListItemProcessCountFile"));
                viewer.LibrarySettingsSet.ReadXml(Path.Combine(logFolder, "ListSettingsFile"));

                var details = (ExportProcessResult.TaskProcessDetailsRow)viewer.ListItemProcessCountSet.TaskProcessDetails.Rows[0];
                Assert.Equal(1, details.TotalTaskErrorCount);
                var library = (LibrarySettings.LibraryRow)viewer.LibrarySettingsSet.Library.Rows.Find("Contacts");
                Assert.Equal(UpdateRunnerJobTests.SiteUrl + "/Lists/Contacts", library.Url);
                var statistics = viewer.ListItemProcessCountSet.ListProcessStatistics.Rows.Cast<ExportProcessResult.ListProcessStatisticsRow>().Single(row => row.LibraryName == library.Name);
                Assert.Equal(1, statistics.FilesDeleted);
                Assert.Equal(1, statistics.TotalErrors);
            }
        }
    }
}
