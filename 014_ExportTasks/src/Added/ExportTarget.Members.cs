// Members of the engine's export target (App.Sharepoint.Export.ExportTarget) that the engine and the item
// exporters set and read and none declares (missing from the first commit): the kind of object a source row
// names (ItemKind; the item exporters call it Kind) and the folder the export starts from.
namespace App.Sharepoint.Export
{
    internal partial class ExportTarget
    {
        internal ExportTasks.SharePointListExporter.ItemType ItemKind;

        internal ExportTasks.SharePointListExporter.ItemType Kind
        {
            get { return ItemKind; }
            set { ItemKind = value; }
        }

        internal ExportTasks.SharePointListExporter.ItemType? ItemType => ItemKind;

        internal ExportApi.ExportItem FolderItem;
    }
}
