/*
 * Contact and contact-group operations on top of the shared sync-source members. Each returns a
 * bool and hands results back through out or ref parameters.
 */
using System.Collections.Generic;
using CalreVo.Sync.General;
namespace CalreVo.Sync
{
	public interface ISourceSyncContact : ISourceSync
	{
		bool AjouterGroupeContact(string p_nomGrpContact, out claGroupeContact p_grpContact);

		bool AjouterContact(ref claContact p_contact);

		bool ModifierContact(claContact p_contactModifie);

		bool RecupererListGroupeContact(out List<claGroupeContact> p_listGrpContact);

		bool RecupererContactById(string p_idContact, out claContact p_retClaContact);

		bool RecupererListContact(out List<claContact> p_listContact, bool p_idSeulement);

		bool SupprimerGroupeContact(claGroupeContact p_claGroupeContact);

		bool SupprimerContact(string p_idContact);

		/// <summary>
		/// The group is passed by ref, so the caller's reference can be replaced.
		/// </summary>
		bool SetCurrentGroupeContact(ref claGroupeContact p_grpContact);
	}
}
