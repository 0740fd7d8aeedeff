/*
 * Drives the detail screen of one announcement, a row of crmd_annonce, by loading it through
 * claAppAnnonce into a dataset or creating a new one, copying that row into a bindable model, and
 * copying the model back before adding or updating. The dataset, the current row, Model and
 * ModeSaisie are shared by every method, so OnLoad must run before any Initialiser_ or Recharger_
 * method uses the dataset. Each load recomputes which of modify, delete and reactivate the user
 * may do. Each successful add, update, cancellation or reactivation sends two messenger
 * notifications so other screens can refresh.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;

namespace ReflexClient.ViewModels
{
    partial class VM_DetailAnnonce : ViewModelBase
    {
        #region Données membres

        /// <summary>
        /// Data access for announcements: every fill, new, add, update, removal and reactivation
        /// goes through it, and its ErrorMsg is what the error boxes show when one of them fails.
        /// </summary>
        private claAppAnnonce _oAppAnnonce;
        protected modelDetailAnnonce _oModel;
        /// <summary>
        /// Created in OnLoad and null until then; every fill or new row from _oAppAnnonce is
        /// written into it.
        /// </summary>
        private dsAnnonce0 _ods;
        /// <summary>
        /// Points at row 0 of crmd_annonce after each load or new announcement; Annuler_Model sets
        /// it to null, so a new load must happen before any method reads it again.
        /// </summary>
        private dsAnnonce0.crmd_annonceRow _oRow;
        protected Int16 mId_User;

        /// <summary>
        /// Plain flag read and written through bModification_date_debut_fin; no method of this
        /// class reads or sets it itself.
        /// </summary>
        private bool _bModification_date_debut_fin;
        /// <summary>
        /// Pair of dates that Majorer_Date_fin uses to seed a new announcement; it is a reference,
        /// so the view must assign it before Initialiser_vers_Model_non_charge runs.
        /// </summary>
        private Tuple<DateTime, DateTime> _valeursDatesAvant;

        #endregion Données membres

        #region Initialisation

        public VM_DetailAnnonce(claBag oBag, ClaAppLayer oClaAppLayer, Int16 id_user_consult)
            : base(oBag, oClaAppLayer)
        {
            // A zero id means no consulting user was given, so the logged-in user's id is used;
            // for example 0 gives UserInfo.Id_User, while 12 stays 12.
            mId_User = 0 != id_user_consult ? id_user_consult : _oBag.UserInfo.Id_User;
            _oAppAnnonce = new claAppAnnonce(_oBag);
        }

        /// <summary>
        /// Au chargement de la fenêtre : le dataset de l'annonce affichée
        /// </summary>
        public void OnLoad()
        {
            // Each call replaces the dataset, so rows loaded earlier are dropped along with any
            // pending changes.
            _ods = new dsAnnonce0();
            _ods.crmd_annonce.IdentifyColumns();
        }

        #endregion Initialisation

        #region Gestion dataset et table pour visualisation

        /// <summary>
        /// ods pour WinAnnonceDetails
        /// </summary>
        public dsAnnonce0 ods
        {
            get { return _ods; }
        }

        public DataView dv_ListeGroupeUsers
        {
            get 
            { 
                // Each read builds a new DataView over the cached user-group table, so its sort
                // applies only to that view, and later changes to the cached table show through
                // it.
                return new DataView(this._oBaseCliente.Cache.ds_Personne.crmp_groupe_user) { Sort = CC.SortOrder.Asc + CD.pP + CD.pPpPP };
            }
        }

        public Tuple<DateTime, DateTime> ValeursDatesAvant
        {
            get { return _valeursDatesAvant; }
            set  { _valeursDatesAvant = value; }
        }

        /// <summary>
        /// Détecte si les dates de début et/ou de fin ont été modifiées
        /// </summary>
        public bool bModification_date_debut_fin
        {
            get { return _bModification_date_debut_fin; }
            set { _bModification_date_debut_fin = value; }
        }

        public modelDetailAnnonce Model
        {
            get { return _oModel; }
            set { SetProperty(ref _oModel, value, CS.n.f(this, o => o.Model)); }
        }

        /// <summary>
        /// Préparer le modèle pour une nouvelle annonce
        /// </summary>
        public bool Initialiser_vers_Model_non_charge()
        {
            // A fresh model is assigned before filling, so nothing from a previously shown
            // announcement survives; false means Fill_Model_Suite refused, for instance because no
            // user group exists.
            Model = new modelDetailAnnonce();

            if (this.Fill_Model_Suite() == false)
                return false;

            return true;
        }

        /// <summary>
        /// Remplir le modèle dans le mode Affichage en fonction de l'identifiant.
        /// </summary>
        public bool Initialiser_vers_Model(Int32 id)
        {
            // Loads in display mode; the result is false when the fill failed and the error box
            // has already been shown.
            Model = new modelDetailAnnonce();
            if ((this.Fill_Model(id) == false))
                return false;
            return true;
        }

        /// <summary>
        /// Remplir le modèle en fonction de l'identifiant puis le proposer
        /// comme une nouvelle annonce.
        /// </summary>
        public bool Initialiser_vers_Model_avec_details(Int32 id)
        {
            // The existing announcement is loaded and then switched to add mode, so saving it
            // creates a new record from a copy of its values; Passer_en_Ajout succeeds here
            // because Fill_Model has just set display mode.
            Model = new modelDetailAnnonce();
            if (this.Fill_Model(id) == false)
                return false;
            this.Passer_en_Ajout();
            return true;
        }

        /// <summary>
        /// Recharger le modèle en fonction de l'identifiant
        /// </summary>
        public void Recharger_Model(Int32 id)
        {
            // Unlike Fill_Model, this keeps the current input mode and neither records a
            // consultation, raises the loaded event nor changes the title; on failure the error is
            // shown and the previous model stays empty.
            Model = new modelDetailAnnonce();
            bool ok = _oAppAnnonce.Fill_Detail_Annonce(_ods, id);
            if ((false == ok))
            {
                this.MessageBox_Show_Error(_oAppAnnonce.ErrorMsg, this._oLocal.GetText(Asy.IdRes, CAA.Fill, CAA.Rapport));
                return;
            }

            // Assumes the fill produced at least one row; index 0 is the announcement that was
            // asked for.
            _oRow = _ods.crmd_annonce[0];
            this.Feed_Model();
            this.TraiterAutorisationsSaisie();
        }

        /// <summary>
        /// Construire _od en fonction de l'identifiant
        /// </summary>
        /// <param name="id_annonce"></param>
        /// <returns></returns>
        private bool Fill_Model(Int32 id_annonce)
        {
            // The mode is set before the row is read so that TraiterAutorisationsSaisie, called
            // below, computes rights for display mode.
            this.Changer_ModeSaisie(eModeSaisie.Affichage);

            bool ok = _oAppAnnonce.Fill_Detail_Annonce(_ods, id_annonce);
            if ((false == ok))
            {
                this.MessageBox_Show_Error(_oAppAnnonce.ErrorMsg, this._oLocal.GetText(Asy.IdRes, CAA.Fill, CAA.Rapport));
                return false;
            }

            _oRow = _ods.crmd_annonce[0];
            this.Feed_Model();
            this.TraiterAutorisationsSaisie();
            // The consultation is recorded only after a successful load, and before listeners
            // learn through Raise_Model_Charge that the model is ready.
            this.Marquer_Annonce_Consultee(id_annonce);
            this.Raise_Model_Charge(new EventArgs());
            this.ViewTitle = this._oLocal.GetText(Asy.IdRes, CAA.Detail, CAA.Annonce);

            return true;
        }

        /// <summary>
        /// Construire _od pour une nouvelle annonce
        /// </summary>
        /// <returns></returns>
        private bool Fill_Model_Suite()
        {
            // une annonce est destinée à un groupe d'utilisateurs
            if (this._oBaseCliente.Cache.ds_Personne.crmp_groupe_user.Count() == 0)
            {
                // With no user group in the cache a new announcement could not be assigned one, so
                // creation is refused with an error box and the input mode is left unchanged.
                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Groupes, CAA.Utilisateurs);
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Aucun, CAA.Groupe_User) + CD.doubledoubleP;
                sMsgErreurs += CAA.Groupe_User_Requis;
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);
                return false;
            }

            // Add mode is set first, so the rights computed below grant modification right away to
            // a user who holds the CRM modification right.
            this.Changer_ModeSaisie(eModeSaisie.Ajout);
            this._oAppAnnonce.New_Detail_Annonce(_ods);
            _oRow = _ods.crmd_annonce[0];
            // Must run after the new row exists and before Feed_Model, so the model shows the
            // seeded group, planning flag and dates rather than the row's initial values.
            this.Majorer_Date_fin();
            this.Feed_Model();
            this.TraiterAutorisationsSaisie();
            this.Raise_Model_Charge(new EventArgs());
            this.ViewTitle = this._oLocal.GetText(Asy.IdRes, CAA.Annonces, CAA.Liste);

            return true;
        }

        /// <summary>
        /// Passer l'annonce affichée en mode ajout
        /// </summary>
        private bool Passer_en_Ajout()
        {
            // Only a displayed announcement can become a new one; in any other mode nothing
            // changes and false is returned.
            if (this.ModeSaisie != eModeSaisie.Affichage)
                return false;

            this.Changer_ModeSaisie(eModeSaisie.Ajout);
            // From here on ModeSaisie is Ajout, so OnPost sends the row through Add rather than
            // Update.
            _oRow.Change_status_to_Added();
            this.ViewTitle = this._oLocal.GetText(Asy.IdRes, CAA.Nouvelle, CAA.Annonce);

            return true;
        }

        #endregion Gestion dataset et table pour visualisation
        #region Gestion modèle

        /// <summary>
        /// Mettre à jour le dataset en fonction des données du modèle.
        /// </summary>
        private void Feed_Dataset()
        {
            // Only the editable fields go back to the row; the id, agenda_uid and the sync flag
            // are not taken from the model.
            _oRow.id_groupe_user = Model.Id_Groupe_User;
            _oRow.titre = Model.Titre;
            _oRow.planifie = this.Model.Planifie;
            _oRow.date_debut = this.Model.Date_debut;
            _oRow.date_fin = this.Model.Date_fin;
            _oRow.description = Model.Description;

            // The external agenda uid is cleared only when the row says it was not found and the
            // user ticked the recreate box; in every other case the uid is kept.
            if (_oRow.sync_uid_non_trouve && this.Model.chk_recreer_agenda_externe)
                _oRow.agenda_uid = String.Empty;
        }

        /// <summary>
        /// Recopier l'annonce dans le modèle affiché
        /// </summary>
        private void Feed_Model()
        {
            Model.id_annonce = _oRow.id_annonce;
            // A new row without a positive id shows an empty label, for example 0 gives "" while
            // 57 gives "57".
            Model.lib_id_annonce = (_oRow.id_annonce > 0) ? _oRow.id_annonce.ToString() : "";
            Model.agenda_uid = _oRow.agenda_uid;
            Model.Id_Groupe_User = _oRow.id_groupe_user;
            Model.Titre = _oRow.titre;
            Model.Planifie = _oRow.planifie;
            Model.Date_debut = _oRow.date_debut;
            Model.Date_fin = _oRow.date_fin;
            Model.TextDatesDebFin = ReflexHelper.GetTextRangeDate(_oBag, _oRow.date_debut, _oRow.date_fin, true);
            Model.Description = _oRow.description;
            Model.chk_uid_non_trouve = _oRow.sync_uid_non_trouve;
            Model.chk_recreer_agenda_externe = false;
            // The announcement counts as synced with the external agenda exactly when agenda_uid
            // is neither null nor empty.
            Model.Est_Sync_Agenda_Externe = !string.IsNullOrEmpty(_oRow.agenda_uid);

            // Accepting here makes the freshly loaded values the model's unchanged baseline, so
            // only later user edits count as changes.
            Model.AcceptChanges();
            Model_est_Charge = true;
        }

        /// <summary>
        /// Initialiser le groupe, la planification et des dates valides
        /// </summary>
        private void Majorer_Date_fin()
        {
            // -1 leaves no group selected, so the user has to pick one of the cached groups.
            _oRow.id_groupe_user = -1;
            _oRow.planifie = true;

            // The two dates are put in order and stripped of their time; for example Item1 on day
            // 10 and Item2 on day 5 give start day 5 and end day 10.
            if (this.ValeursDatesAvant.Item2 >= this.ValeursDatesAvant.Item1)
            {
                _oRow.date_debut = this.ValeursDatesAvant.Item1.Date;
                _oRow.date_fin = this.ValeursDatesAvant.Item2.Date;
            }
            else
            {
                _oRow.date_debut = this.ValeursDatesAvant.Item2.Date;
                _oRow.date_fin = this.ValeursDatesAvant.Item1.Date;
            }

            // When both dates fall on the same day, say 09:00 and 14:00 of one day, start and end
            // are equal after stripping the time, so the end moves to the next day to give a range
            // of at least one day.
            if (_oRow.date_debut == _oRow.date_fin)
            {
                _oRow.date_fin = _oRow.date_fin.AddDays(1);
            }
        }

        #endregion Gestion modèle
        #region Rapports

        /// <summary>
        /// Ajouter une ligne dans la table crmd_annonce.
        /// </summary>
        private bool Add()
        {
            // ajouter dans bd
            if (false == _oAppAnnonce.Add_Detail_Annonce(_ods))
            {
                // On failure nothing is accepted, so the dataset keeps its pending row and the
                // model keeps its edits for another try.
                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Annonce, CAA.AssertionIdPrincipale);
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Ajout, CAA.table) + CD.doubledoubleP + this._oAppAnnonce.ErrorMsg;
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);
                return false;
            }

            // accepter dans bd
            ods.AcceptChanges();
            // Both the dataset and the model are accepted, so a following OnPost finds no changes
            // and the model's edits count as saved.
            _oModel.AcceptChanges();

            // notifier les mises à jour
            this.MettreAJourRowAvecPlanificationAction(_oRow.id_annonce);
			// ItemChange tagged with the Annonce table lets the agenda reload the row, and
			// PostAnnonceChange tagged with crmd_annonce warns user screens; both carry only the
			// id.
			this.NotifierUser(_oRow.id_annonce);

            // The success toast reuses the modification texts, so adding and updating show the
            // same kind of message.
            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, CAA.Modification, CAA.Faite, _oRow.titre), "");

            return true;
        }

        /// <summary>
        /// Modifier une ligne dans la table crmd_annonce.
        /// </summary>
        private bool Update()
        {
            // Same error handling as Add; on failure pending changes stay in the dataset and the
            // model.
            if (false == this._oAppAnnonce.Update_Detail_Annonce(_ods))
            {
                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Annonce, CAA.AssertionIdPrincipale);
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Mise, CAA.A) + CD.doubledoubleP + this._oAppAnnonce.ErrorMsg;
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);
                return false;
            }

            _ods.AcceptChanges();
            _oModel.AcceptChanges();

            // notifier les mises à jour
            this.MettreAJourRowAvecPlanificationAction(this._oRow.id_annonce);
			this.NotifierUser(_oRow.id_annonce);

            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, CAA.Modification, CAA.Faite, _oRow.titre), "");

            return true;
        }

        /// <summary>
        /// Annuler une annonce.
        /// </summary>
        private bool Annuler(Int32 idAnnonce)
        {
            // Works from the id alone, so neither the dataset nor the model is accepted here;
            // OnDelete empties the screen afterwards.
            if (false == this._oAppAnnonce.Remove_Annonce(idAnnonce, false))
            {
                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Annonce,
                    CAA.AssertionIdPrincipale);
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Annulation, CAA.A) + CD.doubledoubleP
                    + this._oAppAnnonce.ErrorMsg;
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);
                return false;
            }

            // The same two notifications as after a save are sent, so other screens drop or
            // refresh the cancelled announcement.
            this.MettreAJourRowAvecPlanificationAction(idAnnonce);

			// notifier les mises à jour
			this.NotifierUser(idAnnonce);

            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, CAA.Annulation, CAA.Faite), "");

            return true;
        }

        /// <summary>
        /// Réactiver une annonce.
        /// </summary>
        private bool Reactiver(Int32 idAnnonce)
        {
            // Reactivation also works from the id only and leaves the loaded row untouched, so
            // _oRow.annule and the rights flags keep their earlier values until the announcement
            // is loaded again.
            if (false == this._oAppAnnonce.Reactivate_Annonce(idAnnonce, false))
            {
                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Annonce,
                    CAA.AssertionIdPrincipale);
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Reactivation, CAA.A) + CD.doubledoubleP
                    + this._oAppAnnonce.ErrorMsg;
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);
                return false;
            }

            this.MettreAJourRowAvecPlanificationAction(idAnnonce);
 
			// notifier les mises à jour
			this.NotifierUser(idAnnonce);

            this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, CAA.Reactivation, CAA.Faite), "");

            return true;
        }

        /// <summary>
        /// Signaler à l'agenda l'annonce ajoutée, modifiée, annulée ou réactivée (il la recharge)
        /// </summary>
        private void MettreAJourRowAvecPlanificationAction(Int32 idAnnonce)
        {
            // The selection is built empty and then retargeted to the Annonce table, with a single
            // item for the given id.
            claMessengerSelection oSelection = new claMessengerSelection(eSchemaTable.Aucune, -1);
            oSelection.Id_Table = eSchemaTable.Annonce;
            oSelection.ItemList.Add(idAnnonce, "", false);
            // Only recipients registered for the ItemChange context receive this selection.
            Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.ItemChange);
        }

        /// <summary>
        /// Prévenir les utilisateurs des mises à jour
        /// </summary>
        /// <param name="idAnnonce"></param>
        private void NotifierUser(Int32 idAnnonce)
        {
            claMessengerSelection msgUser = new claMessengerSelection(eSchemaTable.Aucune, -1);
            msgUser.Id_Table = eSchemaTable.crmd_annonce;
            msgUser.ItemList.Add(idAnnonce, "", false);
            // Same shape as the agenda message, but tagged with crmd_annonce and sent under
            // PostAnnonceChange, so it reaches a different set of recipients.
            Messenger.Default.Send<claMessengerSelection>(msgUser, eMessengerContext.PostAnnonceChange);
        }

        /// <summary>
        /// Enregistrer la consultation de l'annonce et prévenir les écrans
        /// </summary>
        /// <param name="idAnnonce"></param>
        private void Marquer_Annonce_Consultee(Int32 idAnnonce)
        {
            // The result of the date update is not checked; the AnnonceConsultee message below is
            // sent in any case.
            this._oAppAnnonce.Update_Date_consultation(idAnnonce);

            claMessengerSelection msgUser = new claMessengerSelection(eSchemaTable.Aucune, -1);
            msgUser.Id_Table = eSchemaTable.crmd_annonce;
            msgUser.Checked = true;
            msgUser.ItemList.Add(idAnnonce, "", false);
            Messenger.Default.Send<claMessengerSelection>(msgUser, eMessengerContext.AnnonceConsultee);
        }

        #endregion Rapports

        #region Autorisations

        private void TraiterAutorisationsSaisie()
        {
            // All three rights are reset first, so each call computes them from scratch and any
            // early return leaves them denied.
            this.Modification_est_autorisee = false;
            this.Suppression_est_autorisee = false;
            this.Reactivation_est_autorisee = false;

            // Cas d'un superutilisateur
            // ou si la personne a le même ID que id_user_creation (modification, suppression ou annulation)
            if (false == _oRow.annule)
            {
                // For an announcement that is not cancelled, nothing is granted to a user without
                // the CRM modification right.
                if (false == this._oBag.UserInfo.Modification_CRM_Autorisee)
                    return;

                // While adding or modifying, editing is allowed whoever created the row, but the
                // return below means deletion is never granted outside display mode.
                if (this.ModeSaisie == eModeSaisie.Ajout || this.ModeSaisie == eModeSaisie.Modification)
                    this.Modification_est_autorisee = true;

                if (this.ModeSaisie != eModeSaisie.Affichage)
                    return;

                // In display mode only the creator or a superuser may modify and delete; for
                // example another user in display mode gets both refused.
                if (_oRow.id_user_creation == _oBag.UserInfo.Id_User ||
                                            true == this._oBag.UserInfo.SuperUser)
                {
                    this.Modification_est_autorisee = true;
                    this.Suppression_est_autorisee = true;
                }
            }
            else
            {
                // A cancelled announcement can only be reactivated, by its creator or a superuser,
                // and this branch does not check the CRM modification right.
                if (_oRow.id_user_creation == _oBag.UserInfo.Id_User ||
                    true == this._oBag.UserInfo.SuperUser)
                    this.Reactivation_est_autorisee = true;
            }
        }
        #endregion Autorisations

        #region Cycle de vie de l'affichage

        public bool OnPost(bool bDemanderConfirmation)
        {
            string sAssertion = "";
            string sMessage = "";

            // Nothing is saved in these two modes and true is returned; display mode is not among
            // them and continues to the change check below.
            if (this.ModeSaisie == eModeSaisie.Visualisation || this.ModeSaisie == eModeSaisie.Aucun)
                return true;

            // Validation runs before Feed_Dataset, so a missing title or inverted dates never
            // reach the row.
            if (false == this.Valider_EnregistrementAnnonce())
                return false;

            // The model is copied into the row before the change check, so HasChanges sees the
            // user's edits.
            this.Feed_Dataset();

            if (this.ModeSaisie == eModeSaisie.Ajout)
            {
                if (true == bDemanderConfirmation)
                {
                    sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.EnregistrementChange, CAA.CeTypeAction.Valeurs);
                    sMessage = this._oLocal.GetText(Asy.IdRes, CAA.Sauvegarder, CAA.Modifications,
                                _oRow.titre);
                    MessageBoxResult result = this.MessageBox_Show(sMessage, sAssertion,
                                                    MessageBoxImage.Question, MessageBoxButton.YesNo,
                                                    MessageBoxResult.No, MessageBoxOptions.None);
                    if (result == MessageBoxResult.No)
                    {
                        // Answering No returns true as if handled, with nothing saved, while the
                        // edits already copied into the row stay pending.
                        return true;
                    }
                }
                // In add mode the confirmation is the only gate; no change check is made, so a new
                // row is always sent to the database.
                return Add();
            }

            // For every mode other than add, an unchanged dataset ends the save with true and no
            // database call.
            if (false == CalreVo.Kernel.DatasetTools.HasChanges(_ods))
            {
                // The toast saying there is no change is shown only for a direct save, that is,
                // when no confirmation was asked for.
                if (false == bDemanderConfirmation)
                    this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, CAA.Aucune, CAA.Modification),
                                "");
                return true;
            }

            if (true == bDemanderConfirmation)
            {
                sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.EnregistrementChange, CAA.CeTypeAction.Valeurs);
                sMessage = this._oLocal.GetText(Asy.IdRes, CAA.Sauvegarder, CAA.Modifications,
                            _oRow.titre);
                MessageBoxResult result = this.MessageBox_Show(sMessage, sAssertion,
                                                MessageBoxImage.Question, MessageBoxButton.YesNo,
                                                MessageBoxResult.No, MessageBoxOptions.None);
                if (result == MessageBoxResult.No)
                    return true;
            }

            // Only reached with pending dataset changes outside add mode, after any confirmation
            // was answered Yes.
            return Update();
        }

        protected bool Valider_EnregistrementAnnonce()
        {
            if ( false == this.Valider_Titre())
                return false;
            if (false == this.Valider_Date())
                return false;
            return true;
        }

        /// <summary>
        /// Valider le titre
        /// </summary>
        /// <returns></returns>
        private bool Valider_Titre()
        {
            // A null or empty title is refused, but a title of only spaces passes this test.
            if (String.IsNullOrEmpty(Model.Titre))
            {
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Description, CAA.Manquante);

                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Mise, CAA.A);
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);

                return false;
            }

            return true;
        }
        /// <summary>
        /// Valider les valeurs des dates
        /// </summary>
        /// <returns></returns>
        private bool Valider_Date()
        {
            // Equal start and end pass, and only a start later than the end is refused.
            if (Model.Date_debut > Model.Date_fin)
            {
                string sMsgErreurs = this._oLocal.GetText(Asy.IdRes, CAA.Planification, CAA.Date);

                string sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Mise, CAA.A);
                this.MessageBox_Show_Error(sMsgErreurs, sAssertion);

                return false;
            }

            return true;
        }

        public bool OnDelete()
        {
            string sMessage = "";
            string sAssertion = "";

            // The flag is true only for a non-cancelled announcement in display mode whose creator
            // is the user or when the user is a superuser.
            if (false == this.Suppression_est_autorisee)
            {
                sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Suppression, CAA.Annonce);
                sMessage = this._oLocal.GetText(Asy.IdRes, CAA.Suppression, CAA.Non_Autorisee);
                this.MessageBox_Show_Error(sMessage, sAssertion);
                return false;
            }

                // Confirmation avant la suppression
                sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Suppression, CAA.Annonce);
                sMessage = this._oLocal.GetText(Asy.IdRes, CAA.Confirmer, CAA.table);
            sMessage += Environment.NewLine + this._oLocal.GetText(Asy.IdRes, CAA.Attention, CAA.Ceci);

            MessageBoxResult oRes = this.MessageBox_Show(sMessage, sAssertion, MessageBoxImage.Exclamation,
                                       MessageBoxButton.YesNo, MessageBoxResult.No,
                                            MessageBoxOptions.None);
            if (oRes == MessageBoxResult.No)
                return false;

            // Cancels the currently loaded announcement by its id; on failure the error box has
            // been shown and the screen keeps it.
            if (false == this.Annuler(this._oRow.id_annonce))
                return false;

            // After a successful cancellation the screen is emptied and mode Aucun makes any later
            // OnPost return at once.
            this.Annuler_Model();

            return true;
        }

        public bool OnReactivate()
        {
            string sMessage = "";
            string sAssertion = "";

            if (false == this.Reactivation_est_autorisee)
            {
                sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Reactivation, CAA.Annonce);
                sMessage = this._oLocal.GetText(Asy.IdRes, CAA.Reactivation, CAA.Non_Autorisee);
                this.MessageBox_Show_Error(sMessage, sAssertion);
                return false;
            }

            // Confirmation avant la réactivation
            sAssertion = this._oLocal.GetText(Asy.IdRes, CAA.Reactivation, CAA.Annonce);
            sMessage = this._oLocal.GetText(Asy.IdRes, CAA.Confirmer, CAA.reactivation, this._oRow.titre);
            sMessage += Environment.NewLine + this._oLocal.GetText(Asy.IdRes, CAA.Attention, CAA.Rendre);
            // The preset No is overwritten by the box's answer on the next line.
            MessageBoxResult oRes = MessageBoxResult.No;
            oRes = this.MessageBox_Show(sMessage, sAssertion, MessageBoxImage.Exclamation,
                                       MessageBoxButton.YesNo, MessageBoxResult.No,
                                            MessageBoxOptions.None);
            if (oRes == MessageBoxResult.No)
                return false;

            // Unlike OnDelete, the model is kept on screen after a successful reactivation.
            if (false == this.Reactiver(this._oRow.id_annonce))
                return false;

            return true;
        }

        /// <summary>
        /// Uniquement d'affichage, mettre le modèle en attente de chargement.
        /// </summary>
        protected void Annuler_Model()
        {
            // The row is released and the table emptied before the mode changes, so nothing from
            // the cancelled announcement can be posted again.
            this._oRow = null;
            this._ods.crmd_annonce.Clear();
            this.Model_est_Charge = false;

            this.Changer_ModeSaisie(eModeSaisie.Aucun);
        }

        #endregion Cycle de vie de l'affichage

        #region Validations

        /// <summary>
        /// Changer la planification
        /// </summary>
        public void PlanifierAuto()
        {
            // Dates are filled in only when planning is switched on and the start date still holds
            // the minimum constant; the start then becomes today and the end tomorrow, both at
            // midnight.
            if (this.Model.Planifie
                 && this.Model.Date_debut == Constantes.ctDATE_MIN)
            {
                this.Model.Date_debut = DateTime.Now.Date;

                this.Model.Date_fin = DateTime.Now.Date.AddDays(1.0);
            }
        }

        #endregion Validations
    }
}
