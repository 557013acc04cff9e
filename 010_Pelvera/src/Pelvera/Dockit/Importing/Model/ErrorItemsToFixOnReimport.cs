namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Items whose errors are to be fixed on a re-import (TaskSettings.ErrorReimportItems). The settings
    /// never fill it (PopulateErrorItemsToFixOnReimport does nothing) and no caller reads a member of it.
    /// </summary>
    public class ErrorItemsToFixOnReimport
    {
    }
}
