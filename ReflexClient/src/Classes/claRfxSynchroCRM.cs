/*
 * Runs CRM synchronisation from the client: each public entry point creates
 * AppLayer.claAppSynchroCRM sessions, runs them, and folds their results into return flags and
 * report text that callers read through the accessors. The interactive path can first check for
 * pending client changes, then tests the server connection. It can list and sync remote ERP
 * databases, run the CRM pass, sync the ERP databases again when records came back, and finally
 * sync attached documents; the timer path skips the ERP steps. A claRfxSynchroCRMParameterBag
 * passed by reference through these steps collects error flags, detected document changes, the
 * phase counter and the report. The user, profile and restriction administration methods are each
 * called twice: once with p_debut true to open a session kept in fSynchroAdmin, then with false to
 * close it.
 */
using System;
using ReflexClient.Common;

namespace ReflexClient.Classes
{
	public partial class claRfxSynchroCRM
	{
		// ----------------------------------------------------------------------
		// MEMBER
		// ----------------------------------------------------------------------
		private claBag fBag;
		/// <summary>
		/// Localisation object taken from the bag in the constructor; every status, progress and
		/// report text built here goes through its GetText.
		/// </summary>
		private CalreVo.Kernel.ClaLocalisation fLoc;
		/// <summary>
		/// Main client layer from the constructor; supplies the journal, user settings, the ERP
		/// registry flag, the licence cube list, the read lock and the saving of the last sync
		/// date.
		/// </summary>
		private AppLayer.ClaAppLayer fBaseCliente = null;
		private AppLayer.claAppCache fAppCache = null;
		private WinForm.claWinUser fUser;
		/// <summary>
		/// Holds the administration session between the begin call and the end call of
		/// Synchroniser_Admin_Users, _Profils or _Restrictions. All three share this one field, and
		/// each end call sets it back to null.
		/// </summary>
		private AppLayer.claAppSynchroCRM fSynchroAdmin = null;				// pour administration des users
		/// <summary>
		/// Once true, progress events are forwarded without the ten-second check; Raz_Synchro sets
		/// it back to false.
		/// </summary>
		private bool fOptDeverrouiller=false;								// affichage de la progression autorisé
		/// <summary>
		/// Start of the ten-second delay checked in Form_RafraichirFenetreProgression; it begins at
		/// construction time and Raz_Synchro restarts it at each run.
		/// </summary>
		private System.DateTime fDateDeverrouillage=System.DateTime.Now;	// date de reference pour l'affichage de la progression
		// etat global
		private bool fFlag_Synchronisation_en_cours=false;					// Synchronisation en cours
		/// <summary>
		/// Status text exposed by Message_statut_en_cours; set by Verrouiller_Synchronisation and
		/// before each busy-message request, cleared by Deverrouiller_Synchronisation.
		/// </summary>
		private string fMessageJournal_lib_statut="";								// Message statut en cours
		/// <summary>
		/// Report exposed by Retour_CompteRendu_Complet. Raz_Synchro sets it to the literal
		/// "Raz_Synchro", so a timer run that passes the connection test keeps that text because
		/// nothing later overwrites it.
		/// </summary>
		private string fMessageJournal_session="";								// Compte rendu detaillé de la session de synchronisation
		// historique (etat de retour)
		private bool fRetour_Echec_Connexion_Serveur=false;					// CRM serveur inaccessible
		/// <summary>
		/// Written only by Raz_Synchro, Tester_Connexion_Serveur and the administration methods;
		/// the interactive run reports success through its return value instead.
		/// </summary>
		private bool fRetour_Synchro_OK=false;								// la synchro s'est bien deroulée
		private bool fRetour_Verrou_Serveur_deja_pose=false;					// il y a un verrou posé sur la synchro par un autre poste
		private bool fRetour_Version_Serveur_Differente=false;				// la version du serveur est differente
		private bool fRetour_Erreur_Grave=false;								// indique si erreur grave
		/// <summary>
		/// Set by the interactive run when the mode is Synchro_Complete or a session was created,
		/// and by the timer run when a session was created.
		/// </summary>
		private bool fRetour_Recharger_Donnees=false;							// indique de recharger toutes les zones de données à cause des modifs du server


		// ----------------------------------------------------------------------
		// ACCESSOR
		// ----------------------------------------------------------------------
		public bool Flag_Synchronisation_en_cours {get{return fFlag_Synchronisation_en_cours;}}
		public string Message_statut_en_cours {get{return fMessageJournal_lib_statut;}}
		public string Retour_CompteRendu_Complet {get{return fMessageJournal_session;}}		// retour de la synchro, compte rendu complet (session et les bases)
		public bool Retour_Echec_Connexion_Serveur {get{return fRetour_Echec_Connexion_Serveur;}}
		public bool Retour_Version_Serveur_Differente {get{return fRetour_Version_Serveur_Differente;}}
		public bool Retour_Synchro_OK {get{return fRetour_Synchro_OK;}}
		public bool Retour_Erreur_Grave {get{return fRetour_Erreur_Grave;}}
		public bool Retour_Recharger_Donnees {get{return fRetour_Recharger_Donnees;}}
		public bool Retour_Verrou_Serveur_deja_pose {get{return fRetour_Verrou_Serveur_deja_pose;}}


		/// <summary>
		/// Raised only in timer mode, after the client-to-server start has succeeded. The handler's
		/// Completed value on the args decides whether the run goes on; with no handler attached,
		/// the args are left as constructed.
		/// </summary>
		public event CalreVo.Wpf.RequestEventHandler Demande_Verrouillage_Application;
		/// <summary>
		/// Copying the delegate to a local before the null test means a handler detaching between
		/// the test and the call cannot cause a null invocation.
		/// </summary>
		private void OnDemande_Verrouillage_Application(CalreVo.Wpf.RequestEventArgs e)
		{
			CalreVo.Wpf.RequestEventHandler handler = Demande_Verrouillage_Application;
			if (handler==null) return;
			handler(this,e);
		}


		public event CalreVo.Wpf.RequestEventHandler Demande_Arret_Application;
		private void OnDemande_Arret_Application(CalreVo.Wpf.RequestEventArgs e)
		{
			CalreVo.Wpf.RequestEventHandler handler = Demande_Arret_Application;
			if (handler==null) return;
			handler(this,e);
		}



