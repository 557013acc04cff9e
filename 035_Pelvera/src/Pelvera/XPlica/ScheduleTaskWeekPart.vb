' Which week of a month a schedule targets, valued zero to four.
Namespace Pelvera.XPlica
	'*****************************************************************************
	<Serializable()> Public Enum ScheduleTaskWeekPart
		FirstWeek
		SecondWeek
		ThirdWeek
		FourthWeek
		LastWeek
	End Enum
End Namespace
