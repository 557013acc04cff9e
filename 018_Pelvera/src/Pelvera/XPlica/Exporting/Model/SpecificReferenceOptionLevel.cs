namespace Pelvera.XPlica.Exporting.Model
{
    public enum SpecificReferenceOptionLevel
    {
        Site,
        List
    }
}
