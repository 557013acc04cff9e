/*
 * Date windows used to filter changes; ChangedThisWeek is an alias of WithinThisWeek, so both have
 * the value zero.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal enum DateRangeEnum
    {
        WithinThisWeek,
        WithinThisMonth,
        WithinLastWeek,
        WithinLastMonth,
        ChangedOnYesterday,
        ChangedOnToday,
        LastOneWeek,
        LastTwoWeek,
        // .RuleChecks's name of the current week (IdentifyDateRange).
        ChangedThisWeek = WithinThisWeek
    }
}
