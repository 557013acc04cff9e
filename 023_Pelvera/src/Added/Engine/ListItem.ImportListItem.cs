// The engine's list item as the item that the engine's system-user and content-type setters write to (TaskRunnerCore.ItemMetadataAndAttachments
// hands its ListManagement.ListItem to SetSystemUsers and AssignContentType, which take an ImportListItem; .ItemUsersAndContentType assigns the
// values by AssignValue).
using Pelvera.Dockit.AllList.Updating.Model;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    public partial class ListItem : ImportListItem
    {
        TaskExecuteType ImportListItem.TaskExecuteType
        {
            get { return IsExistingItem() ? TaskExecuteType.Update : TaskExecuteType.New; }
        }

        int ImportListItem.ModifiedById
        {
            get
            {
                Csom.FieldLookupValue editor = GetValue("Editor") as Csom.FieldLookupValue;
                return editor != null ? editor.LookupId : 0;
            }
        }
    }
}

namespace Pelvera.Dockit.AllList.Updating.Model
{
    internal static class ImportListItemValues
    {
        /// <summary>Sets a column value of the item (by the field's internal name), as the engine's list item stages it.</summary>
        internal static void AssignValue(this ImportListItem item, string internalName, object value)
        {
            ListManagement.ListItem listItem = item as ListManagement.ListItem;
            if (listItem != null)
            {
                listItem.SetFieldValue(internalName, value);
            }
        }
    }
}
