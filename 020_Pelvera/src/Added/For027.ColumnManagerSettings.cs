// The name 027's column manager dialog (Pelvera.Dockit.UIManagement.Dialogs.ColumnManagerDialog) gives LoadOrCreate.
namespace Pelvera.DocKIT.Controls
{
    public partial class ColumnManagerSettings
    {
        public static ColumnManagerSettings CreateInstance()
        {
            return LoadOrCreate();
        }
    }
}
