namespace Pelvera.XPlica.Exporting.Model
{
    public enum ItemActionOptions
    {
        CreateNew,
        Update
    }
}
