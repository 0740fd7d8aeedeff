/*
 * Lets the user pick a person, an external contact source (none, Outlook or Google) with its
 * account, and a destination contact list, then stores the result as the client's contact-sync
 * configuration. The constructor fills the person combo, and Charger then shows the stored
 * configuration in the radio buttons, the summary text and the list combo. Configuring a source
 * opens an Outlook or Google child dialog, keeps the chosen account and a newly generated group
 * name in fields, and sets Source_est_modifiee. Closing always runs Sauvegarder. If the window
 * closes without OK after a source was set in this session, supprimerConfiguration first revokes
 * that account's access and resets the source to none.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.WinForm;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinConfigSynchroContacts.xaml
    /// </summary>
    public partial class WinConfigSynchroContacts : WindowBase
    {
        /// <summary>
        /// Person rows bound to cbo_user, viewed over a copy of the cached person dataset so the
        /// filter and sort set here stay local to this window.
        /// </summary>
        DataView _dv_User;
        public DataView dv_User { get { return _dv_User; } set { _dv_User = value; } }

        WinForm.claWinUser _oUser;
        /// <summary>
        /// Source read from the stored configuration in Charger; it is only read back when Charger
        /// fills the radio buttons and summary.
        /// </summary>
        eContactSource _ContactSource;
        /// <summary>
        /// Source chosen in this session, changed only by the child dialogs or
        /// supprimerConfiguration; Sauvegarder and Remplir_Config_Source write this value, not
        /// _ContactSource.
        /// </summary>
        eContactSource _ContactSourceCourante;
        /// <summary>
        /// Outlook account, either picked in the Outlook dialog or rebuilt from the stored email
        /// and mailbox id; Remplir_Config_Source dereferences it whenever the current source is
        /// Outlook.
        /// </summary>
        CalreVo.Sync.Outlook_Local.claCompteMailOutlook _CompteExchange;
        dsPersonne _dsPersonne;
        /// <summary>
        /// Group name either read from the stored configuration or generated each time a source is
        /// configured.
        /// </summary>
        string _NomGroupeCourant = "";
        /// <summary>
        /// Email of the person selected in cbo_user, kept by ActiverDestination and handed to the
        /// Google dialog.
        /// </summary>
        string _Email = "";
        /// <summary>
        /// Address of the configured source account (Google, or the stored address), distinct from
        /// the selected person's email above.
        /// </summary>
        string _AdrEmail="";
        claAppXmldoc _Xmldoc;
        /// <summary>
        /// True once a source is configured or removed here; makes Sauvegarder rewrite every source
        /// field and lets Closing undo a source that was never confirmed.
        /// </summary>
        public bool Source_est_modifiee;


        //**************************************************************
        public WinConfigSynchroContacts(Common.claBag p_oBag, WinForm.claWinUser p_oUser, AppLayer.ClaAppLayer p_oBaseCliente)
            :
            base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            _oUser = p_oUser;
            // Binding to the window itself lets the XAML reach dv_User and Source_est_configuree.
            this.DataContext = this;
            // Only the person list is filled here; Charger, which reads cbo_user.SelectedValue,
            // depends on this list already being in place.
            Chargement();
        }
        

        //**************************************************************
        /// <summary>Liste des utilisateurs (à la construction de la fenêtre)</summary>
        void Chargement()
        {
            Charger_Combo_User();
        }

        /// <summary>
        /// Affiche la configuration enregistrée : utilisateur, source et son compte, liste de contacts
        /// (comme la configuration de l'agenda)
        /// </summary>
        public void Charger()
        {
            claAppConfigSynchroContacts oConfig = _oBaseCliente.Config_Synchro_Contacts;

            // A stored id of zero or less falls back to the logged-in user; for example the -1
            // that Sauvegarder writes when the source is none selects _oBag.UserInfo.Id_User.
            short id_User = oConfig.Id_User <= 0 ? _oBag.UserInfo.Id_User : oConfig.Id_User;
            cbo_user.SelectedValue = (int)id_User;
            // A stored person that is absent from the filtered view leaves no selection, so the
            // first row is taken instead.
            if (cbo_user.SelectedIndex == -1)
                cbo_user.SelectedIndex = 0;

            _ContactSource = oConfig.Source;
            // Both values start equal, so an untouched session saves back the same source.
            _ContactSourceCourante = _ContactSource;
            rad_Source_Aucune.IsChecked = _ContactSource == eContactSource.Aucune;
            rad_Source_Outlook.IsChecked = _ContactSource == eContactSource.Outlook;
            rad_Source_Google.IsChecked = _ContactSource == eContactSource.Google;
            // Drives the dependency property the XAML binds to.
            Source_est_configuree = _ContactSource != eContactSource.Aucune;

            if (Source_est_configuree)
            {
                _NomGroupeCourant = oConfig.Nom_Groupe;
                _AdrEmail = oConfig.Email;
                if (_ContactSource == eContactSource.Outlook)
                    _CompteExchange = new CalreVo.Sync.Outlook_Local.claCompteMailOutlook(oConfig.Email, oConfig.Id_Mailbox);
                Source_Configurer_Actuel(_ContactSource, oConfig.Email, _NomGroupeCourant);
            }

            // The lists are loaded for the selected person, then the stored Id_XmlDoc is chosen,
            // falling back to the first list when it is not found.
            Charger_Combo_Groupe_By_Id_User((int)cbo_user.SelectedValue);
            cbo_lst_contacts.SelectedValue = oConfig.Id_XmlDoc;
            if (cbo_lst_contacts.SelectedIndex == -1 && cbo_lst_contacts.HasItems)
                cbo_lst_contacts.SelectedIndex = 0;
        }

        /// <summary>
        /// Le groupe de contacts de la nouvelle source : son nom ; la synchronisation le crée dans la
        /// source à son premier passage (identifiant vide, claAppSynchroContact.VerifierGroupeContact)
        /// </summary>
        void Sauvegarder_Groupe_Contacts()
        {
            // An empty Id_Groupe paired with the generated name marks the group as not yet created
            // in the source.
            _oBaseCliente.Config_Synchro_Contacts.Id_Groupe = string.Empty;
            _oBaseCliente.Config_Synchro_Contacts.Nom_Groupe = _NomGroupeCourant;
        }

        //**************************************************************
        void Sauvegarder()
        {
            // When the source changed, every source field is first reset to its "none" value, then
            // refilled only if a source is still current.
            if (Source_est_modifiee)
            {
                _oBaseCliente.Config_Synchro_Contacts.Source = eContactSource.Aucune;
                _oBaseCliente.Config_Synchro_Contacts.Id_Mailbox = string.Empty;
                _oBaseCliente.Config_Synchro_Contacts.Email = string.Empty;
                _oBaseCliente.Config_Synchro_Contacts.Id_Groupe = string.Empty;
                _oBaseCliente.Config_Synchro_Contacts.Nom_Groupe = string.Empty;
                _oBaseCliente.Config_Synchro_Contacts.Id_XmlDoc = -1;

                if (this._ContactSourceCourante == eContactSource.Aucune)
                {
                    // A -1 user id makes Charger fall back to the logged-in user on the next
                    // opening.
                    _oBaseCliente.Config_Synchro_Contacts.Id_User = -1;
                }
                else
                {
                    //** Source externe configurée
                    int Id_User = (int)cbo_user.SelectedValue;
                    // The person whose contacts are synchronized is whoever is selected at closing
                    // time.
                    _oBaseCliente.Config_Synchro_Contacts.Id_User = (short)Id_User;

                    claAppConfigSynchroContacts oConfig = _oBaseCliente.Config_Synchro_Contacts;
                    // Copies source, email, mailbox id (Outlook) and group name from this window's
                    // fields.
                    Remplir_Config_Source(ref oConfig);

                    // Est_Premiere is set only here, when a source is configured in this session.
                    _oBaseCliente.Config_Synchro_Contacts.Est_Premiere = true;
                    Sauvegarder_Groupe_Contacts();
                }
            }

            // The list choice is written only after OK; on cancel Id_XmlDoc keeps its stored
            // value, or the -1 written above if the source changed.
            Nullable<bool> b = this.DialogResult;
            if (b == true)
                _oBaseCliente.Config_Synchro_Contacts.Id_XmlDoc = (int)cbo_lst_contacts.SelectedValue;

            //** Puis sauvegarde du contenu de la classe (persist en xml dans la bd)
            _oBaseCliente.Config_Synchro_Contacts.Sauvegarder_Preferences_Synchro_Contact();
        }


        

        /// <summary>
        /// retourne- Faux si la destination n'est pas valide
        /// </summary>
        bool ValiderDestination()
        {

            // A person with no contact list cannot be a destination; the message also tells the
            // user to create one.
            if (cbo_lst_contacts.HasItems == false)
            {
                string sMsg = _oLocal.GetText(Asy.IdRes,CodeLocal.no__listeGroupeContact,CodeLocal.no__listeGroupeContact,new string[]{});
                sMsg = sMsg + Environment.NewLine + _oLocal.GetText(Asy.IdRes, CodeLocal.msg__creerGroupeContact, CodeLocal.msg__creerGroupeContact, new string[] { });
                ReflexErreurUtilisateur(sMsg, "");
                return false;
            }

            //** Une source configurée exige un utilisateur valide
            if (Source_est_configuree == true && ValiderCompteUser() == false)
                return false;

            // Reached when a list exists and either no source is configured or the selected person
            // has an email.
            return true;
        }



        //**************************************************************
        private void this__Loaded(object sender, RoutedEventArgs e)
        {
            // Shows the destination email of the person selected when the window opens; cbo_user
            // needs a selected item here.
            ActiverDestination();
        }
        //**************************************************************
        private void cbo_user_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Selection changes raised before the window is initialized, such as Charger setting
            // SelectedValue, do not reload the lists.
            if (_Fenetre_est_Initialisee == false)
                return;

            // Refreshes the email label and _Email for the newly selected person before the lists
            // are reloaded.
            ActiverDestination();

            int Id_User_Source_a_modifier = (int)cbo_user.SelectedValue;

            Charger_Combo_Groupe_By_Id_User(Id_User_Source_a_modifier);

            // Changing the person always selects that person's first list rather than the stored
            // one.
            if (cbo_lst_contacts.HasItems)
                cbo_lst_contacts.SelectedIndex = 0;
        }

        //**************************************************************
        private void btn_Config_Source_Click(object sender, RoutedEventArgs e)
        {
            bool B;

            //************
            // Si pas de user pas de source
            B = ValiderCompteUser();
            // A source is only configured for a person who has an email address; the check reports
            // the error itself.
            if (B == false)
            {
                return;
            }


            //************
            switch (rad_Source_Outlook.IsChecked)
            {
                // IsChecked is a nullable bool, so only the true case acts; with "none" checked
                // neither child dialog opens.
                case true:                    
                    // The Outlook case returns, so the Google check below never runs after it.
                    CompteMailOutlook_Charger();                    
                    return;
            }


            //************
            switch (rad_Source_Google.IsChecked)
            {
                case true:                    
                    Source_Charger_Google();                    
                    break;
            }

        }


        //******************************************************************
        bool CompteMailOutlook_Charger()
        {
            WinConfigSynchroContactsOutlook oWin = new WinConfigSynchroContactsOutlook(_oBag, _oBaseCliente);
            oWin.Owner = this;
            oWin.WindowStartupLocation = WindowStartupLocation.CenterOwner;

            // If the child dialog cannot load, its own error message and title are shown and no
            // field changes.
            if (oWin.Charger() == false)
            {
                ReflexErreurUtilisateur(oWin.ErrorMsg, oWin.Title);
                return false;
            }

            Nullable<bool> b = oWin.ShowDialog();
            // Cancelling the child dialog leaves the current source and account untouched.
            if (b != true)
                return false;

            _ContactSourceCourante = eContactSource.Outlook;

            this._CompteExchange = oWin.CompteEmail;

            // A fresh group name is generated on every successful configuration, replacing the
            // stored one.
            _NomGroupeCourant = ReflexClient.AppLayer.claAppSynchroContact.GenererNomGroupeContact(_oBag);

            Source_Configurer_Actuel(_ContactSourceCourante, _CompteExchange.AdrEmail, _NomGroupeCourant);

            this.Source_est_configuree = true;
            // From here, closing without OK revokes this account through supprimerConfiguration.
            this.Source_est_modifiee = true;
            return true;
        }

        //******************************************************************        
        bool Source_Charger_Google()
        {
                WinConfigSynchroContactsGoogle oWin = new WinConfigSynchroContactsGoogle(_oBag, _oBaseCliente);
                oWin.Owner = this;  
                oWin.WindowStartupLocation = WindowStartupLocation.CenterOwner;

                // The Google dialog receives the selected person's email, which is empty when that
                // person has none.
                if (oWin.Charger(this._Email) == false)
                {
                    ReflexErreurUtilisateur(oWin.ErrorMsg, oWin.Title);
                    return false;
                }

                Nullable<bool> b = oWin.ShowDialog();
                if (b != true)
                    return false;

                _ContactSourceCourante = eContactSource.Google;

                // Only an address is kept for Google; no mailbox id is recorded.
                this._AdrEmail = oWin.AdrEmail;

                _NomGroupeCourant = ReflexClient.AppLayer.claAppSynchroContact.GenererNomGroupeContact(_oBag);

                Source_Configurer_Actuel( _ContactSourceCourante, _AdrEmail, _NomGroupeCourant);                

                this.Source_est_configuree = true;
                // As with Outlook, an unconfirmed close will revoke this Google account.
                this.Source_est_modifiee = true;
                return true;
        }

        //*******************************************************

        void supprimerConfiguration()
        {
            CalreVo.Sync.ISourceSyncContact oSource = null;
            string sMsg = "";
            try
            {
                claAppConfigSynchroContacts oCompteUser;                
                // A separate configuration object is filled from this session's fields, so the
                // source revoked is the one currently chosen, not necessarily the stored one.
                oCompteUser = new claAppConfigSynchroContacts (_oBaseCliente);
                Remplir_Config_Source(ref oCompteUser);

                //***********
                
                if (claAppSynchroContact.Initialiser_Source_Syncronisation_Contact(oCompteUser.Source, oCompteUser, ref oSource, ref sMsg) == false)
                {
                    // Initialisation failure shows the localized message followed by the detail
                    // returned in sMsg.
                    string sErreur = _oLocal.GetText(Asy.IdRes, CodeLocal.msg__erreurSuppressionSource, CodeLocal.msg__erreurSuppressionSource, new string[] { });
                    sErreur = sErreur + Environment.NewLine + sMsg;
                    ReflexErreurUtilisateur(sErreur, "");

                    return;
                }

                //********

                 if (oSource.SeConnecter(false) == false) //pas le faire sur un  try, car fenetre google modale et error msg derrière
                 {
                    // Connection failure shows the source's MsgLog; access is not revoked in that
                    // case.
                    string sErreur = _oLocal.GetText(Asy.IdRes, CodeLocal.msg__erreurConnexionSource, CodeLocal.msg__erreurConnexionSource, new string[] { });
                    sErreur = sErreur + Environment.NewLine + oSource.MsgLog;
                    ReflexErreurUtilisateur(sErreur, "");
                    return;
                 }

                //******

                 oSource.RevoquerAccesCompte();
            }
            catch (Exception ex)
            {
                // Any exception is reported with its message rather than propagated to the caller.
                string sErreur = _oLocal.GetText(Asy.IdRes, CodeLocal.msg__erreurFatalSync, CodeLocal.msg__erreurFatalSync, new string[] { });
                sErreur = sErreur + Environment.NewLine + ex.Message;

                ReflexErreurUtilisateur(sErreur, "");

                return;

            }
            finally
            {
                // Runs on every path, including the early returns and the catch, so the window
                // always ends with no source and a change that Sauvegarder will persist.
                this._ContactSourceCourante = eContactSource.Aucune;
                this._CompteExchange = null;
                this._AdrEmail = null;
                this.Source_est_modifiee = true;
                this.Source_est_configuree = false;

            }
        }

        //**************************************************************
        private void btn_supprimer_config_Click(object sender, RoutedEventArgs e)
        {
            // Confirmation comme pour la configuration de l'agenda
            string sMsg = _oLocal.GetText(Asy.IdRes, "ATTENTION !" + Environment.NewLine + "Vous êtes sur le point de supprimer la configuration actuelle.",
                                        "WARNING!" + Environment.NewLine + "You are about to remove the current configuration.");
            sMsg = sMsg + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "La synchronisation ne sera plus possible.", "Synchronization will no longer be possible.");
            sMsg = sMsg + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "Êtes-vous sûr(e) de vouloir continuer ?", "Do you want to continue ?");

            // No is the default button; answering No keeps the configuration as it is.
            if (_oDialogService.MessageBox_Show(sMsg, this.Title, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                return;

            supprimerConfiguration();
            // The radio buttons follow the reset made in supprimerConfiguration.
            rad_Source_Aucune.IsChecked = true;
        }

        //**************************************************************
        void Remplir_Config_Source(ref claAppConfigSynchroContacts oConfig)
        {
            // Outlook copies the mailbox id and address from the account, Google only the address;
            // with no source, Email and Id_Mailbox keep whatever the object already held.
            if (this._ContactSourceCourante == eContactSource.Outlook)
            {
                oConfig.Id_Mailbox = this._CompteExchange.IdMailbox;
                oConfig.Email = this._CompteExchange.AdrEmail;
            }
            else if (this._ContactSourceCourante == eContactSource.Google)
            {
                oConfig.Email = this._AdrEmail;
            }

            // Source and group name are written for every source, including none.
            oConfig.Source = this._ContactSourceCourante;
            oConfig.Nom_Groupe = this._NomGroupeCourant;
        }

        

        //**************************************************************
        void Source_Configurer_Actuel(eContactSource eSource , string sEmail, string sNomGroupeCourant)
        {
            // Display label of the source, looked up in the cache by enum value.
            string sSource = _oBaseCliente.Cache.LibFix_ContactSource[eSource];

            this.txt_config_00.Text = _oLocal.GetText(Asy.IdRes,CodeLocal.msg__sourceSync0,CodeLocal.msg__sourceSync0,new string[]{sSource});

            // An empty or blank address blanks both email text blocks rather than showing an empty
            // label.
            if (string.IsNullOrWhiteSpace(sEmail) == false)
            {
                this.txt_config_1a.Text = _oLocal.GetText(Asy.IdRes,CodeLocal.msg__numeroMail,CodeLocal.msg__numeroMail,new string[]{})+":";
                this.txt_config_1b.Text = sEmail;
            }
            else
            {
                this.txt_config_1a.Text = "";
                this.txt_config_1b.Text = "";
            }

            this.txt_config_2a.Text = _oLocal.GetText(Asy.IdRes,CodeLocal.msg__nomGroupeSynchronisation,CodeLocal.msg__nomGroupeSynchronisation,new string[]{});
            this.txt_config_2b.Text = sNomGroupeCourant;
        }

        


        //******************************************************************
        void Charger_Combo_User()
        {
            // The cached dataset is copied so this window's view works on its own table.
            this._dsPersonne = (dsPersonne)_oBaseCliente.Cache.ds_Personne.Copy();
            this.dv_User = new DataView(this._dsPersonne.dtPersonne);
            // Rows are filtered with the format in CodeLocal.filtre__nonDesactive filled with 42,
            // then sorted on CodeLocal.col_personne_nom_abreg.
            dv_User.RowFilter = string.Format(CodeLocal.filtre__nonDesactive, 42);
            dv_User.Sort = CodeLocal.col_personne_nom_abreg;
            this.cbo_user.ItemsSource = this.dv_User;
        }


        //******************************************************************
        void Charger_Combo_Groupe_By_Id_User(int Id_User)
        {           
            // A new claAppXmldoc replaces _Xmldoc on every call, scoped to the contact-group
            // domain.
            _Xmldoc = new claAppXmldoc(_oBag, eDomaineDoc.DOM_GROUPECONTACT, 2);            

            DataView dv_xml = new DataView(_Xmldoc.Fill_Liste_Documents_By_Id_User(Id_User).dtDoc);            
            // The list is filtered with CodeLocal.filtre__pasAuto and sorted by document title;
            // callers choose a selection after the new source is set.
            dv_xml.RowFilter = CodeLocal.filtre__pasAuto;
            dv_xml.Sort = CodeLocal.col__documentTitre;
            this.cbo_lst_contacts.ItemsSource = dv_xml;
        }


        //******************************************************************
        //*******************************************************************
        void ActiverDestination()
        {
            // Cleared first so the label never keeps the previous person's text.
            this.lbl_Email.Content = "";

            // Casts the selected DataRowView, so a selected person is required.
            dsPersonne.dtPersonneRow oPersonneRow = (dsPersonne.dtPersonneRow)((DataRowView)this.cbo_user.SelectedItem).Row;
            if (string.IsNullOrWhiteSpace(oPersonneRow.email) == true)
            {
                // An empty _Email means the Google dialog receives no address for this person.
                this._Email = "";
                this.lbl_Email.Content = _oLocal.GetText(Asy.IdRes, CodeLocal.msg__userSansAdrMail, CodeLocal.msg__userSansAdrMail, new string[] { });
                return;
            }

          
            this._Email = oPersonneRow.email;

            // The label shows the localized prefix followed by the person's email.
            this.lbl_Email.Content = _oLocal.GetText(Asy.IdRes,CodeLocal.msg__destinationContacts,CodeLocal.msg__destinationContacts,new string[]{})+" : "+oPersonneRow.email;
        }


        //**********************************************
        private bool ValiderCompteUser()
        {
            bool B = true;

            dsPersonne.dtPersonneRow oPersonneRow = (dsPersonne.dtPersonneRow)((DataRowView)this.cbo_user.SelectedItem).Row;

            // Same test as ActiverDestination, but reported as an error with focus moved back to
            // the person combo.
            if (string.IsNullOrWhiteSpace(oPersonneRow.email) == true)
            {
                string sMsg = _oLocal.GetText(Asy.IdRes,CodeLocal.msg__userSansAdrMail,CodeLocal.msg__userSansAdrMail,new string[]{});
                ReflexErreurUtilisateur(sMsg, "");
                cbo_user.Focus();
                B = false;
            }

            return B;


        }


        //***************************************************
        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            // Closing without DialogResult lets the Closing handler undo a source set in this
            // session.
            this.Close();
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            //** La sauvegarde sera automatique, mais sera facultative en active ou inactive la source

            if (ValiderDestination()==false)
                return;

            // DialogResult true is what the Closing handler and Sauvegarder test to keep the
            // source and to store the list choice.
            this.DialogResult = true;
           
            this.Close();
        }


        #region ***  Dependency Properties ***

        /// <summary>
        /// Defaults to false, binds two-way by default and affects render; Charger, the
        /// child-dialog paths and supprimerConfiguration set it.
        /// </summary>
        public static readonly DependencyProperty Source_est_configureeProperty =
            DependencyProperty.Register("Source_est_configuree", typeof(bool), typeof(WinConfigSynchroContacts), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));


        [System.ComponentModel.Description("Source_est_configuree"), System.ComponentModel.Category("Controle"), System.ComponentModel.Browsable(true), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool Source_est_configuree
        {            
            // CLR wrapper over the dependency property, read by ValiderDestination.
            get { return (bool)GetValue(WinConfigSynchroContacts.Source_est_configureeProperty); }
            set { SetValue(WinConfigSynchroContacts.Source_est_configureeProperty, value); }
        }




        #endregion ***  Dependency Properties *



        private void this__Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            //*** Si arret sans 'ok'
            if (this.DialogResult != true)
            {
                // Only a source added in this session is undone; after a removal the current
                // source is none and there is nothing left to revoke.
                if (Source_est_modifiee == true && this._ContactSourceCourante != eContactSource.Aucune)
                    supprimerConfiguration();
            }

            // Saving runs whether or not OK was pressed, so a revocation done just above is also
            // written to the stored configuration.
            Sauvegarder();            

        }


    }
}
