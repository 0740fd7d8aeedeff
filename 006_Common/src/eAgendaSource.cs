/// <summary>
/// Stored as byte, so values stay in 0..255; appending keeps existing numbers.
/// </summary>
public enum eAgendaSource : byte
{
	Inconnue,
	ReflexClient,
	Outlook,
	Google
}
