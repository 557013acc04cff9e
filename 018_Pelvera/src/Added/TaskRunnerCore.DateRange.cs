// TaskRunnerCore.PrepareDateRange, which the incremental-run partials call and no file of 018 holds: the same ranges as
// the importer's runner (010, TaskRunner.PrepareDateRange), from today's local date. Weeks run Sunday to Saturday; for
// today and yesterday only the end date is set, and the other date stays DateTime.MinValue.
using System;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private void PrepareDateRange(DateRangeEnum rangeSpecifier, out DateTime startDate, out DateTime endDate)
        {
            DateTime today = DateTime.Today.Date;
            startDate = DateTime.MinValue;
            endDate = DateTime.MinValue;
            switch (rangeSpecifier)
            {
                case DateRangeEnum.WithinThisWeek:
                    endDate = today;
                    startDate = today.AddDays(-(int)today.DayOfWeek);
                    break;
                case DateRangeEnum.WithinThisMonth:
                    endDate = today;
                    startDate = today.AddDays(-(today.Day - 1));
                    break;
                case DateRangeEnum.WithinLastWeek:
                    endDate = today.AddDays(-((int)today.DayOfWeek + 1));
                    startDate = endDate.AddDays(-6);
                    break;
                case DateRangeEnum.WithinLastMonth:
                    endDate = today.AddDays(-today.Day);
                    startDate = endDate.AddDays(-(endDate.Day - 1));
                    break;
                case DateRangeEnum.ChangedOnToday:
                    endDate = today;
                    break;
                case DateRangeEnum.ChangedOnYesterday:
                    endDate = today.AddDays(-1);
                    break;
                case DateRangeEnum.LastOneWeek:
                    endDate = today;
                    startDate = today.AddDays(-6);
                    break;
                case DateRangeEnum.LastTwoWeek:
                    endDate = today;
                    startDate = today.AddDays(-13);
                    break;
            }
        }
    }
}
