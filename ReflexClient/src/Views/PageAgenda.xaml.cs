using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Controles;
using ReflexClient.Panels;
using ReflexClient.ViewModels;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Views
{
    public partial class PageAgenda : viewBase
    {
        #region "Déclaration des propriétés du modèle à vue (utilisation de comandes)"

        /// <summary>
        /// Command bound to the tooltip's edit action. It is created on first read and then reused.
        /// It hands its parameter to EditEvent, which expects the four-item Tuple stored in
        /// tooltip_Agenda.DataRow.
        /// </summary>
        public ICommand EditEventToolTip
        {
            get
            {
                if (_editEventToolTip == null)
                {
                    _editEventToolTip = new RelayCommand(p => EditEvent(p));
                }

                return _editEventToolTip;
            }
        }

        /// <summary>
        /// Same lazy pattern for the tooltip's delete action, routed to DeleteEvent with the same
        /// Tuple parameter.
        /// </summary>
        public ICommand DeleteEventToolTip
        {
            get
            {
                if(_deleteEventToolTip == null)
                {
                    _deleteEventToolTip = new RelayCommand(p => DeleteEvent(p));
                }

                return _deleteEventToolTip;
            }
        }
        #endregion

        public const string key_btn_changer_mois = "btn_changer_mois";
        public const string key_btn_changer_user = "btn_changer_user";


        /// <summary>
        /// Search helper that Recherche_user fills from the search box text to build the user list
        /// filter.
        /// </summary>
        protected claSoundex _oSoundex = new claSoundex();

        /// <summary>
        /// Identifier of the item whose info tooltip is open. It is set to -1 whenever the tooltip
        /// closes. Clicking the same item again compares against it and closes the tooltip instead
        /// of reopening it. It holds id_event for month items but id_enreg for unscheduled task
        /// slots, so each comparison uses the matching kind of id.
        /// </summary>
        private int _Id_Evenement_ToolTip;

        /// <summary>
        /// Maps a user id to the palette index used for that user's events. It is rebuilt from
        /// tab_idxCouleur_User by Init_dic_User at the start of each LoadEvents.
        /// </summary>
        private Dictionary<int, int> _dic_User;

        private ICommand _editEventToolTip;

        private ICommand _deleteEventToolTip;

        ReflexClient.ViewModels.VM_PageAgenda _vmPage_Agenda;
        vswCalendar _calendarView;

        /// <summary>
        /// Start and end dates that EnvoyerDemandeEvenement puts on every dialog request. They are
        /// only assigned when a new event is asked for from a month day, so later menu or edit
        /// requests carry the last day picked, or null if none was picked yet.
        /// </summary>
        private Tuple<DateTime, DateTime> _CalendarInitDates;

        /// <summary>
        /// True only while the month/year picker popup is open. cal_Month_DisplayDateChanged
        /// ignores changes while it is false. _pop_Month_Opened therefore sets DisplayDate before
        /// raising the flag, so its own change does not trigger navigation.
        /// </summary>
        private bool _pointeurPresent_sur_mois_annee;

        /// <summary>
        /// The calendar is created here so the palette can be filled at construction; the month
        /// view is only bound to it later in Init_vue, during Loaded.
        /// </summary>
        public PageAgenda()
        {
            InitializeComponent();

            _calendarView = new vswCalendar();

            Init_liste_des_couleurs();
        }

        #region "Evenements de la vue"

        /// <summary>
        /// The order of these steps matters. Bag, Local and BaseCliente must be set before
        /// Init_affichage reads preferences and texts. The handlers must be attached before
        /// Charger_vue so its notifications reach this view. _View_est_Initialisee is set last, so
        /// checkbox handlers raised while IsChecked is set during start-up return without
        /// reloading.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            _vmPage_Agenda = (VM_PageAgenda)this.DataContext;

            _oBag = _vmPage_Agenda.Bag;
            _oLocal = _oBag.Local;

            _oBaseCliente = _vmPage_Agenda.BaseCliente;

            DialogService_Abonner(_vmPage_Agenda);

            _vmPage_Agenda.ListeEvenements_Actualisation += vm_ListeEvenements_Actualisation;
            _vmPage_Agenda.ListeEvenements_Actualisee += vm_ListeEvenements_Actualise;
            _vmPage_Agenda.ListeEvenements_Raffraichie += vm_ListeEvenements_Raffraichie;

            _vmPage_Agenda.ListeUsers_Actualisation += vm_ListeUsers_Actualisation;
            _vmPage_Agenda.ListeUsers_Actualisee += vm_ListeUsers_Actualise;

            _vmPage_Agenda.TacheNonPlanifRightClicked += vm_Contact_TacheNonPlanifRightClicked;

            RegistrerMessenger();

            Init_vue();

            Init_affichage();

            _vmPage_Agenda.Activer_vue();

            _vmPage_Agenda.Charger_vue();

            // Applies the current search box text to the user list view once the page is loaded.
            Recherche_user();

            _View_est_Initialisee = true;
        }

        /// <summary>
        /// Removes every subscription made in UserControl_Loaded; the empty catch swallows any
        /// exception so unloading always completes.
        /// </summary>
        private void UserControl_Unloaded(object sender, RoutedEventArgs e)
        {
            try
            {
                UnRegistrerMessenger();
                DialogService_Desabonner(_vmPage_Agenda);
                _vmPage_Agenda.ListeEvenements_Actualisation -= vm_ListeEvenements_Actualisation;
                _vmPage_Agenda.ListeEvenements_Actualisee -= vm_ListeEvenements_Actualise;
                _vmPage_Agenda.ListeEvenements_Raffraichie -= vm_ListeEvenements_Raffraichie;
                _vmPage_Agenda.ListeUsers_Actualisation -= vm_ListeUsers_Actualisation;
                _vmPage_Agenda.ListeUsers_Actualisee -= vm_ListeUsers_Actualise;
                _vmPage_Agenda.TacheNonPlanifRightClicked -= vm_Contact_TacheNonPlanifRightClicked;
            }
            catch
            {
                
            }
        }
        #endregion

        #region "Initialisation"

        /// <summary>
        /// Le calendrier de la page est celui de la vue mensuelle ; les dates changées et les
        /// suppressions faites dans la vue vont au modèle de vue
        /// </summary>
        private void Init_vue()
        {
            _oMonthView.SetCalendar(_calendarView);
            // Updated carries a moved or resized event's new dates to the view model; Removing is
            // turned into a delete request sent through the messenger.
            _calendarView.Updated += _calendarView_Event_DateChanged;
            _calendarView.Removing += _calendarView_Event_RightClicked;
        }

        /// <summary>Semaine selon les préférences de l'utilisateur, textes et agenda affiché</summary>
        private void Init_affichage()
        {
            // First day of week, first-week-of-year rule and working-day flags all come from the
            // user's settings and must be set before any event is added.
            _calendarView.FirstDayOfWeek = _oBaseCliente.UserBaseSettings.Pref_Agenda_Premier_Jour_Semaine;
            _calendarView.WeekRule = _oBaseCliente.UserBaseSettings.Pref_Agenda_Premiere_Semaine_Annee;
            _calendarView.SetWorkDays(_oBaseCliente.UserBaseSettings.Pref_Agenda_Flags_Jours_Semaine_Travail);

            chk_Mon_agenda.Content = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Libelle_Mon_Agenda", "Mon agenda");
            // Setting IsChecked here raises Checked, but chk_Mon_agenda_Checked returns early
            // because the view is not yet flagged as initialised.
            chk_Mon_agenda.IsChecked = _vmPage_Agenda.Mon_Agenda_checked;
            txt_titre_liste_users.Text = _oLocal.GetText(Asy.IdRes, "Page_Agenda_Titre_Liste_Users", "Agendas partagés");
        }

        #endregion

        #region "Evenements des objets ViewModel or aux vsw controls"

        /// <summary>
        /// Each view-model handler checks the thread and, when raised off the UI thread, re-invokes
        /// itself synchronously through the Dispatcher, because it touches controls.
        /// </summary>
        private void vm_ListeEvenements_Actualisation(object oSender, EventArgs e)
        {
            if (this.Dispatcher.CheckAccess() == false)
            {
                this.Dispatcher.Invoke(() => { vm_ListeEvenements_Actualisation(oSender, e); });
                return;
            }

            // First half of a full reload: the calendar enters load mode and is emptied;
            // LoadEvents ends load mode when ListeEvenements_Actualisee follows.
            ResetCalendar();
        }

        private void vm_ListeUsers_Actualisation(object oSender, EventArgs e)
        {
            if (this.Dispatcher.CheckAccess() == false)
            {
                this.Dispatcher.Invoke(() => { vm_ListeUsers_Actualisation(oSender, e); });
                return;
            }

            // Detaches the user list while the view model rebuilds it; vm_ListeUsers_Actualise
            // binds it again.
            lst_users_agenda.ItemsSource = null;
        }

        private void vm_ListeEvenements_Actualise(object oSender, EventArgs e)
        {
            if(this.Dispatcher.CheckAccess() == false)
            {
                this.Dispatcher.Invoke(() => { vm_ListeEvenements_Actualise(oSender, e); });
                return;
            }
            
            // Second half of a full reload, refilling the calendar from the view model's current
            // event table.
            LoadEvents();
        }

        /// <summary>
        /// Incremental change for one event, where Id_Selected is the id_event of the row. Add
        /// appends the row with no initials. Modify rewrites the calendar event already shown.
        /// Delete removes it by id. Update redraws the calendar afterwards in every case, including
        /// actions not listed.
        /// </summary>
        private void vm_ListeEvenements_Raffraichie(object oSender, ActionRequestEventArgs e)
        {
            if (this.Dispatcher.CheckAccess() == false)
            {
                this.Dispatcher.Invoke(() => { vm_ListeEvenements_Raffraichie(oSender, e); });
                return;
            }

            eActionRequest eAction = e.Action;

            switch (eAction)
            {
                case eActionRequest.Add:

                    // FindByid_event returns null for an unknown id, and AppendUserEvent then
                    // returns without adding anything.
                    ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drAdded = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(e.Id_Selected);

                    AppendUserEvent(drAdded, "");
                    break;

                case eActionRequest.Modify:

                    ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drModified = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(e.Id_Selected);

                    // RefreshEvent does nothing when the event is not currently in the calendar.
                    RefreshEvent(drModified);
                    break;

                case eActionRequest.Delete:

                    RemoveEvent(e.Id_Selected);

                    break;

            }

            _calendarView.Update();
        }

        /// <summary>
        /// Right click on an unscheduled task slot toggles its tooltip: the same record closes it,
        /// any other record opens its own tooltip. Senders other than ctlSlotActivite are ignored.
        /// </summary>
        private void vm_Contact_TacheNonPlanifRightClicked(object sender, EventArgs e)
        {
            ctlSlotActivite oCtl = sender as ctlSlotActivite;

            if (oCtl == null)
                return;

            // This compares with the slot's Id_Enreg because OuvrirInfosToolTipTache stores the
            // task's id_enreg.
            if(_Id_Evenement_ToolTip == oCtl.Id_Enreg)
            {
                FermerInfosToolTip();

                return;
            }

            OuvrirInfosToolTipTache(oCtl);
        }

        /// <summary>
        /// Maps the moved calendar event back to its data row by id_event and passes the new UTC
        /// dates and all-day flag to the view model. Events with no matching row are ignored.
        /// </summary>
        private void _calendarView_Event_DateChanged(object sender, vswCalendarEventArgs e)
        {
            ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dr = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(e.Event.id_Event);

            if (dr is null)
                return;

            ActionRequestEventArgs evt = new ActionRequestEventArgs(eActionRequest.Modify, (eSchemaTable)dr.id_table, dr.id_enreg);

            _vmPage_Agenda.Action_Modifier_Dates_Evenement(evt, e.Event.UTC_StartDate, e.Event.UTC_EndDate, e.Event.isAllDay);
        }

        /// <summary>
        /// A removal in the calendar becomes a delete request sent through the messenger. The
        /// constructor gets -1 and an empty string because the target is carried instead by
        /// Id_SchemaTable and the single ItemList entry (record id and title).
        /// </summary>
        private void _calendarView_Event_RightClicked(object sender, vswCalendarEventArgs e)
        {
            ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dr = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(e.Event.id_Event);

            if (dr is null)
                return;

            // Any open tooltip is closed first, since it may show the record being deleted.
            FermerInfosToolTip();

            ActionRequestEventArgs evt = new ActionRequestEventArgs(eActionRequest.Delete, -1, "");

            evt.Id_SchemaTable = (eSchemaTable)dr.id_table;

            evt.ItemList.Add(new claElement(dr.id_enreg, dr.titre, false));

            CalreVo.Wpf.Messenger.Default.Send(evt, eMessengerContext.Agenda_RequestDeleteEvt);
        }

        /// <summary>
        /// A new-event request from a month day is accepted only while the user's own agenda is
        /// ticked. The clicked day becomes both start and end and is kept in _CalendarInitDates.
        /// The page's agenda user becomes the parent.
        /// </summary>
        private void _calendarMonthView_RequestNew_Event(object sender, EventArgs e)
        {
            vswCalendarMonthDay oDay = sender as vswCalendarMonthDay;

            if (oDay == null)
                return;

            if (chk_Mon_agenda.IsChecked == false)
                return;

            FermerInfosToolTip();

            _CalendarInitDates = new Tuple<DateTime, DateTime>(oDay.DayDate, oDay.DayDate);

            AgendaRequestEventArgs oEventData = new AgendaRequestEventArgs(eActionRequest.Add, eSchemaTable.ACCT_Rendez_Vous, -1);

            oEventData.Id_Parent = (int)_vmPage_Agenda.Id_User_Page_Agenda;

            EnvoyerDemandeEvenement(oEventData);
        }

        /// <summary>
        /// Right click on a month item opens the edit dialog for its record; the parent is the
        /// row's own agenda user, which may differ from the page's user.
        /// </summary>
        private void _calendarMonthView_Event_RightClicked(object sender, EventArgs e)
        {
            vswCalendarMonthItem oItem = sender as vswCalendarMonthItem;

            if (oItem == null)
                return;

            ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dr = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(oItem.Event.id_Event);

            if (dr is null)
                return;

            FermerInfosToolTip();

            AgendaRequestEventArgs evt = new AgendaRequestEventArgs(eActionRequest.Modify, (eSchemaTable)dr.id_table, dr.id_enreg);

            evt.Id_Parent = (int)dr.id_user_agenda;

            EnvoyerDemandeEvenement(evt);
        }
        /// <summary>
        /// Toggles the meeting tooltip: clicking the item whose tooltip is open closes it, any
        /// other item opens its own.
        /// </summary>
        private void _calendarMonthView_RequestOpenModule_Event(object sender, EventArgs e)
        {
            vswCalendarMonthItem oItem = sender as vswCalendarMonthItem;

            if (oItem == null)
                return;

            if(this._Id_Evenement_ToolTip == oItem.Event.id_Event)
            {
                FermerInfosToolTip();
                return;
            }

            OuvrirInfosToolTipRdv(oItem);
        }

        private void _oToolTip_CloseRequested(object sender, EventArgs e)
        {
            FermerInfosToolTip();
        }

        /// <summary>
        /// Whichever way the popup closes, resetting the id lets the next click on the same item
        /// open it again.
        /// </summary>
        private void pop_Agenda_Closed(object sender, EventArgs e)
        {
            this._Id_Evenement_ToolTip = -1;
        }

        /// <summary>
        /// Drop on a month day: only data stored under this format key is accepted, and it must be
        /// a DataRowView whose row is a dsAgendaEvt3 event row. The record is moved to that day as
        /// an all-day event, with the day used as both start and end.
        /// </summary>
        private void _oMonthView_Event_Dropped(object sender, System.Windows.DragEventArgs e)
        {
            string strKey = global::ar.a("", 57525);

            bool bIsDragDrop = e.Data.GetDataPresent(strKey);

            if (!bIsDragDrop)
                return;

            vswCalendarMonthDay myCalendarMonthDay = sender as vswCalendarMonthDay;

            if (myCalendarMonthDay == null)
                return;

            object oData = e.Data.GetData(strKey);

            if (oData == null)
                return;

            DataRowView drv = oData as DataRowView;

            if (drv == null)
                return;

            dsAgendaEvt3.dtEvenementRow dr = drv.Row as dsAgendaEvt3.dtEvenementRow;

            if (dr == null)
                return;

            ActionRequestEventArgs evt = new ActionRequestEventArgs(eActionRequest.Modify, (eSchemaTable)dr.id_table, dr.id_enreg);

            _vmPage_Agenda.Action_Modifier_Dates_Evenement(evt, myCalendarMonthDay.DayDate, myCalendarMonthDay.DayDate, true);
        }

        /// <summary>
        /// Drop on the trash: only a calendar item stored under this key, of type TASK and backed
        /// by a CRM_Activite row, is unscheduled through the view model. Any other drop does
        /// nothing.
        /// </summary>
        private void _oMonthView_Event_Dropped_on_trash(object sender, System.Windows.DragEventArgs e)
        {
            string strKey = global::ar.a("", 57973);

            bool bIsDragDrop = e.Data.GetDataPresent(strKey);

            if (!bIsDragDrop)
                return;

            object oData = e.Data.GetData(strKey);

            if (oData == null)
                return;

            vswCalendarMonthItem oItem = oData as vswCalendarMonthItem;

            if (oItem == null)
                return;

            if (oItem.Event.EventType != eCalendarEventType.TASK)
                return;

            ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dr = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(oItem.Event.id_Event);

            if (dr is null)
                return;

            if (dr.id_table != (short)eSchemaTable.CRM_Activite)
                return;

            _vmPage_Agenda.Action_Deplanifier_Tache(dr.id_enreg);
        }

        #endregion

        #region "Evenements Divers UI"

        /// <summary>
        /// Takes keyboard focus on any mouse press so the PreviewKeyDown shortcuts below reach the
        /// page.
        /// </summary>
        private void this__PreviewMouseDown(object  sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            this.Focus();
        }

        /// <summary>
        /// F5 reloads both the event list and the unscheduled task list. Escape closes the month
        /// picker and the tooltip popup. The other shortcuts need Ctrl held.
        /// </summary>
        private void this__PreviewKeyDown(object  sender, System.Windows.Input.KeyEventArgs e)
        {
            Key key = e.Key;

            switch (key)
            {
                case Key.F5:

                    _vmPage_Agenda.Action_Charger_Liste_Evenements();
                    _vmPage_Agenda.SubVM_ModuleActivites.Action_Charger_Liste_Taches_Non_planifiees();

                    break;

                case Key.Escape:

                    pop_Month.IsOpen = false;
                    pop_Agenda.IsOpen = false;
                    break;

                default:

                    switch (key)
                    {
                        // WPF reports Key.System for F10 and Alt combinations. With Ctrl held,
                        // this branch toggles the agenda trace flag, and the nested F11 case
                        // toggles the contact trace flag the same way.
                        case Key.System:

                            if ((Keyboard.Modifiers & ModifierKeys.Control) != ModifierKeys.Control)
                                return;

                            _oBag.GlobalInfo.ModeTrace_Agenda = !_oBag.GlobalInfo.ModeTrace_Agenda;

                            // After the flag flips, an empty two-element string array is sent on
                            // the log context.
                            CalreVo.Wpf.Messenger.Default.Send(new string[2], eMessengerContext.logEvenement);

                            // The toast is a prefix picked by the new flag state, followed by the
                            // same localised label in both branches.
                            if (_oBag.GlobalInfo.ModeTrace_Agenda == true)
                                _ParentWindow.DialogService.Toaster_Send_Information(global::ar.a("", 62387) + _oLocal.GetText(Asy.IdRes, global::ar.a("", 60717), global::ar.a("", 57375)),"");
                            else
                                _ParentWindow.DialogService.Toaster_Send_Information(global::ar.a("", 59685) + _oLocal.GetText(Asy.IdRes, global::ar.a("", 60717), global::ar.a("", 57375)), "");

                            break;

                        case Key.F11:

                            if ((Keyboard.Modifiers & ModifierKeys.Control) != ModifierKeys.Control)
                                return;

                            _oBag.GlobalInfo.ModeTrace_Contact = !_oBag.GlobalInfo.ModeTrace_Contact;

                            CalreVo.Wpf.Messenger.Default.Send(new string[2], eMessengerContext.logEvenement);

                            if (_oBag.GlobalInfo.ModeTrace_Contact == true)
                                _ParentWindow.DialogService.Toaster_Send_Information(global::ar.a("", 62387) + _oLocal.GetText(Asy.IdRes, global::ar.a("", 62524), global::ar.a("", 60824)), "");
                            else
                                _ParentWindow.DialogService.Toaster_Send_Information(global::ar.a("", 59685) + _oLocal.GetText(Asy.IdRes, global::ar.a("", 62524), global::ar.a("", 60824)), "");

                            break;
                    }

                    break;
            }

        }

        /// <summary>
        /// Only the left Control key is tested here; right Ctrl alone returns false.
        /// </summary>
        private bool IsControlKeyPressed()
        {
            return Keyboard.IsKeyDown(Key.LeftCtrl);
        }

        /// <summary>
        /// The task tooltip panel asks for closing through this handler, which ends in
        /// FermerInfosToolTip.
        /// </summary>
        private void _oTache_Pannel_Tache_Fermer_ToolTip(object sender, EventArgs e)
        {
            Fermer_ToolTip_Executed(null, null);
        }

        private void btn_Today_Click(object sender, RoutedEventArgs e)
        {
            _oMonthView.Go_Today();
        }

        private void btn_Next_Click(object sender, RoutedEventArgs e)
        {
            _oMonthView.Go_ToNextPage();
        }

        private void btn_Prev_Click(object sender, RoutedEventArgs e)
        {
            _oMonthView.Go_ToPreviousPage();
        }

        #endregion

        #region "Messenger"

        /// <summary>
        /// Selection messages on the Agenda_Changer_Valeur_Liste context are delivered to
        /// SelectionChanged until UserControl_Unloaded unregisters this page.
        /// </summary>
        void RegistrerMessenger()
        {
            Messenger.Default.Register<claMessengerSelection>(this, SelectionChanged, eMessengerContext.Agenda_Changer_Valeur_Liste);
        }

        void UnRegistrerMessenger()
        {
            Messenger.Default.Unregister<claMessengerSelection>(this);
        }

        /// <summary>
        /// A message with table Aucune locks or unlocks the whole calendar. Any other table marks,
        /// or unmarks, every calendar event whose row matches that table and the message's first
        /// item id as being edited. Find_ByTableEnreg may return several rows, one per agenda
        /// showing the record.
        /// </summary>
        private void SelectionChanged(claMessengerSelection oMessage)
        {
            switch (oMessage.Id_Table)
            {
                case eSchemaTable.Aucune:
                     
                    _calendarView.IsLocked = oMessage.Checked;
                    break;

                default:
                    
                    ReflexClient.Common.dsAgendaEvt1.dtEvenementRow[] dr1 = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.Find_ByTableEnreg((byte)oMessage.Id_Table, oMessage.FirstItem.Id);

                    for (int i_row = 0; i_row < dr1.Length; i_row++)
                    {
                        if (oMessage.Checked == true)
                        {
                            _calendarView.ListEventsEditing.Add(dr1[i_row].id_event);
                        }
                        else if (_calendarView.ListEventsEditing.Contains(dr1[i_row].id_event))
                        {
                            _calendarView.ListEventsEditing.Remove(dr1[i_row].id_event);
                        }
                    }
                    break;
            }
        }
        #endregion

        #region "Outils Menu d'agenda"

        #region "Evenements"

        /// <summary>
        /// The three menu items differ only in the table requested (meeting, absence,
        /// announcement); each is a new record (-1) in the page's agenda.
        /// </summary>
        private void MenuItem_AddRendezVous_Click(object sender, RoutedEventArgs e)
        {
            AgendaRequestEventArgs evt = new AgendaRequestEventArgs(eActionRequest.Add, eSchemaTable.ACCT_Rendez_Vous, -1);

            evt.Id_Parent = (int)_vmPage_Agenda.Id_User_Page_Agenda;

            EnvoyerDemandeEvenement(evt);
        }

        private void MenuItem_AddAbsence_Click(object sender, RoutedEventArgs e)
        {
            ReflexClient.Common.AgendaRequestEventArgs evt = new ReflexClient.Common.AgendaRequestEventArgs(ReflexClient.Common.eActionRequest.Add, eSchemaTable.ACCT_Absence, -1);

            evt.Id_Parent = (int)_vmPage_Agenda.Id_User_Page_Agenda;

            EnvoyerDemandeEvenement(evt);
        }

        private void MenuItem_AddAnnonce_Click(object sender, RoutedEventArgs e)
        {
            AgendaRequestEventArgs evt = new AgendaRequestEventArgs(eActionRequest.Add, eSchemaTable.INFO_Annonce, -1);

            evt.Id_Parent = (int)_vmPage_Agenda.Id_User_Page_Agenda;

            EnvoyerDemandeEvenement(evt);
        }

        /// <summary>
        /// Every dialog request passes through here, including Modify requests, and each gets the
        /// last picked day range and all-day set to true before being sent on the
        /// Agenda_RequestPanDiagEvt context.
        /// </summary>
        private void EnvoyerDemandeEvenement(AgendaRequestEventArgs oEventData)
        {
            oEventData.Init_dates = _CalendarInitDates;
            oEventData.Init_journee_entiere = true;

            CalreVo.Wpf.Messenger.Default.Send(oEventData, eMessengerContext.Agenda_RequestPanDiagEvt);
        }
        #endregion

        /// <summary>
        /// Opens the month picker below the toolbar button only while that button is checked;
        /// unchecking it closes the picker.
        /// </summary>
        private void btnMonth_Click(object sender, RoutedEventArgs e)
        {
            MetroToolButton oToggle = sender as MetroToolButton;

            if (_ToolBar_Centre.IsChecked(global::ar.a("", 60099)))
            {
                pop_Month.PlacementTarget = oToggle;
                pop_Month.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
                pop_Month.IsOpen = true;
            }
            else
                pop_Month.IsOpen = false;
            return;
        }

        /// <summary>
        /// The picker opens in Year mode on the month currently shown. The flag is raised after
        /// DisplayDate is set, so that assignment does not navigate.
        /// </summary>
        private void _pop_Month_Opened(object sender, EventArgs e)
        {
            cal_Month.DisplayDate = _oMonthView.CurrentMonthDate;

            cal_Month.DisplayMode = CalendarMode.Year;

            cal_Month.Focus();

            _pointeurPresent_sur_mois_annee = true;
        }

        /// <summary>
        /// Lowers the flag and unchecks the month button, except when the pointer is over that
        /// button.
        /// </summary>
        private void _ToolBar_Centre_MetroToolBarClosed(object sender, EventArgs e)
        {
            _pointeurPresent_sur_mois_annee = false;

            if (!_ToolBar_Centre.IsMouseOverControl(global::ar.a("", 59130)))
                _ToolBar_Centre.UncheckButton(global::ar.a("", 59130));
        }
        #endregion

        #region "outils mois et année"

        /// <summary>
        /// Only transitions out of Year mode are handled. Year to Month means a month was clicked:
        /// the popup closes and the view goes to that month's DisplayDate. Year to Decade means the
        /// header was clicked: the view goes to the first day of the displayed year.
        /// </summary>
        private void cal_Month_DisplayModeChanged(object sender, CalendarModeChangedEventArgs e)
        {
            CalendarMode oldMode = e.OldMode;

            if (oldMode != CalendarMode.Year)
                return;

            CalendarMode newMode = e.NewMode;

            if (newMode == CalendarMode.Month)
            {
                pop_Month.IsOpen = false;

                _oMonthView.Go_ToDate(cal_Month.DisplayDate);

                return;
            }

            if (newMode != CalendarMode.Decade)
                return;
            
            pop_Month.IsOpen = false;

            _oMonthView.Go_ToDate(CalreVo.Kernel.DateTimeTools.GetFirstDayOfYear(cal_Month.DisplayDate));
        }

        /// <summary>
        /// Navigates when the displayed date moves within the same year, such as a new month picked
        /// in Year mode. A change that crosses years (year arrows) keeps the popup open, and so
        /// does a change with a missing old or new date.
        /// </summary>
        private void cal_Month_DisplayDateChanged(object sender, CalendarDateChangedEventArgs e)
        {
            if (_pointeurPresent_sur_mois_annee == false)
                return;

            if (e.RemovedDate is null)
                return;

            if (e.AddedDate is null)
                return;

            DateTime dtRemoved = e.RemovedDate.Value;

            if (dtRemoved.Year != e.AddedDate.Value.Year)
                return;

            pop_Month.IsOpen = false;

            _oMonthView.Go_ToDate(e.AddedDate.Value);
        }

        private void cal_Month_KeyDown(object sender, KeyEventArgs e)
        {

        }
        #endregion

        #region

        /// <summary>
        /// Drops the panel when the tooltip popup closes, so the next opening sets a fresh one.
        /// </summary>
        private void toolTip_calendarPopup_Closed(object sender, EventArgs e)
        {
            tooltip_Agenda.MainPanel = null;
        }

        private void Fermer_ToolTip_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            FermerInfosToolTip();
        }

        /// <summary>
        /// The parameter is the tooltip's Tuple of table id, record id, title and agenda user id.
        /// It becomes a Modify request whose parent is that user; the title is not used here. Any
        /// other parameter type is ignored.
        /// </summary>
        private void EditEvent(object parameter)
        {
            Tuple<int, int, string, int> oDataRow = parameter as Tuple<int, int, string, int>;

            if (oDataRow == null)
                return;

            ReflexClient.Common.AgendaRequestEventArgs oEventData = new ReflexClient.Common.AgendaRequestEventArgs(ReflexClient.Common.eActionRequest.Modify, (eSchemaTable)oDataRow.Item1, oDataRow.Item2);

            oEventData.Id_Parent = oDataRow.Item4;

            FermerInfosToolTip();

            EnvoyerDemandeEvenement(oEventData);
        }

        /// <summary>
        /// Builds a delete request from the same Tuple, putting record id and title into ItemList,
        /// closes the tooltip and sends it on the delete context.
        /// </summary>
        private void DeleteEvent(object parameter)
        {
            Tuple<int, int, string, int> oDataRow = parameter as Tuple<int, int, string, int>;

            if (oDataRow == null)
                return;

            ReflexClient.Common.ActionRequestEventArgs oEventData = new ReflexClient.Common.ActionRequestEventArgs(eActionRequest.Delete, -1, "");

            oEventData.Id_SchemaTable = (eSchemaTable)oDataRow.Item1;

            //
            // On ajoute l'enregistrement courant en mémoire
            oEventData.ItemList.Add(new claElement(oDataRow.Item2, oDataRow.Item3, false));

            FermerInfosToolTip();

            CalreVo.Wpf.Messenger.Default.Send(oEventData, eMessengerContext.Agenda_RequestDeleteEvt);
        }
        #endregion

        #region "Gestion des infos tooltips"

        /// <summary>
        /// Closes any tooltip, records the item's id_event, then builds title, data tuple and panel
        /// from the item's row. Delete is offered only when the event's rights allow it, while Edit
        /// is always offered. The popup opens to the right of the item only if a panel exists for
        /// the row's table.
        /// </summary>
        private void OuvrirInfosToolTipRdv(vswCalendarMonthItem oItem)
        {
            if (oItem == null)
                return;

            FermerInfosToolTip();

            this._Id_Evenement_ToolTip = oItem.Event.id_Event;

            ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dr = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.FindByid_event(oItem.Event.id_Event);

            if (dr is null)
                return;

            int i_id_user = -1;

            // On the signed-in user's own page, 0 is passed so the title carries no user name and
            // the tuple names the signed-in user. On another user's page, the row's agenda user is
            // named and used.
            if(_vmPage_Agenda.Id_User_Page_Agenda == _oBag.UserInfo.Id_User)
            {
                tooltip_Agenda.Title = GetData(dr.id_table, dr.id_enreg, 0);
                i_id_user = _oBag.UserInfo.Id_User;
            }
            else
            {
                tooltip_Agenda.Title = GetData(dr.id_table, dr.id_enreg, dr.id_user_agenda);
                i_id_user = dr.id_user_agenda;
            }


            tooltip_Agenda.DataRow = new Tuple<int, int, string, int>((int)dr.id_table, dr.id_enreg, dr.titre, i_id_user);

            tooltip_Agenda.DeleteActionVisible = oItem.Event.Rights.CanUserDelete;
            tooltip_Agenda.EditActionVisible = true;

            //
            // Ouverture panneau
            PanelBase myPannel = ChargerPanelEvent(dr.id_table, dr.id_enreg);

            if (myPannel is null)
                return;

            tooltip_Agenda.MainPanel = myPannel;

            pop_Agenda.PlacementTarget = oItem;
            pop_Agenda.Placement = System.Windows.Controls.Primitives.PlacementMode.Right;
            pop_Agenda.IsOpen = true;
        }

        /// <summary>Bulle d'une tâche non planifiée du module des activités, sous sa case</summary>
        private void OuvrirInfosToolTipTache(ctlSlotActivite oCtl)
        {
            // The task slot's DataContext must be a DataRowView over a dsAgendaEvt3 event row;
            // otherwise nothing opens. The tooltip is keyed by id_enreg, has no user name in its
            // title and no delete action, and its tuple names the signed-in user with an empty
            // title.
            System.Data.DataRowView drv = oCtl.DataContext as System.Data.DataRowView;
            dsAgendaEvt3.dtEvenementRow dr = drv == null ? null : drv.Row as dsAgendaEvt3.dtEvenementRow;
            if (dr == null)
                return;

            FermerInfosToolTip();

            this._Id_Evenement_ToolTip = dr.id_enreg;

            tooltip_Agenda.Title = GetData(dr.id_table, dr.id_enreg, 0);
            tooltip_Agenda.DataRow = new Tuple<int, int, string, int>((int)dr.id_table, dr.id_enreg, "", _oBag.UserInfo.Id_User);
            tooltip_Agenda.DeleteActionVisible = false;
            tooltip_Agenda.EditActionVisible = true;

            PanelBase myPannel = ChargerPanelEvent(dr.id_table, dr.id_enreg);
            if (myPannel is null)
                return;

            tooltip_Agenda.MainPanel = myPannel;

            pop_Agenda.PlacementTarget = oCtl;
            pop_Agenda.Placement = System.Windows.Controls.Primitives.PlacementMode.Right;
            pop_Agenda.IsOpen = true;
        }
        #endregion

        #region "fonctions d'aide à la visualisation du contenu"
        /// <summary>
        /// Builds a tooltip title from a localised label chosen by table; any other table gives an
        /// empty string. When nIdUser is positive, a user-name part is added (except for
        /// announcements), and the record id is formatted between two pieces. When nIdUser is 0, a
        /// different prefix precedes the id. For example, meeting 42 with user 7 gives label, name
        /// part, then 42 framed; with user 0 it gives label, prefix, 42.
        /// </summary>
        private string GetData(int nIdTable, int nIdSel, short nIdUser)
        {
            eSchemaTable oReqSchema = (eSchemaTable)nIdTable;

            string strResult = "";

            switch (oReqSchema)
            {
                case eSchemaTable.ACCT_Rendez_Vous:

                    strResult = _oLocal.GetText(Asy.IdRes, global::ar.a("", 58475), global::ar.a("", 62252));
                    break;

                case eSchemaTable.CRM_Activite:

                    strResult = _oLocal.GetText(Asy.IdRes, global::ar.a("", 58264), global::ar.a("", 63697));
                    break;

                case eSchemaTable.ACCT_Absence:

                    strResult = _oLocal.GetText(Asy.IdRes, global::ar.a("", 61560), global::ar.a("", 58840));
                    break;

                case eSchemaTable.INFO_Annonce:

                    strResult = _oLocal.GetText(Asy.IdRes, global::ar.a("", 57750), global::ar.a("", 61223));
                    break;

                default:

                    return "";
            }

            if (oReqSchema != eSchemaTable.INFO_Annonce && nIdUser > 0)
            {
                strResult += global::ar.a("", 62731) + _oLocal.GetText(Asy.IdRes, global::ar.a("", 58900), global::ar.a("", 63295), _oBaseCliente.Cache.Get_Nom_User(nIdUser));
            }

            if (nIdUser > 0)
            {
                strResult += global::ar.a("", 61118) + nIdSel.ToString() + global::ar.a("", 63621);
            }
            else
            {
                strResult += global::ar.a("", 61815) + nIdSel.ToString();
            }

            return strResult;
        }

        /// <summary>
        /// Creates the tooltip panel for the record's table as a Modify request whose parent is the
        /// page's agenda user. Tables without a panel return null, and callers then leave the popup
        /// closed.
        /// </summary>
        private PanelBase ChargerPanelEvent(int nIdTable, int nIdSel)
        {
            ReflexClient.Common.ToolTipRequestEventArgs evt = new ReflexClient.Common.ToolTipRequestEventArgs(eActionRequest.Modify, (eSchemaTable)nIdTable, nIdSel);

            evt.Id_Parent = (int)_vmPage_Agenda.Id_User_Page_Agenda;

            PanelBase myPanel = default;

            eSchemaTable eRef = (eSchemaTable)nIdTable;

            switch (eRef)
            {
                case eSchemaTable.ACCT_Rendez_Vous:

                    myPanel = new panToolTipRdv(this, _oBaseCliente, evt);
                    break;

                case eSchemaTable.CRM_Activite:

                    panToolTipTache myPanCtlTache = new panToolTipTache(this, _oBaseCliente, evt);

                    myPanel = myPanCtlTache;

                    // Lets the task panel close the popup itself through
                    // _oTache_Pannel_Tache_Fermer_ToolTip.
                    myPanCtlTache.Pannel_Tache_Fermer_ToolTip += _oTache_Pannel_Tache_Fermer_ToolTip;

                    break;

                case eSchemaTable.INFO_Annonce:

                    myPanel = new panToolTipAnnonce(this, _oBaseCliente, evt);
                    break;

                case eSchemaTable.ACCT_Absence:

                    myPanel = new panToolTipAbsence(this, _oBaseCliente, evt);
                    break;

                default:

                    return null;
            }

            return myPanel;
        }

        /// <summary>
        /// Single place that closes the tooltip and clears the tracked id; called before any new
        /// tooltip or dialog request.
        /// </summary>
        private void FermerInfosToolTip()
        {
            pop_Agenda.IsOpen = false;
            this._Id_Evenement_ToolTip = -1;
        }
        #endregion

        #region "couleurs"
        /// <summary>
        /// Creates the user-to-colour map and fills the palette with ten colours. Palette index i
        /// is the colour of slot i in tab_idxCouleur_User, so the palette count limits how many
        /// users are coloured at once.
        /// </summary>
        void Init_liste_des_couleurs()
        {
            _dic_User = new Dictionary<int, int>();

            _calendarView.BackColorList.Clear();

            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 60466)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 58183)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 57820)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 59802)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 62256)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 60947)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 59110)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 57839)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 62803)));
            _calendarView.BackColorList.Add((Color)ColorConverter.ConvertFromString(global::ar.a("", 59914)));
        }

        /// <summary>
        /// Ignored before the view is initialised. When exactly one user is selected, all colour
        /// slots are cleared so that user takes slot 0. When more users are selected than there are
        /// slots (11 against 10, say), the box is unticked again and a message shows the slot
        /// count. Otherwise the user is placed last in load order, given a slot colour, and the
        /// calendar is reset and reloaded.
        /// </summary>
        private void chk_User_Checked(object sender, RoutedEventArgs e)
        {
            bool mem_InitView = _View_est_Initialisee;

            if (mem_InitView == false)
                return;

            CheckBox oCheckBox = sender as CheckBox;

            if (oCheckBox == null)
                return;

            DataRowView drv = oCheckBox.DataContext as DataRowView;

            if (drv == null)
                return;

            ReflexClient.Common.dsPersonne.dtPersonneRow dr = drv.Row as ReflexClient.Common.dsPersonne.dtPersonneRow;

            if (dr == null)
                return;

            int i_nb_in_filter = _vmPage_Agenda.dt_Liste_User.Where(q => q.selected == true).Count();

            int nCouleur;

            if (i_nb_in_filter == 1)
            {
                for (int i = 0; i < _vmPage_Agenda.tab_idxCouleur_User.Length; i++)
                    _vmPage_Agenda.tab_idxCouleur_User[i] = 0;
            }
            else
            {
                if (i_nb_in_filter > _vmPage_Agenda.tab_idxCouleur_User.Count())
                {
                    oCheckBox.IsChecked = false;

                    string sMessage = _oLocal.GetText(Asy.IdRes, global::ar.a("", 61112), global::ar.a("", 60607), _vmPage_Agenda.tab_idxCouleur_User.Count().ToString());

                    MessageBox_Show_Exclamation(sMessage, txt_titre_liste_users.Text);

                    return;
                }
            }

            // The value computed over the user table plus one is stored in num_ordre, which
            // LoadEvents sorts on, so this user's events are appended after those of users ticked
            // earlier.
            int nMax = Convert.ToInt32(_vmPage_Agenda.dt_Liste_User.Compute(global::ar.a("", 62985), "")) + 1;

            dr.num_ordre = nMax;

            nCouleur = Allouer_couleur(dr.id_enreg);

            // The background is painted only when a slot was found and falls inside the palette.
            if (nCouleur >= 0 && nCouleur < _calendarView.BackColorList.Count)
                oCheckBox.Background = new SolidColorBrush(_calendarView.BackColorList[nCouleur]);

            ResetCalendar();

            _vmPage_Agenda.Action_Changer_Utilisateur();

            _vmPage_Agenda.Action_Charger_Liste_Evenements();
        }
        #endregion

        /// <summary>
        /// Clears the box colour and reloads. The user's slot is not freed here; Allouer_couleur
        /// reclaims slots of unselected users the next time a colour is needed.
        /// </summary>
        private void chk_User_Unchecked(object sender, RoutedEventArgs e)
        {
            bool mem_InitView = _View_est_Initialisee;

            if (mem_InitView == false)
                return;

            CheckBox oCheckBox = sender as CheckBox;

            if (oCheckBox == null)
                return;

            oCheckBox.Background = new SolidColorBrush(Colors.Transparent);

            ResetCalendar();

            _vmPage_Agenda.Action_Changer_Utilisateur();

            _vmPage_Agenda.Action_Charger_Liste_Evenements();
        }

        #region "affectation des couleurs de fond"
        /// <summary>
        /// Repaints a ticked user's box with that user's slot colour, allocating a slot if needed.
        /// Unticked boxes and failed allocations leave it unchanged.
        /// </summary>
        private void btnSelectionner_Click(object sender, RoutedEventArgs e)
        {
            CheckBox oCheckBox = sender as CheckBox;

            if (oCheckBox == null)
                return;

            DataRowView drv = oCheckBox.DataContext as DataRowView;

            if (drv == null)
                return;

            ReflexClient.Common.dsPersonne.dtPersonneRow dr = drv.Row as ReflexClient.Common.dsPersonne.dtPersonneRow;

            if (dr == null)
                return;

            if (oCheckBox.IsChecked != true)
                return;

            int nCouleur = Allouer_couleur(dr.id_enreg);

            if (nCouleur < 0)
                return;

            if (nCouleur >= _calendarView.BackColorList.Count)
                return;

            oCheckBox.Background = new SolidColorBrush(_calendarView.BackColorList[nCouleur]);
        }

        /// <summary>
        /// Three passes over the slots, where 0 marks a free slot. First, a slot already holding
        /// the id returns its index. Second, slots held by users no longer selected are freed.
        /// Third, the first free slot takes the id. With no free slot, -1 is returned. For example,
        /// slots [5, 9, 0…] with user 9 unselected and id 12 asked: pass two frees slot 1, pass
        /// three stores 12 there and returns 1.
        /// </summary>
        private int Allouer_couleur(int idEnreg)
        {
            int n;

            for (int i = 0; i < _vmPage_Agenda.tab_idxCouleur_User.Length; i++)
            {
                n = _vmPage_Agenda.tab_idxCouleur_User[i];

                if (n == idEnreg)
                {
                    //
                    // Déjà affecté
                    return i;
                }
            }

            foreach (ReflexClient.Common.dsPersonne.dtPersonneRow dr in _vmPage_Agenda.dt_Liste_User.Where(q => q.selected == false))
            {
                for (int i = 0; i < _vmPage_Agenda.tab_idxCouleur_User.Length; i++)
                {
                    n = _vmPage_Agenda.tab_idxCouleur_User[i];

                    if (n == dr.id_enreg)
                    {
                        _vmPage_Agenda.tab_idxCouleur_User[i] = 0;
                    }
                }
            }

            for (int i = 0; i < _vmPage_Agenda.tab_idxCouleur_User.Length; i++)
            {
                if (_vmPage_Agenda.tab_idxCouleur_User[i] == 0)
                {
                    _vmPage_Agenda.tab_idxCouleur_User[i] = idEnreg;

                    return i;
                }
            }

            return -1;
        }

        /// <summary>
        /// Maps each occupied slot's user id to the slot index. Allouer_couleur returns an existing
        /// slot before taking a free one, which keeps each id in one slot; Dictionary.Add throws on
        /// a repeated key.
        /// </summary>
        private void Init_dic_User()
        {
            _dic_User.Clear();

            for (int i = 0; i < _vmPage_Agenda.tab_idxCouleur_User.Length; i++)
            {
                if (_vmPage_Agenda.tab_idxCouleur_User[i] > 0)
                    _dic_User.Add(_vmPage_Agenda.tab_idxCouleur_User[i], i);
            }
        }
        #endregion

        #region "Liste des utilisateurs"

        /// <summary>
        /// Binds the user list view. The search border is shown when there is at least one user.
        /// The search box is shown only when there are more users than colour slots.
        /// </summary>
        private void vm_ListeUsers_Actualise(object o, EventArgs e)
        {
            if (this.Dispatcher.CheckAccess() == false)
            {
                this.Dispatcher.Invoke(() => { vm_ListeUsers_Actualise(o, e); });
                return;
            }

            lst_users_agenda.ItemsSource = _vmPage_Agenda.dv_Liste_User;

            if (_vmPage_Agenda.dt_Liste_User.Rows.Count > 0)
                bor_User_Rechercher.Visibility = Visibility.Visible;
            else
                bor_User_Rechercher.Visibility = Visibility.Collapsed;

            if (_vmPage_Agenda.dt_Liste_User.Rows.Count > _vmPage_Agenda.tab_idxCouleur_User.Length)
            {
                txt_User_Rechercher.Visibility = Visibility.Visible;
                return;
            }

            txt_User_Rechercher.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Records the choice in the view model and colours the box with the calendar's appointment
        /// colour. The calendar is then reset and refilled at once from the view model's current
        /// events, through LoadEvents rather than Action_Charger_Liste_Evenements. The unchecked
        /// handler below mirrors this with a transparent background.
        /// </summary>
        private void chk_Mon_agenda_Checked(object sender, RoutedEventArgs e)
        {
            bool mem_InitView = _View_est_Initialisee;

            if (mem_InitView == false)
                return;

            _vmPage_Agenda.Mon_Agenda_checked = true;

            chk_Mon_agenda.Background = new SolidColorBrush(_calendarView.AppointmentColor);

            _vmPage_Agenda.Action_Changer_Utilisateur();

            ResetCalendar();

            LoadEvents();
        }

        private void chk_Mon_agenda_Unchecked(object sender, RoutedEventArgs e)
        {
            bool mem_InitView = _View_est_Initialisee;

            if (mem_InitView == false)
                return;

            _vmPage_Agenda.Mon_Agenda_checked = false;

            chk_Mon_agenda.Background = new SolidColorBrush(Colors.Transparent);

            _vmPage_Agenda.Action_Changer_Utilisateur();

            ResetCalendar();

            LoadEvents();
        }

        #endregion

        #region "Outils de recherche de la liste des users"

        private void txt_User_Rechercher_Filter_Changed(object sender, EventArgs e)
        { 
            Recherche_user();
        }

        /// <summary>
        /// Builds a LIKE filter for the search column from the search text, case-insensitive on the
        /// table. If applying it throws, the filter is cleared so every user shows. An empty filter
        /// string also shows every user.
        /// </summary>
        private void Recherche_user()
        {
            const string sFilterNon = "";

            string sFilter = sFilterNon;

            _oSoundex.InitSearchRank(txt_User_Rechercher.Text);

            CalreVo.Kernel.SqlTools.addLikeMidFilter(ref sFilter, _oSoundex.Ref_Exactly, new string[] { global::ar.a("", 59891)});

            try
            {
                _vmPage_Agenda.dv_Liste_User.Table.CaseSensitive = false;
                _vmPage_Agenda.dv_Liste_User.RowFilter = sFilter;
            }
            catch 
            {
                _vmPage_Agenda.dv_Liste_User.RowFilter = sFilterNon;
            }
        }
        #endregion

        #region "charger et actualiser les evenements"

        /// <summary>
        /// Puts the calendar in load mode and empties it; LoadEvents must follow to call EndLoad.
        /// </summary>
        private void ResetCalendar()
        {
            _calendarView.BeginLoad();
            _calendarView.Clear();
        }

        /// <summary>
        /// The add button is always shown on a page with a real agenda user; otherwise it follows
        /// the own-agenda box. Own events are appended first without initials. Selected shared
        /// users follow in num_ordre order, each with their initials.
        /// </summary>
        private void LoadEvents()
        {
            if (_vmPage_Agenda.Id_User_Page_Agenda <= 0)
                _calendarView.AddButtonVisible = chk_Mon_agenda.IsChecked == true;
            else
                _calendarView.AddButtonVisible = true;

            // Rebuilt before any append so AppendUserEvent finds each user's current colour slot.
            Init_dic_User();

            if (chk_Mon_agenda.IsChecked == true)
                this.AppendUserEvents(_oBag.UserInfo.Id_User, "");

            foreach (ReflexClient.Common.dsPersonne.dtPersonneRow dr in _vmPage_Agenda.dt_Liste_User.Where(q => q.selected == true).OrderBy(q => q.num_ordre))
            {
                AppendUserEvents(dr.id_enreg, dr.initiales);
            }

            _calendarView.EndLoad();
        }

        /// <summary>
        /// Charge les évènements d'un utilisateur
        /// </summary>
        private void AppendUserEvents(int nUsedId, string sInitiales)
        {
            // Narrows the shared event view to one agenda user by filtering on the id_user_agenda
            // column; the filter stays set after this returns.
            _vmPage_Agenda.dv_Liste_Evt.RowFilter = _vmPage_Agenda.ds_Liste_Evt.dtEvenement.id_user_agendaColumn.ToString() + global::ar.a("", 60976) + nUsedId.ToString();

            foreach (DataRowView drv in _vmPage_Agenda.dv_Liste_Evt)
            {
                ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dtEnreg = (ReflexClient.Common.dsAgendaEvt1.dtEvenementRow)drv.Row;

                AppendUserEvent(dtEnreg, sInitiales);
            }
        }

        /// <summary>
        /// Ajoute l'évènement au calendrier, à la couleur de son utilisateur et marqué de ses initiales
        /// </summary>
        private void AppendUserEvent(ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drEnreg, string sInitiales)
        {
            if (drEnreg == null)
                return;

            // True when the row belongs to the signed-in user's own agenda; the per-table builders
            // use it for icons and rights.
            bool bInvitation = drEnreg.id_user_agenda == _oBag.UserInfo.Id_User;

            vswCalendarEvent evt = new vswCalendarEvent(drEnreg.id_event);
            this.AppendUserEvent(drEnreg, ref evt, bInvitation);

            evt.ChipText = sInitiales;
            int idxCouleur;
            // Only users holding a colour slot get a colour index; other events keep the
            // calendar's default colour.
            if (_dic_User.TryGetValue(drEnreg.id_user_agenda, out idxCouleur))
                evt.BackColorIndex = idxCouleur;

            _calendarView.AddEvent(evt);
        }

        /// <summary>
        /// Rewrites the look and rights of the calendar event already shown, in place; its initials
        /// and colour are left as they were.
        /// </summary>
        private void RefreshEvent(ReflexClient.Common.dsAgendaEvt1.dtEvenementRow dr)
        {
            bool bInvitation = dr.id_user_agenda == _oBag.UserInfo.Id_User;

            vswCalendarEvent evt = _calendarView.FindEvent(dr.id_event);

            if (evt != null)
            {
                this.AppendUserEvent(dr, ref evt, bInvitation);
            }
        }

        /// <summary>
        /// Sends the row to the builder for its table; rows of other tables leave the event as
        /// constructed.
        /// </summary>
        private void AppendUserEvent(ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drEnreg, ref vswCalendarEvent evt, bool bInvitation)
        {
            switch ((eSchemaTable)drEnreg.id_table)
            {
                case eSchemaTable.INFO_Annonce:

                    AppendUserEvenementAnnonce(drEnreg, ref evt, bInvitation);
                    break;

                case eSchemaTable.ACCT_Rendez_Vous:

                    AppendUserEvenementRdv(drEnreg, ref evt, bInvitation);

                    break;

                case eSchemaTable.ACCT_Absence:

                    AppendUserEvenementAbsence(drEnreg, ref evt, bInvitation);

                    break;

                case eSchemaTable.CRM_Activite:

                    AppendUserEvenementTache(drEnreg, ref evt, bInvitation);

                    break;
            }
        }

        /// <summary>
        /// Announcements can have their dates changed or be deleted only when CRM changes are
        /// allowed and the user created them or is a super user. Being in one's own agenda does not
        /// count. The New icon follows the row's nouveau flag.
        /// </summary>
        private void AppendUserEvenementAnnonce(ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drEnreg, ref vswCalendarEvent evt, bool bInvitation)
        {
            //
            // Détermine l'aspect de l'annonce (modifiable par son créateur, comme une absence)
            //
            evt.EventType = eCalendarEventType.Announcement;

            evt.SetDateTimeUTC(drEnreg.date_debut, drEnreg.date_fin, drEnreg.journee_entiere);

            evt.Text = drEnreg.titre;

            evt.RightIcon = drEnreg.nouveau ? eCalendarIcon.New : eCalendarIcon.None;

            evt.Rights.CanUserModifyDates = false;
            evt.Rights.CanUserDelete = false;

            if (_oBag.UserInfo.Modification_CRM_Autorisee)
            {
                if (drEnreg.id_user_creation == _oBag.UserInfo.Id_User || _oBag.UserInfo.SuperUser)
                {
                    evt.Rights.CanUserDelete = true;
                    evt.Rights.CanUserModifyDates = true;
                }
            }

            evt.IsCanceled = false;
        }

        /// <summary>
        /// Tasks have the same rules as announcements, except that rights are also granted when the
        /// task sits in the user's own agenda.
        /// </summary>
        private void AppendUserEvenementTache(ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drEnreg, ref vswCalendarEvent evt, bool bInvitation)
        {
            //
            // Détermine l'aspect de la tâche planifiée
            //
            evt.EventType = eCalendarEventType.Task;

            evt.SetDateTimeUTC(drEnreg.date_debut, drEnreg.date_fin, drEnreg.journee_entiere);

            evt.Text = drEnreg.titre;

            evt.RightIcon = eCalendarIcon.None;

            evt.Rights.CanUserModifyDates = false;
            evt.Rights.CanUserDelete = false;

            if (_oBag.UserInfo.Modification_CRM_Autorisee)
            {
                if (bInvitation || drEnreg.id_user_creation == _oBag.UserInfo.Id_User || _oBag.UserInfo.SuperUser)
                {
                    evt.Rights.CanUserDelete = true;
                    evt.Rights.CanUserModifyDates = true;
                }
            }

            evt.IsCanceled = false;
        }

        /// <summary>
        /// Absence text is built from four inputs: whether the row is in the user's own agenda, the
        /// extra label, the title and the private title. Rights follow the task rules.
        /// </summary>
        private void AppendUserEvenementAbsence(ReflexClient.Common.dsAgendaEvt1.dtEvenementRow drEnreg, ref vswCalendarEvent evt, bool bInvitation)
        {
            //
            // Détermine l'aspect de l'absence
            //
            evt.EventType = eCalendarEventType.EVENT;

            evt.SetDateTimeUTC(drEnreg.date_debut, drEnreg.date_fin, drEnreg.journee_entiere);

            evt.Text = claAppAbsence.Construire_Texte_Evenement(drEnreg.id_user_agenda == _oBag.UserInfo.Id_User, drEnreg.lib_annexe, drEnreg.titre, drEnreg.titre_prive);

            evt.RightIcon = eCalendarIcon.None;

            evt.Rights.CanUserModifyDates = false;
            evt.Rights.CanUserDelete = false;

            if (_oBag.UserInfo.Modification_CRM_Autorisee)
            {
                if (bInvitation || drEnreg.id_user_creation == _oBag.UserInfo.Id_User || _oBag.UserInfo.SuperUser)
                {
                    evt.Rights.CanUserDelete = true;
                    evt.Rights.CanUserModifyDates = true;
                }
            }

            evt.IsCanceled = false;
        }

        private void AppendUserEvenementRdv(dsAgendaEvt1.dtEvenementRow drEnreg, ref vswCalendarEvent evt, bool bInvitation)
        {
            //
            // Détermine l'aspect du RDV
            //
            evt.EventType = eCalendarEventType.MEETING;

            evt.SetDateTimeUTC(drEnreg.date_debut, drEnreg.date_fin, drEnreg.journee_entiere);

            // An unconfirmed meeting shows its title wrapped between a prefix and a suffix.
            if (drEnreg.confirme == true)
            {
                evt.Text = drEnreg.titre;
            }
            else
            {
                evt.Text = global::ar.a("", 61250) + drEnreg.titre + global::ar.a("", 60058);
            }

            evt.isRecurrent = drEnreg.occurrence;

            //
            // Détermine l'icone et l'aspect de la ligne
            //
            if (drEnreg.invitation == true)
            {
                // For an invitation, the New icon shows only for a new invitation in the user's
                // own agenda; otherwise the icon reflects the stored reply.
                if (drEnreg.nouveau & bInvitation)
                {
                    evt.RightIcon = eCalendarIcon.New;
                }
                else
                {
                    evt.RightIcon = GetIcon(drEnreg.reponse);
                }
            }
            else
            {
                //
                // On vérifie que le RDV est en cours ou a lieu dans le futur
                //
                if (drEnreg.reponse_max == (byte)eReponseRdv.Refus && drEnreg.date_debut >= DateTimeTools.NowInMinutes_UTC())
                {
                    evt.RightIcon = eCalendarIcon.Warning;
                }
                else
                {
                    evt.RightIcon = eCalendarIcon.None;
                }
            }

            //
            // Détermine si l'utilisateur a les autorisation de modifier l'éveènement
            //
            evt.Rights.CanUserModifyDates = false;
            evt.Rights.CanUserDelete = false;

            // Deletion needs either a super user, or CRM changes allowed with the row in the
            // user's own agenda, and then only for non-invitation, non-recurring meetings. Dates
            // can be moved only in the user's own agenda. For example, a super user viewing
            // another agenda's one-off meeting may delete it but not move it.
            if ((_oBag.UserInfo.Modification_CRM_Autorisee & bInvitation) || _oBag.UserInfo.SuperUser)
            {
                if (drEnreg.invitation == false && drEnreg.occurrence == false)
                {
                    evt.Rights.CanUserDelete = true;

                    if (bInvitation)
                        evt.Rights.CanUserModifyDates = true;
                }
            }

            //
            // invitation visualiser le statut
            //
            evt.IsCanceled = drEnreg.invitation == true && drEnreg.reponse == (byte)eReponseRdv.Refus;
        }

        /// <summary>
        /// Maps a stored reply byte to an icon. A value that is not an eReponseRdv member, or No
        /// reply, gives no icon.
        /// </summary>
        private eCalendarIcon GetIcon(System.Byte nReponse)
        {
            eReponseRdv eReponse = eReponseRdv.Sans_reponse;

            if (Enum.IsDefined(eReponse.GetType(), nReponse))
            {
                eReponse = (eReponseRdv)nReponse;
            }
            else
            {
                return eCalendarIcon.None;
            }

            switch (eReponse)
            {
                case eReponseRdv.Sans_reponse:

                    return eCalendarIcon.None;

                case eReponseRdv.Accepté:

                    return eCalendarIcon.Accept;

                case eReponseRdv.Peut_etre:

                    return eCalendarIcon.Accept_Not_Certain;

                case eReponseRdv.Refus:

                    return eCalendarIcon.Refuse;

                default:

                    return eCalendarIcon.None;

            }
        }

        /// <summary>
        /// Removes the event by its id_event; called for delete notifications before the calendar's
        /// Update.
        /// </summary>
        private void RemoveEvent(int nId_event)
        {
            _calendarView.RemoveEvent(nId_event);
        }

        #endregion
    }
}
