namespace Pelvera.XPlica.Exporting.Model
{
    public enum ElementType
    {
        Feature,
        Columns,
        Views,
        // The names that 039's task wizard pages use.
        Column = Columns,
        SharePointListColumn = Columns,
        SharePointListView = Views,
        FeatureExclusion = Feature
    }
}
