// Names under which the main version's partials (.Initialization, .ActivityTracking, TaskRunner.Core, ...) reach what TaskRunnerCore.LibrarySettingsAndLogs holds under
// other names: the task details and list statistics of the run's result set (ExportProcessResult, which 039 reads), and
// the one-message form of the error log that .ItemPermissions writes its permission trace with.
using System.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Schema;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>Writes the task's row of the result set (TaskRunnerCore.LibrarySettingsAndLogs's UpdateTaskProcessDetails).</summary>
        private void TrackTaskProcessDetails()
        {
            UpdateTaskProcessDetails();
        }

        /// <summary>Writes the current list's statistics row of the result set (TaskRunnerCore.LibrarySettingsAndLogs's UpdateListProcessStatistics).</summary>
        private void TrackListItemProcessCount()
        {
            UpdateListProcessStatistics();
        }

        // The run's mapping set (TaskRunnerCore.ConstructorsAndCounters's MappingDataSet) under the name .RunTask writes it by, and its user mapping
        // table, which .FileImportSetup's AddUserMappingRow fills: one row a source user, keyed by it, with the destination user.
        private DataSet _mappingDataSet
        {
            get { return mappingDataSet; }
        }

        private DataTable userMappingTable;

        private DataTable _userMappingDatatable
        {
            get
            {
                if (userMappingTable == null)
                {
                    userMappingTable = new DataTable("UserMapping");
                    DataColumn source = userMappingTable.Columns.Add(LocalizedResources.SourceUser(), typeof(string));
                    userMappingTable.Columns.Add(LocalizedResources.DestinationUser(), typeof(string));
                    userMappingTable.PrimaryKey = new[] { source };
                    mappingDataSet.Tables.Add(userMappingTable);
                }
                return userMappingTable;
            }
        }

        // The current source list's root folder URL and title (.FileImportSetup's GatherSourceListInformation).
        private string _serverRelativeURL = string.Empty;
        private string _listName = string.Empty;
        private string _folderRelativeURL = string.Empty;

        // The result set and its list statistics under the names TaskRunnerCore.ActivityTracking releases them by.
        private ExportProcessResult _exportProcessResult
        {
            get { return exportProcessResult; }
            set { exportProcessResult = value; }
        }

        private ExportProcessResult.ListProcessStatisticsDataTable _listItemProcessCountTable
        {
            get { return listProcessStatistics; }
            set { listProcessStatistics = value; }
        }

        private ExportProcessResult.ListProcessStatisticsRow _listItemProcessCountRow
        {
            get { return listProcessStatisticsRow; }
            set { listProcessStatisticsRow = value; }
        }
    }

    internal static class ErrorLogWriterExtensions
    {
        /// <summary>A trace line with no module or function name.</summary>
        public static bool WriteToLog(this IErrorLogWriter writer, string message)
        {
            return writer.WriteToLog(string.Empty, string.Empty, message);
        }
    }
}
