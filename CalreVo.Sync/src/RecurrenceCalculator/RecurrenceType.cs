/*
 * Numbered from 1, so the default value, zero, names no recurrence kind.
 */
namespace RecurrenceCalculator
{
	public enum RecurrenceType
	{
		Daily = 1,
		Weekly = 2,
		Monthly = 3,
		MonthNth = 4,
		Yearly = 5,
		YearNth = 6
	}
}
