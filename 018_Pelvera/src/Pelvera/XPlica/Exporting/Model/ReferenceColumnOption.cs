namespace Pelvera.XPlica.Exporting.Model
{
    public enum ReferenceColumnOption
    {
        UseCommonReference,
        UseSpecificReference,
        UseDefaultTemplate,
        // The names that 039's task wizard pages use.
        DatabaseColumnDefaultValue = UseDefaultTemplate
    }
}
