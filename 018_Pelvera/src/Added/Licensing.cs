// The migrator engine's licence and evaluation gates (missing from the first commit). Both ask the migrator's
// EvalRestrictor (part 035) whether the edition may still export files: an evaluation edition may export only while its
// allowance lasts, and the allowance is read from the product's settings store; nothing here passes the check.
using Pelvera.XPlica;

namespace Pelvera.XPlica.Exporting
{
    public static class LicenseChecker
    {
        public static bool IsWithinLicenseLimit()
        {
            return EvalRestrictor.get_CanAllowFileExport(TaskType.LibraryExportToSharePoint);
        }
    }

    public static class LicenseManager
    {
        public static bool IsWithinEvaluationLimit()
        {
            return LicenseChecker.IsWithinLicenseLimit();
        }
    }
}
