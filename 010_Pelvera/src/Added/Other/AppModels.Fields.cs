// The other halves of App.Models' settings tables (missing from the first commit): the child tables that
// MetadataImportSettings (its import profiles, field mappings and column lookups) and OptionsRow (its rows) hand out.
namespace App.Models
{
    public partial class MetadataImportSettings
    {
        private FileNameTable importProfiles;
        private EntryTable fieldMappings;
        private ColumnLookup mappings = new ColumnLookup();
    }

    public partial class OptionsRow
    {
        private RowCollection rowCollection;
    }
}
