using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// Job 5: a row's action column asks to delete attachments, and the task's attachment column names them. (The engine
    /// adds files from disk as attachments only for the export task type, TaskRunnerCore.5, whose rows hand it the item;
    /// the library task's rows name attachments to remove, which the engine removes through the program's server service
    /// once that service has answered its check, IsRomWSAccessible.)
    /// </summary>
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
        public void ActionColumnDeletesTheAttachmentsThatTheAttachmentColumnNames()
        {
            using (var root = new DataRoot())
            {
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Status,Action,Files\r\n1,Closed,DeleteAttachments,report.txt; page2.txt\r\n", t =>
                {
                    t.Metadata.MixedActionOption = true;
                    t.Metadata.ActionColumn = "Action";
                    t.Metadata.AttachmentOption = true;
                    t.Metadata.AttachmentColumn = "Files";
                });
                using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
                {
                    ListItem item = context.Web.Lists.GetByTitle("Contacts").GetItemById(1);
                    foreach (string name in new[] { "report.txt", "page1.txt", "page2.txt" })
                        item.AttachmentFiles.Add(new AttachmentCreationInformation { FileName = name, ContentStream = new MemoryStream(new byte[] { 1 }) });
                    context.ExecuteQuery();
                }

                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));

                Assert.Equal(new[] { "page1.txt" }, AttachmentsOf(1));
                Assert.Equal("Open", UpdateRunnerJobTests.StatusOf(1));
            }
        }
    }
}
