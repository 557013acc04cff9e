namespace Pelvera.XPlica.Exporting.Model
{
    public enum MigrateAttachmentOptions
    {
        DoNotMigrate,
        MigrateFromSharePoint,
        // The names that 039's task wizard pages use.
        No = DoNotMigrate,
        Yes = MigrateFromSharePoint,
        // The names that 039's publish wizard item options page (ExportWizard.ItemOptionsPage) uses.
        MigrateAttachmentsAsSeperateItems = MigrateFromSharePoint,
        MigrateAttachmentPropertiesOnly = DoNotMigrate,
        // The names that 039's migration item page (App\Export\Ui\MigrationItemPage) uses: skip, or take them from
        // SharePoint; its two choices that read them from the metadata file (a column of file names, or linked files)
        // are values of their own that no setting of this engine reads.
        NoAttachments = DoNotMigrate,
        LatestVersion = MigrateFromSharePoint,
        NewFile = 2,
        CreateNewVersion = 3,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        MigrateAttachments = MigrateFromSharePoint,
        SkipAttachments = DoNotMigrate
    }
}
