/// <summary>
/// Int values 0..3; Locale is 0 and is the default kind.
/// </summary>
public enum eSchemaDateTimeKind
{
	Locale,
	UTC,
	CalendarStart,
	CalendarEnd
}
