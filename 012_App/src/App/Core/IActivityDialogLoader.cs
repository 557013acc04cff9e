/*
 * Declares a contract that loads a dialog from a log navigator and a viewer.
 */
namespace App.Core
{
	public interface IActivityDialogLoader
	{
		void LoadActivityLogViewerDialog(IActivityLogNavigator controller, IActivityLogViewer viewer);
	}
}
