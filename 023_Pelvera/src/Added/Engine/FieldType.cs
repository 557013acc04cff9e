// The column type names TaskRunner.Core's business-data values compare a parent column's type (a string, the field's
// TypeAsString) with: Pelvera.XPlica.Exporting.SharePoint.FieldType.Taxonomy. Missing from the first commit.
namespace Pelvera.XPlica.Exporting.SharePoint
{
    internal static class FieldType
    {
        public const string Taxonomy = "TaxonomyFieldType";
    }
}
