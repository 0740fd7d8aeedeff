/// <summary>
/// Int values 0..3; Locale is 0 and is the default kind.
/// </summary>
public enum eSchemaDateTimeKind
{
	Locale,
	UTC,
	CalendarStart,
	CalendarEnd,
	// Other names the parts give these values, and values they add
	utc = UTC,
	debut_agenda = CalendarStart,
	fin_agenda = CalendarEnd,
}