		/// <summary>
		/// Raised before the CRM pass and before the ERP pass, with the current status text plus "
		/// ..." as the message.
		/// </summary>
		public event CalreVo.Wpf.RequestEventHandler Demande_Affichage_BusyMessage;
		private void OnDemande_Affichage_BusyMessage(CalreVo.Wpf.RequestEventArgs e)
		{
			CalreVo.Wpf.RequestEventHandler handler = Demande_Affichage_BusyMessage;
			if (handler==null) return;
			handler(this,e);
		}




		// ----------------------------------------------------------------------
		// CONSTRUCTEUR
		// ----------------------------------------------------------------------
		public claRfxSynchroCRM(claBag p_Bag, WinForm.claWinUser p_oUser, AppLayer.ClaAppLayer p_oBaseCliente) 
		{
			// fLoc and fAppCache are read through the arguments, so a null bag or base layer
			// throws here.
			fBag = p_Bag;
			fLoc = fBag.Local;
			fBaseCliente = p_oBaseCliente;
			fAppCache = fBaseCliente.Cache;
			fUser = p_oUser;
		}



		// ----------------------------------------------------------------
		// METHODE public Verrouiller_Synchronisation()
		// ----------------------------------------------------------------
		public bool Verrouiller_Synchronisation()
		{
			// Works as a non-reentrant guard: a second call while the flag is set returns false
			// and changes nothing. The flag stays set until Deverrouiller_Synchronisation is
			// called.
			if (fFlag_Synchronisation_en_cours) return false;
			// pose le flag de verouillage et l'ihm associé
			fFlag_Synchronisation_en_cours = true;
			fMessageJournal_lib_statut = fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Statut_attente_synchro","Contacting server...");				
			return true;
		}



		// ----------------------------------------------------------------
		// Deverrouiller_Synchronisation()
		// ----------------------------------------------------------------
		public void Deverrouiller_Synchronisation()
		{
			// Has no precondition: it clears the flag and the status text whether or not a lock
			// was taken.
			fFlag_Synchronisation_en_cours = false;
			fMessageJournal_lib_statut = "";
		}




		// =====================================================
		// METHODE public Synchroniser_Flash()
		// synchro flash (traitement des actions flag a traiter)
		// =====================================================
		public void Synchroniser_Flash()
		{
			// Resets only three return flags, not Raz_Synchro, so the report, the reload flag and
			// the progress delay keep the values from the previous run.
			AppLayer.claAppSynchroCRM oSynchroAdmin = null;
			fBag.AddTraceSeparator();

			fRetour_Echec_Connexion_Serveur=false;
			fRetour_Version_Serveur_Differente = false;
			fRetour_Erreur_Grave = false;
			fBag.AddTraceIn("claRfxSynchroCRM_Synchroniser_Flash");		// ne s'affichera que si debug log verbose
			// creation ss objet de synchronisation
			oSynchroAdmin=new AppLayer.claAppSynchroCRM(fBag,true);
			// On failure, the flash run is recorded as a connection failure, the version mismatch
			// is copied, and the session report goes to the journal and the trace; on success
			// nothing is logged here.
			if(!oSynchroAdmin.Effectue_Session_Synchro_Flash())
			{
				fRetour_Echec_Connexion_Serveur=true;
				if(oSynchroAdmin.Flag_Version_Serveur_Differente)
				{
					fRetour_Version_Serveur_Differente = true;
				}
				fBaseCliente.Ajouter_Info_Journal(string.Format("AccueilFlashRfxSynchroCRM : " + "Début de synchronisation des actions flash -> Id= {0:d}",oSynchroAdmin.CompteRendu_Session));
				// sauvegarde le compte rendu
				fBag.AddTrace(oSynchroAdmin.CompteRendu_Session,0);
			}
			// liberation de l'objet de synchro
			oSynchroAdmin = null;
		}



