using System;
using System.IO;
using Pelvera.SPListX.Exporting.Model;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// Every export job runs from a saved task: the settings written by Save are the ones Load hands to the engine.
    /// </summary>
    public class TaskSettingsTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-task-" + Guid.NewGuid().ToString("N"));

        [Fact]
        public void SavedTask_IsLoadedBackWithItsRulesAndSource()
        {
            var settings = new TaskSettings();
            settings.TaskName = "Budget export";
            settings.SetTaskLocation(folder);
            settings.Description = "tasks due this month";
            settings.SourceSite.URL = "http://127.0.0.1:1/sites/test";
            settings.ItemMetadataRules.Add(new ExportRules("Title is not empty", "rule-text"));

            Assert.True(settings.Save());

            TaskSettings loaded = TaskSettings.Load(settings.TaskName, settings.TaskName, folder);
            Assert.NotNull(loaded);
            Assert.Equal("Budget export", loaded.TaskName);
            Assert.Equal("tasks due this month", loaded.Description);
            Assert.Equal("http://127.0.0.1:1/sites/test", loaded.SourceSite.URL);
            Assert.Equal("rule-text", Assert.Single(loaded.ItemMetadataRules).InternalRule);
            Assert.Equal(folder, loaded.GetTaskLocation());
        }

        // A task saved as a list export keeps its items file beside the settings; saved again as a batch task
        // (its lists come from the workbook), that file is left over and goes.
        [Fact]
        public void TaskSavedAgainAsBatchTask_DropsItsLeftoverItemsFile()
        {
            var settings = new TaskSettings();
            settings.TaskName = "Budget export";
            settings.SetTaskLocation(folder);
            settings.SetExportMode(ListExport.StringTable.ReadStringAt2820Len8());
            Assert.True(settings.Save());
            Assert.True(File.Exists(settings.GetItemsFilePath()));

            settings.SetExportMode(ListExport.StringTable.ReadStringAt2470Len8());

            Assert.True(settings.Save());
            Assert.False(File.Exists(settings.GetItemsFilePath()));
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
