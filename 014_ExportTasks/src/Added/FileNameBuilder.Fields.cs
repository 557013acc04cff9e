// The fields of ExportTasks.FileNameBuilder that its constructor sets and its methods read (missing from the first
// commit, which holds only the class's methods).
namespace ExportTasks
{
    internal partial class FileNameBuilder
    {
        /// <summary>The item or file whose names are built.</summary>
        private readonly ExportApi.IExportItem item;

        /// <summary>The view being exported; may be null.</summary>
        private readonly ExportApi.IListItem parentItem;
    }
}