		// ================================================
		// METHODE public Synchroniser_CRM_Interactif()
		// synchronisation de la base de données en mode interactif
		// ================================================
		public bool Synchroniser_CRM_Interactif(eModeSynchro p_ModeSynchro, Boolean p_SansPJ_Force)
		{
			// Filled with the remote ERP bases by Synchroniser_Dataset_Interactif, then iterated
			// by both ERP passes below.
			ReflexClient.Common.dsBase0 dsBaseCliente=new ReflexClient.Common.dsBase0();
			claRfxSynchroCRMParameterBag oSynchroParameter = null;

			// Resets the return flags first so values from an earlier run do not show in this one.
			this.Raz_Synchro();
			fBag.AddTraceIn("claRfxSynchroCRM_Synchroniser_CRM_Interactif : " + Enum.GetName(typeof(eModeSynchro),p_ModeSynchro));
			fBaseCliente.Ajouter_Info_Journal("AccueilData : Enter Synchroniser_CRM_Interactif : " + Enum.GetName(typeof(eModeSynchro),p_ModeSynchro));

			// Only post-sale mode checks for pending client changes first. When there are none, it
			// returns true without contacting the server, and the flags stay as Raz_Synchro left
			// them.
			if(p_ModeSynchro == eModeSynchro.Synchro_Postevente)
			{
				if(!this.EstModifierNonSynchro(p_ModeSynchro))
				{
					// aucune modification en attente -> sort
					fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Interactif");
					return true;
				}
			}

			//verifie si la connexion au serveur CRM est possible
			if(p_ModeSynchro == eModeSynchro.Synchro_Ped)
			{
				if(!(this.Tester_Connexion_Serveur(false)))
				{
					fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Interactif");
					return false;
				}
			}
			else
			{
				if(!(this.Tester_Connexion_Serveur(1 == 1)))
				{
					fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Interactif");
					return false;
				}
			}

			//definit les paramètres de synchronisation en fonction du mode de synchronisation
			oSynchroParameter=new claRfxSynchroCRMParameterBag(p_ModeSynchro);

			// The ERP step needs both the registry switch and the user preference. The remote base
			// list is fetched first, and each base is synced only if that listing did not fail.
			// Exceptions are logged and swallowed so that the CRM pass still runs.
			if(fBaseCliente.Registry_Cli_Sync_ERP && fBaseCliente.UserBaseSettings.Pref_Synchronisation_ERP)
			{
				fBaseCliente.Ajouter_Info_Journal("AccueilData : Synchronisation des bases ERP");
				this.Synchroniser_Dataset_Interactif(ref dsBaseCliente, ref oSynchroParameter);
				if(!oSynchroParameter.Flag_Erreur)
				{
					try 
					{
						this.Synchroniser_Dataset(dsBaseCliente, ref oSynchroParameter);
					}
					catch(System.Exception excep)
					{
						string msg="Erreur de synchronisation des bases ERP" + System.Environment.NewLine + excep.Message;
						fBaseCliente.Ajouter_Info_Journal(msg);
						fBag.AddTrace(msg,0);
					}
				}
				// Set unconditionally once the ERP branch has run, so the reload flag below is
				// always raised in that case.
				oSynchroParameter.Flag_SessionCreee=true;
				fBaseCliente.Lock.Read_Lock_Acces_CRM_Local();
			}

			// Exceptions from the CRM pass are logged as server unreachable, but this catch does
			// not set Flag_Erreur; the return value then depends only on flags set before the
			// throw.
			try 
			{
				// effectue la synchronisation
				this.Synchroniser_CRM(ref oSynchroParameter);
			}
			catch(System.Exception excep)
			{
				// erreur serveur
				string msg="Serveur CRM inaccessible" + System.Environment.NewLine + excep.Message;
				fBaseCliente.Ajouter_Info_Journal(msg);
				fBag.AddTrace(msg,0);
			}

			// The second ERP pass runs only when the CRM pass sent records out (Nb_enr_out > 0
			// sets Flag_Synchro_Retour_ERP). It reuses the base list fetched before the first
			// pass.
			if(fBaseCliente.Registry_Cli_Sync_ERP && fBaseCliente.UserBaseSettings.Pref_Synchronisation_ERP && oSynchroParameter.Flag_Synchro_Retour_ERP)
			{
				try 
				{
					this.Synchroniser_Dataset(dsBaseCliente, ref oSynchroParameter);
				}
				catch(System.Exception excep)
				{
					string msg="Erreur de synchronisation des bases ERP" + System.Environment.NewLine + excep.Message;
					fBaseCliente.Ajouter_Info_Journal(msg);
					fBag.AddTrace(msg,0);
				}
				fBaseCliente.Lock.Read_Lock_Acces_CRM_Local();
			}

			// A true p_SansPJ_Force skips attachments entirely. Otherwise they sync when an
			// extended preference is on or any of the four document-header changes was detected.
			// For example, with no preference and only a server-side creation detected,
			// Synchroniser_Documents runs and receives only that one flag as true.
			if(p_SansPJ_Force == false)
			{
				// 6.9.7 : Test permet de ne synchroniser les PJ que si des choses sont à synchroniser. Utile si case à cocher coché par défaut.
				if(fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue || fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue_Next || oSynchroParameter.DocHeader_Creation_Client_Detectee || oSynchroParameter.DocHeader_Creation_Serveur_Detectee || oSynchroParameter.DocHeader_Annulation_Client_Detectee || oSynchroParameter.DocHeader_Annulation_Serveur_Detectee)
				{
					try 
					{
						// effectue la synchronisation des documents joints
						this.Synchroniser_Documents(ref oSynchroParameter,fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Niveau);
					}
					catch(System.Exception excep)
					{
						// erreur serveur
						string msg="Erreur de synchronisation des documents joints" + System.Environment.NewLine + excep.Message;
						fBaseCliente.Ajouter_Info_Journal(msg);
						fBag.AddTrace(msg,0);
					}
				}
			}

			// Synchro_Complete always asks the caller to reload data; other modes do so only if
			// some step created a session.
			if(p_ModeSynchro == eModeSynchro.Synchro_Complete || oSynchroParameter.Flag_SessionCreee)
			{
				fRetour_Recharger_Donnees = true;
			}
			// The final report is a localised title, a line of 60 dashes, then the report
			// accumulated by every step in order.
			fRetour_Erreur_Grave=oSynchroParameter.Flag_Erreur_Grave;
			if(!(oSynchroParameter.Flag_Erreur))
			{
				fMessageJournal_session=fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Synchronisation_OK_Titre","Synchronisation successfully done.");
				fMessageJournal_session = fMessageJournal_session + System.Environment.NewLine + new String('-',60) + System.Environment.NewLine + oSynchroParameter.CompteRendu;
			}
			else
			{
				fMessageJournal_session = fLoc.GetText(Asy.IdRes,"_claRfxSynchroCRM.Synchroniser_CRM_Interactif(msg)2","Sync Errors");
				fMessageJournal_session = fMessageJournal_session + System.Environment.NewLine + new String('-',60) + System.Environment.NewLine + oSynchroParameter.CompteRendu;
			}
			fBag.AddTrace(fMessageJournal_session,0);
			fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Interactif");
			// True only when no step set Flag_Erreur. A post-sale run with nothing pending has
			// already returned true earlier.
			return !oSynchroParameter.Flag_Erreur;
		}



		// ================================================
		// METHODE public Synchroniser_CRM_Timer()
		// Synchroniser_CRM_Timer
		// ================================================
		public void Synchroniser_CRM_Timer()
		{
			// Unlike the interactive path, there is no try/catch here, so exceptions from the CRM
			// or document steps reach the caller.
			claRfxSynchroCRMParameterBag oSynchroParameter = null;

			this.Raz_Synchro();
			fBag.AddTraceIn("claRfxSynchroCRM_Synchroniser_CRM_Timer");
			fBaseCliente.Ajouter_Info_Journal("AccueilData : Enter Synchroniser_CRM_Timer");
			// On failure, only the connection-failure flag and the server report are set before
			// returning.
			if(!(this.Tester_Connexion_Serveur(1 == 1)))
			{
				return;
			}
			//definit les paramètres de synchronisation en fonction du mode de synchronisation
			oSynchroParameter=new claRfxSynchroCRMParameterBag(eModeSynchro.Synchro_Timer);
			// Timer mode makes Synchroniser_CRM ask the application to lock itself before the
			// client-to-server session.
			this.Synchroniser_CRM(ref oSynchroParameter);
			// synchro documents joints ?
			if(fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue || fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue_Next || oSynchroParameter.DocHeader_Creation_Client_Detectee || oSynchroParameter.DocHeader_Creation_Serveur_Detectee || oSynchroParameter.DocHeader_Annulation_Client_Detectee || oSynchroParameter.DocHeader_Annulation_Serveur_Detectee)
			{
				// oui
				this.Synchroniser_Documents(ref oSynchroParameter,fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Niveau);
			}
			if(oSynchroParameter.Flag_SessionCreee)
			{
				fRetour_Recharger_Donnees=true;
			}
			// Lets the caller tell a lock already held on the server apart from other failures.
			if(oSynchroParameter.Flag_Verrou_Serveur_deja_pose)
			{
				// flag le retour
				fRetour_Verrou_Serveur_deja_pose=true;
			}
			fRetour_Erreur_Grave=oSynchroParameter.Flag_Erreur_Grave;
			fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM_Timer");
		}



