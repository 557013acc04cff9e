/*
 * Copies a task to a new name, given a user name and password, and returns a bool.
 */
namespace DocumentTools
{
    public interface ITaskCopier
    {
        bool CopyTask(string sourceTaskName, string destinationTaskName,string userName,string password);
    }
}
