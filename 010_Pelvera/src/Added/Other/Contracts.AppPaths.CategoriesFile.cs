// The categories file as 027's ActivityDialogs.CategoryColorForm reads it under the other version's name: the
// task manager's categories file (016's Pelvera.DMS.TaskManager.CategoryFilePath).
namespace Contracts
{
    public partial class AppPaths
    {
        public static string GetCategoryFilePath()
        {
            return Pelvera.DMS.TaskManager.CategoryFilePath;
        }
    }
}
