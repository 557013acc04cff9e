namespace Pelvera.XPlica.Exporting.Model
{
    public enum ItemActionOptions
    {
        CreateNew,
        Update,
        // The names that 039's task wizard pages use.
        Create = CreateNew
    }
}
