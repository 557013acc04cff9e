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
        MigrateAttachmentPropertiesOnly = DoNotMigrate
    }
}
