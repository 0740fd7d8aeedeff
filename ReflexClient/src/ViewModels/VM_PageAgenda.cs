/*
 * Backs an agenda page. It loads appointments, absences, announcements and tasks from four
 * application-layer objects into one shared event dataset, covering the current user and any other
 * users ticked in a user list, and exposes both lists as sorted DataViews. The first Charger_vue
 * creates those objects and loads users, then events; later calls either reload fully or only
 * replay notifications, depending on Page_doit_etre_raffraichie. Every list change is wrapped in
 * an "Actualisation" event before it and an "Actualisee" event after it. Messenger subscriptions
 * reload or re-flag single rows when an item is edited elsewhere, and per-row results are reported
 * through ListeEvenements_Raffraichie.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using CalreVo;
using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;


namespace ReflexClient.ViewModels
{
   public partial class VM_PageAgenda : ViewModelBase, IViewModelPage
   {

      #region Variables locales et déclarations courtes

      /// <summary>
      /// Page identifier received by the constructor and returned unchanged by Id_Page.
      /// </summary>
      protected ePage _Id_Page;

      /// <summary>
      /// User whose agenda the page shows, set by Action_Changer_Utilisateur: the current user, the
      /// single selected user, or 0 when none or several apply.
      /// </summary>
      private short _Id_User_Page_Agenda;

      /// <summary>
      /// Lower date bound of what is loaded. It starts at today minus six months, every fill uses
      /// it as the start of its range, and it only ever moves earlier, in
      /// Rafraichir_Evenements_Selon_Filtres.
      /// </summary>
      private DateTime _UTC_dt_PremierEvenement;

      /// <summary>
      /// Created in Initialiser_Page rather than in the constructor, so they stay null until the
      /// first Charger_vue. Each method that uses them returns early while
      /// _ViewModel_est_Initialise is not true.
      /// </summary>
      private claAppRdv _AppRdv;
      private claAppAbsence _AppAbsence;
      private claAppAnnonce _AppAnnonce;
      private claAppTache _AppTache;

      /// <summary>
      /// One dataset holds the events of every loaded user; its dtEvenement table is attached to
      /// _dv_Liste_Evt after each list load.
      /// </summary>
      private dsAgendaEvt1 _ds_Liste_Evt;
      private DataView _dv_Liste_Evt;
      /// <summary>
      /// Each user row carries selected, the choice made in the list, and selected_origin, meaning
      /// that user's events are already in _ds_Liste_Evt. Comparing the two flags decides what gets
      /// fetched or reset.
      /// </summary>
      private dsPersonne.dtPersonneDataTable _dt_Liste_User;
      private DataView _dv_Liste_User;
      /// <summary>
      /// Ten colour indices, zeroed in the constructor; this class only stores them and exposes
      /// them.
      /// </summary>
      private int[] _tab_idxCouleur_User = new int[10];


      /// <summary>
      /// True once the current user's own events are in the dataset. Every clear of the dataset
      /// resets it, so the next list load fetches them again.
      /// </summary>
      private Boolean _Action_Chargement_Terminee;

      /// <summary>
      /// Set from outside the class. When true, Reafficher_vue performs a full reload instead of
      /// replaying notifications, and Action_Charger_Page sets it back to false.
      /// </summary>
      private Boolean _page_doit_etre_raffraichie;


      private bool _Mon_Agenda_checked = true;
      /// <summary>
      /// Defaults to today, which lies inside the initial six-month window, so no backward load
      /// happens until the date moves earlier.
      /// </summary>
      private DateTime _viewStartDate = DateTime.Today;
      private string _CurrentMonthText = string.Empty;
      private string _txt_rechercher = string.Empty;
      private string _Lib_User_Page_Agenda = "";


      /// <summary>
      /// Computed by Action_Charger_Liste_Users from the user's rights and sharing list.
      /// </summary>
      private bool _existe_agenda_Partage;

      /// <summary>
      /// Sub view model for the activities module; its right-click event is forwarded as
      /// TacheNonPlanifRightClicked.
      /// </summary>
      private VM_ModuleActivites _SubVM_ModuleActivites;

      #endregion

      #region ==========  Initialisation  ==========

      /// <summary>Constructeur de la classe.</summary>
      public VM_PageAgenda(claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente, ePage p_Id_Page)
         : base(p_oBag, p_oBaseCliente)
      {
         _Id_Page = p_Id_Page;

         _dv_Liste_Evt = new DataView();

         // The sub view model and the messenger subscriptions are set up in the constructor, so
         // messages can arrive before initialisation; the handlers check the initialisation flag.
         _SubVM_ModuleActivites = new VM_ModuleActivites(_oBag, _oBaseCliente);
         _SubVM_ModuleActivites.itemActivityRightClicked += new EventHandler(_SubVM_ModuleActivites_itemActivityRightClicked);

         _ds_Liste_Evt = new dsAgendaEvt1();
         _dt_Liste_User = new dsPersonne.dtPersonneDataTable();
         _dv_Liste_User = new DataView();
         for (int i = 0; i < _tab_idxCouleur_User.Length; i++)
         {
            _tab_idxCouleur_User[i] = 0;
         }

         // Date limite
         _UTC_dt_PremierEvenement = DateTime.Today.AddMonths(-6);

         // ABONNEMENT MESSENGER_OUTPUT
         Messenger_Abonner();
      }

      /// <summary>
      /// Detaches the right-click handler from the sub view model; as a finalizer it only runs when
      /// the garbage collector collects this object.
      /// </summary>
      ~VM_PageAgenda()
      {
         _SubVM_ModuleActivites.itemActivityRightClicked -= new EventHandler(_SubVM_ModuleActivites_itemActivityRightClicked);
      }

      #endregion

      #region ============================  METHODES PUBLIQUES  ============================

      /// <summary>
      /// Entry point each time the page is shown: the first call initialises and loads, and later
      /// calls go through Reafficher_vue.
      /// </summary>
      public void Charger_vue()
      {
         if (_ViewModel_est_Initialise != true)
         {
            Initialiser_Page();
         }
         else
         {
            Reafficher_vue();
         }
      }

      /// <summary>
      /// Première activation de la page : couches applicatives des évènements, module des
      /// activités, utilisateur de la page, puis chargement des utilisateurs et des évènements
      /// </summary>
      private void Initialiser_Page()
      {
         // The announcement layer is the only one built without the client base.
         _AppRdv = new claAppRdv(_oBag, _oBaseCliente);
         _AppAbsence = new claAppAbsence(_oBag, _oBaseCliente);
         _AppAnnonce = new claAppAnnonce(_oBag);
         _AppTache = new claAppTache(_oBag, _oBaseCliente);

         _SubVM_ModuleActivites.Initialiser();

         // The flag must be set before the two calls below, because Action_Charger_Page returns
         // immediately while it is false.
         _ViewModel_est_Initialise = true;

         // At this point the user list is still empty, so with Mon_Agenda_checked at its default
         // true the page user becomes the current user.
         Action_Changer_Utilisateur();
         Action_Charger_Page();
      }

      public void Reafficher_vue()
      {
         // Without the flag, nothing is fetched. The four notifications are raised nested (events
         // begin, users begin, users end, events end) so that listeners rebuild their displays
         // from the unchanged data.
         if (_page_doit_etre_raffraichie == true)
         {
            Action_Charger_Page();
         }
         else
         {
            Raise_ListeEvenements_Actualisation(new EventArgs());
            Raise_ListeUsers_Actualisation(new EventArgs());
            Raise_ListeUsers_Actualisee(new EventArgs());
            Raise_ListeEvenements_Actualisee(new EventArgs());
         }
      }

      public void Raffraichir_page_courante()
      {
         Action_Charger_Page();
      }

      /// <summary>
      /// Full reload, in a fixed order. Users are loaded first because that step rebuilds the user
      /// table the event load reads. Reinitialiser then clears selected_origin, so every selected
      /// user is treated as new. Events are loaded next, and finally the sub view model's unplanned
      /// tasks.
      /// </summary>
      private void Action_Charger_Page()
      {
         if (_ViewModel_est_Initialise != true)
         {
            // La page doit tjrs etre initialisee avant de recharger les données associées.
            return;
         }

         Action_Charger_Liste_Users();

         Reinitialiser_Liste_Evenements();

         Action_Charger_Liste_Evenements();

         _SubVM_ModuleActivites.Action_Charger_Liste_Taches_Non_planifiees();

         _page_doit_etre_raffraichie = false;
      }

      public ePage Id_Page
      {
         get { return _Id_Page; }
      }

      public Boolean Page_doit_etre_raffraichie
      {
         get { return _page_doit_etre_raffraichie; }
         set { _page_doit_etre_raffraichie = value; }
      }

      public short Id_User_Page_Agenda
      {
         get { return _Id_User_Page_Agenda; }
      }

      /// <summary>
      /// The DataView is bound to dtEvenement only at the end of Action_Charger_Liste_Evenements.
      /// </summary>
      public dsAgendaEvt1 ds_Liste_Evt
      {
         get { return _ds_Liste_Evt; }
         set { _ds_Liste_Evt = value; }
      }

      public DataView dv_Liste_Evt
      {
         get { return _dv_Liste_Evt; }
         set { _dv_Liste_Evt = value; }
      }

      public dsPersonne.dtPersonneDataTable dt_Liste_User
      {
         get { return _dt_Liste_User; }
         set { _dt_Liste_User = value; }
      }

      public DataView dv_Liste_User
      {
         get { return _dv_Liste_User; }
         set { _dv_Liste_User = value; }
      }

      public int[] tab_idxCouleur_User
      {
         get { return _tab_idxCouleur_User; }
         set { _tab_idxCouleur_User = value; }
      }

      /// <summary>
      /// A plain setter with no notification; the value takes effect at the next
      /// Action_Changer_Utilisateur.
      /// </summary>
      public Boolean Mon_Agenda_checked
      {
         get { return _Mon_Agenda_checked; }
         set { _Mon_Agenda_checked = value; }
      }

      /// <summary>
      /// After storing the value, the setter checks whether the new start date lies before the
      /// loaded bound and, if it does, loads the missing period.
      /// </summary>
      public DateTime ViewStartDate
      {
         get { return _viewStartDate; }
         set
         {
            // ATTENTION : LA DATE PEUT ETRE REIMPOSEE SELON CE QUI A ETE SELECTIONNE DANS LE DROPDOWN VIEW TYPE
            SetProperty<DateTime>(ref _viewStartDate, value);
            Rafraichir_Evenements_Selon_Filtres();
         }
      }

      /// <summary>
      /// Only stored and notified here; nothing in this class reads it.
      /// </summary>
      public string CurrentMonthText
      {
         get { return _CurrentMonthText; }
         set { SetProperty<string>(ref _CurrentMonthText, value); }
      }

      /// <summary>
      /// Only stored and notified here; no filtering in this class reads it.
      /// </summary>
      public string txt_rechercher
      {
         get { return _txt_rechercher; }
         set { SetProperty<string>(ref _txt_rechercher, value); }
      }

      public string Lib_User_Page_Agenda
      {
         get { return _Lib_User_Page_Agenda; }
         set { SetProperty<string>(ref _Lib_User_Page_Agenda, value); }
      }

      public Boolean existe_Agenda_Partage
      {
         get { return _existe_agenda_Partage; }
         set { SetProperty<Boolean>(ref _existe_agenda_Partage, value); }
      }


      public VM_ModuleActivites SubVM_ModuleActivites
      {
         get { return _SubVM_ModuleActivites; }
         set { SetProperty<VM_ModuleActivites>(ref _SubVM_ModuleActivites, value); }
      }

      #endregion


      #region evenement ListeEvenements_Actualisation

      /// <summary>
      /// Raised before the event list is changed; ListeEvenements_Actualisee is raised after it.
      /// Listeners can suspend their displays between the two.
      /// </summary>
      public event EventHandler ListeEvenements_Actualisation; // déclaration de la notification
      protected void Raise_ListeEvenements_Actualisation(EventArgs e)
      {
         // The delegate is copied to a local so that an unsubscription between the null check and
         // the call cannot leave a null to invoke; the other raise methods follow the same
         // pattern.
         var handler = ListeEvenements_Actualisation;
         if (handler == null)
            return;
         handler(this, e);
      }




      #endregion

      #region evenement ListeEvenements_Actualisee

      public event EventHandler ListeEvenements_Actualisee; // déclaration de la notification
      protected void Raise_ListeEvenements_Actualisee(EventArgs e)
      {
         var handler = ListeEvenements_Actualisee;
         if (handler == null)
            return;
         handler(this, e);
      }

      #endregion

      #region evenement ListeEvenements_Raffraichie

      /// <summary>
      /// Per-row notification carrying the action (added, refreshed, deleted) and the id_event of
      /// the row concerned.
      /// </summary>
      public event ActionRequestEventHandler ListeEvenements_Raffraichie;


      protected void Raise_ListeEvenements_Raffraichie(ActionRequestEventArgs e)
      {
         var handler = ListeEvenements_Raffraichie;


         if (handler == null)
            return;
         handler(this, e);
      }


      #endregion

      #region evenement ListeUsers_Actualisation

      public event EventHandler ListeUsers_Actualisation; // déclaration de la notification
      protected void Raise_ListeUsers_Actualisation(EventArgs e)
      {
         var handler = ListeUsers_Actualisation;
         if (handler == null)
            return;
         handler(this, e);
      }


      #endregion

      #region evenement ListeUsers_Actualisee

      public event EventHandler ListeUsers_Actualisee; // déclaration de la notification
      protected void Raise_ListeUsers_Actualisee(EventArgs e)
      {
         var handler = ListeUsers_Actualisee;
         if (handler == null)
            return;
         handler(this, e);
      }

      #endregion


      #region evenement TacheNonPlanifRightClicked
      // renvoyé par l'objet subordonné du modbare Activité

      public event EventHandler TacheNonPlanifRightClicked; // déclaration de la notification
      /// <summary>
      /// Passes on the original sender from the sub view model rather than this object.
      /// </summary>
      protected void Raise_TacheNonPlanifRightClicked(Object sender, System.EventArgs e)
      {
         var handler = TacheNonPlanifRightClicked;
         if (handler == null)
            return;
         handler(sender, e);
      }


      void _SubVM_ModuleActivites_itemActivityRightClicked(object sender, EventArgs e)
      {
         Raise_TacheNonPlanifRightClicked(sender, e);
      }

      #endregion

      #region      ACTIONS de la page

      /// <summary> Déclenche l'évènement ListeEvenements_Actualisation.
      /// Relance la recherche des évènement de la liste par personne sélectionnée par utilisateur.
      /// </summary>
      private void Rafraichir_Evenements_Selon_Filtres()
      {
         // The application-layer objects do not exist before initialisation.
         if (_ViewModel_est_Initialise != true)
            return;

         DateTime l_UTC_dt_debut_agenda = ViewStartDate;
         // Only a move to an earlier date triggers a fetch. Example: the bound is six months ago
         // and the view moves to eight months ago. The new bound becomes fourteen months ago, and
         // only the range from fourteen to six months ago is fetched and added to the dataset.
         if (l_UTC_dt_debut_agenda < _UTC_dt_PremierEvenement)
         {
            // Dès qu'on change de période de visualisation on doit agrandir la période chargée
            Raise_ListeEvenements_Actualisation(new EventArgs());

            // The old bound becomes the end of the range, so periods already loaded are not
            // requested again.
            DateTime l_UTC_dt_fin = _UTC_dt_PremierEvenement;
            _UTC_dt_PremierEvenement = l_UTC_dt_debut_agenda.Date.AddMonths(-6);

            // The current user gets all four kinds of events.
            _AppRdv.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, l_UTC_dt_fin);
            _AppAbsence.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, l_UTC_dt_fin);
            _AppTache.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, l_UTC_dt_fin);
            _AppAnnonce.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, l_UTC_dt_fin);

            // Other users whose events are already loaded get three kinds; announcements are
            // fetched only for the current user. Users who are selected but not yet loaded are
            // skipped here; the next list load fetches them from the new bound.
            foreach (dsPersonne.dtPersonneRow l_row in _dt_Liste_User.Where(a => a.selected_origin == true))
            {
               _AppRdv.Fill_Liste_Page_agenda(_ds_Liste_Evt, (short)l_row.id_enreg, _UTC_dt_PremierEvenement, l_UTC_dt_fin);
               _AppAbsence.Fill_Liste_Page_agenda(_ds_Liste_Evt, (short)l_row.id_enreg, _UTC_dt_PremierEvenement, l_UTC_dt_fin);
               _AppTache.Fill_Liste_Page_agenda(_ds_Liste_Evt, (short)l_row.id_enreg, _UTC_dt_PremierEvenement, l_UTC_dt_fin);
            }

            Raise_ListeEvenements_Actualisee(new EventArgs());
         }
      }

      /// <summary>
      /// Chooses the page owner from the checkbox and the number of selected users. Example:
      /// checkbox off and exactly one user, id 7, selected gives owner 7 and a label built with
      /// that user's cached name. Checkbox on with no selection gives the current user. Checkbox
      /// off with none gives 0 and the "no user" label. Every other combination gives 0 and the
      /// "several users" label.
      /// </summary>
      public void Action_Changer_Utilisateur()
      {
         String l_nom;
         List<int> l_Liste_Users = new List<int>();

         // Controler s'il y a des users sélectionnés
         foreach (var l_Row in _dt_Liste_User.Where(a => a.selected == true))
         {
            l_Liste_Users.Add(l_Row.id_enreg);
         }

         if (Mon_Agenda_checked == true && (l_Liste_Users.Count == 0))
         {
            _Id_User_Page_Agenda = _oBag.UserInfo.Id_User;
            Lib_User_Page_Agenda = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Libelle_Mon_Agenda", "Obtient_Libelle_Page_Agenda");
         }
         else if (Mon_Agenda_checked == false && (l_Liste_Users.Count == 1))
         {
            // id_enreg is an int and is narrowed to short here, as in every fill call of this
            // class.
            _Id_User_Page_Agenda = (short)l_Liste_Users[0];
            l_nom = _oBaseCliente.Cache.Get_Nom_User(_Id_User_Page_Agenda);
            Lib_User_Page_Agenda = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Libelle_Compte_Agenda", "Obtient_Libelle_Page_Agenda", new string[] { l_nom });
         }
         else if (Mon_Agenda_checked == false && (l_Liste_Users.Count == 0))
         {
            _Id_User_Page_Agenda = 0;
            Lib_User_Page_Agenda = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Libelle_Aucun_User", "Obtient_Libelle_Page_Agenda");
         }
         else
         {
            _Id_User_Page_Agenda = 0;
            Lib_User_Page_Agenda = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Libelle_Plusieurs_Users", "Obtient_Libelle_Page_Agenda");
         }

         // Keeps the sub view model's checkbox in step with the page.
         _SubVM_ModuleActivites.Mon_Agenda_checked = Mon_Agenda_checked;

      }


      /// <summary>
      /// Incremental load: only users selected since the last load are fetched, unless a loaded
      /// user was deselected, in which case everything is cleared and refetched.
      /// </summary>
      public void Action_Charger_Liste_Evenements()
      {
         // Already loaded and nobody newly selected: only the notifications are replayed, and the
         // deselection check below is not reached on this path.
         if (_Action_Chargement_Terminee == true)
         {
            // Contrôle s'il y a un nouvel user sélectionné dans la liste
            if (_dt_Liste_User.Where(b => (b.selected == true && b.selected_origin == false)).Count() == 0)
            {
               // raffraichir la page
               Raise_ListeEvenements_Actualisation(new EventArgs());
               Raise_ListeEvenements_Actualisee(new EventArgs());
               return;
            }
         }

         // Des users déjà chargés ont été désélectionnés : tout recharger
         if (_dt_Liste_User.Where(b => (b.selected == false && b.selected_origin == true)).Count() > 0)
         {
            Reinitialiser_Liste_Evenements();
         }

         Raise_ListeEvenements_Actualisation(new EventArgs());

         // Réinitialiser le Table de la DataView
         _dv_Liste_Evt.Table = null;

         // Charger_Evenement sets Id_Unique to one record id before a single-item fill; here it is
         // put back to -1 before the list fills.
         _AppRdv.Id_Unique = -1;
         _AppAbsence.Id_Unique = -1;
         _AppAnnonce.Id_Unique = -1;
         _AppTache.Id_Unique = -1;

         // Only on a first load, or after a reset, are the current user's four kinds of events
         // fetched, from the bound up to ctDATE_MAX.
         if (_Action_Chargement_Terminee == false)
         {
            // Si c'est la première fois qu'on charge la page, les évènements de mon User doivent être pris en compte
            _AppRdv.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            _AppAbsence.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            _AppTache.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            _AppAnnonce.Fill_Liste_Page_agenda(_ds_Liste_Evt, _oBag.UserInfo.Id_User, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            _Action_Chargement_Terminee = true;
         }

         foreach (dsPersonne.dtPersonneRow l_row2 in _dt_Liste_User.Where(b => (b.selected == true && b.selected_origin == false)))
         {
            _AppRdv.Fill_Liste_Page_agenda(_ds_Liste_Evt, (short)l_row2.id_enreg, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            _AppAbsence.Fill_Liste_Page_agenda(_ds_Liste_Evt, (short)l_row2.id_enreg, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            _AppTache.Fill_Liste_Page_agenda(_ds_Liste_Evt, (short)l_row2.id_enreg, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
            // Marking the row as loaded makes the next call skip this user unless the user is
            // deselected.
            l_row2.selected_origin = true;
         }


         _dv_Liste_Evt.Table = _ds_Liste_Evt.dtEvenement;

         _dv_Liste_Evt.Sort = "date";

         Raise_ListeEvenements_Actualisee(new EventArgs());
      }


      /// <summary> Déclenche l'évènement ListeEvenements_Raffraichie .
      /// Sauvegarde les modifications de données courantes et déclenche l'évènement.
      /// </summary>
      /// <param name="e"> ActionRequestEventArgs évènement contenant l'id de l'item.</param>
      /// <param name="p_UTC_StartDate"> La date de début à enregistrer.</param>
      /// <param name="p_UTC_EndDate"> La date de fin à enregistrer.</param>
      public void Action_Modifier_Dates_Evenement(ActionRequestEventArgs e, DateTime p_UTC_StartDate, DateTime p_UTC_EndDate, Boolean p_IsAllDay)
      {
         String l_msgErreur;

         Boolean l_retour = false;
         String l_msgErrtitle;

         // Dispatches on the table of the dragged item. For any other table, l_retour stays false
         // and the error box is shown with an empty detail.
         switch (e.Id_SchemaTable)
         {
            case eSchemaTable.Rendezvous:
               l_retour = _AppRdv.Update_Dates_Rendezvous(e.Id_Selected, p_UTC_StartDate, p_UTC_EndDate, p_IsAllDay);
               l_msgErreur = _AppRdv.ErrorMsg;
               break;
            case eSchemaTable.Absence:
               l_retour = _AppAbsence.Update_Dates_Absence(e.Id_Selected, p_UTC_StartDate, p_UTC_EndDate, p_IsAllDay);
               l_msgErreur = _AppAbsence.ErrorMsg;
               break;
            case eSchemaTable.Annonce:
               l_retour = _AppAnnonce.Update_Dates_Annonce(e.Id_Selected, p_UTC_StartDate, p_UTC_EndDate);
               l_msgErreur = _AppAnnonce.ErrorMsg;
               break;
            case eSchemaTable.Tache:
               // Giving a task dates is done by planning it.
               l_retour = _AppTache.Planifier_Tache(e.Id_Selected, p_UTC_StartDate, p_UTC_EndDate, p_IsAllDay);
               l_msgErreur = _AppTache.ErrorMsg;
               break;
            default:
               l_msgErreur = "";
               break;
         }

         // Envoyer le message de rafraichissement
         if (l_retour == true)
         {
            // On success, the change is broadcast; the ItemChange message also comes back to this
            // object's own subscription, which reloads the edited row.
            Action_Raffraichir_Informations(e.Id_SchemaTable, e.Id_Selected);
         }
         else
         {
            l_msgErrtitle = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Message_Echec_Modification", "Modifier_Dates_Evenement");
            // The message is the localised text, then the method name, a line break and the
            // application layer's ErrorMsg.
            l_msgErreur = _oLocal.GetText(Asy.IdRes, "Dates_non_modifiees", "Tentative de modifier les dates provoque une erreur !") + "Modifier_Dates_Evenement" + "\r\n" + l_msgErreur;
            MessageBox_Show_Error(l_msgErreur, l_msgErrtitle);
         }
      }

      /// <summary> Déclenche l'évènement ListeEvenements_Raffraichie .
      /// Abandonne et/ou sauvegarde les modifications de données courantes et déclenche l'évènement.
      /// </summary>
      public void Action_Deplanifier_Tache(int p_id_tache)
      {
         String l_msgErreur;
         Boolean l_retour;

         // The ErrorMsg is read whatever the result, but it is shown only on failure.
         l_retour = _AppTache.Deplanifier_Tache(p_id_tache);
         l_msgErreur = _AppTache.ErrorMsg;

         // Envoyer le message de rafraichissement
         if (l_retour == true)
         {
            Action_Raffraichir_Informations(eSchemaTable.Tache, p_id_tache);
         }
         else
         {
            String l_msgErrtitle = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Message_Echec_Deplanifier", "Deplanifier_Evenement");
            l_msgErreur = _oLocal.GetText(Asy.IdRes, "Erreur_Deplanification", "Tentative de deplaniffier la tache provoque une erreur !") + "Deplanifier_Evenement" + "\r\n" + l_msgErreur;
            MessageBox_Show_Error(l_msgErreur, l_msgErrtitle);
         }


      }


      /// <summary>
      /// Procédure de souscription
      /// </summary>
      public void Messenger_Abonner()
      {
         // Ajout le 20-12-17 pour permettre de rafraichir la liste d'évènement sur changement dans une fenetre d'édition
         Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Evenement, eMessengerContext.ItemChange);
         // Saved appointments go to the same row-reload handler as ItemChange.
         Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Evenement, eMessengerContext.RendezvousEnregistre);
         // The home page's refresh message only clears the "new" flag on appointment rows; nothing
         // is reloaded.
         Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Evenements_Recents, eMessengerContext.AccueilRafraichirAffichages);
      }


      /// <summary> Méthode prenant en charge le rafraichissement des affichages
      /// </summary>
      /// <param name="p_Selection"> La sélection contenant les Id_Enreg des informations modifiées.</param>
      public void Messenger_Raffraichir_Evenement(claMessengerSelection p_Selection)
      {
         // Only the four event tables shown in the agenda are handled; the other checks skip
         // messages that arrive before loading or carry no items.
         if (p_Selection.Id_Table != eSchemaTable.Rendezvous &&
             p_Selection.Id_Table != eSchemaTable.Tache &&
             p_Selection.Id_Table != eSchemaTable.Absence &&
             p_Selection.Id_Table != eSchemaTable.Annonce)
         {
            return;
         }
         if (_ViewModel_est_Initialise != true)
            return;
         if ((ds_Liste_Evt == null) || (ds_Liste_Evt.Tables.Count == 0))
            return;
         if (p_Selection.ItemList.Count == 0)
            return;



         //On parcourt la liste des éléments qui ont été edité et on recharge les informations nécessaires
         Rafraichir_ds_Liste_Evt(p_Selection, _oBag.UserInfo.Id_User);

         // Les annonces ne sont pas gérées via liste users
         if (p_Selection.Id_Table != eSchemaTable.Annonce)
         {
            // Each other user already loaded may hold a copy of the same record, so each copy is
            // refreshed; announcements exist only under the current user.
            foreach (dsPersonne.dtPersonneRow oRow in _dt_Liste_User.Where(a => a.selected_origin == true))
            {
               Rafraichir_ds_Liste_Evt(p_Selection, (short)oRow.id_enreg);
            }
         }

         // Commits the deletions and merges made per row, so rows marked deleted leave the table.
         ds_Liste_Evt.AcceptChanges();
      }

      /// <summary> Recharge les évènements de la sélection pour un user et met à jour la liste des évènements. </summary>
      void Rafraichir_ds_Liste_Evt(claMessengerSelection p_Selection, short p_Id_User_Liste)
      {
         dsAgendaEvt1 l_ds_Temp;

         foreach (claElement element in p_Selection.ItemList)
         {
            dsAgendaEvt1.dtEvenementRow l_row_Modif;
            dsAgendaEvt1.dtEvenementRow l_NewRow;

            // Clone copies the dataset's schema without its rows, giving an empty table for the
            // single-item load.
            l_ds_Temp = (dsAgendaEvt1)_ds_Liste_Evt.Clone();

            Charger_Evenement(l_ds_Temp, p_Selection, element.Id, p_Id_User_Liste);

            // Looks up the row already shown for this table, record and user; the table enum is
            // narrowed to Byte through Int16 for the lookup.
            l_row_Modif = _ds_Liste_Evt.dtEvenement.Find_ByTableEnregUser((Byte)(Int16)p_Selection.Id_Table, element.Id, p_Id_User_Liste);

            try
            {
               // Nothing came back, for example because the record was removed or no longer
               // belongs to this user. The shown row, if there is one, is deleted and reported as
               // EvenementSupprime; if there is none, the element is skipped.
               if (l_ds_Temp.Tables[0].Rows.Count == 0)
               {
                  if (l_row_Modif == null)
                     continue;

                  // The id is read before Delete because the current values of a deleted row can
                  // no longer be read.
                  int l_id_evenement = l_row_Modif.id_event;
                  l_row_Modif.Delete();
                  Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.EvenementSupprime, l_id_evenement, ""));
                  continue;
               }

               l_NewRow = (dsAgendaEvt1.dtEvenementRow)l_ds_Temp.Tables[0].Rows[0];


               if (l_row_Modif != null)
               {
                  // The new row takes the existing id_event so that listeners keep the identifier
                  // they already hold; AcceptChanges marks it unchanged before the merge
                  // overwrites the shown values.
                  l_NewRow.id_event = l_row_Modif.id_event;
                  l_NewRow.AcceptChanges();
                  _ds_Liste_Evt.Merge(l_ds_Temp, false, MissingSchemaAction.Ignore);
                  Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.EvenementRaffraichi, l_row_Modif.id_event, ""));
                  continue;
               }


               // Pas trouvé l'info dans la liste des évènements, on affiche une nouvelle info
               _ds_Liste_Evt.Merge(l_ds_Temp, false, MissingSchemaAction.Ignore);
               l_row_Modif = _ds_Liste_Evt.dtEvenement.Find_ByTableEnregUser((Byte)(Int16)p_Selection.Id_Table, element.Id, p_Id_User_Liste);
               Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.EvenementAjoute, l_row_Modif.id_event, ""));
            }
            catch (Exception e)
            {
               MessageBox_Show_Error("AppTache." + System.Reflection.MethodBase.GetCurrentMethod().Name + "," +
                _oLocal.GetText(Asy.IdRes, "Erreur_log_evenement", "Erreur modifier les dates de l'évènement")
               + Environment.NewLine + e.Message, "");
            }
         }
      }

      /// <summary> Charge dans le dataset fourni l'évènement désigné pour un user. </summary>
      private void Charger_Evenement(dsAgendaEvt1 p_ds, claMessengerSelection p_Selection, int p_Id, short p_Id_User_Liste)
      {
         // Sets Id_Unique to the record id before filling and leaves it at that value afterwards.
         // A table not listed here leaves p_ds empty, which the caller treats as a deletion.
         switch (p_Selection.Id_Table)
         {
            case eSchemaTable.Rendezvous:
               _AppRdv.Id_Unique = p_Id;
               _AppRdv.Fill_Liste_Page_agenda(p_ds, p_Id_User_Liste, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
               break;
            case eSchemaTable.Absence:
               _AppAbsence.Id_Unique = p_Id;
               _AppAbsence.Fill_Liste_Page_agenda(p_ds, p_Id_User_Liste, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
               break;
            case eSchemaTable.Annonce:
               _AppAnnonce.Id_Unique = p_Id;
               _AppAnnonce.Fill_Liste_Page_agenda(p_ds, p_Id_User_Liste, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
               break;
            case eSchemaTable.Tache:
               _AppTache.Id_Unique = p_Id;
               _AppTache.Fill_Liste_Page_agenda(p_ds, p_Id_User_Liste, _UTC_dt_PremierEvenement, Constantes.ctDATE_MAX);
               break;
         }
      }



      /// <summary> Marque comme lus les rendez-vous de la sélection. </summary>
      /// <param name="p_Selection"> .</param>
      public void Messenger_Raffraichir_Evenements_Recents(claMessengerSelection p_Selection)
      {
         // Only appointments are handled; the remaining checks match those of
         // Messenger_Raffraichir_Evenement.
         if (p_Selection.Id_Table != eSchemaTable.Rendezvous)
            return;
         // On ne gère pas les autres évènements que les rdv
         if (_ViewModel_est_Initialise != true)
            return;
         if (ds_Liste_Evt == null)
            return;
         if (ds_Liste_Evt.Tables.Count == 0)
            return;
         if (p_Selection.ItemList.Count == 0)
            return;


         //On parcourt la liste des éléments qui ont été edité et on recharge les informations nécessaires
         Merger_ds_Liste_Evt_Rdv(p_Selection, _oBag.UserInfo.Id_User);

         // Charge les evenement des autres users utilisant la même table que le user principale de la page agenda
         foreach (dsPersonne.dtPersonneRow oRow in _dt_Liste_User.Where(a => a.selected_origin == true))
         {
            // Every loaded user's copy of the appointment is marked as read as well.
            Merger_ds_Liste_Evt_Rdv(p_Selection, (short)oRow.id_enreg);
         }

         // Commits the flag changes so the rows are no longer reported as modified.
         ds_Liste_Evt.AcceptChanges();
      }


      /// <summary>
      /// Nothing is fetched; rows not currently loaded are skipped, and each matching row has
      /// nouveau cleared and is reported as EvenementRaffraichi.
      /// </summary>
      void Merger_ds_Liste_Evt_Rdv(claMessengerSelection p_Selection, short p_Id_User_Liste)
      {

         foreach (claElement element in p_Selection.ItemList)
         {
            dsAgendaEvt1.dtEvenementRow l_row_Modif = _ds_Liste_Evt.dtEvenement.Find_ByTableEnregUser((Byte)(Int16)p_Selection.Id_Table, element.Id, p_Id_User_Liste);

            if (l_row_Modif == null)
               continue;

            l_row_Modif.nouveau = false;
            Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.EvenementRaffraichi, l_row_Modif.id_event, ""));
         }



      }


      /// <summary> Vide la liste des évènements chargés. </summary>
      private void Reinitialiser_Liste_Evenements()
      {
         // After this call, the next Action_Charger_Liste_Evenements fetches the current user's
         // events and those of every selected user again.
         _ds_Liste_Evt.Clear();
         _Action_Chargement_Terminee = false;

         foreach (dsPersonne.dtPersonneRow l_row in _dt_Liste_User)
         {
            l_row.selected_origin = false;
         }
      }



      private void Action_Charger_Liste_Users()
      {
         String l_strRowFilter;

         // Builds a row filter on the cached person table. Every branch requires a fixed bit mask
         // on diff_droit, and rights or a sharing list decide which other users may appear.
         Raise_ListeUsers_Actualisation(new EventArgs());

         // Contrôle s'il y a des droits pour voir les agendas des autres users
         if (_oBag.UserInfo.Voir_Tous_les_Agendas == true)
         {
            existe_Agenda_Partage = true;
            // With the right to see every agenda, rows whose user_externe is 1, 0 or the current
            // user's id are also kept.
            l_strRowFilter = String.Format("((diff_droit & {0}) <> 0) AND ((user_externe = 1) OR (user_externe = {1}) OR (user_externe = 0))", 42, _oBag.UserInfo.Id_User);
         }
         else
         {

            // Localiser si certains users ont donné la permission de voir l'agenda du user en cours
            // pv_userpartage = user_principal tandis que user_externe = user dans la liste des protenants
            if (_oBag.UserInfo.Liste_Users_Partage_Agenda.Count == 0)
            {
               // user n'a pas le droit de voir les agenda des autres users
               existe_Agenda_Partage = false;
               // Without a sharing list, the page offers no shared agenda.
               l_strRowFilter = "(diff_droit & 42) <> 0";
            }
            else
            {
               existe_Agenda_Partage = true;
               l_strRowFilter = String.Format("(diff_droit & {0}) <> 0", 42);
               String l_strListeUsersPrincipaux = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda();

               // Limits the list to the users returned by Construire_SQL_Users_Partage_Agenda.
               CalreVo.Kernel.SqlTools.addAnd(ref l_strRowFilter, "id_enreg IN " + l_strListeUsersPrincipaux);
            }
         }

         DataView viewUsers = new DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne)
         {
            RowFilter = l_strRowFilter
         };
         // ToTable copies the filtered rows into a new table, leaving the cache untouched.
         DataTable nouvelle_liste = viewUsers.ToTable();


         // Merge les données déjà acquises avec la liste
         foreach (dsPersonne.dtPersonneRow l_oldrow in _dt_Liste_User.Rows)
         {
            DataRow[] l_rows_trouve = nouvelle_liste.Select(_dt_Liste_User.id_enregColumn.ColumnName + "=" + l_oldrow.id_enreg);
            // Si l'info est trouvé...
            if (l_rows_trouve.Length > 0)
            {
               l_rows_trouve[0][_dt_Liste_User.selectedColumn.ColumnName] = l_oldrow.selected;
               l_rows_trouve[0][_dt_Liste_User.num_ordreColumn.ColumnName] = l_oldrow.num_ordre;
            }
         }

         // The user table is about to be rebuilt, so the loaded events are dropped and the current
         // user's events will be fetched again.
         _ds_Liste_Evt.Clear();
         _Action_Chargement_Terminee = false;

         // The view is detached while the table is cleared and refilled, then reattached and
         // sorted by name.
         _dv_Liste_User.Table = null;
         _dt_Liste_User.Clear();

         _dt_Liste_User.Merge(nouvelle_liste);

         _dv_Liste_User.Table = _dt_Liste_User;
         _dv_Liste_User.Sort = _dt_Liste_User.nom_prenomColumn.ColumnName;


         Raise_ListeUsers_Actualisee(new EventArgs());
      }

      private void Action_Raffraichir_Informations(eSchemaTable p_Id_SchemaTable, int p_Id_Selected)
      {
         // Builds a one-item selection for the changed record and sends it to the listeners of
         // several contexts.
         claMessengerSelection l_Selection = new claMessengerSelection(0, -1);
         l_Selection.Id_Table = p_Id_SchemaTable;
         l_Selection.ItemList.Add(p_Id_Selected, "", false);

         Messenger.Default.Send<claMessengerSelection>(l_Selection, eMessengerContext.ItemChange);
         Messenger.Default.Send<claMessengerSelection>(l_Selection, eMessengerContext.ListeActivitesRafraichir);

         if (p_Id_SchemaTable == eSchemaTable.Rendezvous)
         {
            // Only appointment changes also ask the agenda page to refresh its filters.
            Messenger.Default.Send<claMessengerSelection>(l_Selection, eMessengerContext.PageAgendaFiltrersRafraichir);
         }
      }


      #endregion

   }
}
