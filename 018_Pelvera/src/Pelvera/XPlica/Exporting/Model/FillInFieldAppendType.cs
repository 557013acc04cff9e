namespace Pelvera.XPlica.Exporting.Model
{
    public enum FillInFieldAppendType
    {
        DoNotAddNewValues,
        AlwaysAddNewValues,
        UseSharePointDefault
    }
}
