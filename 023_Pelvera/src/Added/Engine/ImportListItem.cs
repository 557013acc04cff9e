// The item that the engine writes system users and content types to (TaskRunnerCore.ItemUsersAndContentType: SetSystemUsers, AssignContentType,
// SetContentType); the engine hands them the object model's AllListManager.ListItem, which implements it.
namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>Whether the run creates the item or updates one that stands.</summary>
    public enum TaskExecuteType
    {
        New,
        Update
    }

    public interface ImportListItem
    {
        /// <summary>New for an item this run creates.</summary>
        TaskExecuteType TaskExecuteType { get; }

        /// <summary>The user ID of the item's last editor.</summary>
        int ModifiedById { get; }
    }
}
