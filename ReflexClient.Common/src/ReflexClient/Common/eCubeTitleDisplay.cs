/*
 * Five title styles take values zero to four; the later names are aliases, and Inverted equals
 * NameAndCode, three, not CodeAndName.
 */
namespace ReflexClient.Common
{
	public enum eCubeTitleDisplay
	{
		Empty,
		Name,
		Code,
		NameAndCode,
		CodeAndName,
		WordingOnly = Name,
		DisplayNameOnly = Name,
		CodeOnly = Code,
		WordingandCode = NameAndCode,
		DisplayNameAndFiedName = NameAndCode,
		Inverted = NameAndCode,
		CodeAndWording = CodeAndName,
		Both = CodeAndName,
		DISPLAY_CODE_DESC = CodeAndName,
	}
}
