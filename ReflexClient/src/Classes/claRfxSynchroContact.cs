using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using System;
using System.Collections.Generic;
using System.Data;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Classes
{
    public partial class claRfxSynchroContact
    {
        #region Attributs

        string _Message_statut_en_cours = "";

        claBag _Bag_AppLess;
        ClaLocalisation _Localisation;

        ReflexClient.AppLayer.ClaAppLayer _Base;
        claAppCache _OCache;
        claAppSynchroContact _OSyncContact;

        bool _Flag_Synchronisation_en_cours = false;
        bool _Flag_Operation_en_cours = false;

        string _Retour_CompteRendu_Complet = "";
        bool _Retour_Echec_Connexion = false;
        bool _Retour_Recharger_Contact = false;
        bool _Retour_Synchro_OK = false;
        #endregion

        #region Constructeurs
        public claRfxSynchroContact(claBag p_Bag, ClaAppLayer p_oBaseCliente)
        {
            _Bag_AppLess = p_Bag;
            _Localisation = _Bag_AppLess.Local;
            _OCache = p_oBaseCliente.Cache;
            _Base = p_oBaseCliente;
        }
        #endregion

        #region Accesseurs
        /// <summary>
        /// Permet de voir si notre composant est occupé ou non
        /// </summary>
        public bool Flag_Synchronisation_en_cours
        {
            get { return _Flag_Synchronisation_en_cours; }
        }
        /// <summary>
        /// Permet de voir si notre composant est occupé ou non
        /// </summary>
        public bool Flag_Operation_en_cours
        {
            get { return _Flag_Operation_en_cours; }
        }
        /// <summary>
        /// Permet d'obtenir le statut actuel du composant de synchronisation
        /// </summary>
        public string Message_statut_en_cours
        {
            get { return _Message_statut_en_cours; }
        }

        public string Retour_CompteRendu_Complet
        {
            get
            {
                return _Retour_CompteRendu_Complet;
            }
        }

        public bool Retour_Echec_Connexion
        {
            get
            {
                return _Retour_Echec_Connexion;
            }
        }

        public bool Retour_Synchro_OK
        {
            get
            {
                return _Retour_Synchro_OK;
            }
        }

        public bool Retour_Recharger_Contact
        {
            get
            {
                return _Retour_Recharger_Contact;
            }
        }
        #endregion

        #region Evenements
        public event CalreVo.Wpf.RequestEventHandler Demande_Affichage_BusyMessage;

        void _OnRequestEvent_Busy(RequestEventArgs e)
        {
            if (Demande_Affichage_BusyMessage == null) return;
            Demande_Affichage_BusyMessage(this, e);
        }
        #endregion

        /// <summary>
        /// Nous allons signifier au composant de synchronisation qu'une opération en cours à lieu et donc qu'il doit être prudent
        /// Et ensuite nous allons afficher le message d'occupation
        /// </summary>
        public void Verrouiller_Operation_en_cours()
        {
            _Flag_Operation_en_cours = true;
            _Message_statut_en_cours = _Localisation.GetText(Asy.IdRes, "ContactAutreOp", "MsgBoxIDRes");
        }

        /// <summary>
        /// Nous signifions au composant de synchronisation que l'opération est terminée et donc qu'il peut démarrer la synchro
        /// </summary>
        public void Deverrouiller_Operation_en_cours()
        {
            _Flag_Operation_en_cours = false;
            _Message_statut_en_cours = "";
        }

        /// <summary>
        /// Nous allons vérifier que le contact est synchronisable et ensuite nous appellons la synchro
        /// </summary>
        /// <param name="p_ModeSynchro">Permet de signifier à notre appLayer le mode de synchro</param>
        public Boolean Synchroniser_Contact_Interactif(eModeSynchro p_ModeSynchro)
        {
            RequestEventArgs Evenement = new RequestEventArgs();
            DataSet ds_ContactOuvert;
            string Nom_liste;

            this.RAZ_Retour();
            this._Bag_AppLess.AddTraceIn("Debut de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync)'" + Enum.GetName(typeof(eModeSynchro), p_ModeSynchro));

            ////////// ETAPE 1 -  Vérifier que nous avons bien un carnet d'adresse
            if (this._Base.Config_Synchro_Contacts.Source == eContactSource.tNone)
            {
                this._Retour_Echec_Connexion = true;
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync) -> Aucun carnet d'adresse associé' === RETOUR FALSE");
                return false;
            }

            ///////// ETAPE 2 - Vérifier que un autre utilisateur n'est pas propriétaire de la sauvegarde
            if (this._Base.Config_Synchro_Contacts.Id_User != this._Bag_AppLess.UserInfo.Id_User)
            {
                this._Retour_Echec_Connexion = true;
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + _Localisation.GetText(Asy.IdRes, "ContactParamAutreUser", "MsgBoxIDRes");
                this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync) -> Un autre utilisateur est config' === RETOUR FALSE");
                return false;
            }

            ///////// ETAPE 4 - Vérifier que l'autre composant n'est pas en train de synchroniser
            if (this._Flag_Operation_en_cours == true || this._Flag_Synchronisation_en_cours == true)
            {
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + _Localisation.GetText(Asy.IdRes, "ContactAutreOp", "MsgBoxIDRes");
                this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync) -> Echec parce que déjà synchro ou autre opération en cours' === RETOUR FALSE");
                return false;
            }

            ///////// ETAPE 5 - Vérifier que un générateur de carnet est associé
            if (this._Base.Config_Synchro_Contacts.Id_XmlDoc <= 0)
            {
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + _Localisation.GetText(Asy.IdRes, "ContactPasDocumentCarnet", "MsgBoxIDRes");
                this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync)' === RETOUR FALSE");
                return false;
            }

            ///////// ETAPE 6 - Vérifier que le générateur associé existe bien / Plus a sur Reflex
            if (this.Document_Existe(this._Base.Config_Synchro_Contacts.Id_XmlDoc) == false)
            {
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + _Localisation.GetText(Asy.IdRes, "ContactDocCarnetSupp", "MsgBoxIDRes");
                this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync)' === RETOUR FALSE");
                return false;
            }

            ///////// ETAPE 7 - Charger le contact et vérifier qu'il est bon
            if (this.Charger_Contact(this._Base.Config_Synchro_Contacts.Id_XmlDoc, out ds_ContactOuvert, out Nom_liste) == false)
            {
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "ContactNonParamCarnetAdresse", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + _Localisation.GetText(Asy.IdRes, "ContactPbChargementDocumentCarnet", "MsgBoxIDRes");
                this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync ) -> Echec de l'ouverture' === RETOUR FALSE");
                return false;
            }

            this._Flag_Synchronisation_en_cours = true;

            ///// Instancier l'AppSync Contact
            _Message_statut_en_cours = _Localisation.GetText(Asy.IdRes, "ChargementContacts", "StatusVBToolTip", new String[] { this._Base.Config_Synchro_Agenda.Libelle_Source }) + "...";
            Messenger.Default.Send<string[]>(new string[] { this._Message_statut_en_cours }, eMessengerContext.SynchroTicker_MAJ_Statut);

            ///// Passer en mode busy
            if (p_ModeSynchro != eModeSynchro.tLocalCollecteSiG)
            {
                Evenement.Message = this._Message_statut_en_cours;
                this._OnRequestEvent_Busy(Evenement);
            }

            //////// Créer le composant 
            _OSyncContact = new claAppSynchroContact(_Bag_AppLess, _Base, ref ds_ContactOuvert, Nom_liste);

            ///// Appeller la fonction de synchro
            try
            {
                this.Lancer_Synchro_Contact(p_ModeSynchro);
            }
            catch (Exception e)
            {
                this._Retour_Synchro_OK = false;
                this._Retour_CompteRendu_Complet += Environment.NewLine + new string('-', 60) + Environment.NewLine + e.Message;
            }

            ////// Enregistrer les dates de synchro contact et retirer flag premiere utilisation
            this._Base.Sauvegarder_date_derniere_synchro_Contact(this._Retour_Synchro_OK);
            if (this._Base.Config_Synchro_Contacts.Est_Premiere == true)
            {
                this._Base.Config_Synchro_Contacts.Retirer_Indicateur_Premiere_Synchro_Contacts();
            }

            ///// Arrêter le message d'occupation et réinitialiser Statut et Variables
            this._Flag_Synchronisation_en_cours = false;
            this._Message_statut_en_cours = "";
            Messenger.Default.Send<String[]>(new String[] { "" }, eMessengerContext.SynchroTicker_MAJ_Statut);
            if (this._Retour_Synchro_OK != true)
            {
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "SynchroFinEchec", "MsgBoxIDRes");
                this._Retour_CompteRendu_Complet += Environment.NewLine + new string('-', 60) + Environment.NewLine + _OSyncContact.CompteRendu_Session;
            }
            else
            {
                this._Retour_CompteRendu_Complet = _Localisation.GetText(Asy.IdRes, "SynchroFinOK", "MsgBoxIDRes");
            }

            _OSyncContact = null;
            this._Bag_AppLess.AddTraceOut("Fin de la fonction 'public Boolean Synchroniser_Contact_Interactif(Int32 p_modeSync)'");

            return (this._Retour_Synchro_OK);
        }

        /// <summary>
        /// Permet de charger le contact et de retourner un dataset
        /// </summary>
        /// <param name="p_Id_Document">Id_Document du document a ouvrir</param>
        /// <param name="p_DsContact">Retour du dsContact associé</param>
        /// <param name="p_Nom_dsContact">Retour du nom de la table du contact</param>
        /// <returns>Booleen sur la réussite dde l'opération, si false, vérifier les champs de retour</returns>
        bool Charger_Contact(Int32 p_Id_Document, out DataSet p_DsContact, out String p_Nom_dsContact)
        {
            VM_ListeContacts VM_ListeContacts;

            ///////// COLONNES MINIMALES A RECUPERER
            String[] ColsObligatoires = claAppSynchroContact.ColsObligatoiresDsContact;
            //realisation de la liste des champs
            List<ReflexClient.Common.claXMLListeParamChamp> xColonnes = new List<ReflexClient.Common.claXMLListeParamChamp>();
            for (int i = 0; i < ColsObligatoires.Length; i++)
            {
                xColonnes.Add(new ReflexClient.Common.claXMLListeParamChamp(ColsObligatoires[i]));
            }

            //////// Instancier le ViewModel
            VM_ListeContacts = new VM_ListeContacts(this._Bag_AppLess, this._Base);

            //////// Charger l'état du composant d'appel à Reflex
            VM_ListeContacts.Initialiser_mode_autonome();

            //////// Paramétrer la requete envoyée a Reflex
            VM_ListeContacts.ListeChamps = new List<ReflexClient.Common.claXMLListeParamChamp>();
            VM_ListeContacts.ListeChamps.AddRange(xColonnes);

            //////// Charger le document
            if (VM_ListeContacts.Action_Ouvrir_Document(p_Id_Document) == true)
            {
                p_DsContact = VM_ListeContacts.ds_Liste;
                p_Nom_dsContact = VM_ListeContacts.Model.Nom_liste;
                return true;
            }
            //////// Remplir les champs de retour
            else
            {
                p_DsContact = new DataSet();
                p_Nom_dsContact = string.Empty;

                return false;
            }
        }

        /// <summary>
        /// Permet d'effectuer la synchronisation
        /// </summary>
        /// <param name="p_ModeSynchro">Permet de signifier a l'appLayer dans quel mode opérer; </param>
        void Lancer_Synchro_Contact(eModeSynchro p_ModeSynchro)
        {
            this._Bag_AppLess.AddTraceIn("Début de la fonction 'private void Effectuer_Synch_Contact(eModeSynchro p_ModeSynchro)'");

            // On appelle la fonction de test de connexion et on garde son résultat
            this._Retour_Synchro_OK = _OSyncContact.Debuter_Synchro_Contact(p_ModeSynchro);
            if (_Retour_Synchro_OK == false)
            {
                _Retour_Echec_Connexion = _OSyncContact.Retour_Echec_Connexion;
            }

            if (_Retour_Synchro_OK == true)
            {
                _Retour_Synchro_OK = _OSyncContact.Effectuer_Synchro_Contact();

                _OSyncContact.Terminer_Synchro_Contact();
            }

            this._Bag_AppLess.AddTraceOut("Fin de la fonction 'private void Effectuer_Synch_Contact(eModeSynchro p_ModeSynchro)'");
        }

        /// <summary>
        /// Permet de remettre a zéro les flags de retour
        /// </summary>
        void RAZ_Retour()
        {
            _Retour_CompteRendu_Complet = "Rien";
            _Retour_Echec_Connexion = false;
            _Retour_Synchro_OK = false;
            _Retour_Recharger_Contact = false;
        }
    }
}
