namespace Pelvera.XPlica.Exporting.Model
{
    public enum MetadataOptions
    {
        DoNotImport,
        ImportAll,
        ImportSelected,
        IgnoreSelected,
        // The names that 039's task wizard pages use.
        AllFields = ImportAll,
        // 039's publish wizard metadata page: the metadata of each document from the metadata file.
        Document = ImportAll,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        CreateAndPopulate = 4,
        PopulateOnly = 5,
        // The names that 039's metadata file page (App/Export/Ui) uses.
        None = DoNotImport,
        All = ImportAll,
        Custom = ImportSelected,
        CustomNotIncluding = IgnoreSelected,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        ExistingTasks = 6,
        SavedQueryResult = 7
    }
}
