// TaskRunnerCore.PrepareDateRange, which the incremental-run partials call (.IncrementalRules): the date ranges of .RuleChecks's
// IdentifyDateRange under the name the main set calls them by.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private void PrepareDateRange(DateRangeEnum rangeSpecifier, out System.DateTime startDate, out System.DateTime endDate)
        {
            IdentifyDateRange(rangeSpecifier, out startDate, out endDate);
        }
    }
}
