/// <summary>
/// Byte values 0..2; Inconnue is 0, the default for an unset field.
/// </summary>
public enum eContactSource : byte
{
	Inconnue,
	Outlook,
	Google,
	// Other names the parts give these values, and values they add
	BD_CLIENT,
	Aucune = Inconnue,
	NAucune = Inconnue,
	tNone = Inconnue,
	eUnknown = Inconnue,
	OUTLOOK_LOCAL = Outlook,
	GOOGLE_CONTACTS = Google,
	GoogleContacts = Google,
}
