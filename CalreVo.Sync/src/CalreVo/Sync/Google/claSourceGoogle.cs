/*
 * Connects one user account to either Google Calendar or Google Contacts and performs
 * synchronisation operations on it: reading, creating, updating and cancelling events, and
 * reading, creating, updating and deleting contacts and contact groups. The service is fixed at
 * construction in CurrentService, and each public operation first checks that context through
 * ContexteEst, returning false or an empty list when it does not match. The expected order of
 * calls is: set the token folder, client name, id, secret and timeout, then call SeConnecter,
 * which authorises with OAuth and builds either m_gdSCService or m_cttRequest. Calendar lookups
 * and updates also need SetDatesHorizon, and contact writes and listings need
 * SetCurrentGroupeContact. Most public methods clear the shared journal m_messageLog on entry, so
 * MsgLog describes the latest call; library exceptions are caught and logged as a false result,
 * while bad arguments throw.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using CalreVo.Sync.General;
using CalreVo.Sync.Google;
using System.Threading;
using Google.GData.Client;
using Google.GData.Contacts;
using Google.GData.Extensions;
using Google.Apis.Util.Store;
using Google.Apis.Services;
using Google.Apis.Auth.OAuth2;
using Google.Apis.Calendar.v3;
using Google.Apis.Calendar.v3.Data;
using System.IO;
using System.Threading.Tasks;

namespace CalreVo.Sync.Google
{
	/// <summary>
	/// Implements the agenda, generic and contact sync interfaces; one instance serves a single
	/// service chosen by CurrentService, and the members for the other service stay unused for that
	/// instance.
	/// </summary>
	public class claSourceGoogle: ISourceSyncAgenda, ISourceSync, ISourceSyncContact
	{
		#region fields

		private const string c_pNomAppName = "google-api";
		private const string c_pNomAppNameContact = "google-api-contact";
		/// <summary>
		/// OAuth scope requested in InitCnxGoogle when the instance serves contacts; calendar
		/// instances use the Calendar scope from the library instead.
		/// </summary>
		private const string c_scopeContacts = "https://www.google.com/m8/feeds/";
		/// <summary>
		/// Date-only pattern used by PbRecupInstanceEvtRecurr to match all-day occurrences, whose
		/// original start is given as a date string rather than a date-time.
		/// </summary>
		public const string FORMAT_DATE_JOUR_ENTIER_GOOGLE = "yyyy-MM-dd";
		private readonly string m_adrEmailUser;
		/// <summary>
		/// Shared journal that every operation writes into; public methods clear it first, and
		/// converter logs are merged in with the += operator.
		/// </summary>
		private Journal m_messageLog;
		/// <summary>
		/// Set only by SeConnecter from the InitCnxGoogle result; PbVerifConnecte throws when it is
		/// false, and RevoquerAccesCompte refuses to revoke.
		/// </summary>
		private bool m_estConnecte;
		/// <summary>
		/// Credential kept after a successful InitCnxGoogle; RevoquerAccesCompte needs it to revoke
		/// the token.
		/// </summary>
		private global::Google.Apis.Auth.OAuth2.UserCredential m_userCredential;
		private global::Google.Apis.Calendar.v3.CalendarService m_gdSCService;
		private global::Google.Contacts.ContactsRequest m_cttRequest;

		/// <summary>
		/// Converter between library objects and the sync types; its Log holds the reason when a
		/// Try method returns false.
		/// </summary>
		private ContactCalendarSync m_objConvert;
		/// <summary>
		/// Calendar whose IdCalend is the target of every event list, insert and update request; it
		/// is only assigned by the constructors that take a claCalend.
		/// </summary>
		private claCalend m_claCalendActuel;
		/// <summary>
		/// Set to true in the constructor and exposed read-only through LiaisonEstDistante.
		/// </summary>
		private bool m_firstCall = false;
		/// <summary>
		/// Group that new contacts are filed into and listings are filtered by; while null,
		/// AjouterContact, ModifierContact and RecupererListContact return false.
		/// </summary>
		private claGroupeContact m_grpContactEnCours;

		/* Paramètres pour récupérer les événements de l'agenda */
		private DateTime m_dateDebHorizonUtcNonRecur;
		/// <summary>
		/// The four horizon bounds are UTC midnights set together by SetDatesHorizon; the
		/// non-recurring pair limits the standalone event query and the recurring pair limits the
		/// occurrence query.
		/// </summary>
		private DateTime m_dateFinHorizonUtcNonRecur;
		private DateTime m_dateDebHorizonUtcRecur;
		private DateTime m_dateFinHorizonUtcRecur;
		/// <summary>
		/// Acts as the flag that SetDatesHorizon has run: PbVerifDatesHorizon only tests this
		/// field, so calendar lookups and updates return false until it is true.
		/// </summary>
		private bool m_useLocalTimeForMaxDate;
		private eGoogleService m_cntxDeQuiSuisJe;
		private bool m_activerTraceMode;
		private string m_cheminStockageTokens;
		private string m_nomAppCli;
		private string m_idAppCli;
		private string m_secretAppCli;
		private int m_timeOutMsAuthUser;
		private string m_adrEmailCalend;
		/// <summary>
		/// Maps event types to calendar colour ids; an empty list disables colouring, and
		/// PbVerifListAttribCouleur rejects a list holding the same type twice.
		/// </summary>
		private List<claAttributEvtCouleurGoogle> m_listAttribCouleur;
		#endregion

		#region enum
		public enum eGoogleService
		{
			Calendar,
			Contact
		}
		#endregion

		#region properties
		public eGoogleService CurrentService
		{
			get
			{
				return m_cntxDeQuiSuisJe;
			}
			private set
			{
				m_cntxDeQuiSuisJe = value;
			}
		}

		public bool EnableTraceMode
		{
			get
			{
				return m_activerTraceMode;
			}

			set
			{
				m_activerTraceMode = value;
			}
		}

		/// <summary>
		/// Builds the report from the journal on each read, passing the trace flag so trace entries
		/// appear only in trace mode.
		/// </summary>
		public string MsgLog
		{
			get { return m_messageLog.BuildReport(true, EnableTraceMode); }
		}
		public bool LiaisonEstDistante
		{
			get { return m_firstCall; }
		}
		public string CheminStockageTokens
		{
			get { return m_cheminStockageTokens; }
			set { m_cheminStockageTokens = value; }
		}
		public string NomAppCli
		{
			get { return m_nomAppCli; }
			set { m_nomAppCli = value; }
		}
		public string IdAppCli
		{
			get { return m_idAppCli; }
			set { m_idAppCli = value; }
		}
		public string SecretAppCli
		{
			get { return m_secretAppCli; }
			set { m_secretAppCli = value; }
		}
		/// <summary>
		/// Temps imparti pour que les tokens se cérent (après il y a une error)
		/// </summary>
		public int TimeOutMsAuthUser
		{
			get { return m_timeOutMsAuthUser; }
			set { m_timeOutMsAuthUser = value; }
		}
		public string AdrEmailSync
		{
			get { return m_adrEmailUser; }
		}
		/// <summary>
		/// Address passed to the converter when reading events; the constructor sets it to the user
		/// address or to the calendar id, depending on the calendar kind.
		/// </summary>
		public string AdrEmailCalend
		{
			get { return m_adrEmailCalend; }
			internal set { m_adrEmailCalend = value; }
		}
		// Couleurs Google des types d'événements	
		public List<claAttributEvtCouleurGoogle> ListAttribCouleur
		{
			get { return m_listAttribCouleur; }
			set { m_listAttribCouleur = value; }
		}
		public claCalend CalendActuel
		{
			get { return m_claCalendActuel; }
		}
		#endregion

		#region initialisation
		/// <summary>
		/// Rejects an empty address as well as null, with ArgumentNullException; the calendar
		/// address starts equal to the user address and no connection is made here.
		/// </summary>
		public claSourceGoogle(string p_adrEmailGoogleUser, claSourceGoogle.eGoogleService p_service = eGoogleService.Calendar)
		{
			if (string.IsNullOrEmpty(p_adrEmailGoogleUser))
				throw new System.ArgumentNullException("Le paramètre p_adrEmailGoogleUser doit absolument être renseigné.");

			m_adrEmailUser = p_adrEmailGoogleUser;
			CurrentService = p_service;
			m_messageLog = new Journal();
			EnableTraceMode = false; 
			m_estConnecte = false;
			m_objConvert = new ContactCalendarSync();
			m_grpContactEnCours = null;
			m_firstCall = true;
			m_listAttribCouleur = new List<claAttributEvtCouleurGoogle>();
			m_useLocalTimeForMaxDate = false;
			AdrEmailCalend = p_adrEmailGoogleUser;
		}

		/// <summary>
		/// Same as the base constructor, plus the calendar that all event requests target; it
		/// throws on a null configuration.
		/// </summary>
		public claSourceGoogle(string p_adrEmailGoogleUser, claCalend p_calendConfig, eGoogleService p_service)
			: this(p_adrEmailGoogleUser, p_service)
		{
			if (p_calendConfig == null)
				throw new ArgumentNullException();

			m_claCalendActuel = p_calendConfig;

			// A calendar id that neither ends with the group-calendar suffix nor equals the user
			// address (compared case-insensitively) becomes AdrEmailCalend; a group calendar or
			// the user's own calendar keeps the user address.
			if (!p_calendConfig.IdCalend.ToLower().EndsWith("group.v.calendar.google.com") && p_calendConfig.IdCalend.ToLower() != p_adrEmailGoogleUser.ToLower())
				AdrEmailCalend = p_calendConfig.IdCalend;
			else
				AdrEmailCalend = p_adrEmailGoogleUser;
		}

		public claSourceGoogle(string p_adrEmailGoogleUser, claCalend p_calendConfig)
			: this(p_adrEmailGoogleUser, p_calendConfig, eGoogleService.Calendar)
		{
		}
		#endregion

		#region interface ISourceSyncAgenda

		/// <summary>
		/// Creates the event in the current calendar and writes the new ICalUID back into the
		/// caller's object, which is why it is passed by ref; the result is true only after the
		/// insert request succeeds.
		/// </summary>
		public bool AjouterEvt(ref CalendarEvent p_evt, bool p_envMailPartic)
		{
			string c_colorId;
			Event c_createdEvent;
			string c_msg;
			bool c_retOk = false;

			m_messageLog.Clear();
			if (p_evt == null)
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return c_retOk;

			// The colour list must hold distinct types before inserting, even when the event needs
			// no colour.
			if (!PbVerifListAttribCouleur())
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Il n'est pas possible de se connecter à Google Calendar.");
				return c_retOk;
			}

			try
			{
				// When conversion fails no request is sent, and the converter's log explains why.
				if (m_objConvert.TryBuildEvent(p_evt, out c_createdEvent))
				{
					// An empty colour list skips colouring altogether; a type with no mapping only
					// adds a warning, and the event is still inserted without a colour id.
					if (m_listAttribCouleur.Count > 0)
					{
						if (PbRet_RecupColorIdGoogleByTypeEvtOutlook(p_evt.TypeEvt, out c_colorId))
							c_createdEvent.ColorId = c_colorId;
						else
						{
							c_msg = string.Format("ATTENTION ! : Impossible de récupérer l'identifiant de la couleur pour le type d'événement {0}", p_evt.TypeEvt);
							m_messageLog.Add(LogLevel.EffacerApresSync, c_msg);
						}
					}

					// Uses the current calendar without calling PbVerifCalendAssigne, so a missing
					// calendar or connection surfaces as an exception that the catch below logs.
					EventsResource.InsertRequest c_insRequest = m_gdSCService.Events.Insert(c_createdEvent, m_claCalendActuel.IdCalend);

					// Only when asked are updates sent to all attendees; otherwise the request
					// keeps the library default.
					if (p_envMailPartic)
						c_insRequest.SendUpdates = EventsResource.InsertRequest.SendUpdatesEnum.All;
					c_createdEvent = c_insRequest.Execute();

					// Later lookups through PbRecupEvtFuturForUpdate search by this ICalUID, so
					// the caller must keep it.
					p_evt.ICalUid = c_createdEvent.ICalUID;
					c_retOk = true;
				}
				else
					m_messageLog += m_objConvert.Log;
			}
			catch (Exception ex)
			{
				c_retOk = false;
				m_messageLog.Add(LogLevel.ErreurControleable, "AjouterEvt - Erreur : " + ex.Message);
			}
			return c_retOk;
		}

		/// <summary>
		/// Ajoute un participant à un évènement et lui envoi un mail ou pas.
		/// On recherche l'évènement GOOGLE par l'UID ICal
		/// </summary>
		public bool AjouterParticEvt(string p_icalUIDOutlookEvt, string p_adrEmailPartic, bool p_envMailPartic)
		{
			Event c_eventToFind;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || string.IsNullOrEmpty(p_adrEmailPartic))
				throw new System.ArgumentNullException();
			if (!EmailValidator.IsValidEmail(p_adrEmailPartic))
				throw new System.ArgumentException("L'adresse du participant (" + p_adrEmailPartic + ") n'est pas une adresse mail valide.");

			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			// The horizon flag must be set even though the lookup itself does not use the horizon
			// dates.
			if (!PbVerifDatesHorizon())
				return false;

			try
			{
				c_eventToFind = null;
				if (PbRecupEvtFuturForUpdate(p_icalUIDOutlookEvt, out c_eventToFind))
				{
					// Ajout du participant dans l'événemnt récupéré
					if (PsRet_IndexPartic(c_eventToFind, p_adrEmailPartic) == -1)
					{
						EventAttendee c_nouvPartic = new EventAttendee();
						c_nouvPartic.Email = p_adrEmailPartic;
						// An event with no attendees has a null collection, so a new list is
						// created to hold the first participant.
						if (c_eventToFind.Attendees == null)
						{
							List<EventAttendee> c_nouvAttendees = new List<EventAttendee>();
							c_nouvAttendees.Add(c_nouvPartic);
							c_eventToFind.Attendees = c_nouvAttendees;
						}
						else
							c_eventToFind.Attendees.Add(c_nouvPartic);
						// Update sends the whole event back, replacing the stored version with the
						// fetched copy plus the new attendee.
						EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_eventToFind, m_claCalendActuel.IdCalend, c_eventToFind.Id);
						if (p_envMailPartic)
							c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
						c_updRequest.Execute();
						return true;
					}
					m_messageLog.Add(LogLevel.EffacerApresSync, "Synchronisation - le participant " + p_adrEmailPartic + " a été ajouté au RDV " + p_icalUIDOutlookEvt);
					return false;
				}
				else
				{
					m_messageLog.Add(LogLevel.ErreurControleable, "Synchronisation - Tentative d'ajout d'un participant à un RDV distant non trouvé : " + p_icalUIDOutlookEvt);
					return false;
				}
			}
			catch (Exception ex)
			{
				string c_msg = "Synchronisation - Erreur d'ajout du participant " + p_adrEmailPartic + " au RDV " + p_icalUIDOutlookEvt + " : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
				return false;
			}
		}

		/// <summary>
		/// Rewrites start and end of an existing event or occurrence, found by its ICalUid; the
		/// all-day flag decides how SetEventTimes fills the event times.
		/// </summary>
		public bool ModifierDatesDebFinEvt(CalendarEvent p_evtModifiee, bool p_envMailPartic)
		{
			string c_msg;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_evtModifiee.ICalUid))
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			try
			{
				Event c_evtGoogle;

				if (PbRecupEvtFuturForUpdate(p_evtModifiee.ICalUid, out c_evtGoogle))
				{
					// The converter fills the start and end fields on the fetched event in place,
					// so every other field is sent back unchanged by the update.
					m_objConvert.SetEventTimes(ref c_evtGoogle, p_evtModifiee.TouteJournee, p_evtModifiee.DateDebUtc, p_evtModifiee.DateFinUtc);
					EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_evtGoogle, m_claCalendActuel.IdCalend, c_evtGoogle.Id);
					if (p_envMailPartic)
						c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
					c_updRequest.Execute();
					return true;
				}
				else
				{
					c_msg = "Impossible de récupérer l'évènement GOOGLE avec l'IcalUID.";
					m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
					return false;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Something wrong : " + ex.Message);
				return false;
			}
		}

		/// <summary>
		/// Title, description and location changes all follow the same pattern: fetch the event or
		/// occurrence by UID, set one field, then send the whole event back with Update.
		/// </summary>
		public bool ModifierTitreEvt(string p_icalUID, DateTime p_dateDebUtc, string p_nouveauTitre, bool p_envMailPartic)
		{
			string c_msg;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUID) || string.IsNullOrEmpty(p_nouveauTitre))
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			try
			{
				Event c_evtGoogle;
				if (PbRecupEvtFuturForUpdate(p_icalUID, out c_evtGoogle))
				{
					c_evtGoogle.Summary = p_nouveauTitre;
					EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_evtGoogle, m_claCalendActuel.IdCalend, c_evtGoogle.Id);
					if (p_envMailPartic)
						c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
					c_updRequest.Execute();
					return true;
				}
				else
				{
					c_msg = "Impossible de récupérer l'évènement GOOGLE avec l'IcalUID.";
					m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
					return false;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Something wrong : " + ex.Message);
				return false;
			}
		}

		public bool ModifierDescriptionEvt(string p_icalUID, DateTime p_dateDebUtc, string p_nouvelleDescription, bool p_envMailPartic)
		{
			string c_msg;

			m_messageLog.Clear();
			// An empty description is rejected here, while ModifierLieuEvt below accepts an empty
			// location.
			if (string.IsNullOrEmpty(p_icalUID) || string.IsNullOrEmpty(p_nouvelleDescription))
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			try
			{
				Event c_evtGoogle;
				if (PbRecupEvtFuturForUpdate(p_icalUID, out c_evtGoogle))
				{
					c_evtGoogle.Description = p_nouvelleDescription;
					EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_evtGoogle, m_claCalendActuel.IdCalend, c_evtGoogle.Id);
					if (p_envMailPartic)
						c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
					c_updRequest.Execute();
					return true;
				}
				else
				{
					c_msg = "Impossible de récupérer l'évènement GOOGLE avec l'IcalUID.";
					m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
					return false;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Something wrong : " + ex.Message);
				return false;
			}
		}

		public bool ModifierLieuEvt(string p_icalUID, DateTime p_dateDebUtc, string p_nouveauLieu, bool p_envMailPartic)
		{
			string c_msg;

			m_messageLog.Clear();
			// Only null is rejected, so an empty string clears the location.
			if (string.IsNullOrEmpty(p_icalUID) || p_nouveauLieu == null)
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			try
			{
				Event c_evtGoogle;
				if (PbRecupEvtFuturForUpdate(p_icalUID, out c_evtGoogle))
				{
					c_evtGoogle.Location = p_nouveauLieu;
					EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_evtGoogle, m_claCalendActuel.IdCalend, c_evtGoogle.Id);
					if (p_envMailPartic)
						c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
					c_updRequest.Execute();
					return true;
				}
				else
				{
					c_msg = "Impossible de récupérer l'évènement GOOGLE avec l'IcalUID.";
					m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
					return false;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Something wrong : " + ex.Message);
				return false;
			}
		}

		/// <summary>
		/// Sets the sync user's own response on an event; the user is found among the attendees by
		/// m_adrEmailUser, not by AdrEmailCalend.
		/// </summary>
		public bool ModifierStatutReponseUserSync(string p_icalUID, eAgendaReponse p_nouvStatutReponsePartic, bool p_envMailPartic)
		{
			Event c_evtGoogle;
			EventsResource.UpdateRequest c_updRequest;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUID))
				throw new System.ArgumentNullException();
			// Only a real answer may be sent; the two statuses meaning no answer throw
			// ArgumentException.
			if (p_nouvStatutReponsePartic == eAgendaReponse.Aucun || p_nouvStatutReponsePartic == eAgendaReponse.Non_repondu)
				throw new System.ArgumentException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			try
			{
				if (PbRecupEvtFuturForUpdate(p_icalUID, out c_evtGoogle))
				{
					int currentIndex = PsRet_IndexPartic(c_evtGoogle, m_adrEmailUser);
					if (currentIndex != -1)
					{
						// Turns the enum into the response label the calendar API expects before
						// it is written on the attendee.
						string c_nouvStatut = m_objConvert.ResponseLabel(p_nouvStatutReponsePartic);
						c_evtGoogle.Attendees[currentIndex].ResponseStatus = c_nouvStatut;

						c_updRequest = m_gdSCService.Events.Update(c_evtGoogle, m_claCalendActuel.IdCalend, c_evtGoogle.Id);
						if (p_envMailPartic)
							c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;

						c_updRequest.Execute();
						return true;
					}
					// Reached when the event exists but the sync user is not among its attendees.
					m_messageLog.Add(LogLevel.ErreurControleable, "Synchronisation - L'évènement Google ID_ICAL : " + p_icalUID + " n'a pas été trouvé");
					return false;
				}
				m_messageLog.Add(LogLevel.ErreurControleable, "Synchronisation - Impossible de récupérer l'évènement Google.");
				return false;
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Something wrong : " + ex.Message);
				return false;
			}
		}
		
		/// <summary>
		/// Changer le type d'un événement existant.
		/// Les types exclusifs sont seulement matérialisés par des couleurs Google Calendar 
		/// </summary>
		public bool ModifierTypeEvt(string p_icalUID, DateTime p_dateDebUtc, eTypeEvt p_nouvTypeEvt)
		{
			string c_msg;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUID))
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;
			if (!PbVerifDatesHorizon())
				return false;
			// A colour list that maps the same type twice is refused before any lookup.
			if (!PbVerifListAttribCouleur())
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "ModifierTypeEvt - Vous devez utiliser la méthode RecupererListCalend avant d'appeler cette méthode !");
				return false;
			}

			if (CalendarEvent.EstRecurrentParId(p_icalUID))
			{
				// Mise à jour d'une série
				Event c_seriesMast;
				List<Event> c_exceptions;
				Tuple<string, DateTime> c_dataIdRecurr;

				// Splits the recurring id into the series UID and the occurrence start; only the
				// UID is needed to load the series.
				CalendarEvent.DecomposeUidRecurr(p_icalUID, out c_dataIdRecurr);
				// A series with no master event, or a failed query, gives false without a log
				// entry.
				if (!PbRecupSerieEvts(c_dataIdRecurr.Item1, out c_seriesMast, out c_exceptions) || c_seriesMast == null)
					return false;
				return PbMajColorIdEvt(c_seriesMast, p_nouvTypeEvt);
			}

			Event c_evtGoogMaj;
			if (PbRecupEvtFuturForUpdate(p_icalUID, out c_evtGoogMaj))
			{
				return PbMajColorIdEvt(c_evtGoogMaj, p_nouvTypeEvt);
			}
			else
			{
				c_msg = "ModifierTypeEvt - Impossible de récupérer l'évènement GOOGLE avec l'IcalUID.";
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
				return false;
			}
		}

		/// <summary>
		/// Sets the colour id and sends a full update without attendee notification; a type with no
		/// colour mapping fails before any request.
		/// </summary>
		bool PbMajColorIdEvt(Event p_evtGoogleAMaj, eTypeEvt p_nouvTypeEvt)
		{
			string c_msg;
			string c_colorId;

			if (!PbRet_RecupColorIdGoogleByTypeEvtOutlook(p_nouvTypeEvt, out c_colorId))
			{
				c_msg = string.Format("Impossible de récupérer l'identifiant de la couleur pour le type d'événement {0}", p_nouvTypeEvt);
				m_messageLog.Add(LogLevel.EffacerApresSync, c_msg);
				return false;
			}

			try
			{
				p_evtGoogleAMaj.ColorId = c_colorId;
				m_gdSCService.Events.Update(p_evtGoogleAMaj, m_claCalendActuel.IdCalend, p_evtGoogleAMaj.Id).Execute();
				return true;
			}
			catch (Exception e)
			{
				c_msg = "PbMajColorIdEvt - " + string.Format("La mise à jour de l'événement {0} ({1}) a échoué : {2}", p_evtGoogleAMaj.Summary, p_evtGoogleAMaj.Start, e.Message);
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
				return false;
			}
		}

		/// <summary>
		/// Rechercher l'id de la couleur google selon le nom du type d'événement standard Outlook
		/// </summary>
		bool PbRet_RecupColorIdGoogleByTypeEvtOutlook(eTypeEvt p_TypeEvtRecherche, out string p_ret_ColorId)
		{
			claAttributEvtCouleurGoogle c_CouleurTrv;

			p_ret_ColorId = null;
			// Takes the first mapping for the type; PbVerifListAttribCouleur ensures there is at
			// most one when callers check it first.
			c_CouleurTrv = ListAttribCouleur.Find(a => a.TypeEvt == p_TypeEvtRecherche);
			if (c_CouleurTrv == null)
				return false;

			// The colour id is the enum's integer value as text; for example, a colour whose
			// underlying value is 5 gives "5".
			p_ret_ColorId = ((int)c_CouleurTrv.CouleurGoogle).ToString();
			return true;
		}

		/// <summary>
		/// Returns the index of the first attendee whose address matches exactly, or -1 when there
		/// is no match or no attendee collection.
		/// </summary>
		private int PsRet_IndexPartic(Event p_evt, string p_adrEmailPartic)
		{
			if (p_evt.Attendees == null)
				return -1;

			for (int c_idx = 0; c_idx < p_evt.Attendees.Count; c_idx++)
			{
				if (p_evt.Attendees[c_idx].Email == p_adrEmailPartic)
					return c_idx;
			}
			return -1;
		}

		/// <summary>
		/// Cancels a non-recurring event by UID; occurrence ids are refused, so a series must be
		/// cancelled through its master UID.
		/// </summary>
		public bool SupprimerEvt(string p_icalUIDEvt, bool p_envMailPartic)
		{
			string c_msg;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUIDEvt))
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			if (CalendarEvent.EstRecurrentParId(p_icalUIDEvt))
			{
				c_msg = "SupprimerEvt - L'identifiant pour Google doit être le Master et pas l'inst seule, laquelle sera trouvée par le référentiel.";
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
				return false;
			}

			Event c_evtGoogle;
			try
			{
				if (PbRecupEvtFuturForUpdate(p_icalUIDEvt, out c_evtGoogle))
				{
					// The event is cancelled by setting its status and updating, not by a delete
					// request, so attendees can be notified through SendUpdates.
					c_evtGoogle.Status = "cancelled";
					EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_evtGoogle, m_claCalendActuel.IdCalend, c_evtGoogle.Id);
					if (p_envMailPartic)
						c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
					c_updRequest.Execute();
					return true;
				}
				else
				{
					c_msg = "L'événement d'UID ICAL " + p_icalUIDEvt + " n'existe pas.";
					m_messageLog.Add(LogLevel.EffacerApresSync, c_msg);
					return false;
				}
			}
			catch (Exception ex)
			{
				c_msg = "Impossible de supprimer l'évènement avec l'ICal UID : " + p_icalUIDEvt + Environment.NewLine + "Détail : " + ex.Message;
				m_messageLog.Add(LogLevel.EffacerApresSync, c_msg);
				return false;
			}
		}

		/// <summary>
		/// Removes one attendee and saves the event; when the address is not an attendee the
		/// unchanged event is still updated and the result is true.
		/// </summary>
		public bool SupprimerParticEvt(string p_icalUIDOutlookEvt, string p_adrEmailPartic, bool p_envMailPartic)
		{
			string c_msg;
			bool c_retOk = false;

			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUIDOutlookEvt) || string.IsNullOrEmpty(p_adrEmailPartic))
				throw new System.ArgumentNullException();
			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			Event c_eventToFind;
			try
			{
				if (!PbRecupEvtFuturForUpdate(p_icalUIDOutlookEvt, out c_eventToFind))
				{
					m_messageLog.Add(LogLevel.ErreurControleable, "Evènement introuvable ...");
					return false;
				}

				int c_indexAttendee = PsRet_IndexPartic(c_eventToFind, p_adrEmailPartic);
				// The index comes from PsRet_IndexPartic, so the removal is case-sensitive and
				// only the first match is removed.
				if (c_indexAttendee != -1)
					c_eventToFind.Attendees.RemoveAt(c_indexAttendee);
				EventsResource.UpdateRequest c_updRequest = m_gdSCService.Events.Update(c_eventToFind, m_claCalendActuel.IdCalend, c_eventToFind.Id);
				if (p_envMailPartic)
					c_updRequest.SendUpdates = EventsResource.UpdateRequest.SendUpdatesEnum.All;
				c_updRequest.Execute();
				c_retOk = true;
			}
			catch (Exception ex)
			{
				c_msg = "Synchronisation - erreur de suppression de RDV ou de participant : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}

		/// <summary>
		/// Lists the account's calendars; entries the converter rejects are left out and their
		/// reasons are merged into the journal.
		/// </summary>
		public List<claCalend> RecupererListCalend(string p_idCompteMail = null)
		{
			List<claCalend> c_retCalendlist = new List<claCalend>();
			m_messageLog.Clear();

			if (!ContexteEst(eGoogleService.Calendar))
				return c_retCalendlist;

			// Throws, outside the try block, when not connected, so this call propagates the
			// exception instead of returning an empty list.
			PbVerifConnecte();

			try
			{
				IList<CalendarListEntry> c_calendarList = m_gdSCService.CalendarList.List().Execute().Items;
				foreach (CalendarListEntry googleCalendarItem in c_calendarList)
				{
					claCalend c_curCalendTrv;
					if (m_objConvert.TryReadCalendar(googleCalendarItem, out c_curCalendTrv))
						c_retCalendlist.Add(c_curCalendTrv);
					else
						m_messageLog += m_objConvert.Log;
				}
			}
			catch (Exception ex)
			{
				string c_msg = "RecupererCalendrierListe - Something wrong : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
				// On failure the partly filled list is cleared, so callers see either the full
				// list or none.
				c_retCalendlist.Clear();
			}

			return c_retCalendlist;
		}

		/// <summary>
		/// Returns the standalone events in the non-recurring horizon and, when asked, the
		/// occurrences of series in the recurring horizon; p_ret_nbErrConv counts events the
		/// converter rejected.
		/// </summary>
		public bool RecupererListEvt(bool p_rechRecur, out List<CalendarEvent> p_ret_listEvt, out int p_ret_nbErrConv)
		{
			List<CalendarEvent> c_listEvtRecurrDev, c_listEvtNorm;
			int c_NbErrConv, c_NbErrConvRecurInst;
			bool c_EvtsNormTrv, c_EvtsRecurInstTrv;

			p_ret_nbErrConv = 0;
			p_ret_listEvt = new List<CalendarEvent>();
			c_listEvtNorm = new List<CalendarEvent>();
			c_NbErrConv = c_NbErrConvRecurInst = 0;
			c_EvtsNormTrv = c_EvtsRecurInstTrv = false;
			c_listEvtRecurrDev = new List<CalendarEvent>();
			m_messageLog.Clear();

			if (!ContexteEst(eGoogleService.Calendar))
				return false;

			if (!PbVerifDatesHorizon())
				return false;

			// Both checks throw when no connection or calendar is set, unlike the horizon check,
			// which returns false.
			PbVerifConnecte();
			PbVerifCalendAssigne();

			// The recurring query runs only when the first query succeeded and occurrences were
			// requested.
			c_EvtsNormTrv = PbRecupererPlageEvt(m_dateDebHorizonUtcNonRecur, m_dateFinHorizonUtcNonRecur, false, out c_listEvtNorm, out c_NbErrConv);
			if (c_EvtsNormTrv && p_rechRecur)
				c_EvtsRecurInstTrv = PbRecupererPlageEvt(m_dateDebHorizonUtcRecur, m_dateFinHorizonUtcRecur, true, out c_listEvtRecurrDev, out c_NbErrConvRecurInst);

			if (c_EvtsNormTrv && p_rechRecur && c_EvtsRecurInstTrv)
			{
				p_ret_listEvt.Clear();
				// Both lists are concatenated into a new list, standalone events first and
				// occurrences after, and both error counts are added.
				p_ret_listEvt = System.Linq.Enumerable.ToList(System.Linq.Enumerable.Concat(System.Linq.Enumerable.Concat(p_ret_listEvt, c_listEvtNorm), c_listEvtRecurrDev));
				p_ret_nbErrConv = c_NbErrConv + c_NbErrConvRecurInst;
				return true;
			}

			// For example, when occurrences were requested but their query failed, this returns
			// false and drops the standalone events; without a request for occurrences, the
			// standalone result alone is returned.
			if (!c_EvtsNormTrv || p_rechRecur)
				return false;

			p_ret_listEvt = c_listEvtNorm;
			p_ret_nbErrConv = c_NbErrConv;
			return true;
		}

		/// <summary>
		/// One list query over a window, with its results filtered to either standalone events or
		/// occurrences of series, each converted; it is true when every page was read, even if some
		/// conversions failed.
		/// </summary>
		bool PbRecupererPlageEvt(DateTime p_debDateHorizon, DateTime p_finDateHorizon, bool p_estCalendrierRecurr, out List<CalendarEvent> p_ret_listEvt, out int p_ret_nbErrConv)
		{
			bool c_retOk = false;

			p_ret_listEvt = new List<CalendarEvent>();
			p_ret_nbErrConv = 0;
			try
			{
				EventsResource.ListRequest c_request = m_gdSCService.Events.List(m_claCalendActuel.IdCalend);

				// Paramètres du résultat attendu
				c_request.TimeMin = p_debDateHorizon;
				// The end bound is a midnight and TimeMax excludes it, so one day is added; an end
				// at midnight of day D keeps the events that happen on day D.
				c_request.TimeMax = p_finDateHorizon.AddDays(1); // ajout du lendemain
				c_request.SingleEvents = true; // Les events récurrents sont calculées pour avoir une liste à plat
				// Times in the response are expressed in this time zone.
				c_request.TimeZone = "Europe/Paris";

				Events c_agendaEvts = c_request.Execute();
				List<Event> c_listEvtsPages = new List<Event>(c_agendaEvts.Items);
				// Every page is read by following NextPageToken before filtering, so large
				// calendars are read in full.
				while (!string.IsNullOrEmpty(c_agendaEvts.NextPageToken))
				{
					c_request.PageToken = c_agendaEvts.NextPageToken;
					c_agendaEvts = c_request.Execute();
					c_listEvtsPages.AddRange(c_agendaEvts.Items);
				}

				foreach (Event c_curEvt in c_listEvtsPages)
				{
					// With SingleEvents set, occurrences carry RecurringEventId; the recurring
					// pass keeps only those, and the standalone pass drops them.
					if (p_estCalendrierRecurr && string.IsNullOrEmpty(c_curEvt.RecurringEventId)) { continue; }
					if (!p_estCalendrierRecurr && !string.IsNullOrEmpty(c_curEvt.RecurringEventId)) { continue; }

					CalendarEvent c_evtTmp;
					// Events are read as seen by AdrEmailCalend, the calendar's owner address.
					if (m_objConvert.TryReadEvent(AdrEmailCalend, c_curEvt, out c_evtTmp))
						p_ret_listEvt.Add(c_evtTmp);
					else
					{
						m_messageLog += m_objConvert.Log;
						p_ret_nbErrConv++;
					}
				}

				c_retOk = true;
			}
			catch (Exception ex)
			{
				c_retOk = false;
				string c_msg = string.Empty;
				if (p_estCalendrierRecurr)
					c_msg = "PbRecupererPlageEvt (récurrents) - Something wrong : " + ex.Message;
				else
					c_msg = "PbRecupererPlageEvt - Something wrong : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}

		/// <summary>
		/// Stores the four horizon bounds, which must be UTC with a zero time of day, and marks the
		/// horizon as set; it never returns false, and invalid input throws ArgumentException.
		/// </summary>
		public bool SetDatesHorizon(
			DateTime p_dateDebHorizonUtcNonRecur,
			DateTime p_dateFinHorizonUtcNonRecur,
			DateTime p_dateDebHorizonUtcRecur,
			DateTime p_dateFinHorizonUtcRecur)
		{
			if (p_dateDebHorizonUtcNonRecur.Kind != DateTimeKind.Utc ||
				p_dateFinHorizonUtcNonRecur.Kind != DateTimeKind.Utc ||
				p_dateDebHorizonUtcRecur.Kind != DateTimeKind.Utc ||
				p_dateFinHorizonUtcRecur.Kind != DateTimeKind.Utc)
			{
				throw new ArgumentException("Dates must be in UTC");
			}

			// Any time part above zero seconds is refused, so each bound is a whole UTC day.
			if (p_dateDebHorizonUtcNonRecur.TimeOfDay.TotalSeconds > 0 ||
				p_dateFinHorizonUtcNonRecur.TimeOfDay.TotalSeconds > 0 ||
				p_dateDebHorizonUtcRecur.TimeOfDay.TotalSeconds > 0 ||
				p_dateFinHorizonUtcRecur.TimeOfDay.TotalSeconds > 0)
			{
				throw new ArgumentException("Time informations are not managed");
			}

			m_dateDebHorizonUtcNonRecur = p_dateDebHorizonUtcNonRecur;
			m_dateFinHorizonUtcNonRecur = p_dateFinHorizonUtcNonRecur;
			m_dateDebHorizonUtcRecur = p_dateDebHorizonUtcRecur;
			m_dateFinHorizonUtcRecur = p_dateFinHorizonUtcRecur;
			m_useLocalTimeForMaxDate = true;
			return true;
		}

		/// <summary>
		/// Checks the connection settings and then authorises; in non-interactive mode it fails
		/// fast when no token has been stored yet.
		/// </summary>
		public bool SeConnecter(bool p_estModeInteractif)
		{
			bool c_retOk = false;

			m_messageLog.Clear();
			if (!PbVerifParamsConnexion())
				return c_retOk;

			c_retOk = InitCnxGoogle(p_estModeInteractif);
			// The connected flag follows the latest attempt, so a failed reconnect also blocks
			// calls that check PbVerifConnecte.
			m_estConnecte = c_retOk;
			return c_retOk;
		}

		/// <summary>
		/// Revokes the stored token of the current credential; it needs a prior successful
		/// connection and reports the outcome only through the journal.
		/// </summary>
		public void RevoquerAccesCompte()
		{
			m_messageLog.Clear();
			PbVerifParamsConnexion();
			PsRet_RecupRepertoireStockageSToken();

			if (!m_estConnecte || m_userCredential == null)
			{
				m_messageLog.Add(LogLevel.EffacerApresSync, "Action inutile : vous n'étiez pas connecté.");
				return;
			}

			m_messageLog.Add(LogLevel.EffacerApresSync, "Vous allez révoquer une autorisation d'accès");
			// Blocks on the asynchronous revoke until it completes.
			if (m_userCredential.RevokeTokenAsync(CancellationToken.None).Result)
				m_messageLog.Add(LogLevel.EffacerApresSync, "Autorisation révoquée avec succès. Pour commencer une nouvelle autorisation relancez l'appplication");
			else
				m_messageLog.Add(LogLevel.EffacerApresSync, "Problème de révocation. Pour commencer une nouvelle autorisation relancez l'appplication");
		}

		/// <summary>
		/// Calendar and contact tokens are kept in separate subfolders of CheminStockageTokens, so
		/// each service has its own authorisation.
		/// </summary>
		private string PsRet_RecupRepertoireStockageSToken()
		{
			string c_repName = string.Empty;
			switch (CurrentService)
			{
				case eGoogleService.Calendar:
					c_repName = "googleCalToken";
					break;
				case eGoogleService.Contact:
					c_repName = "googleCtcToken";
					break;
			}
			return Path.Combine(CheminStockageTokens, c_repName);
		}
		#endregion

		#region SuppEvt
		/// <summary>
		/// Fetches one event or occurrence by UID and converts it; false means not found or not
		/// convertible, with the reason in the journal.
		/// </summary>
		public bool RecupererEvtByIcalUid(string p_icalUid, out CalendarEvent p_ret_claEvt)
		{
			Event c_evtGoogle;

			c_evtGoogle = null;
			p_ret_claEvt = null;
			m_messageLog.Clear();
			if (string.IsNullOrEmpty(p_icalUid))
				throw new System.ArgumentNullException("Le paramètre p_icalUid ne peut pas être null");
			if (!ContexteEst(eGoogleService.Calendar))
				return false;
			if (!PbVerifDatesHorizon())
				return false;

			if (!PbRecupEvtFuturForUpdate(p_icalUid, out c_evtGoogle))
			{
				return false;
			}
			else
			{
				if (m_objConvert.TryReadEvent(AdrEmailCalend, c_evtGoogle, out p_ret_claEvt))
				{
					return true;
				}
				else
				{
					m_messageLog += m_objConvert.Log;
					p_ret_claEvt = null;
					return false;
				}
			}
		}
		#endregion

		#region InitConnexitéGoogle

		/// <summary>
		/// Récupération d'un événement Google : occurrence d'une série ou événement simple
		/// </summary>
		bool PbRecupEvtFuturForUpdate(string p_icalUIDEvt, out Event p_evt)
		{
			p_evt = null;
			if (CalendarEvent.EstRecurrentParId(p_icalUIDEvt))
				return PbRecupInstanceEvtRecurr(p_icalUIDEvt, out p_evt);

			// Traitement d'un évènement classique
			return PbRecupEvtSurGoogle(p_icalUIDEvt, out p_evt);
		}

		/// <summary>
		/// Attention : l'UID ICAL IDENTIFIE LE MASTER ET pas l'occurence isolée
		/// </summary>
		private bool PbRecupEvtSurGoogle(string p_evtUID, out Event p_ggleEvt)
		{
			bool c_retOk = false;

			p_ggleEvt = null;
			try
			{
				EventsResource.ListRequest c_request = m_gdSCService.Events.List(m_claCalendActuel.IdCalend);
				c_request.ICalUID = p_evtUID;
				Events c_retEvts = c_request.Execute();

				if (c_retEvts != null && c_retEvts.Items.Count == 1)
				{
					p_ggleEvt = c_retEvts.Items[0];
					c_retOk = true;
				}
			}
			catch (Exception ex)
			{
				c_retOk = false;
				string c_msg = "RecupererEvtByIcalUid - Something wrong : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}

		/// <summary>
		/// Finds one occurrence of a series by matching its original start against the start
		/// encoded in the recurring id; false when the id does not split or no occurrence matches.
		/// </summary>
		private bool PbRecupInstanceEvtRecurr(string p_icalUIDEvt, out Event p_evt)
		{
			string c_msg;
			bool c_retOk = false;
			Tuple<string, DateTime> c_dataIdRecurr;

			p_evt = null;
			if (!CalendarEvent.DecomposeUidRecurr(p_icalUIDEvt, out c_dataIdRecurr))
				return c_retOk;

			// Removes the domain suffix from the UID so the series UID can be used as the event id
			// that the instances request expects.
			string c_idSerie = c_dataIdRecurr.Item1.Replace("@google.com", "");
			DateTime c_debDateDebUtc = c_dataIdRecurr.Item2;

			try
			{
				EventsResource.InstancesRequest c_instRequest = m_gdSCService.Events.Instances(m_claCalendActuel.IdCalend, c_idSerie);
				Events c_instances = c_instRequest.Execute();
				if (c_instances != null)
				{
					List<Event> c_listInst = new List<Event>(c_instances.Items);
					// All pages of instances are gathered before matching, since the wanted
					// occurrence may be on any page.
					while (!string.IsNullOrEmpty(c_instances.NextPageToken))
					{
						c_instRequest.PageToken = c_instances.NextPageToken;
						c_instances = c_instRequest.Execute();
						c_listInst.AddRange(c_instances.Items);
					}
					foreach (Event c_inst in c_listInst)
					{
						// A timed occurrence must match the encoded start exactly once converted
						// to UTC, seconds included; a mismatch skips to the next instance without
						// trying the date test.
						if (c_inst.OriginalStartTime.DateTime.HasValue)
						{
							if (c_inst.OriginalStartTime.DateTime.Value.ToUniversalTime() != c_debDateDebUtc)
								continue;
							p_evt = c_inst;
							c_retOk = true;
							break;
						}

						// All-day occurrences carry only a date, compared as text; for example, an
						// encoded start at midnight UTC of day D matches an occurrence whose
						// original date is day D in yyyy-MM-dd form.
						string c_dateJour = c_debDateDebUtc.ToString(FORMAT_DATE_JOUR_ENTIER_GOOGLE);
						if (c_inst.OriginalStartTime.Date == c_dateJour)
						{
							p_evt = c_inst;
							c_retOk = true;
							break;
						}
					}
				}
			}
			catch (Exception ex)
			{
				c_retOk = false;
				c_msg = "PbRecupInstanceEvtRecurr - Impossible de récupérer l'occurrence " + p_icalUIDEvt + " : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}

		/// <summary>
		/// Loads a series without expansion: entries holding recurrence rules are taken as the
		/// master, and the others as modified occurrences.
		/// </summary>
		bool PbRecupSerieEvts(string p_evtUID, out Event p_evtMaitreTrvInCalend, out List<Event> p_evtsExceptionsSerie)
		{
			bool c_retOk = false;

			p_evtMaitreTrvInCalend = null;
			p_evtsExceptionsSerie = new List<Event>();
			try
			{
				EventsResource.ListRequest c_request = m_gdSCService.Events.List(m_claCalendActuel.IdCalend);
				c_request.ICalUID = p_evtUID;
				c_request.SingleEvents = false;
				Events c_retEvts = c_request.Execute();

				if (c_retEvts != null && c_retEvts.Items.Count >= 1)
				{
					foreach (Event c_evt in c_retEvts.Items)
					{
						// If several entries hold recurrence rules, the last one read becomes the
						// master.
						if (c_evt.Recurrence != null && c_evt.Recurrence.Count >= 1)
							p_evtMaitreTrvInCalend = c_evt;
						else
							p_evtsExceptionsSerie.Add(c_evt);
					}
					c_retOk = true;
				}
			}
			catch (Exception ex)
			{
				c_retOk = false;
				string c_msg = "PbRecupSerieEvts - Something wrong : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}
		#endregion

		#region Mainstream

		/// <summary>
		/// Authorises the user, verifies the token with a refresh or a test call, and then builds
		/// the client for the current service; the credential is kept only when all of this
		/// succeeds.
		/// </summary>
		private bool InitCnxGoogle(bool p_estModeInteractif)
		{
			bool c_retOk = false;
			bool c_authOk = false;
			bool c_accesOk = false;
			UserCredential c_userCredential = null;

			try
			{
				string c_retFlux = PsRet_RecupRepertoireStockageSToken();

				// Without interaction, a missing or empty token folder means authorisation was
				// never completed, so no prompt is opened and the result is false.
				if (!p_estModeInteractif)
				{
					// Les tokens n'ont jamais été validés
					if (!Directory.Exists(c_retFlux) || Directory.GetFiles(c_retFlux).Length == 0)
						return false;
				}

				// A single scope is requested, matching CurrentService.
				string[] c_scopes = new string[1];

				switch (CurrentService)
				{
					case eGoogleService.Calendar:
						c_scopes[0] = CalendarService.Scope.Calendar;
						break;
					case eGoogleService.Contact:
						c_scopes[0] = c_scopeContacts;
						break;
				}

				// On provoque la connexion
				Task<UserCredential> autTask = AuthorizationBroker.AuthorizeWithLoginHintAsync(
				   new ClientSecrets
				   {
					   ClientId = IdAppCli,
					   ClientSecret = SecretAppCli
				   },
					c_scopes,
					m_adrEmailUser, CancellationToken.None,
					new FileDataStore(c_retFlux, false));

				// Waits for the authorisation at most TimeOutMsAuthUser milliseconds; on timeout
				// the pending task is left running and its result is ignored.
				if (Task.WhenAny(autTask, Task.Delay(TimeOutMsAuthUser)).Result != autTask)
				{
					m_messageLog.Add(LogLevel.EffacerApresSync, "InitCnxGoogleCalendar - NE PEUT PAS RECUPERER UN TOKEN VALIDE. Appuyer sur STOP ou PAUSE sur votre débugger !!!");
					c_authOk = false;
				}
				else
				{
					c_userCredential = autTask.Result;
					c_authOk = true;
				}

				// An expired token is refreshed, and a successful refresh counts as access without
				// a test call.
				if (c_authOk && c_userCredential.Token.IsExpired(c_userCredential.Flow.Clock))
				{
					m_messageLog.Add(LogLevel.EffacerApresSync, "It is the first time that we tried a try on Google");

					if (c_userCredential.RefreshTokenAsync(CancellationToken.None).Result)
					{
						m_messageLog.Add(LogLevel.EffacerApresSync, "The first try to Google calendar is successfull. we need to try a second time");
						c_accesOk = true;
					}
					else
					{
						m_messageLog.Add(LogLevel.ErreurControleable, "Cannot access to the user Google Calendar after the first time. (Is the user connected to Google website ?)");
						c_accesOk = false;
					}
				}
				else if (c_authOk)
				{
					m_messageLog.Add(LogLevel.EffacerApresSync, "Second try to google calendar was successfull");
					switch (CurrentService)
					{
						case eGoogleService.Calendar:
							c_accesOk = PbTestAccesCalendar(c_userCredential);
							break;
						case eGoogleService.Contact:
							c_accesOk = PbTestAccesContact(c_userCredential);
							break;
					}
				}
			}
			catch (Exception googleEx)
			{
				string c_msg = "InitCnxGoogleCalendar - Something wrong : " + googleEx.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
				c_accesOk = false;
			}

			// On failure no client is built and m_userCredential keeps its earlier value.
			if (!c_accesOk)
				return c_retOk;

			switch (CurrentService)
			{
				case eGoogleService.Calendar:
					// Create Google Calendar API service.
					m_gdSCService = new CalendarService(new BaseClientService.Initializer()
					{
						HttpClientInitializer = c_userCredential,
						ApplicationName = NomAppCli
					});
					break;
				case eGoogleService.Contact:
					// The contacts client receives the access token string as it is at this
					// moment, not the credential object.
					global::Google.GData.Client.RequestSettings c_rSetting = new global::Google.GData.Client.RequestSettings(NomAppCli, c_userCredential.Token.AccessToken);
					m_cttRequest = new global::Google.Contacts.ContactsRequest(c_rSetting);
					break;
			}
			c_retOk = true;
			m_userCredential = c_userCredential;

			return c_retOk;
		}

		/// <summary>
		/// Throws after logging when SeConnecter has not succeeded; it returns true otherwise,
		/// never false.
		/// </summary>
		private bool PbVerifConnecte()
		{
			if (m_estConnecte)
				return true;

			string c_msg = "Non connecté : appelez SeConnecter avant cette méthode.";
			m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			throw new Exception(c_msg);
		}

		private bool PbVerifCalendAssigne()
		{
			if (m_claCalendActuel != null)
				return true;

			string c_msg = "Assignez un calendrier avant d'appeler cette méthode.";
			m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			throw new Exception(c_msg);
		}

		/// <summary>
		/// Requires an existing token folder, the client name, id and secret, and a positive
		/// timeout; otherwise it logs and returns false.
		/// </summary>
		private bool PbVerifParamsConnexion()
		{
			if (!string.IsNullOrEmpty(CheminStockageTokens) &&
				Directory.Exists(CheminStockageTokens) &&
				!string.IsNullOrEmpty(NomAppCli) &&
				!string.IsNullOrEmpty(IdAppCli) &&
				!string.IsNullOrEmpty(SecretAppCli) &&
				TimeOutMsAuthUser > 0)
				return true;

			m_messageLog.Add(LogLevel.ErreurControleable, "Paramètres de connexion incomplets (répertoire des jetons, application cliente ou délai d'authentification).");
			return false;
		}

		/// <summary>
		/// Valid when empty or when every entry has a distinct type; for example, three entries
		/// with types A, B and A give 3 entries against 2 types, so false.
		/// </summary>
		private bool PbVerifListAttribCouleur()
		{
			int c_nbAttrib = System.Linq.Enumerable.Count(ListAttribCouleur);
			int c_nbTypes = System.Linq.Enumerable.Count(System.Linq.Enumerable.Distinct(System.Linq.Enumerable.Select(ListAttribCouleur, a => a.TypeEvt)));

			if (c_nbAttrib == 0 || c_nbTypes == c_nbAttrib)
				return true;
			return false;
		}

		/// <summary>
		/// Passes only after SetDatesHorizon; the null test on the journal guards the log call.
		/// </summary>
		private bool PbVerifDatesHorizon()
		{
			if (m_useLocalTimeForMaxDate)
				return true;

			if (m_messageLog != null)
				m_messageLog.Add(LogLevel.ErreurControleable, "Les dates d'horizon doivent être définies (SetDatesHorizon) avant d'appeler cette méthode.");
			return false;
		}

		private bool ContexteEst(eGoogleService p_contexteParam)
		{
			return CurrentService == p_contexteParam;
		}

		private bool GrpContactEstInit()
		{
			return m_grpContactEnCours != null;
		}

		/// <summary>
		/// Access counts as proven only when the account lists at least one calendar; errors are
		/// logged and give false.
		/// </summary>
		private bool PbTestAccesCalendar(UserCredential p_userCredential)
		{
			bool c_retOk = false;

			try
			{
				CalendarList c_listCalend = new CalendarService(new BaseClientService.Initializer()
				{
					HttpClientInitializer = p_userCredential,
					ApplicationName = NomAppCli
				}).CalendarList.List().Execute();

				if (c_listCalend != null && c_listCalend.Items.Count > 0)
					c_retOk = true;
			}
			catch (Exception ex)
			{
				string c_msg = "PbTestAccesCalendar - Something wrong : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}

		/// <summary>
		/// Access counts as proven only when the account returns at least one contact group.
		/// </summary>
		private bool PbTestAccesContact(UserCredential p_userCredential)
		{
			bool c_retOk = false;

			try
			{
				global::Google.GData.Client.Feed<global::Google.Contacts.Group> c_groups = new global::Google.Contacts.ContactsRequest(new global::Google.GData.Client.RequestSettings(NomAppCli, p_userCredential.Token.AccessToken)).GetGroups();
				if (c_groups != null && System.Linq.Enumerable.Count(c_groups.Entries) > 0)
					c_retOk = true;
			}
			catch (Exception ex)
			{
				string c_msg = "PbTestAccesContact - Something wrong : " + ex.Message;
				m_messageLog.Add(LogLevel.ErreurControleable, c_msg);
			}
			return c_retOk;
		}

		/// <summary>
		/// Switches the context checked by ContexteEst without reconnecting, so the clients built
		/// for the previous service stay as they were.
		/// </summary>
		internal void SetService(eGoogleService p_service)
		{
			CurrentService = p_service;
		}
		#endregion

		#region mngtCtcGoogle
		/// <summary>
		/// Returns the existing group with the same exact name when there is one; otherwise it
		/// creates the group and returns it with the id given by the server.
		/// </summary>
		public bool AjouterGroupeContact(string p_nomGrpContact, out claGroupeContact p_grpContact)
		{
			bool c_retOk = false;

			m_messageLog.Clear();
			p_grpContact = null;
			if (string.IsNullOrEmpty(p_nomGrpContact))
				throw new System.ArgumentNullException("Le nom du groupe de contacts doit être renseigné.");

			if (!ContexteEst(eGoogleService.Contact))
				return c_retOk;

			// Cas où le groupe existe déjà
			List<claGroupeContact> c_listGrpFetched;

			// Listing the groups also clears the journal and fails outside the contact context.
			if (!RecupererListGroupeContact(out c_listGrpFetched))
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "AjouterGroupeContact - ALERTE : retour de liste null !");
				return c_retOk;
			}

			if (c_listGrpFetched.Exists(a => a.Nom == p_nomGrpContact))
			{
				p_grpContact = c_listGrpFetched.Find(a => a.Nom == p_nomGrpContact);
				c_retOk = true;
				return c_retOk;
			}

			claGroupeContact c_grpTocontact = new claGroupeContact(p_nomGrpContact);
			global::Google.Contacts.Group c_grpOutDuGoogle;
			if (!m_objConvert.TryBuildGroup(c_grpTocontact, out c_grpOutDuGoogle))
			{
				m_messageLog += m_objConvert.Log;
				return c_retOk;
			}

			try
			{
				// The group is inserted into the default groups feed of the authenticated account.
				c_grpOutDuGoogle = m_cttRequest.Insert(new Uri(global::Google.GData.Contacts.GroupsQuery.CreateGroupsUri("default")), c_grpOutDuGoogle);
				if (!string.IsNullOrEmpty(c_grpOutDuGoogle.Id))
				{
					p_grpContact = new claGroupeContact(c_grpOutDuGoogle.Id, c_grpOutDuGoogle.Title);
					c_retOk = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "AjouterGroupeContact - ERREUR lors de l'ajout du groupe " + p_nomGrpContact + " : " + ex.Message);
				c_retOk = false;
			}
			return c_retOk;
		}

		/// <summary>
		/// Inserts a contact into the current group and writes the server id back into the caller's
		/// object, hence the ref parameter.
		/// </summary>
		public bool AjouterContact(ref claContact p_contact)
		{
			bool c_retOk = false;

			m_messageLog.Clear();
			if (p_contact == null) throw new System.ArgumentNullException("Le paramètre p_contact ne peux pas être null.");
			if (!ContexteEst(eGoogleService.Contact))
				return c_retOk;

			if (!GrpContactEstInit())
				return c_retOk;

			global::Google.Contacts.Contact c_new = new global::Google.Contacts.Contact();

			// The converter fills the new entry from the contact and adds the membership of the
			// current group.
			if (!m_objConvert.ApplyToContact(p_contact, m_grpContactEnCours, ref c_new))
			{
				m_messageLog += m_objConvert.Log;
				return c_retOk;
			}

			try
			{
				Uri c_contactsFeedUri = new Uri(global::Google.GData.Contacts.ContactsQuery.CreateContactsUri("default"));
				global::Google.Contacts.Contact c_insertedEntry = m_cttRequest.Insert<global::Google.Contacts.Contact>(c_contactsFeedUri, c_new);

				if (!string.IsNullOrEmpty(c_insertedEntry.Id))
				{
					p_contact.Id = c_insertedEntry.Id;
					if (!string.IsNullOrEmpty(p_contact.Id))
						c_retOk = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, string.Format("AjouterContact - ERREUR lors de l'ajout du contact ({0}) {1}", p_contact, ex.Message));
				c_retOk = false;
			}
			return c_retOk;
		}

		/// <summary>
		/// Fetches the stored entry, applies the contact onto it and updates it, so fields the
		/// converter does not set keep their stored values.
		/// </summary>
		public bool ModifierContact(claContact p_claContactModifie)
		{
			global::Google.Contacts.Contact c_contactTrv;
			bool c_convOk = false;
			bool c_retOk = false;

			m_messageLog.Clear();
			c_contactTrv = null;
			if (p_claContactModifie == null) throw new System.ArgumentNullException("Le paramètre p_claContactModifie ne peux pas être null.");
			if (!ContexteEst(eGoogleService.Contact))
				return c_retOk;

			if (!GrpContactEstInit())
				return c_retOk;

			// A contact that is not found leaves c_convOk false, so nothing is sent and the result
			// is false.
			if (PbRecupContactOutDuGoogle(p_claContactModifie.Id, out c_contactTrv))
				c_convOk = m_objConvert.ApplyToContact(p_claContactModifie, m_grpContactEnCours, ref c_contactTrv);

			if (c_convOk)
			{
				try
				{
					m_cttRequest.Update(c_contactTrv);
					c_retOk = true;
				}
				catch (Exception ex)
				{
					m_messageLog.Add(LogLevel.ErreurControleable, "ModifierContact - Erreur sur le contact " + p_claContactModifie.Id + " (" + ex.Message + ")");
					c_retOk = false;
				}
			}
			return c_retOk;
		}

		public bool RecupererContactById(string p_idContact, out claContact p_retClaContact)
		{
			global::Google.Contacts.Contact c_grContact;
			bool c_retOk = false;

			c_grContact = null;
			p_retClaContact = null;
			m_messageLog.Clear();
			if (p_idContact == null)
				throw new System.ArgumentNullException("p_idContact ne peux pas être null");
			if (!ContexteEst(eGoogleService.Contact))
				return c_retOk;

			try
			{
				if (PbRecupContactOutDuGoogle(p_idContact, out c_grContact))
				{
					// Reads the full contact, since the id-only flag is false.
					if (m_objConvert.TryReadContact(c_grContact, out p_retClaContact, false))
						return true;

					m_messageLog.Add(LogLevel.ErreurControleable, "Pb lors de la conversion en contact.");
					m_messageLog += m_objConvert.Log;
					p_retClaContact = null;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "RecupererContactById - Il y a un problème pour récupérer le contact ID=" + p_idContact + " avec l'erreur : " + ex.Message);
				c_retOk = false;
			}
			return c_retOk;
		}

		/// <summary>
		/// Lists the contacts of the current group; entries the converter rejects are left out,
		/// with their reasons in the journal.
		/// </summary>
		public bool RecupererListContact(out List<claContact> p_listContact, bool p_idSeulement)
		{
			p_listContact = new List<claContact>();
			m_messageLog.Clear();

			if (!ContexteEst(eGoogleService.Contact))
				return false;

			if (!GrpContactEstInit())
				return false;

			try
			{
				ContactsQuery c_queryContact;
				c_queryContact = new ContactsQuery(ContactsQuery.CreateContactsUri("default"));
				c_queryContact.Group = m_grpContactEnCours.Id;
				// A very large limit is requested so the group's contacts come back in a single
				// request.
				c_queryContact.NumberToRetrieve = 1000000;

				foreach (global::Google.Contacts.Contact c_contactGoogle in m_cttRequest.Get<global::Google.Contacts.Contact>(c_queryContact).Entries)
				{
					claContact c_clacont;
					// With p_idSeulement true the converter reads only the id of each contact.
					if (m_objConvert.TryReadContact(c_contactGoogle, out c_clacont, p_idSeulement))
						p_listContact.Add(c_clacont);
					else
						m_messageLog += m_objConvert.Log;
				}

				return true;
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "RecupererContactList - Something wrong : " + ex.Message);
				return false;
			}
		}

		public bool SupprimerGroupeContact(claGroupeContact p_claGroupeContact)
		{
			bool c_success = false;

			m_messageLog.Clear();
			if (p_claGroupeContact == null)
				throw new System.ArgumentNullException("Le paramètre p_claGroupeContact ne peut pas être null.");
			if (!ContexteEst(eGoogleService.Contact))
				return false;

			try
			{
				global::Google.Contacts.Group c_grpToDel = null;
				// A group that cannot be fetched by id gives false without a delete request.
				if (PbRecupGroupeOutDuGoogle(p_claGroupeContact.Id, out c_grpToDel))
				{
					m_cttRequest.Delete(c_grpToDel);
					c_success = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "SupprimerGroupeContact Erreur sur " + p_claGroupeContact.Nom + "(" + ex.Message + ")");
			}
			return c_success;
		}

		public bool SupprimerContact(string p_idContact)
		{
			bool c_success = false;
			global::Google.Contacts.Contact c_contactTrv;

			m_messageLog.Clear();
			c_contactTrv = null;
			if (p_idContact == null) throw new System.ArgumentNullException("Le paramètre p_idContact ne peux pas être null");
			if (!ContexteEst(eGoogleService.Contact))
				return false;

			// The lookup logs its own errors, so only the delete request needs the try block.
			bool c_estTrouve = PbRecupContactOutDuGoogle(p_idContact, out c_contactTrv);
			try
			{
				if (c_estTrouve)
				{
					m_cttRequest.Delete(c_contactTrv);
					c_success = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "Erreur de suppresion du contact d'IDGoogle=" + p_idContact + " - " + ex.Message);
				c_success = false;
			}
			return c_success;
		}

		/// <summary>
		/// Reads all groups of the account; a group the converter rejects is left out with no log
		/// entry.
		/// </summary>
		public bool RecupererListGroupeContact(out List<claGroupeContact> p_listGrpContact)
		{
			bool c_retOk = false;

			m_messageLog.Clear();
			p_listGrpContact = new List<claGroupeContact>();
			if (!ContexteEst(eGoogleService.Contact))
				return c_retOk;

			try
			{
				global::Google.GData.Client.Feed<global::Google.Contacts.Group> c_groups = m_cttRequest.GetGroups();
				if (c_groups != null)
				{
					foreach (global::Google.Contacts.Group c_grpTrv in c_groups.Entries)
					{
						claGroupeContact c_grpToConvert;
						if (m_objConvert.TryReadGroup(c_grpTrv, out c_grpToConvert))
							p_listGrpContact.Add(c_grpToConvert);
					}
					c_retOk = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "RecupererListGroupeContact - Something wrong : " + ex.Message);
				c_retOk = false;
			}
			return c_retOk;
		}

		/// <summary>
		/// Modifier paramètre input
		/// </summary>
		public bool SetCurrentGroupeContact(ref claGroupeContact p_grpContact)
		{
			bool c_retOk = false;

			if (p_grpContact == null)
				throw new System.ArgumentNullException("Le paramètre p_grpContact ne peut pas être null.");

			claGroupeContact c_grpRecherche = p_grpContact;
			List<claGroupeContact> c_listGrpFetched;
			// The list is always created, even on failure, so the Find is safe before the success
			// test.
			bool c_listeOk = RecupererListGroupeContact(out c_listGrpFetched);
			claGroupeContact c_grpOutFetched = c_listGrpFetched.Find(a => a.Id == c_grpRecherche.Id);
			if (!c_listeOk || c_grpOutFetched == null)
				return c_retOk;

			if (p_grpContact.Nom != c_grpOutFetched.Nom)
				p_grpContact.Nom = c_grpOutFetched.Nom;
			// The caller's object itself is stored, so later changes to it also change the current
			// group.
			m_grpContactEnCours = p_grpContact;
			c_retOk = true;
			return c_retOk;
		}

		/// <summary>
		/// Récupération d'un contact par son ID
		/// </summary>
		private bool PbRecupContactOutDuGoogle(string p_googleIdContactStr, out global::Google.Contacts.Contact p_contact)
		{
			bool c_estTrv = false;
			p_contact = null;

			if (p_googleIdContactStr == null)
				throw new System.ArgumentNullException("Le paramètre p_googleIdContactStr ne peut pas être null.");

			try
			{
				// A full entry id is cut down to its last path segment, the part placed at the end
				// of the entry URI.
				string c_trimIDint = ContactCalendarSync.LastPathSegment(p_googleIdContactStr);

				// pas d'id => contact vide recherché => ignoré
				if (string.IsNullOrEmpty(c_trimIDint))
				{
					m_messageLog.Add(LogLevel.ErreurControleable, "PbRecupContactOutDuGoogle - Identifiant de contact vide.");
					return false;
				}

				Uri c_readFeedUri = new Uri(string.Format("https://www.google.com/m8/feeds/contacts/sync.user%40mail.example/full/{0}", c_trimIDint));

				// Retrieve requests the single entry; errors, including an entry that does not
				// exist, are caught below and give false.
				global::Google.Contacts.Contact contact = m_cttRequest.Retrieve<global::Google.Contacts.Contact>(c_readFeedUri);
				if (contact != null)
				{
					p_contact = contact;
					c_estTrv = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "PbRecupContactOutDuGoogle - Erreur sur le contact " + p_googleIdContactStr + " : " + ex.Message);
			}

			return c_estTrv;
		}

		/// <summary>
		/// Récupération d'un groupe de contact par son ID
		/// </summary>
		private bool PbRecupGroupeOutDuGoogle(string p_googleIdGroupStr, out global::Google.Contacts.Group p_group)
		{
			bool ret_estTrv = false;
			p_group = null;

			if (p_googleIdGroupStr == null)
				throw new System.ArgumentNullException("Le paramètre p_googleIdGroupStr ne peut pas être null.");

			try
			{
				string c_trimIDint = ContactCalendarSync.LastPathSegment(p_googleIdGroupStr);

				// pas d'id => groupe vide recherché => ignoré
				if (string.IsNullOrEmpty(c_trimIDint))
				{
					m_messageLog.Add(LogLevel.ErreurControleable, "PbRecupGroupeOutDuGoogle - Identifiant de groupe vide.");
					return false;
				}

				Uri c_uriSimple = new Uri(string.Format(@"https://www.google.com/m8/feeds/groups/sync.user%40mail.example/full/{0}", c_trimIDint));

				global::Google.Contacts.Group group = m_cttRequest.Retrieve<global::Google.Contacts.Group>(c_uriSimple);
				if (group != null)
				{
					p_group = group;
					ret_estTrv = true;
				}
			}
			catch (Exception ex)
			{
				m_messageLog.Add(LogLevel.ErreurControleable, "PbRecupGroupeOutDuGoogle - Erreur sur le groupe " + p_googleIdGroupStr + " : " + ex.Message);
			}
			return ret_estTrv;
		}
		#endregion
	}
}
