/*
 * Flag values combine bitwise, e.g. Rdv | Rdv_Recur is 17; zero is Inconnu.
 */
using System;
namespace CalreVo.Sync
{
	[Flags]
	public enum eTypeEvt
	{
		Inconnu = 0,
		Rdv = 1,
		Tache = 2,
		Absence = 4,
		Annonce = 8,
		Rdv_Recur = 16
	}
}
