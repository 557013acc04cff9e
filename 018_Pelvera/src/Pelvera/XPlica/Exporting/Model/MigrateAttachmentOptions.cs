namespace Pelvera.XPlica.Exporting.Model
{
    public enum MigrateAttachmentOptions
    {
        DoNotMigrate,
        MigrateFromSharePoint,
        // The names that 039's task wizard pages use.
        No = DoNotMigrate,
        Yes = MigrateFromSharePoint
    }
}
