using System;
using System.Data;
using System.IO;
using System.Linq;
using Pelvera.XPlica;
using Xunit;

namespace XPlica.Tests
{
    public class TaskHistoryAndMappingTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "xplica_" + Guid.NewGuid().ToString("N"));

        public TaskHistoryAndMappingTests()
        {
            Directory.CreateDirectory(root);
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", null);
            try { Directory.Delete(root, true); } catch { }
        }

        private static void AddRun(TaskHistoryBase history, DateTime start, string remarks)
        {
            DataRow row = history.TaskHistoryTable.NewRow();
            row["TaskName"] = "Nightly";
            row["TaskType"] = "101";
            row["StartTime"] = start;
            row["EndTime"] = start.AddMinutes(5);
            row["Remarks"] = remarks;
            row["Unread"] = true;
            row["Unlock"] = false;
            history.TaskHistoryTable.Rows.Add(row);
        }

        [Fact]
        public void TaskHistoryIsSavedAndLoadedPerRun()
        {
            DateTime first = new DateTime(2024, 3, 1, 22, 0, 0);
            DateTime second = first.AddDays(1);
            string folder = Path.Combine(TaskManagerBase.TaskHistoryFolderPath, "Nightly");
            foreach (var run in new[] { Tuple.Create(first, "Completed"), Tuple.Create(second, "Cancelled") })
            {
                string runFolder = Path.Combine(folder, run.Item1.ToString("yyyyMMddHHmmss"));
                Directory.CreateDirectory(runFolder);
                using (TaskHistoryBase history = new TaskHistoryBase("Nightly", "101", Path.Combine(runFolder, "TaskHistory.xml")))
                {
                    AddRun(history, run.Item1, run.Item2);
                    history.SaveHistory();
                }
            }

            using (TaskHistoryBase all = new TaskHistoryBase("Nightly", "101"))
            {
                Assert.Equal(new[] { "Completed", "Cancelled" }, all.TaskHistoryTable.Select("", "StartTime").Select(r => (string)r["Remarks"]));
                Assert.NotNull(all.TaskHistoryTable.Rows.Find(new object[] { "Nightly", second }));
            }
        }

        [Fact]
        public void MappingTemplateIsSavedAndLoadedForItsKind()
        {
            MappingSettings settings = MappingSettings.CreateInstance("Legal", false);
            settings.ColumnMapping.columns.Add(new MappingColumns("Client", "Text", "Customer", "none"));
            settings.Save();

            Assert.True(MappingSettings.IsTemplateExists("Legal", false));
            Assert.False(MappingSettings.IsTemplateExists("Legal", true));
            MappingSettings loaded = MappingSettings.CreateInstance("Legal", false);
            MappingColumns column = Assert.Single(loaded.ColumnMapping.columns);
            Assert.Equal("Customer", column.Source);
            Assert.Empty(MappingSettings.CreateInstance("Legal", true).ColumnMapping.columns);
        }
    }
}
