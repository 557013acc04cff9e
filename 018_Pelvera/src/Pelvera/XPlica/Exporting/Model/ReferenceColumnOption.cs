namespace Pelvera.XPlica.Exporting.Model
{
    public enum ReferenceColumnOption
    {
        UseCommonReference,
        UseSpecificReference,
        UseDefaultTemplate
    }
}
