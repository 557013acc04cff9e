using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>Job 5: the task's attachment column adds files and folders from disk to items, and names the attachments to remove.</summary>
    public class AttachmentJobTests
    {
        private static string[] AttachmentsOf(int id)
        {
            using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
            {
                ListItem item = context.Web.Lists.GetByTitle("Contacts").GetItemById(id);
                AttachmentCollection files = item.AttachmentFiles;
                context.Load(files);
                context.ExecuteQuery();
                return files.Select(a => a.FileName).OrderBy(n => n).ToArray();
            }
        }

        [Fact]
        public void AttachmentColumnAddsFilesFromDiskAndDeletesNamedAttachments()
        {
            using (var root = new DataRoot())
            {
                string report = Path.Combine(root.Path, "report.txt");
                System.IO.File.WriteAllText(report, "report");
                string scans = Path.Combine(root.Path, "scans");
                Directory.CreateDirectory(scans);
                System.IO.File.WriteAllText(Path.Combine(scans, "page1.txt"), "1");
                System.IO.File.WriteAllText(Path.Combine(scans, "page2.txt"), "2");

                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Status,Files\r\n1,Closed," + report + ";" + scans + "\r\n", t =>
                {
                    t.Metadata.AttachmentOption = true;
                    t.Metadata.AttachmentColumn = "Files";
                });
                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));
                Assert.Equal("Closed", UpdateRunnerJobTests.StatusOf(1));
                Assert.Equal(new[] { "page1.txt", "page2.txt", "report.txt" }, AttachmentsOf(1));

                TaskSettings task = TaskSettings.CreateInstance("UpdateContacts", ListManagement.LibraryTaskTypeName);
                System.IO.File.WriteAllText(task.BatchOptions.BatchFileName, "CSV_ID,Files\r\n1,report.txt;page2.txt\r\n");
                task.Metadata.ItemAction = ItemActionOptions.DeleteAttachments;
                Assert.True(task.Save(true));
                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));

                Assert.Equal(new[] { "page1.txt" }, AttachmentsOf(1));
            }
        }
    }
}
