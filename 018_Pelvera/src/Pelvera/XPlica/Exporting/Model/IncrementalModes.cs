namespace Pelvera.XPlica.Exporting.Model
{
    public enum IncrementalModes
    {
        None,
        SinceLastMigration,
        SinceUpdate,
        Changed,
        // The modes that 039's incremental update settings dialog offers.
        WhatsChanged,
        TaskScheduler
    }
}
