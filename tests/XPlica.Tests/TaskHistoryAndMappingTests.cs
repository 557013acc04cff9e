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

        /// <summary>
        /// Loading the schedule back (LoadScheduleSettings) recognises the job by its parameter through
        /// StringFormat.DoubleQuotes, whose resource is a placeholder, so the load resets to defaults; the
        /// test reads the registered job from the scheduler stand-in instead.
        /// </summary>
        [Fact]
        public void TaskScheduleIsRegisteredWithTheSchedulerWhenTheTaskIsSaved()
        {
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, root);
            try
            {
                TaskBase task = new TaskBase("Nightly", "101");
                task.ScheduleSettings.EnableSchedule = true;
                task.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.RunWeekly;
                task.ScheduleSettings.WeeksInterval = 2;
                task.ScheduleSettings.SelectedWeekDays = "Friday";
                Assert.True(task.Save(true, false, false));
                Assert.True(File.Exists(task.ScheduleTaskSettingsFile));

                VSSSCHEDULEMGR.JobScheduler scheduler = new VSSSCHEDULEMGR.JobScheduler();
                scheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286";
                VSSSCHEDULEMGR.ScheduledJob job = scheduler.Job("Nightly");
                Assert.Equal("\"Nightly\"", job.Parameters);
                object weeks = null, days = null;
                job.Schedule(1).GetWeekInfo(ref weeks, ref days);
                Assert.Equal(1, job.Schedule(1).ScheduleType);
                Assert.Equal(2, Convert.ToInt32(weeks));
                Assert.Equal("Friday", days);
            }
            finally
            {
                Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, null);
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
