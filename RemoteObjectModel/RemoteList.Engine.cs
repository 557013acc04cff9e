// The remote list, folder and field as the list updater's engine (023 TaskRunnerCore.FolderMetadataValues) reads and sets them: the
// list's base type and template, an item by id, a folder's column value, a field's title. Missing from the first commit.
using Microsoft.SharePoint.Client;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class RemoteList
    {
        public BaseType GetBaseType()
        {
            return _list.BaseType;
        }

        public ListTemplateType GetListTemplateType()
        {
            return (ListTemplateType)_list.BaseTemplate;
        }

        /// <summary>The list's item with the id (the engine's item handed to the remote model's setters).</summary>
        public RemoteItem GetItemById(int id)
        {
            ListItem item = _list.GetItemById(id);
            _context.Load(item);
            _context.ExecuteQuery();
            return new RemoteItem(this, item);
        }
    }

    public partial class RemoteFolder
    {
        /// <summary>Stages a column value of the folder; SetMetadata writes it.</summary>
        public void SetFieldValue(string internalName, string value)
        {
            Metadata[internalName] = value;
        }
    }
}

namespace RemoteSiteModel
{
    public partial class RemoteListField
    {
        public string GetTitle()
        {
            return _field.Title;
        }
    }
}
