using System.IO;
using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    public class TaskSettingsTests
    {
        [Fact]
        public void SavedBatchTaskIsLoadedAgainByCreateInstance()
        {
            using (var root = new DataRoot())
            {
                // A new task (empty name) is made, named and saved the way the wizard does it.
                TaskSettings task = TaskSettings.CreateInstance("", ListManagement.AllListUpdatingBatchMode);
                task.TaskName = "UpdateContacts";
                task.DestinationSite.URL = "http://127.0.0.1:1/sites/test";
                task.DestinationSite.TargetLibraryUrl = "Lists/Contacts";
                task.BatchOptions.BatchFileName = Path.Combine(root.Path, "batch.csv");
                task.Paginate = true;
                Assert.True(task.Save(true));

                // The task runner start loads it back by name (002's Startup.LoadTaskSettings).
                TaskSettings loaded = TaskSettings.CreateInstance("UpdateContacts", ListManagement.AllListUpdatingBatchMode);

                Assert.Equal("http://127.0.0.1:1/sites/test", loaded.DestinationSite.URL);
                Assert.Equal("Lists/Contacts", loaded.DestinationSite.TargetLibraryUrl);
                Assert.Equal(task.BatchOptions.BatchFileName, loaded.BatchOptions.BatchFileName);
            }
        }
    }
}
