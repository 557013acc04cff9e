// The categories file as 027's ActivityDialogs.CategoryColorForm reads it under the other version's name: the
// task manager's categories file (016's Pelvera.DMS.TaskManager.CategoryFilePath).
namespace Contracts
{
    public partial class AppPaths
    {
        public static string __ne67bd8d3412cf0657045c596()
        {
            return Pelvera.DMS.TaskManager.CategoryFilePath;
        }
    }
}
