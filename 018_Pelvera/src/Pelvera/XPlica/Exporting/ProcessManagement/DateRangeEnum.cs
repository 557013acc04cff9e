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
        LastTwoWeek
    }
}
