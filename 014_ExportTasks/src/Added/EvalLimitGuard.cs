// The export engine's evaluation gate (Metrics.EvalLimitGuard, missing from the first commit): the same gate as the
// program's EvalRestrictor in Pelvera.Windows.Application (017), under the names 014's files call it by. An
// evaluation edition may export while the data it has transferred stays within its allowance; nothing here passes
// the check.
using Pelvera.Windows.Application.Usage;

namespace Metrics
{
    internal static class EvalLimitGuard
    {
        /// <summary>Whether the edition may still export files.</summary>
        internal static bool IsWithinLimit() => EvalRestrictor.CanAllowFileImport;

        internal static bool xc3OUZ() => IsWithinLimit();

        /// <summary>Counts the bytes of an exported file towards the allowance.</summary>
        internal static void AddSize(double size) => EvalRestrictor.IncrementImportSize(size);

        internal static void U8RgD(double size) => AddSize(size);
    }
}
