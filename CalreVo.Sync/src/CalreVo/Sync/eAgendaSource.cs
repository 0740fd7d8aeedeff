/*
 * Byte-backed source kind; zero, Inconnue, is what an unset value holds.
 */
namespace CalreVo.Sync
{
	public enum eAgendaSource : byte
	{
		Inconnue = 0,
		ReflexClient = 1,
		Outlook = 2,
		Google = 3
	}
}
