// A resource table of another version's DMS library that TaskRunnerCore.MigrateWeb reads (the reference template name that
// stands for "no tag"): missing from the first commit. As BUILD.md asks of missing resource members, the entry's value
// is its own name.
namespace Pelvera.DMS.Resources
{
    internal static class UpdateNoTagTypes
    {
        internal static string NoTag => nameof(NoTag);
    }
}
