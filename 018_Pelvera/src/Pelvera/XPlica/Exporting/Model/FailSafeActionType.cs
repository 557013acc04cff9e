/*
 * The two fall-back choices: leave the file out, or use the default.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    public enum FailSafeActionType
    {
        DoNotImportFile,
        UseDefault
    }
}
