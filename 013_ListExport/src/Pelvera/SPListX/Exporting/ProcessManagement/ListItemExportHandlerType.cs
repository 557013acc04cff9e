/*
 * Distinguishes three kinds of export handler: file, folder and item.
 */
namespace Pelvera.SPListX.Exporting.ProcessManagement
{
	public enum ListItemExportHandlerType
	{
		File,
		Folder,
		Item
	}
}
