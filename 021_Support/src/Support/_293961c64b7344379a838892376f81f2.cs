using System.Windows.Forms;

namespace Support
{
    /// <summary>
    /// ShowWizard returns a DialogResult, so callers can tell how the wizard was closed.
    /// </summary>
    public interface ITaskWizard
    {
        string TaskName { get; set; }

        string ApplicationPath { get; set; }

        string TaskType { get; set; }

        string SubTaskType { get; set; }

        bool IsNewTask { get; set; }

        DialogResult ShowWizard();
    }

    public delegate void WizardStateHandler(object sender, WizardCancelledEventArgs e);
}

namespace Pelvera.DocKIT.AllList
{
    public enum BaseActionType
    {
        QuickUpdateAction,
        QuickDeleteAction,
        ImportAction,
        DeleteAction,
        MixedAction
    }

    /// <summary>
    /// Outcome of a task run: finished, stopped short, stopped by the evaluation limit, or
    /// cancelled.
    /// </summary>
    public enum RunTaskResult
    {
        Completed,
        Incomplete,
        ByEvalLimit,
        ByCancellation
    }
}