		// =====================================================
		// METHODE PRIVEE Synchroniser_CRM(ref claRfxSynchroCRMParameterBag oSynchroParameter)
		// synchronisation de la base CRM
		// =====================================================
		private void Synchroniser_CRM(ref claRfxSynchroCRMParameterBag oSynchroParameter)
		{
			// Acts as a gate through three phases: starting the session, the timer-mode lock
			// request, and running the session. A false at any phase skips the later ones.
			bool Flag_connexion_serveur_ok = true;
			bool Flag_verrouillage_refuse = false;			// le verrouillage de l'application a été refusé
			bool Flag_complet = false;
			AppLayer.claAppSynchroCRM oSynchroAdmin = null;
			CalreVo.Wpf.RequestEventArgs oRequest;

			// Ped mode starts the session with false instead of true; every other mode passes
			// true.
			Flag_complet = true;
			fBag.AddTraceIn("claRfxSynchroCRM_Synchroniser_CRM");
			if(fBag.GlobalInfo.ModeBatch)
			{
				fBag.Batch.Journal.AjouterInfo("BaseCliente : Synchronisation CRM");
			}
			oRequest=new CalreVo.Wpf.RequestEventArgs();
			fMessageJournal_lib_statut = fLoc.GetText(Asy.IdRes,"_claRfxSynchroCRM.Synchroniser_CRM_Interactif(StatutEnCours)_1","Contacting ...");
			oRequest.Message = fMessageJournal_lib_statut + " ...";
			this.OnDemande_Affichage_BusyMessage(oRequest);
			// A new session object for each call; its progress events go to
			// Form_RafraichirFenetreProgression until they are unsubscribed after the session.
			oSynchroAdmin=new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);
			oSynchroAdmin.ev_RafraichirFenetreProgression += Form_RafraichirFenetreProgression;
			oSynchroAdmin.Liste_Cube_Licence=fBaseCliente.Liste_Cube_Licence;
			// The label takes the current phase number, then the counter moves on. With a counter
			// of 1 and two ERP bases, the listing shows 1, the bases show 1 and 2, the CRM pass
			// shows 3 and documents show 4.
			oSynchroAdmin.PhaseProgression = fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Statut_synchro","Starting Sync {0}", new string[]{oSynchroParameter.Num_Phase_Progression.ToString()});
			oSynchroParameter.Num_Phase_Progression += 1;
			if(oSynchroParameter.ModeSynchro == eModeSynchro.Synchro_Ped)
			{
				Flag_complet = false;
			}

			// premiere phase on synchro client serveur puis serveur client
			Flag_connexion_serveur_ok = oSynchroAdmin.Debute_Synchro_Client_Serveur(Flag_complet, "");
			// A failed start counts as an error unless the session reports that no update was
			// pending. The report is appended in both cases.
			if(!Flag_connexion_serveur_ok)
			{
				if(!oSynchroAdmin.Flag_Aucune_Maj_enAttente)
				{
					oSynchroParameter.Flag_Erreur=true;
				}
				if(oSynchroAdmin.Flag_Verrou_Serveur_deja_pose)
				{
					oSynchroParameter.Flag_Verrou_Serveur_deja_pose=true;
				}
				oSynchroParameter.CompteRendu = oSynchroParameter.CompteRendu + oSynchroAdmin.CompteRendu_Session + System.Environment.NewLine;
			}

			// Only in timer mode: a refusal ends the already started session and records the
			// refusal for the journal choice below.
			if(Flag_connexion_serveur_ok && oSynchroParameter.ModeSynchro == eModeSynchro.Synchro_Timer)
			{
				// en mode timer, demande le verrouillage de l'application
				oRequest=new CalreVo.Wpf.RequestEventArgs();
				fMessageJournal_lib_statut = fLoc.GetText(Asy.IdRes,"_claRfxSynchroCRM.Synchroniser_CRM_Interactif(StatutEnCours)_1","Contacting ...");
				oRequest.Message = fMessageJournal_lib_statut + " ...";
				this.OnDemande_Verrouillage_Application(oRequest);
				Flag_connexion_serveur_ok = oRequest.Completed;
				if(!Flag_connexion_serveur_ok)
				{
					Flag_verrouillage_refuse = true;
					oSynchroAdmin.Termine_Synchro_Client_Serveur(true);
				}
			}

			if(Flag_connexion_serveur_ok)
			{
				// effectue la synchronisation client->serveur
				if(!oSynchroAdmin.Effectue_Session_Synchro_Client_Serveur())
				{
					// synchro en erreur
					oSynchroParameter.Flag_Erreur=true;
					oSynchroParameter.Flag_Erreur_Grave=true;
				}
				oSynchroParameter.CompteRendu = oSynchroParameter.CompteRendu + oSynchroAdmin.CompteRendu_Session + System.Environment.NewLine;
				if(oSynchroAdmin.Flag_SessionCreee)
				{
					oSynchroParameter.Flag_SessionCreee=true;
				}
				if(oSynchroAdmin.Nb_enr_out > 0)
				{
					oSynchroParameter.Flag_Synchro_Retour_ERP=true;
				}
				oSynchroAdmin.Termine_Synchro_Client_Serveur(true);
				// Detection flags are only ever set to true here, never cleared, so a detection
				// from an earlier step of the same run is kept.
				if(oSynchroAdmin.DocHeader_Creation_Client_Detectee)
				{
					oSynchroParameter.DocHeader_Creation_Client_Detectee=true;
				}
				if(oSynchroAdmin.DocHeader_Creation_Serveur_Detectee)
				{
					oSynchroParameter.DocHeader_Creation_Serveur_Detectee=true;
				}
				if(oSynchroAdmin.DocHeader_Annulation_Client_Detectee)
				{
					oSynchroParameter.DocHeader_Annulation_Client_Detectee=true;
				}
				if(oSynchroAdmin.DocHeader_Annulation_Serveur_Detectee)
				{
					oSynchroParameter.DocHeader_Annulation_Serveur_Detectee=true;
				}
				// The session journal is written only when it has visible text.
				if(!(string.IsNullOrWhiteSpace(oSynchroAdmin.MessageJournal_session)))
				{
					// seulement si il y a un message
					fBaseCliente.Ajouter_Info_Journal("Session synchro");
					fBaseCliente.Ajouter_Info_Journal(oSynchroAdmin.MessageJournal_session);
				}
			}

