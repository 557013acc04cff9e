/*
 * The three kinds of list entry an export handler works on.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum ListItemExportHandlerType
    {
        File,
        Folder,
        Item
    }
}
