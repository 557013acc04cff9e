namespace Pelvera.XPlica.Exporting.Model
{
    public enum ChangedTypes
    {
        ThisWeek,
        Last7days,
        ThisMonth,
        LastWeek,
        Last14days,
        LastMonth,
        Today,
        Yesterday,
        LastNDays
    }
}
