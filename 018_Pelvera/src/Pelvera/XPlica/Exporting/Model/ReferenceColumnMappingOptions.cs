/*
 * How a reference column is matched: by internal or display name, or by one only.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    public enum ReferenceColumnMappingOptions
    {
        InternalOrDisplayName,
        DisplayName,
        InternalName
    }
}
