/*
 * Maps Outlook appointments, recipients, meeting responses and contacts to and from the sync's own
 * CalendarEvent, claParticipant, eAgendaReponse and claContact types. Most conversions run inside
 * a try block, so a COM or cast exception becomes a logged message and a false result rather than
 * escaping to the caller. Event times cross as UTC: timed items go through StartUTC/EndUTC, and
 * all-day items go as midnight dates marked UTC, which SetAppointmentTimes turns back into local
 * days. Contacts are copied by reflection through the two-column ChampsContact table, and
 * TryReadContactRow first turns a table row into a ContactItem through the application session.
 */
using System;
using CalreVo.Sync.General;
using Microsoft.Office.Interop.Outlook;

namespace CalreVo.Sync.Outlook_Local
{
    /// <summary>
    /// Conversions entre les objets d'Outlook (rendez-vous, participants, contacts) et ceux de la
    /// synchronisation, pour claSourceOutlookLocal; renvoient false en cas d'échec, les erreurs
    /// étant inscrites dans Log, vidé au début de chaque conversion.
    /// </summary>
    internal class AgendaEventWriter
    {
        /// <summary>Champs de claContact et propriétés de ContactItem qui leur répondent.</summary>
        private static readonly string[,] ChampsContact =
        {
            { "Nom", "LastName" }, { "Prenom", "FirstName" }, { "Note", "Body" },
            { "EmailProfessionnel", "Email1Address" }, { "EmailPersonnel", "Email2Address" }, { "EmailAutre", "Email3Address" },
            { "NumeroTelBureau", "BusinessTelephoneNumber" }, { "NumeroTelDomicile", "HomeTelephoneNumber" },
            { "NumeroTelTelecopieBureau", "BusinessFaxNumber" }, { "NumeroTelTelecopieDomicile", "HomeFaxNumber" },
            { "NumeroTelMobile", "MobileTelephoneNumber" }, { "NumeroTelAutre", "OtherTelephoneNumber" },
            { "NumeroTelPrincipal", "PrimaryTelephoneNumber" }, { "Fonction", "JobTitle" }, { "NomSociete", "CompanyName" },
            { "AdrBureauRue", "BusinessAddressStreet" }, { "AdrBureauVille", "BusinessAddressCity" },
            { "AdrBureauCodePostal", "BusinessAddressPostalCode" }, { "AdrBureauPays", "BusinessAddressCountry" },
            { "AdrDomicileRue", "HomeAddressStreet" }, { "AdrDomicileVille", "HomeAddressCity" },
            { "AdrDomicileCodePostal", "HomeAddressPostalCode" }, { "AdrDomicilePays", "HomeAddressCountry" },
            { "AdrAutreRue", "OtherAddressStreet" }, { "AdrAutreVille", "OtherAddressCity" },
            { "AdrAutreCodePostal", "OtherAddressPostalCode" }, { "AdrAutrePays", "OtherAddressCountry" }
        };

        /// <summary>
        /// Used only to reach the session when a contact row's EntryID has to be resolved to a
        /// ContactItem.
        /// </summary>
        private readonly Application m_application;

        /// <summary>Journal des messages de la dernière conversion.</summary>
        internal Journal Log { get; private set; }

        internal AgendaEventWriter(claCompteMailOutlook p_compte, Application p_application)
        {
            m_application = p_application;
            // The journal is created once and only cleared afterwards, so a reference taken from
            // Log stays valid across conversions.
            Log = new Journal();
        }

