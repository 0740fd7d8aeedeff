#pragma warning disable 1591

namespace ReflexClient.Fenetres
{
    using Asy = ReflexClient.Asy;
    using AppLayer;
    using Common;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using CalreVo.Sync;
    using CalreVo.Sync.Outlook_Local;

    public partial class WinConfigSynchroOutlook : WindowBase
    {
        // Data passée à la fenêtre
        claAppSynchroAgenda _oAppSynchroAgenda = null;
        claSourceOutlookLocal _oSourceOutlook = null;
        private List<claCompteMailOutlook> _oListeComptesMailOutlook = null;
        private List<claCalend> _oListeCalend;
        private List<claCalend> _oListeCalendNonComptesListes;

        // Data renvoyée par la fenêtre
        private claCompteMailOutlook _oCompteEmail = null;
        private claCalend _oCalend = null;

        // Autre
        private bool _Chargement = false;

        private string _sErrorMsg = "";
        #region Accesseurs

        public string ErrorMsg
        {
            get { return _sErrorMsg; }
            set { _sErrorMsg = value; }
        }
        public claCompteMailOutlook CompteEmail
        {
            get { return _oCompteEmail; }
        }
        public claCalend Calendrier 
        {
            get { return _oCalend; }
        }

        #endregion

        #region Constructeur
        public WinConfigSynchroOutlook(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            // Initialisation de l'interface
            InitializeComponent();
            InitLangue();
        }
        private void InitLangue()
        {
            // On affect la valeur des labels
            this.Title = _oLocal.GetText(Asy.IdRes, "TitreWindow_SynchroOutlook", "Synchronsiation avec le calendrier de MIcrosoft Outlook");
            // Mailbox
            this.lbl_mailbox.Content = _oLocal.GetText(Asy.IdRes, "LBL_CompteOutlook", "Compte") + " :";
            // Calendrier
            this.lbl_calendrier.Content = _oLocal.GetText(Asy.IdRes, "LBL_NomInbox", "Nom du calendrier") + " :";
            // Bouton : Ok
            this.bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "OptionPrintLabelRecto_Validate", "Valider");
            // Bouton : Annuler
            this.bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "SBTN_Une", "Annuler");

