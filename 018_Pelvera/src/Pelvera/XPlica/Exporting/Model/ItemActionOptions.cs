namespace Pelvera.XPlica.Exporting.Model
{
    public enum ItemActionOptions
    {
        CreateNew,
        Update,
        // The names that 039's task wizard pages use.
        Create = CreateNew,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        Import = CreateNew,
        // The names that 039's publish wizard item options page (ExportWizard.ItemOptionsPage) uses.
        CreateAsNew = CreateNew,
        UpdateExisting = Update,
        // The name that 039's migration item page (App\Export\Ui\MigrationItemPage) uses for its update radio.
        UpdateInDifferentLocation = Update,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        UseExistingWebItem = Update,
        // The name that TaskRunner.Core.cs (another version) skips a file's item with: a value of its own.
        DoNotImport = 2
    }
}
