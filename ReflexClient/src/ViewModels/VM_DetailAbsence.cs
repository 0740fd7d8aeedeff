/*
 * View model of the absence detail form: it loads one absence into the single row of a dsAbsence0
 * dataset, copies it into a modelDetailAbsence for the view, and copies the edited model back
 * before saving. New_Model_Absence must run first, as it creates the dataset the other methods
 * use; a New_Model variant then opens add, read or duplicate mode. Sauvegarder validates, writes
 * the model to the row, adds or updates through claAppAbsence and notifies other views through
 * Messenger; Supprimer and Reactiver cancel or reactivate the absence the same way. CalcAccess
 * recomputes the access flags from the entry mode, the current user and the absence's owner and
 * creator, so it runs after each mode change and reload.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Models;
using ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    internal partial class VM_DetailAbsence : ViewModelBase
    {
        private claAppAbsence _oAppAbsence;          /// L'application client gérant la sous fenêtre courante.
        protected modelDetailAbsence _ModelDetail;                    /// Association avec le dataset dfu fichier AppLayer
        /// <summary>
        /// Created by New_Model_Absence; the absence lives in row 0 of its crmd_absence table.
        /// </summary>
        private dsAbsence0 _oDsAbsence;
        /// <summary>
        /// Current absence row; null after Vider_Absence, which RafraichirSourceMapping checks for.
        /// </summary>
        private dsAbsence0.crmd_absenceRow _oRow_Absence;
        /// <summary>
        /// Agenda owner given to new absences.
        /// </summary>
        protected short _Id_User;

        private bool _Acces_Titre_Prive;
        private Tuple<DateTime, DateTime> _inputDateRange;  
        private bool _Afficher_status;               
        private int _AffichageReactivation;     
        private bool _User_Absence_est_modifiable;  

        /// <summary>
        /// An Id_User of 0 means the absence is for the logged-in user.
        /// </summary>
        public VM_DetailAbsence(claBag oBag, ClaAppLayer oBaseCliente, short Id_User) : base(oBag, oBaseCliente)
        {
            if (Id_User == 0)
                _Id_User = _oBag.UserInfo.Id_User;
            else
                _Id_User = Id_User;                  
                   

            _oAppAbsence = new claAppAbsence(_oBag, _oBaseCliente);
           
        }

        /// <summary>
        /// Resets the dataset and the defaults: a range of today to today, status hidden,
        /// reactivation display of 60 and duplication allowed.
        /// </summary>
        public void New_Model_Absence ()
        {

            _oDsAbsence = new dsAbsence0();

            _oDsAbsence.crmd_absence.IdentifyColumns();
            InputDateRange = new Tuple<DateTime, DateTime>(DateTime.Today, DateTime.Today);
            Afficher_status = false;
            AffichageReactivation = 60;
            Duplication_est_autorisee = true;
        }

        ///<summary>GETTERS et SETTERS</summary>

        public dsAbsence0 ds_Absence { get => _oDsAbsence; }

        /// <summary>
        /// The motif list is the cached table's default view, shared with other users of that
        /// cache.
        /// </summary>
        public DataView dv_ListeMotifAbsence
        {
            get { return _oBaseCliente.Cache.ds_MotifAbsence.crmp_motif_absence.DefaultView; }
        }

        /// <summary>
        /// Plain property with no change notification, unlike Model and Acces_Titre_Prive; it is
        /// read when a new absence is initialised.
        /// </summary>
        public Tuple<DateTime, DateTime> InputDateRange
        {
            get { return _inputDateRange; }
            set { _inputDateRange = value; }
        }
        /// <summary>Une nouvelle absence couvre des journées entières</summary>
        public bool Init_journee_entiere { get; set; } = true;

        public bool Afficher_status
        {
            get { return _Afficher_status; }
            set { _Afficher_status = value; }
        }
        public int AffichageReactivation
        {
            get { return _AffichageReactivation; }
            set { _AffichageReactivation = value; }
        }
        /// <summary> Booléen indiquant si la card utilisateur de l'absence est modifiable ; pilote l'autorisation de modification du bouton IconPicker </summary>
        public bool User_Absence_est_modifiable
        {
            get { return _User_Absence_est_modifiable; }
            set { _User_Absence_est_modifiable = value; }
        }

        // Model charge le card choisit // Afin de gerer le cas ou on cliquer sur les cards et en mode ajout
        public modelDetailAbsence Model
        {
            get { return _ModelDetail; }
            set
            {
                // SetProperty notifies the view, so each New_Model call rebinds it to a fresh
                // model.
                SetProperty<modelDetailAbsence>(ref _ModelDetail, value, "Model");
            }
        }

        /// <summary>
        /// Booléen qui affiche le titre de l'absence privée
        /// </summary>
        public bool Acces_Titre_Prive
        {
            get { return _Acces_Titre_Prive; }
            set { SetProperty<bool>(ref _Acces_Titre_Prive, value, "Acces_Titre_Prive"); }
        }
       
        /// <summary>
        ///     Création du modèle en mode ajout.
        /// </summary>
        /// <returns>bool résultat</returns>
        public bool New_Model()
        {
            // Returns false, leaving an empty model, when add mode is refused.
            Model = new modelDetailAbsence();
            if (!Ajout())
                return false;

            return true;
        }
        /// <summary>
        ///     Création du modèle pour l'absence passée en paramètre, affichée et en lecture seule.
        /// </summary>
        /// <returns>bool résultat</returns>
        public bool New_Model(int Id_Absence)
        {
            // Opens the absence in read mode; false when it could not be loaded.
            Model = new modelDetailAbsence();
            if (!Afficher_Absence(Id_Absence))
                return false;

            return true;
        }
        /// <summary>
        /// Loads the absence in read mode, then switches it to add mode; Dupliquer accepts only
        /// read mode, which Afficher_Absence has just set.
        /// </summary>
        public bool New_Model_Duplication(int Id_Absence)
        {
            Model = new modelDetailAbsence();

            if (!Afficher_Absence(Id_Absence))
                return false;
            Dupliquer();

            return true;
        }
        /// <summary>
        /// Reloads the absence into a new model without changing the entry mode, updating the
        /// consultation date, raising the loaded event or setting the title.
        /// </summary>
        public void RafraichirModelAbsence(int IdAbsence)
        {
            Model = new modelDetailAbsence();
            if (!_oAppAbsence.Fill_Detail_Absence(_oDsAbsence, IdAbsence))
            {
                MessageBox_Show_Error(_oAppAbsence.ErrorMsg, "Demande de données de l'absence.");
                return;
            }
            // The fill leaves the absence in row 0.
            _oRow_Absence = _oDsAbsence.crmd_absence[0];

            Remplir_Model();
            CalcAccess();
        }
        /// <summary>
        /// Méthode avec gestion du mode ajout, exécuté quand on fait le choix d'ajouter une absence
        /// </summary>
        /// <returns>Renvoi booléen Vrai si le mode ajout passe sinon faux</returns>
        private bool Ajout()
        {
            // A new absence takes the first cached motif, so adding is refused when the cache has
            // none.
            if (_oBaseCliente.Cache.ds_MotifAbsence.crmp_motif_absence.Count() == 0)
            {
                var sTitre = _oLocal.GetText(Asy.IdRes, "Absence impossible", "Absence impossible");
                var sMsg = _oLocal.GetText(Asy.IdRes, "Aucun motif d'absence créé.", "No reason for absence created.") + " ";
                sMsg += _oLocal.GetText(Asy.IdRes, "Veuillez en ajouter un au préalable.", "Please add one beforehand.");

                MessageBox_Show_Error(sMsg, sTitre);
                return false;
            }

            // The mode is set before CalcAccess runs below, since the permissions depend on it.
            Changer_ModeSaisie(eModeSaisie.Ajout);

            _oAppAbsence.New_Detail_Absence(_oDsAbsence);
            _oRow_Absence = _oDsAbsence.crmd_absence[0];

            // Defaults are written to the row before Remplir_Model so the model shows them.
            Initialiser_Nouvelle_Absence();
            Remplir_Model();
            CalcAccess();
            Raise_Model_Charge(new EventArgs());

            ViewTitle = _oLocal.GetText(Asy.IdRes, "Ajouter Absence", "Add Absence");
            return true;

        }
        /// <summary>
        /// Envoie aux autres vues la sélection de l'absence modifiée
        /// </summary>
        private void Envoyer_Rafraichissement(int Id_Absence)
        {
            // Sent under the crmd_absence table with the Rafraichir context, while
            // Signaler_Modification uses the Absence table and ItemChange.
            var oSelection = new claMessengerSelection(eSchemaTable.Aucune, -1);
            oSelection.Id_Table = eSchemaTable.crmd_absence;
            oSelection.ItemList.Add(Id_Absence, "", false);
            Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.Rafraichir);
        }
        /// <summary>
        /// Méthode avec gestion du mode affichage exécuté quand on fait le choix d'afficher un absence
        /// </summary>
        /// <param name="Id_Absence"></param>
        /// <returns>Renvoi booléen Vrai si le mode affichage passe sinon faux</returns>
        /// 
        private bool Afficher_Absence(int Id_Absence)
        {

            // Read mode is set before loading, so CalcAccess applies the read-mode rules.
            Changer_ModeSaisie(eModeSaisie.Lecture);

            if (!_oAppAbsence.Fill_Detail_Absence(_oDsAbsence, Id_Absence))
            {
                MessageBoxResult oRes = MessageBox_Show_Error(_oAppAbsence.ErrorMsg, "Demande de données de l'absence.");
                return false;
            }

            _oRow_Absence = _oDsAbsence.crmd_absence[0];

            Remplir_Model();
            CalcAccess();
            // Only an absence opened for display has its consultation date updated.
            Mettre_A_Jour_Date_Consultation(Id_Absence);

            Raise_Model_Charge(new EventArgs());

            ViewTitle = _oLocal.GetText(Asy.IdRes, "Afficher Absence", "View Absence");
            return true;
        }
        /// <summary>
        /// Passe l'absence affichée en mode ajout afin de la dupliquer
        /// </summary>
        private bool Dupliquer()
        {
            // Only an absence shown in read mode can be duplicated.
            if (ModeSaisie != eModeSaisie.Lecture)
                return false;

            Changer_ModeSaisie(eModeSaisie.Ajout);
            // Marking the row as added sends the next Sauvegarder down the add path, inserting a
            // copy.
            _oRow_Absence.Change_status_to_Added();
            ViewTitle = _oLocal.GetText(Asy.IdRes, "Dupliquer Absence", "Duplicate Absence");
            return true;
        }
        /// <summary>
        /// Enregistre la date de consultation de l'absence et la signale aux autres vues
        /// </summary>
        private void Mettre_A_Jour_Date_Consultation(int Id_Absence)
        {
            // Stores the consultation date, then sends a checked selection in the Consultation
            // context.
            _oAppAbsence.Update_Date_consultation(Id_Absence);

            var oSelection = new claMessengerSelection(eSchemaTable.Aucune, -1);
            oSelection.Id_Table = eSchemaTable.crmd_absence;
            oSelection.Checked = true;
            oSelection.ItemList.Add(Id_Absence, "", false);
            Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.Consultation);
        }
        /// <summary>
        /// On failure the dataset keeps its pending changes and the error is shown; on success both
        /// dataset and model accept their changes before notifications go out.
        /// </summary>
        private bool Sauvegarder_Ajout()
        {
            if (!_oAppAbsence.Add_Detail_Absence(_oDsAbsence))
            {
                var sTitre = _oLocal.GetText(Asy.IdRes, "Ajout impossible", "Unable to add");
                var sMsg = _oLocal.GetText(Asy.IdRes, "L'absence n'a pas pu être ajoutée.", "The absence could not be added.") + Environment.NewLine + _oAppAbsence.ErrorMsg;
                MessageBox_Show_Error(sMsg, sTitre);
                return false;
            }

            // Accepting here makes a later save of the same absence report no changes until
            // something is edited again.
            _oDsAbsence.AcceptChanges();
            _ModelDetail.AcceptChanges();
            Signaler_Modification(_oRow_Absence.id_absence);
            Envoyer_Rafraichissement(_oRow_Absence.id_absence);
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "Absence ajoutée.", "Absence added."), "");
            return true;
        }
        private bool Sauvegarder_Modification()
        {
            if (!_oAppAbsence.Update_Detail_Absence(_oDsAbsence))
            {
                var sTitre = _oLocal.GetText(Asy.IdRes, "Modification impossible", "Unable to modify");
                var sMsg = _oLocal.GetText(Asy.IdRes, "L'absence n'a pas pu être modifiée.", "The absence could not be modified.") + Environment.NewLine + _oAppAbsence.ErrorMsg;
                MessageBox_Show_Error(sMsg, sTitre);
                return false;
            }

            _oDsAbsence.AcceptChanges();
            _ModelDetail.AcceptChanges();
            Signaler_Modification(_oRow_Absence.id_absence);
            Envoyer_Rafraichissement(_oRow_Absence.id_absence);
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "Absence modifiée.", "Absence modified."), "");
            return true;
        }
        private bool Supprimer(int Id_Absence)
        {
            // On success the other views are told through both messages; the form itself is
            // cleared only by the public Supprimer.
            if (!_oAppAbsence.Remove_Absence(Id_Absence, false))
            {
                var sTitre = _oLocal.GetText(Asy.IdRes, "Suppression impossible", "Unable to delete");
                var sMsg = _oLocal.GetText(Asy.IdRes, "L'absence n'a pas pu être annulée.", "The absence could not be cancelled.") + Environment.NewLine + _oAppAbsence.ErrorMsg;
                MessageBox_Show_Error(sMsg, sTitre);
                return false;
            }

            Signaler_Modification(Id_Absence);
            Envoyer_Rafraichissement(Id_Absence);
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "Absence annulée.", "Absence cancelled."), "");
            return true;
        }
        private bool Reactiver(int Id_Absence)
        {
            if (!_oAppAbsence.Reactivate_Absence(Id_Absence, false))
            {
                var sTitre = _oLocal.GetText(Asy.IdRes, "Réactivation impossible", "Unable to reactivate");
                var sMsg = _oLocal.GetText(Asy.IdRes, "L'absence n'a pas pu être réactivée.", "The absence could not be reactivated.") + Environment.NewLine + _oAppAbsence.ErrorMsg;
                MessageBox_Show_Error(sMsg, sTitre);
                return false;
            }

            Signaler_Modification(Id_Absence);
            Envoyer_Rafraichissement(Id_Absence);
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "Absence réactivée.", "Absence reactivated."), "");
            return true;
        }
        /// <summary>
        /// Returns false only when validation or the save fails; answering No to a question returns
        /// true with nothing saved.
        /// </summary>
        public bool Sauvegarder(bool FromDetail)
        {
            // In consultation mode or with no absence there is nothing to save.
            if (ModeSaisie == eModeSaisie.Consultation || ModeSaisie == eModeSaisie.Aucun)
            {
                return true;
            }

            if (!Validation())
                return false;

            // The model is copied into the row after validation and before the change test, so
            // edits in the model show up as dataset changes.
            Mettre_A_Jour_Absence();

            if (ModeSaisie == eModeSaisie.Ajout)
            {
                // From the detail view a new absence is saved only after the user confirms.
                if (FromDetail)
                {
                    var sTitre = _oLocal.GetText(Asy.IdRes, "Ajouter Absence", "Add Absence");
                    var sQuestionAjout = _oLocal.GetText(Asy.IdRes, "Voulez-vous enregistrer cette nouvelle absence ?", "Do you want to save this new absence?");

                    if (MessageBox_Show(sQuestionAjout, sTitre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                        return true;
                }

                return Sauvegarder_Ajout();
            }

            // Any mode other than add reaches this point; the no-change toast is shown only when
            // the save was not triggered from the detail view.
            if (!DatasetTools.HasChanges(_oDsAbsence))
            {
                if (!FromDetail)
                {
                    Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "Aucune modification détectée.", "No detected modification."), "");
                }
                return true;
            }

            if (FromDetail)
            {
                var sTitre_Question = _oLocal.GetText(Asy.IdRes, "Modification de l'absence", "Absence modification");
                var sQuestion = _oLocal.GetText(Asy.IdRes, "Des modifications n'ont pas été sauvegardées. Voulez-vous les sauvegarder maintenant ?", "Some changes have not been saved. Do you want to save them now?");

                if (MessageBox_Show(sQuestion, sTitre_Question, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                    return true;
            }

            return Sauvegarder_Modification();
            
        }
        /// <summary>
        /// Valider le model avant la sauvegarde (formats, champs obligatoires, etc...).
        /// </summary>
        /// <returns></returns>
        protected bool Validation()
        {

            if (!Model_est_Valide())
                return false;

            return true;
        }
        /// <summary>
        /// Valider les valeurs de chaque champ du model (formats, champs obligatoires, etc...).
        /// </summary>
        /// <returns>bool résultat</returns>
        private bool Model_est_Valide()
        {
            // Only the order of the dates is checked; equal start and end pass.
            if (Model.Date_debut > Model.Date_fin)
            {
                MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "La date/heure de début doit être antérieure à la date/heure de fin", "The start date/time must be earlier than the end date/time."), _oLocal.GetText(Asy.IdRes, "Incohérence temporelle", "Timing inconsistency"));
                return false;
            }

            return true;
        }
        /// <summary>
        /// Cancels the current absence after a permission check and a Yes/No confirmation, then
        /// clears the form; the default answer is No.
        /// </summary>
        public bool Supprimer()
        {
            string sMessageBox;
            var stitreQuestion = _oLocal.GetText(Asy.IdRes, "Confirmez-vous la suppression de cette absence?", "Confirm the deletion of this absence?");

            if (!Suppression_est_autorisee)     // Peut-être inutile de le tester, l'UI ne devrait pas autoriser la suppression.
            {
                sMessageBox = _oLocal.GetText(Asy.IdRes, "Vous n'êtes pas autorisé à annuler cette absence.", "You are not allowed to cancel this absence.");
                MessageBox_Show_Error(sMessageBox, stitreQuestion);
                return false;
            }

            sMessageBox = _oLocal.GetText(Asy.IdRes, "Vous êtes sur le point de transférer une absence dans les demandes d'absences annulées", "You are about to transfer an absence to the cancelled absences requests")
                + Environment.NewLine + _oLocal.GetText(Asy.IdRes, "Voulez vous confirmer ?", "Do you want to confirm?");


            if (MessageBox_Show(sMessageBox, stitreQuestion, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                return false;

            // Clearing happens only after a successful cancellation.
            if (!Supprimer(_oRow_Absence.id_absence))
                return false;

            Vider_Absence();
            return true;
        }
       
        /// <summary>
        /// Like Supprimer but reactivating, and the form keeps the absence afterwards.
        /// </summary>
        public bool Reactiver()
        {
            string sMessageBox;
            var stitreQuestion = _oLocal.GetText(Asy.IdRes, "Confirmez-vous la réactivation de cette absence?", "Confirm the reactivation of this absence?");

            if (!Reactivation_est_autorisee)
            {
                sMessageBox = _oLocal.GetText(Asy.IdRes, "Vous n'êtes pas autorisé à réactiver cette absence.", "You are not allowed to reactivate this absence.");
                MessageBox_Show_Error(sMessageBox, stitreQuestion);
                return false;
            }

            sMessageBox = _oLocal.GetText(Asy.IdRes, "Elle ne sera pas référencée comme nouvelle absence.", "It will not be referenced as a new absence.");
            sMessageBox += Environment.NewLine +
                _oLocal.GetText(Asy.IdRes, "Vous êtes sur le point de réactiver une absence.", "You are about to reactivate an absence.");


            if (MessageBox_Show(sMessageBox, stitreQuestion, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.No, MessageBoxOptions.None) == MessageBoxResult.No)
                return false;

            if (!Reactiver(_oRow_Absence.id_absence))
                return false;

            return true;
        }

        /// <summary>
        /// Vide l'absence courante et repasse la vue sans saisie
        /// </summary>
        protected void Vider_Absence()
        {
            // Clears the row and table and returns to no entry mode, after which Sauvegarder does
            // nothing.
            _oRow_Absence = null;
            _oDsAbsence.crmd_absence.Clear();
            Model_est_Charge = false;
            Changer_ModeSaisie(eModeSaisie.Aucun);
        }

        #region ----------------- MODEL <-> ABSENCE -------------------

        /// <summary>
        /// Nouvelle absence : l'agenda de l'utilisateur demandé, les dates demandées (journées
        /// entières, ou de l'heure de début à l'heure de fin de travail).
        /// </summary>
        private void Initialiser_Nouvelle_Absence()
        {
            // The agenda owner is the user chosen for the view model, while the creator is always
            // the logged-in user.
            _oRow_Absence.id_user_agenda = _Id_User;
            _oRow_Absence.id_user_creation = _oBag.UserInfo.Id_User;
            _oRow_Absence.id_origine_creation = (byte)eOrigineCreationEvt.ReflexClient;

            var oMotif = _oBaseCliente.Cache.ds_MotifAbsence.crmp_motif_absence.FirstOrDefault();
            if (oMotif != null)
                _oRow_Absence.id_motif_absence = oMotif.id_motif_absence;

            DateTime dDebut = InputDateRange.Item1;
            DateTime dFin = InputDateRange.Item2;
            // A reversed range is swapped, so 12 March to 10 March becomes 10 to 12 March.
            if (dFin < dDebut)
            {
                dDebut = InputDateRange.Item2;
                dFin = InputDateRange.Item1;
            }

            _oRow_Absence.journee_entiere = Init_journee_entiere;
            // For a whole-day absence on a single day the end moves to the next midnight: 10 March
            // to 10 March gives 10 March 00:00 to 11 March 00:00.
            if (Init_journee_entiere)
            {
                _oRow_Absence.date_debut = dDebut.Date;
                _oRow_Absence.date_fin = dFin.Date;
                if (_oRow_Absence.date_debut == _oRow_Absence.date_fin)
                    _oRow_Absence.date_fin = _oRow_Absence.date_fin.AddDays(1);
            }
            else
            {
                // Otherwise the start and end days get the user's work start and end times and are
                // converted to UTC; for example a 09:00 start on 10 March becomes 10 March 09:00
                // local time in UTC.
                _oRow_Absence.date_debut = TimeZoneInfo.ConvertTimeToUtc(dDebut.Date.Add(_oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail));
                _oRow_Absence.date_fin = TimeZoneInfo.ConvertTimeToUtc(dFin.Date.Add(_oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Fin_Travail));
            }
        }

        /// <summary>Recopie l'absence dans le modèle affiché</summary>
        private void Remplir_Model()
        {
            Model.id_absence = _oRow_Absence.id_absence;
            // A new absence with an id of 0 or less shows an empty number.
            Model.lib_id_absence = (_oRow_Absence.id_absence > 0) ? _oRow_Absence.id_absence.ToString() : "";
            Model.agenda_uid = _oRow_Absence.agenda_uid;
            Model.id_motif_absence = _oRow_Absence.id_motif_absence;
            Model.ComplementPublic = _oRow_Absence.complement_public;
            Model.TitrePrive = _oRow_Absence.titre_prive;
            Model.chk_Journee_entiere = _oRow_Absence.journee_entiere;
            Model.Date_debut = _oRow_Absence.date_debut;
            Model.Date_fin = _oRow_Absence.date_fin;
            Model.TextDatesDebFin = ReflexHelper.GetTextRangeDate(_oBag, _oRow_Absence.date_debut, _oRow_Absence.date_fin, _oRow_Absence.journee_entiere);
            Model.id_user_agenda = _oRow_Absence.id_user_agenda;

            // The name comes from the logged-in user's info when the absence is theirs, else from
            // the cached user, or "" when that user is not found.
            if (_oRow_Absence.id_user_agenda == _oBag.UserInfo.Id_User)
            {
                Model.prenom_nom_user_agenda = _oBag.UserInfo.Nom_Prenom;
            }
            else
            {
                dsPersonne.dtPersonneRow oUser = _oBaseCliente.Cache.Get_User(_oRow_Absence.id_user_agenda);
                Model.prenom_nom_user_agenda = (oUser == null) ? "" : oUser.nom_prenom;
            }

            Model.chk_uid_non_trouve = _oRow_Absence.sync_uid_non_trouve;
            Model.chk_recreer_agenda_externe = false;
            Model.Id_origine_creation = _oRow_Absence.id_origine_creation;
            // An absence counts as synced with an external agenda when it has an agenda uid.
            Model.Est_Sync_Agenda_Externe = !string.IsNullOrEmpty(_oRow_Absence.agenda_uid);

            // Called once all fields are copied, then the model is flagged as loaded.
            Model.AcceptChanges();
            Model_est_Charge = true;
        }

        /// <summary>Recopie le modèle saisi dans l'absence avant son enregistrement</summary>
        private void Mettre_A_Jour_Absence()
        {
            _oRow_Absence.id_motif_absence = Model.id_motif_absence;
            // Null texts are stored as empty strings.
            _oRow_Absence.complement_public = Model.ComplementPublic ?? "";
            _oRow_Absence.titre_prive = Model.TitrePrive ?? "";
            _oRow_Absence.journee_entiere = Model.chk_Journee_entiere;
            _oRow_Absence.date_debut = Model.Date_debut;
            _oRow_Absence.date_fin = Model.Date_fin;
            _oRow_Absence.id_user_agenda = Model.id_user_agenda;

            // L'absence introuvable dans l'agenda externe y sera recréée : elle perd son identifiant
            if (Model.chk_recreer_agenda_externe)
            {
                _oRow_Absence.agenda_uid = "";
                _oRow_Absence.sync_uid_non_trouve = false;
            }
        }

        /// <summary>L'utilisateur de l'absence a changé : l'absence et les autorisations suivent</summary>
        public void RafraichirSourceMapping()
        {
            // Without a current absence there is nothing to update.
            if (_oRow_Absence == null) return;

            Mettre_A_Jour_Absence();
            CalcAccess();
        }

        /// <summary>Signale à l'agenda l'absence ajoutée, modifiée, annulée ou réactivée</summary>
        private void Signaler_Modification(int Id_Absence)
        {
            var oSelection = new claMessengerSelection(eSchemaTable.Aucune, -1);
            oSelection.Id_Table = eSchemaTable.Absence;
            oSelection.ItemList.Add(Id_Absence, "", false);
            Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.ItemChange);
        }

        #endregion

        #region ----------------- AUTYORISATIONS -------------------


        /// <summary>
        /// Every flag is reset first, then granted by rule: only the agenda owner sees the private
        /// title; a cancelled absence can only be reactivated, by its owner, its creator or a
        /// superuser; an active one needs CRM modification rights, giving edit and user change in
        /// add or modify mode, and edit and cancel in read mode for owner, creator or superuser.
        /// </summary>
        private void CalcAccess()
        {
            Acces_Titre_Prive = false;           
            User_Absence_est_modifiable = false;       
            Modification_est_autorisee = false;  
            Suppression_est_autorisee = false;
            Reactivation_est_autorisee = false;  

            if (_oRow_Absence.id_user_agenda == _oBag.UserInfo.Id_User)
                Acces_Titre_Prive = true;


            if (_oRow_Absence.annule)       // Absence annulée 
            {
                // For example a superuser opening another user's cancelled absence gets
                // reactivation only, with no private title and no edit.
                if (_oRow_Absence.id_user_agenda == _oBag.UserInfo.Id_User || _oRow_Absence.id_user_creation == _oBag.UserInfo.Id_User || _oBag.UserInfo.SuperUser)
                {
                    Reactivation_est_autorisee = true;
                }
            }
            else        // Absence active
            {
                if (_oBag.UserInfo.Modification_CRM_Autorisee)
                {

                    if (ModeSaisie == eModeSaisie.Ajout || ModeSaisie == eModeSaisie.Modification)
                    {
                        Modification_est_autorisee = true;
                        User_Absence_est_modifiable = true;
                    }
                    // In read mode the absence's user cannot be changed, even when modification is
                    // allowed.
                    if (ModeSaisie == eModeSaisie.Lecture)
                    {
                        if (_oRow_Absence.id_user_agenda == _oBag.UserInfo.Id_User || _oRow_Absence.id_user_creation == _oBag.UserInfo.Id_User || _oBag.UserInfo.SuperUser)
                        {
                           
                            Modification_est_autorisee = true;
                            Suppression_est_autorisee = true;

                        }
                    }
                }
            }
        }

     

       

        #endregion

    }
}
