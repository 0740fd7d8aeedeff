/*
 * Eight numbering modes take values zero to seven; every later name aliases one of them, so Date,
 * ByDay and _numNone all equal Num.
 */
namespace ReflexClient.Common
{
	public enum eCubeDayNumbering
	{
		Num,
		auto,
		Uk,
		UkDay,
		WeekDay,
		MonthDay,
		Cumulative,
		DayOfYear,
		_numNone = Num,
		Date = Num,
		ByDay = Num,
		_numEuro = auto,
		_NumWeek = WeekDay,
		ByWeekDay = WeekDay,
		_numMonth = MonthDay,
		ByMonthDay = MonthDay,
		All = Cumulative,
		FROM_BASE_DATE = DayOfYear,
	}
}
