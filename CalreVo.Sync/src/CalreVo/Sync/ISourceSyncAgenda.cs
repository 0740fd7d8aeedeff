/*
 * Agenda operations on top of the shared sync-source members. Events are found by iCal UID, and
 * title, place, description and type edits also take a UTC start date. Most operations report
 * success as a bool, and many take p_envMailPartic, which decides whether participants are emailed
 * about the change.
 */
using System;
using System.Collections.Generic;
namespace CalreVo.Sync
{
	public interface ISourceSyncAgenda : ISourceSync
	{
		string AdrEmailCalend { get; }

		/// <summary>
		/// p_evt is passed by ref, so an implementation can hand the caller back a different event
		/// object.
		/// </summary>
		bool AjouterEvt(ref CalendarEvent p_evt, bool p_envMailPartic);

		bool AjouterParticEvt(string p_icalUIDOutlookEvt, string p_adrEmailPartic, bool p_envMailPartic);

		bool ModifierDatesDebFinEvt(CalendarEvent p_evtModifiee, bool p_envMailPartic);

		bool ModifierLieuEvt(string p_icalUID, DateTime p_dateDebUtc, string p_nouveauLieu, bool p_envMailPartic);

		bool ModifierStatutReponseUserSync(string p_icalUID, eAgendaReponse p_nouvStatutReponsePartic, bool p_envMailPartic);

		bool ModifierTitreEvt(string p_icalUID, DateTime p_dateDebUtc, string p_nouveauTitre, bool p_envMailPartic);

		bool ModifierDescriptionEvt(string p_icalUID, DateTime p_dateDebUtc, string p_nouvelleDescription, bool p_envMailPartic);

		bool ModifierTypeEvt(string p_icalUID, DateTime p_dateDebUtc, eTypeEvt p_nouvTypeEvt);

		bool RecupererEvtByIcalUid(string p_icalUid, out CalendarEvent p_ret_claEvt);

		/// <summary>
		/// Omitting p_idCompteMail passes null.
		/// </summary>
		List<claCalend> RecupererListCalend(string p_idCompteMail = null);

		/// <summary>
		/// The list and the conversion error count come back through out parameters.
		/// </summary>
		bool RecupererListEvt(bool p_rechRecur, out List<CalendarEvent> p_ret_listEvt, out int p_ret_nbErrConv);

		bool SetDatesHorizon(DateTime p_dateDebHorizonUtcNonRecur, DateTime p_dateFinHorizonUtcNonRecur, DateTime p_dateDebHorizonUtcRecur, DateTime p_dateFinHorizonUtcRecur);

		bool SupprimerEvt(string p_icalUIDEvt, bool p_envMailPartic);

		bool SupprimerParticEvt(string p_icalUIDOutlookEvt, string p_adrEmailPartic, bool p_envMailPartic);
	}
}
