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
        TaskScheduler,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        DateBasedOnItemState = 6
    }
}
