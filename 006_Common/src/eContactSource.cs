/// <summary>
/// Byte values 0..2; Inconnue is 0, the default for an unset field.
/// </summary>
public enum eContactSource : byte
{
	Inconnue,
	Outlook,
	Google
}
