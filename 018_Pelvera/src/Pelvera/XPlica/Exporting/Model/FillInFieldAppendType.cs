namespace Pelvera.XPlica.Exporting.Model
{
    public enum FillInFieldAppendType
    {
        DoNotAddNewValues,
        AlwaysAddNewValues,
        UseSharePointDefault,
        // The names that 039's task wizard pages use.
        None = DoNotAddNewValues,
        AllowFillIn = AlwaysAddNewValues,
        PreserveAllSettings = UseSharePointDefault
    }
}
