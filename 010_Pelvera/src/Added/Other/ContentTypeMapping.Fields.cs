// The other half of App.Models' ContentTypeMapping (missing from the first commit): its settings table is the one-row
// table of its base (SettingsRecord), under the name its constructor builds it by; its column lookups and view options
// are the child tables it creates.
namespace App.Models
{
    public partial class ContentTypeMapping
    {
        private ColumnLookup columnLookup;
        private ViewSettings viewSettings;

        private System.Data.DataTable schemaTable
        {
            get { return dataTable; }
            set { dataTable = value; }
        }
    }
}
