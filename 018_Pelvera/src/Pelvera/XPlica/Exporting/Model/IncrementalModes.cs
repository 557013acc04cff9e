namespace Pelvera.XPlica.Exporting.Model
{
    public enum IncrementalModes
    {
        None,
        SinceLastMigration,
        SinceUpdate,
        Changed
    }
}
