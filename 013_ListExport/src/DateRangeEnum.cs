/// <summary>
/// Lists eight relative date windows, such as today, this week or last month.
/// </summary>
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
