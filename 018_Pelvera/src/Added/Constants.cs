// Constants table of the migrator engine. Its texts are not in the first commit: each member is a placeholder that holds
// its own name, written as the callers use it.
namespace Pelvera.XPlica.Exporting
{
    public static partial class Constants
    {
        public const string substi = nameof(substi);
        public const string subsch = nameof(subsch);
        public const string substil = nameof(substil);
    }
}
