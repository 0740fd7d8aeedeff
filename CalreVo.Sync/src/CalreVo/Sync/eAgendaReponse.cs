/*
 * Byte-backed reply status, used by ModifierStatutReponseUserSync; zero is Aucun.
 */
namespace CalreVo.Sync
{
	public enum eAgendaReponse : byte
	{
		Aucun = 0,
		Non_repondu = 1,
		Peut_etre = 2,
		OUI = 3,
		NON = 4
	}
}
