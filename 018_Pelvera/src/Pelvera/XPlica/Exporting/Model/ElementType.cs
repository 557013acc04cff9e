namespace Pelvera.XPlica.Exporting.Model
{
    public enum ElementType
    {
        Feature,
        Columns,
        Views
    }
}
