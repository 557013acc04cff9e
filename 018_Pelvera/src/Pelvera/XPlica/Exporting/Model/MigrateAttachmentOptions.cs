namespace Pelvera.XPlica.Exporting.Model
{
    public enum MigrateAttachmentOptions
    {
        DoNotMigrate,
        MigrateFromSharePoint
    }
}
