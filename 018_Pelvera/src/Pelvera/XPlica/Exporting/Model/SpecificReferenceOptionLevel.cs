namespace Pelvera.XPlica.Exporting.Model
{
    public enum SpecificReferenceOptionLevel
    {
        Site,
        List,
        // The names that 039's reference dialogs (ReferenceSelection) use: the list option is List; a reference of one
        // value or of several values are levels of their own.
        ListUrlOption = List,
        Single,
        Multiple
    }
}