			// The unsubscription is wrapped in an empty catch so that any failure there cannot
			// stop the cleanup and journal steps after it.
			try 
			{
				oSynchroAdmin.ev_RafraichirFenetreProgression -= Form_RafraichirFenetreProgression;
			}
			catch
			{
			}
			this.Raz_Fenetre_Mesages();

			// The first matching case picks the journal line: success, lock refused, nothing
			// pending, then a generic error with the session duration and the full report.
			if(!oSynchroParameter.Flag_Erreur)
			{
				fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation {0} effectuée : {1}",oSynchroParameter.ModeSynchro.ToString(),oSynchroParameter.CompteRendu));
			}
			else if(Flag_verrouillage_refuse)
			{
				fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation {0} non effectuée : {1}",oSynchroParameter.ModeSynchro.ToString(),"verrouillage refusé"));
			}
			else if(oSynchroAdmin.Flag_Aucune_Maj_enAttente)
			{
				fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation {0} non effectuée : {1}",oSynchroParameter.ModeSynchro.ToString(),"aucune modification en attente"));
			}
			else
			{
				fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation {0} en erreur, durée : {1}",oSynchroParameter.ModeSynchro.ToString(),oSynchroAdmin.Duree_Session));
				fBaseCliente.Ajouter_Info_Journal(oSynchroParameter.CompteRendu);
			}
			// The last sync date is saved only when the bag holds no error. An ERP error from
			// earlier in the interactive run also blocks it, even if the CRM pass succeeded.
			if(!oSynchroParameter.Flag_Erreur)
			{
				fBaseCliente.Sauvegarder_date_derniere_synchro_CRM();
			}
			oSynchroAdmin = null;
			fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_CRM");
		}



		// =====================================================
		// METHODE PRIVEE Synchroniser_Dataset()
		// synchronise les bases ERP
		// =====================================================
		private void Synchroniser_Dataset(ReflexClient.Common.dsBase0 baseclie, ref claRfxSynchroCRMParameterBag oSynchroParameter)
		{
			// Updated only when a base's session starts, so the error line for a base whose start
			// failed shows the duration from an earlier base, or an empty string for the first
			// one.
			string NomBase = default(string);
			string Duree_Session="";
			AppLayer.ClaAppLayer oBaseCliente;
			AppLayer.claAppSynchroCRM oSynchroAdmin_ERP;
			ReflexClient.Common.dsBase0.crmx_baseRow RowBase;

			fBag.AddTraceIn("claRfxSynchroCRM_Synchroniser_Dataset");
			if(fBag.GlobalInfo.ModeBatch)
			{
				fBag.Batch.Journal.AjouterInfo("BaseCliente : Synchronisation des bases ERP");
			}
			CalreVo.Wpf.RequestEventArgs oRequest=new CalreVo.Wpf.RequestEventArgs();
			fMessageJournal_lib_statut = fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Statut_synchro_ERP","Syncing ERP databases");
			oRequest.Message = fMessageJournal_lib_statut + " ...";
			this.OnDemande_Affichage_BusyMessage(oRequest);

			// synchronise avec toutes les bases ERP
			System.Collections.IEnumerator ListeBase = baseclie.crmx_base.Rows.GetEnumerator();
			try
			{
				while(ListeBase.MoveNext())
				{
					RowBase = (ReflexClient.Common.dsBase0.crmx_baseRow)(ListeBase.Current);
					// crée une nouvelle base client connectée à la base erp
					oBaseCliente=new AppLayer.ClaAppLayer(fBag);
					if (oBaseCliente.Connexion_Base_ERP(RowBase,false,false))
					{
						// The session is built on the ERP layer rather than fBaseCliente and is
						// flagged as an ERP base with the row's client type.
						oSynchroAdmin_ERP=new AppLayer.claAppSynchroCRM(fBag,oBaseCliente,fBag.UserInfo.Profil_CRM_Acceder);
						oSynchroAdmin_ERP.Base_Cliente_est_Base_ERP=true;
						oSynchroAdmin_ERP.TypeClient=RowBase.type_client;
						oSynchroAdmin_ERP.Liste_Cube_Licence=fBaseCliente.Liste_Cube_Licence;
						oSynchroAdmin_ERP.PhaseProgression = fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_ProgressionRapide_Analyse_Serveur","claRfxSynchroCRM_ProgressionRapide_Analyse_Serveur", new string[]{oSynchroParameter.Num_Phase_Progression.ToString()});
						oSynchroParameter.Num_Phase_Progression += 1;
						oSynchroAdmin_ERP.ev_RafraichirFenetreProgression += Form_RafraichirFenetreProgression;
						if(oSynchroAdmin_ERP.Debute_Synchro_Client_Serveur(true, ""))
						{
							// effectue la synchronisation client->serveur
							if(!oSynchroAdmin_ERP.Effectue_Session_Synchro_Client_Serveur())
							{
								// synchro en erreur
								oSynchroParameter.Flag_Erreur=true;
								oSynchroParameter.Flag_Erreur_Grave=true;
							}
							oSynchroParameter.CompteRendu=oSynchroParameter.CompteRendu + oSynchroAdmin_ERP.CompteRendu_Session + System.Environment.NewLine;
							if(oSynchroAdmin_ERP.Flag_SessionCreee)
							{
								oSynchroParameter.Flag_SessionCreee=true;
							}
							if(!(string.IsNullOrWhiteSpace(oSynchroAdmin_ERP.MessageJournal_session)))
							{
								// seulement si il y a un message
								fBaseCliente.Ajouter_Info_Journal("Session synchro");
								fBaseCliente.Ajouter_Info_Journal(oSynchroAdmin_ERP.MessageJournal_session);
							}
							oSynchroAdmin_ERP.Termine_Synchro_Client_Serveur(true);
							Duree_Session = oSynchroAdmin_ERP.Duree_Session;
						}
						else
						{
							if(!oSynchroAdmin_ERP.Flag_Aucune_Maj_enAttente)
							{
								oSynchroParameter.Flag_Erreur=true;
							}
							oSynchroParameter.CompteRendu=oSynchroParameter.CompteRendu + oSynchroAdmin_ERP.CompteRendu_Session + System.Environment.NewLine;
						}
						try 
						{
							oSynchroAdmin_ERP.ev_RafraichirFenetreProgression -= Form_RafraichirFenetreProgression;
						}
						catch
						{
						}
						this.Raz_Fenetre_Mesages();
						// Flag_Erreur accumulates across rows, so once one base fails, later bases
						// are journaled through the error branches. The success line prints the
						// whole report gathered so far, which grows with each base.
						if(!oSynchroParameter.Flag_Erreur)
						{
							fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation ERP {0} effectuée : {1}",oSynchroParameter.ModeSynchro.ToString(),oSynchroParameter.CompteRendu));
						}
						else if(oSynchroAdmin_ERP.Flag_Aucune_Maj_enAttente)
						{
							fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation ERP {0} non effectuée : {1}",oSynchroParameter.ModeSynchro.ToString(),"aucune modification en attente"));
						}
						else
						{
							fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation ERP {0} en erreur, durée : {1}",oSynchroParameter.ModeSynchro.ToString(),Duree_Session));
							fBaseCliente.Ajouter_Info_Journal(oSynchroParameter.CompteRendu);
						}
						oBaseCliente.Terminer();
						oBaseCliente=null;
						oSynchroAdmin_ERP=null;
					}
					else
					{
						// When the connection fails, the counter still advances as in the success
						// branch, so phase numbers stay aligned. The report gets the phase label,
						// the base name and the layer's short error message.
						oSynchroParameter.CompteRendu = oSynchroParameter.CompteRendu + fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_ProgressionRapide_Analyse_Serveur","claRfxSynchroCRM_ProgressionRapide_Analyse_Serveur", new string[]{oSynchroParameter.Num_Phase_Progression.ToString()});
						oSynchroParameter.Num_Phase_Progression += 1;
						NomBase = "Base : " + RowBase.nom_base;
						oSynchroParameter.CompteRendu = oSynchroParameter.CompteRendu + fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Message_Erreur_Connexion_Erp","Erreur de connexion avec l'ERP, pour la base : {0}", new string[]{NomBase}) + System.Environment.NewLine;
						// ajoute l'erreur detaillé de connexion à la base ERP
						oSynchroParameter.CompteRendu = oSynchroParameter.CompteRendu + oBaseCliente.ShortErrorMsg + System.Environment.NewLine;
						oSynchroParameter.Flag_Erreur = true;
						fBaseCliente.Ajouter_Info_Journal(oSynchroParameter.CompteRendu);
					}
				}
			}
			finally
			{
				var disp_68 = ListeBase as System.IDisposable;
				if (disp_68 != null) { disp_68.Dispose(); }
			}
			fBag.AddTraceOut("claRfxSynchroCRM_Synchroniser_Dataset");
		}