            this.lbl_desc.Text = _oLocal.GetText(Asy.IdRes, "msgInform_Syncho_Debut", "Nous allons effectuer un démarrage synchronisation avec un agenda Outlook.")+"\n";
            this.lbl_desc.Text += _oLocal.GetText(Asy.IdRes, "msgInform_Syncho_Debut2", "l'utilisateur peut changer le compte et le calendier externe pour cette synchronisation");

        }
        #endregion

        /// <summary>
        /// Charger la fenêtre
        /// </summary>
        /// <returns></returns>
        public bool Charger()
        {
            _Chargement = false;
            // Vérification :
            lbl_msgErreur.Visibility = Visibility.Hidden;
            try
            {
                claAppConfigSynchroAgenda oAppConfigSynchroAgenda = new claAppConfigSynchroAgenda(_oBaseCliente);
                ISourceSyncAgenda oSourceSynchro = null;
                string erreurSynchro = "";
                if ((claAppSynchroAgenda.Initialiser_Source_Syncronisation_Agenda(global::eAgendaSource.Outlook, oAppConfigSynchroAgenda, ref oSourceSynchro, ref erreurSynchro) == false))
                {
                    ErrorMsg = _oLocal.GetText(Asy.IdRes, "msgErreur_ImpossibleConnecterOutlook", "Impossible de se connecter à Outlook");
                    ErrorMsg += "\n\n" + erreurSynchro;
                    return false;
                }

                _oSourceOutlook = (claSourceOutlookLocal)oSourceSynchro;
                // Se connecter à la boite mail Outlook
                if ((_oSourceOutlook.SeConnecter(true) == false))
                {
                    ErrorMsg = _oLocal.GetText(Asy.IdRes, "msgErreur_ConnetionBoiteMailOutlook", "Impossible de se connecter à la boite Mail Outlook");
                    ErrorMsg += Environment.NewLine + Environment.NewLine + _oSourceOutlook.MsgLog;
                    return false;
                }
                // Recupérer les comptes mail Outlook
                bool bretour = _oSourceOutlook.RecupererListCompteMailOutlook(out _oListeComptesMailOutlook);

                // récupération de l'état synchro
                if (!string.IsNullOrEmpty(_oSourceOutlook.DossiersRacineOutlookNonCompteEmail))
                {
                    this.lbl_msgErreur.Text = MsgErreurLigneSupplementaire();
                    this.lbl_msgErreur.Visibility = Visibility.Visible;
                }

                // Ok
                if ((bretour == false))
                {
                    ErrorMsg = _oLocal.GetText(Asy.IdRes, "msgErreur_ObtentionInfosCompteMailOutlook", "Impossible de récupérer les informations sur les comptes mail Outlook");
                    ErrorMsg += Environment.NewLine + Environment.NewLine + _oSourceOutlook.MsgLog;
                    return false;
                }
                if ((_oListeComptesMailOutlook.Count == 0))
                {
                    ErrorMsg = _oLocal.GetText(Asy.IdRes, "msgInform_AucunCompteOutlook", "Aucun compte de messagerie Outlook n'est disponibl");
                    return false;
                }

                _oAppSynchroAgenda = new claAppSynchroAgenda(_oBag, _oBaseCliente);

                _Chargement = true;
            }
            catch (Exception ex)
            {
                this.ShowMyMessageBoxError(ex.Message);
                return false;
            }

            // Initialisation de l'affichage des comptes mail Outlook
            InitListeMailbox();
            return true;
        }

        /// <summary>
        /// Traitement de la connexion au calendrier Outlook
        /// </summary>
        private void TraiterConnexionCalendrierOutlook()
        {
        }

        /// <summary>
        /// Controle les informations de la fenetre avant d'envoyer le resultat
        /// </summary>
        /// <returns></returns>
        private bool Controler()
        {
            // On recupere le compte email dans la liste
            _oCompteEmail = cbo_mailbox.SelectedItem as claCompteMailOutlook;
            if (_oCompteEmail == null)
            {
                this.ShowMyMessageBoxError("Il faut choisir un compte mail");
                return false;
            }
            // On recupere le calendrier dans la liste
            var cal = cbo_calendrier.SelectedItem as claCalend;
            if (cal == null)
            {
                this.ShowMyMessageBoxError("Il faut sélectionner un calendrier sur le compte mail");
                return false;
            }
            _oCalend = _oListeCalend.FirstOrDefault(c => c.IdCalend == cal.IdCalend);
            if (_oCalend == null)
            {
                this.ShowMyMessageBoxError("Il faut sélectionner un calendrier sur le compte mail");
                return false;
            }

            // Si la configuration doit être unique, on vérifie qu'aucune autre tâche n'utilise ce calendrier
            if (_oBaseCliente.Pref_Serveur.Agenda_Config_Unique == true)
            {
                string erreur;
                string sNomTacheSynchro = string.Empty;
                if (_oAppSynchroAgenda.Controler_Unicite_Config_Agenda(_oCalend.IdCalend, ref sNomTacheSynchro) == false)
                {
                    erreur = _oLocal.GetText(Asy.IdRes, "mgErreur_Calendrier_Externe_deja_connecté", "mgErreur_Calendrier_Externe_deja_connecté");
                    erreur += Environment.NewLine + _oLocal.GetText(Asy.IdRes, "msgErreur_TacheSynchroConfigure", "msgErreur_TacheSynchroConfigure", sNomTacheSynchro);
                    ShowMyMessageBoxError(erreur);
                    return false;
                }
            }
            // Ok
            return true;
        }
        #region Evenement
        /// <summary>
        /// Lorsque l'on change de compte mail Outlook, il faut mettre a jour la liste des calendriers
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbo_mailbox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Recupérer le compte mail Outlook selectionné
            claCompteMailOutlook oCompteEmail = this.cbo_mailbox.SelectedItem as claCompteMailOutlook;
            if (oCompteEmail == null)
                return;

            this.cbo_calendrier.ItemsSource = null;
            try
            {
                // On récupére la liste des calendriers du compte Outlook
                this._oListeCalend = _oSourceOutlook.RecupererListCalend(oCompteEmail.IdMailbox);
            }
            catch (Exception ex)
            {
                this.ShowMyMessageBoxError(ex.Message);                
                return;
            }
            // on creer une nouvelle liste pour les calendriers sans affectation du calendrier. 
            _oListeCalendNonComptesListes = new List<claCalend>();
            foreach (claCalend oCalend in _oListeCalend)
            {
                _oListeCalendNonComptesListes.Add(new claCalend(oCalend.IdCalend, oCalend.Nom, oCalend.EstPrincipal));
            }
            // on affecte le calendrier principal a la premiere liste et on indique qu'il est seul configurable
            claCalend oCalendrier = _oListeCalendNonComptesListes.FirstOrDefault(c => c.EstPrincipal == true);
            if (oCalendrier != null)
            {
                oCalendrier.Nom += " (" + _oLocal.GetText(Asy.IdRes, "LBL_FonctionnaliteNonDispo", "Fonctionnalité non disponible");
                oCalendrier.Nom += " - " + _oLocal.GetText(Asy.IdRes, "LBL_CalendrierPrincipalSeul", "Calendrier principal uniquement") + ")";
            }

            // On met a jour la liste des calendriers
            this.cbo_calendrier.ItemsSource = _oListeCalendNonComptesListes;
            this.cbo_calendrier.SelectedIndex = 0;
        }
        /// <summary>
        /// Clique sur le bouton OK
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            if (Controler())
            {
                TraiterConnexionCalendrierOutlook();
                // Fermer la fenêtre
                base.DialogResult = true;
                base.Close();
            }
        }
        /// <summary>
        /// Clique sur le bouton Annuler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            base.Close();
        }
        /// <summary>
        /// Initialisation de l'affichage des comptes mail Outlook
        /// </summary>
        private void InitListeMailbox()
        {
            this.cbo_mailbox.ItemsSource = _oListeComptesMailOutlook;
            this.cbo_mailbox.SelectedIndex = 0;
        }
        void f_Closing(object sender, CancelEventArgs e)
        {
            // On demande la deconnexion si il y a eu une erreur à l'ouverture ou si l'utilisateur quitte la fenêtre sans prendre un calendtier
            if (DialogResult == null || DialogResult == false)
            {
                if (_Chargement == false)
                    _oSourceOutlook.RevoquerAccesCompte();
            }
        }
        #endregion

        // Construit le message listant les dossiers calendrier Outlook hors comptes mail
        private string MsgErreurLigneSupplementaire()
        {
            string msg = "";
            msg = _oLocal.GetText(Asy.IdRes, "msg_Calendriers", "Calendrier(s)");
            msg = msg + " " + Environment.NewLine;
            string[] TDossiers = this._oSourceOutlook.DossiersRacineOutlookNonCompteEmail.Split(',');
            for (int i = 0; i < TDossiers.Length; i++)
            {
                msg = msg + " " + TDossiers[i];
                if (i + 1 < TDossiers.Length)
                {
                    msg += Environment.NewLine;
                }
            }

            return msg;
        }
    }
}
#pragma warning restore 1591
