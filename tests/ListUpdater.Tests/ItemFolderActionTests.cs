using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>Job 2: the task's item action creates items (and the folder a row names) and deletes items, one batch row each.</summary>
    public class ItemFolderActionTests
    {
        internal static ListItem[] Items()
        {
            using (var context = new ClientContext(UpdateRunnerJobTests.SiteUrl))
            {
                CamlQuery query = CamlQuery.CreateAllItemsQuery();
                query.ViewXml = "<View Scope=\"RecursiveAll\"></View>";
                ListItemCollection items = context.Web.Lists.GetByTitle("Contacts").GetItems(query);
                context.Load(items);
                context.ExecuteQuery();
                return items.ToArray();
            }
        }

        [Fact]
        public void ItemActionsCreateAndDeleteItemsAndFolders()
        {
            using (var root = new DataRoot())
            {
                // Rows naming no item create one, in the New_Folder folder when the row names one (the folder
                // is created first).
                UpdateRunnerJobTests.PrepareTask(root, "CSV_ID,Title,Status,New_Folder\r\n0,Gamma,New,\r\n0,Delta,New,Archive\r\n",
                    t => t.Metadata.ItemAction = ItemActionOptions.CreateNew);
                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root));
                Assert.Equal("New", UpdateRunnerJobTests.StatusOf(3));
                ListItem delta = Items().Single(i => (string)i["Title"] == "Delta");
                Assert.Equal("/sites/updater/Lists/Contacts/Archive/" + delta.Id + "_.000", (string)delta["FileRef"]);

                // The delete action removes the items that the rows name by ID, in the folder that New_Folder names (the
                // engine finds a row's item by its reference column in that folder; deleting folders is the folder task's).
                TaskSettings task = TaskSettings.CreateInstance("UpdateContacts", ListManagement.LibraryTaskTypeName);
                System.IO.File.WriteAllText(task.BatchOptions.BatchFileName, "CSV_ID,Status,New_Folder\r\n1,,\r\n" + delta.Id + ",,Archive\r\n");
                task.Metadata.ItemAction = ItemActionOptions.Delete;
                Assert.True(task.Save(true));
                Assert.Equal(RunTaskResult.Success, UpdateRunnerJobTests.Run(root, Path.Combine(root.Path, "run2")));

                Assert.Equal(new[] { "Beta", "Gamma" }, Items().Where(i => i.FileSystemObjectType == FileSystemObjectType.File)
                    .Select(i => (string)i["Title"]).OrderBy(t => t).ToArray());
            }
        }
    }
}