		// =====================================================
		// METHODE PRIVEE Synchroniser_Documents()
		// synchronise les documents joints
		// =====================================================
		private void Synchroniser_Documents(ref claRfxSynchroCRMParameterBag oParameter, Int16 p_Choix_Niveau)
		{
			// Gets its own session; the caller decides whether it runs at all.
			AppLayer.claAppSynchroCRM oSynchroAdmin = new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);

			oSynchroAdmin.PhaseProgression = fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Statut_sync_PJ","Synchronisation : {0}", new string[]{oParameter.Num_Phase_Progression.ToString()});
			// In batch mode the progress label also shows the attachment level.
			if(fBag.GlobalInfo.ModeBatch)
			{
				oSynchroAdmin.PhaseProgression = oSynchroAdmin.PhaseProgression + " - " + fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_Niveau_PJ","Niveau {0}", new string[]{p_Choix_Niveau.ToString()});
			}
			oParameter.Num_Phase_Progression+= 1;
			// When an extended preference is on or in batch mode, all four change types are
			// treated as detected; otherwise the flags gathered during the CRM pass are passed on.
			if(fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue_Next || fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue || fBag.GlobalInfo.ModeBatch)
			{
				// synchro étendue : on considère toutes les modifications comme détectées
				oSynchroAdmin.DocHeader_Creation_Client_Detectee = true;
				oSynchroAdmin.DocHeader_Creation_Serveur_Detectee = true;
				oSynchroAdmin.DocHeader_Annulation_Client_Detectee = true;
				oSynchroAdmin.DocHeader_Annulation_Serveur_Detectee = true;
			}
			else
			{
				oSynchroAdmin.DocHeader_Creation_Client_Detectee = oParameter.DocHeader_Creation_Client_Detectee;
				oSynchroAdmin.DocHeader_Creation_Serveur_Detectee = oParameter.DocHeader_Creation_Serveur_Detectee;
				oSynchroAdmin.DocHeader_Annulation_Client_Detectee = oParameter.DocHeader_Annulation_Client_Detectee;
				oSynchroAdmin.DocHeader_Annulation_Serveur_Detectee = oParameter.DocHeader_Annulation_Serveur_Detectee;
			}
			oSynchroAdmin.ev_RafraichirFenetreProgression += Form_RafraichirFenetreProgression;
			if(oSynchroAdmin.Debute_Synchro_Client_Serveur(false, ""))
			{
				// On failure, the next-extended preference is saved as true, so the next run syncs
				// attachments in extended mode whatever was detected. A later success saves it
				// back to false. Failure here sets Flag_Erreur but not the grave flag.
				if(!oSynchroAdmin.Effectue_Session_Synchro_Documents(p_Choix_Niveau))
				{
					// synchro en erreur
					oParameter.Flag_Erreur=true;
					if(!fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue_Next)
					{
						fBaseCliente.UserBaseSettings.Save_SynchroDocEtendueNext(1 == 1);
					}
				}
				else
				{
					if(fBaseCliente.UserBaseSettings.Pref_Synchronisation_PJ_Etendue_Next)
					{
						fBaseCliente.UserBaseSettings.Save_SynchroDocEtendueNext(false);
					}
				}
				// recopie le compte rendu
				oParameter.CompteRendu=oParameter.CompteRendu + oSynchroAdmin.CompteRendu_Session + System.Environment.NewLine;
				if((oSynchroAdmin.Flag_SessionCreee))
				{
					oParameter.Flag_SessionCreee=true;
				}
				// fin de synchro client CRM -> serveur CRM
				oSynchroAdmin.Termine_Synchro_Client_Serveur(1 == 1);
			}
			else
			{
				// A failed start is an error, and the session report explains why.
				oParameter.CompteRendu = oParameter.CompteRendu + oSynchroAdmin.CompteRendu_Session + System.Environment.NewLine;
				oParameter.Flag_Erreur=true;
			}
			try 
			{
				oSynchroAdmin.ev_RafraichirFenetreProgression -= Form_RafraichirFenetreProgression;
			}
			catch
			{
			}
			this.Raz_Fenetre_Mesages();
			oSynchroAdmin = null;
		}

		// =====================================================
		// METHODE ADMINISTRATION DES UTILISATEURS
		// =====================================================
		public void Synchroniser_Admin_Users(bool p_debut)
		{
			// Raz_Synchro runs on both calls, so the begin result is cleared before the end call.
			// The begin call keeps the session even when it fails, so a later end call still ends
			// it. An end call without a begin only writes a "session unknown" report and leaves
			// fRetour_Synchro_OK false.
			this.Raz_Synchro();
			if(p_debut)
			{
				fSynchroAdmin = new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);
				// declenche la synchro
				fRetour_Synchro_OK = fSynchroAdmin.Debute_Administration_Users();
				if(!fRetour_Synchro_OK)
				{
					fMessageJournal_session = fSynchroAdmin.CompteRendu_Session;
				}
				return;
			}
			// gère la synchro fin
			if(fSynchroAdmin == null)
			{
				fMessageJournal_session= fLoc.GetText(Asy.IdRes,"ClaRSynchroCRM_Session_Inconnue","CompteRendu : Session inconnue");
				CalreVo.Kernel.StringTools.ConcatNewLine(ref fMessageJournal_session, "Administration des utilisateurs non démarrée");
				return;
			}
			// The field is set to null after the end call whatever its result, so a second end
			// call takes the "not started" branch.
			fRetour_Synchro_OK = fSynchroAdmin.Termine_Administration_Users();
			if(!fRetour_Synchro_OK)
			{
				fMessageJournal_session= fLoc.GetText(Asy.IdRes,"ClaRSynchroCRM_Session_Inconnue","CompteRendu : Session inconnue");
				CalreVo.Kernel.StringTools.ConcatNewLine(ref fMessageJournal_session, fSynchroAdmin.CompteRendu_Session);
			}
			fSynchroAdmin = null;
		}





		// =====================================================
		// METHODE ADMINISTRATION DES PROFILS
		// =====================================================
		public void Synchroniser_Admin_Profils(bool p_debut)
		{
			// Same two-call pattern as the user administration, using the profile begin and end
			// methods and profile-specific texts.
			this.Raz_Synchro();
			if(p_debut)
			{
				fSynchroAdmin = new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);
				// declenche la synchro
				fRetour_Synchro_OK = fSynchroAdmin.Debute_Administration_Profils();
				if(!fRetour_Synchro_OK)
				{
					fMessageJournal_session = fSynchroAdmin.CompteRendu_Session;
				}
				return;
			}
			// gère la synchro fin
			if(fSynchroAdmin == null)
			{
				fMessageJournal_session= fLoc.GetText(Asy.IdRes,"ClaRSynchroCRM_Session_Inconnue_Profils","CompteRendu : Session inconnue (profils)");
				CalreVo.Kernel.StringTools.ConcatNewLine(ref fMessageJournal_session, "Administration des profils non démarrée");
				return;
			}
			fRetour_Synchro_OK = fSynchroAdmin.Termine_Administration_Profils();
			if(!fRetour_Synchro_OK)
			{
				fMessageJournal_session= fLoc.GetText(Asy.IdRes,"ClaRSynchroCRM_Session_Inconnue_Profils","CompteRendu : Session inconnue (profils)");
				CalreVo.Kernel.StringTools.ConcatNewLine(ref fMessageJournal_session, fSynchroAdmin.CompteRendu_Session);
			}
			fSynchroAdmin = null;
		}





		// =====================================================
		// METHODE ADMINISTRATION DES Restrictions
		// =====================================================
		public void Synchroniser_Admin_Restrictions(bool p_debut)
		{
			// Same two-call pattern again, for restrictions.
			this.Raz_Synchro();
			if(p_debut)
			{
				fSynchroAdmin = new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);
				// declenche la synchro
				fRetour_Synchro_OK = fSynchroAdmin.Debute_Administration_Restrictions();
				if(!fRetour_Synchro_OK)
				{
					fMessageJournal_session = fSynchroAdmin.CompteRendu_Session;
				}
				return;
			}
			// gère la synchro fin
			if(fSynchroAdmin == null)
			{
				fMessageJournal_session= fLoc.GetText(Asy.IdRes,"ClaRSynchroCRM_Session_Inconnue_Restrictions","CompteRendu : Session inconnue (restrictions)");
				CalreVo.Kernel.StringTools.ConcatNewLine(ref fMessageJournal_session, "Administration des restrictions non démarrée");
				return;
			}
			fRetour_Synchro_OK = fSynchroAdmin.Termine_Administration_Restrictions();
			if(!fRetour_Synchro_OK)
			{
				fMessageJournal_session= fLoc.GetText(Asy.IdRes,"ClaRSynchroCRM_Session_Inconnue_Restrictions","CompteRendu : Session inconnue (restrictions)");
				CalreVo.Kernel.StringTools.ConcatNewLine(ref fMessageJournal_session, fSynchroAdmin.CompteRendu_Session);
			}
			fSynchroAdmin = null;
		}




		// ================================================================================
		// PRIVEE FUNCTION RAZ_SYNCHRO
		// Raz des variables de retour
		// ================================================================================
		private void Raz_Synchro()
		{
			// Leaves the running flag and the status text alone; those belong to
			// Verrouiller_Synchronisation and Deverrouiller_Synchronisation.
			fMessageJournal_session="Raz_Synchro";
			// Restarts the ten-second delay before progress messages are shown.
			fDateDeverrouillage=System.DateTime.Now;
			fRetour_Erreur_Grave=false;
			fRetour_Version_Serveur_Differente=false;
			fRetour_Recharger_Donnees=false;
			fOptDeverrouiller=false;
			fRetour_Synchro_OK=false;
			fRetour_Verrou_Serveur_deja_pose=false;
			fRetour_Echec_Connexion_Serveur=false;
		}




		// =====================================================
		// METHODE PRIVEE VERIFIER LA CONNEXION EN MODE CRM-Serveur
		// =====================================================
		private Boolean Tester_Connexion_Serveur(bool p_Forcer)
		{
			// Uses a throwaway session object just for the connection test.
			AppLayer.claAppSynchroCRM oSynchroAdmin=new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);
			bool succes=false;

			// An exception becomes a plain failure after being logged, so callers only need to
			// check the result.
			try 
			{
				// tag la connection CRM
				succes = oSynchroAdmin.Tester_Connexion_Serveur(1 == 1,false);
			}
			catch(System.Exception excep)
			{
				succes = false;
				string msg="Erreur de connexion au serveur CRM" + System.Environment.NewLine + excep.Message;
				fBaseCliente.Ajouter_Info_Journal(msg);
				fBag.AddTrace(msg,0);
			}
			if(!succes)
			{
				// On failure, the server report replaces fMessageJournal_session, so an early
				// return from the interactive or timer run exposes that report.
				fRetour_Echec_Connexion_Serveur = true;
				fRetour_Synchro_OK = false;
				fMessageJournal_session = oSynchroAdmin.CompteRendu_Session;
				fBaseCliente.Ajouter_Info_Journal(string.Format("Synchronisation : {0}",oSynchroAdmin.CompteRendu_Session));
				// sauve le compte rendu
				fBag.AddTrace(oSynchroAdmin.CompteRendu_Session,0);
			}
			return succes;
		}

		// =====================================================
		// METHODE PRIVEE EstModifierNonSynchro avec journalisation
		// =====================================================
		private Boolean EstModifierNonSynchro(eModeSynchro p_ModeSynchro)
		{
			// Uses a throwaway session just to ask whether client changes are waiting.
			AppLayer.claAppSynchroCRM oSynchroAdmin=new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);
			Boolean EstModifierNonSynchro=oSynchroAdmin.Existe_Modifs_Attente_Client();

			// journalise si rien n'est à synchroniser
			if(!EstModifierNonSynchro)
			{
				// Only the "nothing pending" case is journaled; when changes are waiting, the
				// caller goes on without a log line here.
				fBaseCliente.Ajouter_Info_Journal(string.Format("AccueilData : Synchroniser_CRM_Interactif {0} : {1}",p_ModeSynchro.ToString(),"Aucune modification en attente de synchronisation"));
				fBag.AddTrace("Aucune modification en attente de synchronisation",0);
			}
			return EstModifierNonSynchro;
		}
		// =====================================================
		// METHODE PRIVEE Synchroniser_Dataset_Interactif: liste des bases ERP synchronisées à distance
		// =====================================================
		private void Synchroniser_Dataset_Interactif(ref ReflexClient.Common.dsBase0 dsBaseCliente, ref claRfxSynchroCRMParameterBag p_crmParamBag)
		{
			// The label uses the phase counter without advancing it, so the first ERP base shows
			// the same number.
			AppLayer.claAppSynchroCRM oSynchroAdmin=new AppLayer.claAppSynchroCRM(fBag,fBag.UserInfo.Profil_CRM_Acceder);

			oSynchroAdmin.PhaseProgression = fLoc.GetText(Asy.IdRes,"claRfxSynchroCRM_ProgressionRapide_Liste_ERP","claRfxSynchroCRM_ProgressionRapide_Liste_ERP", new string[]{p_crmParamBag.Num_Phase_Progression.ToString()});
			oSynchroAdmin.ev_RafraichirFenetreProgression += Form_RafraichirFenetreProgression;
			if(oSynchroAdmin.Debute_Synchro_Client_Serveur(false, ""))
			{
				// synchronise les bases erp à distance
				oSynchroAdmin.Fill_Liste_Base_ERP_sync_a_distance(dsBaseCliente);
				oSynchroAdmin.Termine_Synchro_Client_Serveur(false);
			}
			else
			{
				// A failure sets Flag_Erreur, which makes the interactive run skip the first ERP
				// pass.
				p_crmParamBag.CompteRendu=p_crmParamBag.CompteRendu + oSynchroAdmin.CompteRendu_Session + System.Environment.NewLine;
				p_crmParamBag.Flag_Erreur=true;
			}
			try 
			{
				oSynchroAdmin.ev_RafraichirFenetreProgression -= Form_RafraichirFenetreProgression;
			}
			catch
			{
			}
			this.Raz_Fenetre_Mesages();
			oSynchroAdmin = null;
		}



		// =========================
		// Fenetre Progression
		// =========================
		private void Form_RafraichirFenetreProgression(object sender, ref ProcessingStepEventArgs e)
		{
			// Holds back progress until ten seconds after the last Raz_Synchro. For example, an
			// event 7 s after the reset is dropped; one at 11 s is shown and sets the flag, so
			// later events pass without the time check.
			if(!(fOptDeverrouiller))
			{
				// la progression n'est affichée qu'après 10 secondes
				if((System.DateTime.Now - fDateDeverrouillage).TotalSeconds > 10)
				{
					fOptDeverrouiller=true;
				}
				else
				{
					return;
				}
			}
			// The text reads "Info : " followed by the step text, value and second text separated
			// by spaces.
			string Message = fLoc.GetText(Asy.IdRes,"Info","Info") + " : ";
			Message = Message + string.Format("{0} {1} {2}",e.StepText,e.StepValue,e.StepText2);
			// affiche la fenetre
			CalreVo.Wpf.Messenger.Default.Send(new String[]{Message}, eMessengerContext.BusyMessage);
		}


	
		/// <summary>
		/// Sends one empty string to the busy-message context to clear it; called after each
		/// session's progress handler is removed.
		/// </summary>
		private void Raz_Fenetre_Mesages()
		{
			CalreVo.Wpf.Messenger.Default.Send(new String[]{""}, eMessengerContext.BusyMessage);
		}
	}
}
