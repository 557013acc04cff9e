// The re-import run (039, job 4): the re-import filter (039 ReImportFilter.Save) saves the task with
// CreatedThroughReimportFeature and its ticked entries in TaskSettingsReimportCSVFile; the runner's re-import path
// (RunTask .RunTask, BeginExportProcess .BeginExportProcess) runs under _isTaskReimport, which a runner of such a saved task takes from it.
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>Makes the run a re-import when the saved task (_taskName) was created by the re-import feature.</summary>
        protected void ReadReimportFromSavedTask()
        {
            _isTaskReimport = TaskSettings.CreateInstance(_taskName, _taskType).CreatedThroughReimportFeature;
        }
    }
}