        /// <summary>
        /// Convertit un rendez-vous Outlook (ou une occurrence, p_dateOccurrenceUtc étant sa date
        /// d'origine) en CalendarEvent identifié par p_globalApptId.
        /// </summary>
        internal bool TryReadEvent(ref claCompteMailOutlook p_compte, AppointmentItem p_rdv, string p_globalApptId, out CalendarEvent p_evt, DateTime? p_dateOccurrenceUtc, bool p_parentJourneeEntiere)
        {
            // p_evt is assigned only on success, so it is still null on every false return.
            p_evt = null;
            Log.Clear();
            try
            {
                DateTime v_debUtc, v_finUtc;
                // Une journée entière garde ses jours: dates à minuit marquées UTC, comme chez Google.
                if (p_rdv.AllDayEvent)
                {
                    // Start.Date keeps the local calendar day and drops the time without shifting
                    // it, so an item starting on day D is stored as D at 00:00 marked UTC.
                    v_debUtc = DateTime.SpecifyKind(p_rdv.Start.Date, DateTimeKind.Utc);
                    v_finUtc = DateTime.SpecifyKind(p_rdv.End.Date, DateTimeKind.Utc);
                }
                else
                {
                    // StartUTC is already in UTC, so only the Kind is set, which stops later
                    // conversions from shifting it again.
                    v_debUtc = DateTime.SpecifyKind(p_rdv.StartUTC, DateTimeKind.Utc);
                    v_finUtc = DateTime.SpecifyKind(p_rdv.EndUTC, DateTimeKind.Utc);
                }
                // Sans organisateur connu, le rendez-vous est celui du compte synchronisé.
                AddressEntry v_orga = p_rdv.GetOrganizer();
                string v_adrOrga = v_orga != null ? v_orga.Address : p_compte.AdrEmail;
                // The organizer test ignores case, so a differently cased address still makes the
                // account the organizer.
                bool v_userEstOrga = string.Equals(v_adrOrga, p_compte.AdrEmail, StringComparison.OrdinalIgnoreCase);
                CalendarEvent v_evt = new CalendarEvent();
                // The modification time is read as local and converted to UTC; a refusal from
                // Initialiser comes back in v_msg and ends the conversion before any recipient is
                // read.
                if (!v_evt.Initialiser(p_globalApptId, p_rdv.Subject, p_rdv.Body, v_debUtc, v_finUtc, p_rdv.Location, p_rdv.AllDayEvent, eTypeEvt.Inconnu, v_userEstOrga, out string v_msg, v_adrOrga, p_rdv.LastModificationTime.ToUniversalTime(), p_dateOccurrenceUtc, p_parentJourneeEntiere))
                {
                    Log.Add(LogLevel.ErreurControleable, v_msg);
                    return false;
                }
                foreach (Recipient v_recip in p_rdv.Recipients)
                {
                    // Recipients with no address, and the organizer, are skipped; this comparison
                    // is exact, unlike the organizer test, so a case difference keeps the
                    // recipient.
                    if (!string.IsNullOrEmpty(v_recip.Address) && v_recip.Address != v_adrOrga)
                        v_evt.AjouterParticipant(new claParticipant(v_recip.Address, Reponse(v_recip.MeetingResponseStatus)));
                }
                p_evt = v_evt;
                return true;
            }
            catch (System.Exception v_ex)
            {
                Log.Add(LogLevel.ErreurControleable, "[Conversion rendez-vous Outlook -> CalendarEvent] " + v_ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Reporte un CalendarEvent (titre, description, lieu, dates, participants) dans un
        /// rendez-vous Outlook; les participants autres que le compte en font une réunion.
        /// </summary>
        internal bool ApplyToAppointment(ref claCompteMailOutlook p_compte, ref CalendarEvent p_evt, ref AppointmentItem p_rdv)
        {
            Log.Clear();
            try
            {
                // Fields are written straight onto the item; if a later step throws, the values
                // already written stay on it.
                p_rdv.Subject = p_evt.Titre;
                p_rdv.Body = p_evt.Description;
                p_rdv.Location = p_evt.Lieu;
                SetAppointmentTimes(ref p_rdv, p_evt.TouteJournee, p_evt.DateDebUtc, p_evt.DateFinUtc);
                // Recipients are only added and existing ones are not removed; the account's own
                // address is left out by exact comparison, and each added recipient is marked
                // required.
                foreach (claParticipant v_partic in p_evt.ListeParticipant)
                {
                    if (v_partic.AdresseEmail != p_compte.AdrEmail)
                        p_rdv.Recipients.Add(v_partic.AdresseEmail).Type = (int)OlMeetingRecipientType.olRequired;
                }
                // The status follows the recipient count after the additions, including recipients
                // the item already had; with none it becomes a plain appointment.
                p_rdv.MeetingStatus = p_rdv.Recipients.Count > 0 ? OlMeetingStatus.olMeeting : OlMeetingStatus.olNonMeeting;
                return true;
            }
            catch (System.Exception v_ex)
            {
                Log.Add(LogLevel.ErreurControleable, "[Conversion CalendarEvent -> rendez-vous Outlook] " + v_ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Écrit début, fin et journée entière sur le rendez-vous; les dates d'une journée entière
        /// (minuit, marquées UTC) sont les jours du calendrier local.
        /// </summary>
        internal void SetAppointmentTimes(ref AppointmentItem p_rdv, bool p_touteJournee, DateTime p_debUtc, DateTime p_finUtc)
        {
            p_rdv.AllDayEvent = p_touteJournee;
            if (p_touteJournee)
            {
                // Reverse of TryReadEvent: the date part of the UTC-marked midnight is re-marked
                // Local, so the item covers that calendar day in the local zone, and any time part
                // is dropped.
                p_rdv.Start = DateTime.SpecifyKind(p_debUtc.Date, DateTimeKind.Local);
                p_rdv.End = DateTime.SpecifyKind(p_finUtc.Date, DateTimeKind.Local);
            }
            else
            {
                // Timed values are written through the UTC properties, so no local conversion is
                // done here.
                p_rdv.StartUTC = p_debUtc;
                p_rdv.EndUTC = p_finUtc;
            }
        }

        /// <summary>Réponse à une invitation que l'utilisateur peut envoyer par Outlook.</summary>
        internal bool TryGetMeetingResponse(eAgendaReponse p_reponse, out OlMeetingResponse p_ret_reponseOut)
        {
            Log.Clear();
            // The preset tentative value doubles as the Peut_etre answer and is also what the
            // caller holds after a false result.
            p_ret_reponseOut = OlMeetingResponse.olMeetingTentative;
            switch (p_reponse)
            {
                case eAgendaReponse.OUI:
                    p_ret_reponseOut = OlMeetingResponse.olMeetingAccepted;
                    return true;
                case eAgendaReponse.NON:
                    p_ret_reponseOut = OlMeetingResponse.olMeetingDeclined;
                    return true;
                case eAgendaReponse.Peut_etre:
                    return true;
            }
            // Aucun, Non_repondu and any other value have no answer Outlook can send, so they are
            // logged and refused.
            Log.Add(LogLevel.ErreurControleable, "[Réponse sans équivalent Outlook] " + p_reponse);
            return false;
        }

        internal bool TryReadRecipientAddress(Recipient p_recip, out string p_ret_adrEmail)
        {
            Log.Clear();
            // Set before the check, so on false the out value holds the null or empty address that
            // was read.
            p_ret_adrEmail = p_recip.Address;
            if (!string.IsNullOrEmpty(p_ret_adrEmail))
                return true;
            Log.Add(LogLevel.ErreurControleable, "[Participant Outlook sans adresse]");
            return false;
        }

        internal bool ApplyToContact(claContact p_contact, ref ContactItem p_contactOut)
        {
            // Column 0 (claContact names) is the source and column 1 (ContactItem names) the
            // target, so every mapped field on the item is overwritten.
            return CopierContact(p_contact, typeof(claContact), 0, p_contactOut, typeof(ContactItem));
        }

        internal bool TryReadContact(ContactItem p_contactOut, ref claContact p_contact)
        {
            // The EntryID is copied first and stays set even if the field copy then fails; the
            // journal is cleared inside CopierContact, not here.
            p_contact.Id = p_contactOut.EntryID;
            return CopierContact(p_contactOut, typeof(ContactItem), 1, p_contact, typeof(claContact));
        }

        /// <summary>
        /// Lit une ligne de la table des contacts: l'identifiant, puis, si demandé, le contact
        /// lui-même.
        /// </summary>
        internal bool TryReadContactRow(Row p_ligne, ref claContact p_contact, bool p_idSeulement)
        {
            Log.Clear();
            try
            {
                // The row must come from a table that has an EntryID column; a missing column or a
                // non-string value throws and is logged.
                p_contact.Id = (string)p_ligne["EntryID"];
                if (p_idSeulement)
                    return true;
                // If the fetched item is not a contact, the cast throws and is logged here;
                // otherwise TryReadContact clears Log again and may log its own error.
                ContactItem v_contactOut = (ContactItem)m_application.Session.GetItemFromID(p_contact.Id, Type.Missing);
                return TryReadContact(v_contactOut, ref p_contact);
            }
            catch (System.Exception v_ex)
            {
                Log.Add(LogLevel.ErreurControleable, "[Lecture ligne contact Outlook] " + v_ex.Message);
                return false;
            }
        }

        private static eAgendaReponse Reponse(OlResponseStatus p_statut)
        {
            // Any status other than the three answered ones, such as none or organized, maps to
            // Non_repondu.
            switch (p_statut)
            {
                case OlResponseStatus.olResponseAccepted:
                    return eAgendaReponse.OUI;
                case OlResponseStatus.olResponseDeclined:
                    return eAgendaReponse.NON;
                case OlResponseStatus.olResponseTentative:
                    return eAgendaReponse.Peut_etre;
                default:
                    return eAgendaReponse.Non_repondu;
            }
        }

        /// <summary>Copie les champs de ChampsContact, pris dans la colonne p_colSource.</summary>
        private bool CopierContact(object p_source, Type p_typeSource, int p_colSource, object p_cible, Type p_typeCible)
        {
            Log.Clear();
            try
            {
                // Each table row names one field: the property in column p_colSource is read from
                // the source and the one in column 1 - p_colSource is written on the target; with
                // p_colSource 1, ContactItem.LastName is read and claContact.Nom is written.
                for (int v_cpt = 0; v_cpt < ChampsContact.GetLength(0); v_cpt++)
                {
                    object v_valeur = p_typeSource.GetProperty(ChampsContact[v_cpt, p_colSource]).GetValue(p_source, null);
                    // A null is written as an empty string, so an empty source field clears the
                    // target; a name with no matching property makes GetProperty return null and
                    // throw, and the fields copied before it stay copied.
                    p_typeCible.GetProperty(ChampsContact[v_cpt, 1 - p_colSource]).SetValue(p_cible, v_valeur ?? string.Empty, null);
                }
                return true;
            }
            catch (System.Exception v_ex)
            {
                Log.Add(LogLevel.ErreurControleable, "[Conversion contact Outlook] " + v_ex.Message);
                return false;
            }
        }
    }
}
