// The members 015's activity report of a run (ActivityReports.ActivityLogReport) calls on the task model and on the
// engine under other names: the run's copy of the task read back from the run's folder, the task's items reader,
// its type, and the engine's run data sets (the report reads the run's saved XML back into them).
using System.Data;

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>The task saved in the given folder (the run's folder): Load with that location.</summary>
        public static TaskSettings Open(string taskName, string taskType, string taskLocation)
        {
            return Load(taskName, taskType, taskLocation);
        }

        public static TaskSettings __n7c6805c69d6f2747d1d935f8(string taskName, string taskType, string taskLocation)
        {
            return Open(taskName, taskType, taskLocation);
        }

        /// <summary>Reads the task's item files again (Read).</summary>
        public void LoadSettings(bool reload)
        {
            if (reload)
            {
                Read();
            }
        }

        /// <summary>The task's items (its items file) as the pagewise reader of the items preview.</summary>
        public App.ExportFilters.ItemSource GetExcelReader() => ExportItems;

        public App.ExportFilters.ItemSource GetSqlReader() => ExportItems;

        public string GetSettingName() => TaskName;
    }
}

namespace Pelvera.SPListX
{
    public partial class TaskBase
    {
        /// <summary>The task's type (its export mode), which the report compares with the task type names.</summary>
        public string GetScopeType() => GetExportMode();
    }
}

namespace ListExport
{
    public partial class ListExporter
    {
        /// <summary>The run's summary data set (its summary and history tables).</summary>
        public DataSet GlobalDictionaryState() => _LogDs;

        /// <summary>The run's tracking data set.</summary>
        public DataSet FolderStatisticsDataSet()
        {
            if (_TrackingLogDs == null)
            {
                _TrackingLogDs = new DataSet();
            }
            return _TrackingLogDs;
        }

        public DataSet StoreDataSet => GlobalDictionaryState();

        public DataSet ListViewDataset => GlobalDictionaryState();

        public DataSet LogDatabase => FolderStatisticsDataSet();
    }
}
