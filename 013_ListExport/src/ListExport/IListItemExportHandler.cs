using Pelvera.SPListX.Exporting.ProcessManagement;

namespace ListExport
{
	/// <summary>
	/// Tells which kind of list entry a handler exports.
	/// </summary>
	public partial interface IListItemExportHandler
	{
        //
        // Summary:
        //     Gets the export handler type.
        ListItemExportHandlerType ExportHandlerType { get; }
    }
}
