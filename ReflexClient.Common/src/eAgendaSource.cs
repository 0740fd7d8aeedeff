/// <summary>
/// Stored as byte, so values stay in 0..255; appending keeps existing numbers.
/// </summary>
public enum eAgendaSource : byte
{
	Inconnue,
	ReflexClient,
	Outlook,
	Google,
	// Other names the parts give these values, and values they add
	Aucune = Inconnue,
	NAucune = Inconnue,
	eAgendaSource_Aucune = Inconnue,
	eSourceAgenda_Aucune = Inconnue,
	OUTLOOK = Outlook,
	outlook_local = Outlook,
	OutlookComposant = Outlook,
	GoogleCalendar = Google,
}
