/*
 * A dialog view that is loaded with a log navigator and a log viewer.
 */
namespace DocumentTools
{
    public interface IActivityLogDialogView
    {
        void LoadActivityLogViewerDialog(IActivityLogNavigator controller,IActivityLogViewer viewer);
    }
}
