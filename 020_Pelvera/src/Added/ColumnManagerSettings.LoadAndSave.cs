// The names 027's column manager dialogs give LoadOrCreate and Save: ColumnManagerDialog (CreateInstance) and
// SharePointConnection.ColumnMappingForm, the other version of that dialog (ColumnManagerDetails, SaveSettings);
// ActivityExport.MappingForm (GetSharedInstance) and ColumnMappingForm2 (CreateColumnManagerSettings).
namespace Pelvera.DocKIT.Controls
{
    public partial class ColumnManagerSettings
    {
        public static ColumnManagerSettings CreateInstance()
        {
            return LoadOrCreate();
        }

        public static ColumnManagerSettings ColumnManagerDetails()
        {
            return LoadOrCreate();
        }

        public static ColumnManagerSettings GetSharedInstance()
        {
            return LoadOrCreate();
        }

        public static ColumnManagerSettings CreateColumnManagerSettings()
        {
            return LoadOrCreate();
        }

        public void SaveSettings()
        {
            Save();
        }
    }
}
