/*
 * Backs an administration list of user groups. The constructor builds the user-group service
 * object and loads the environment list used by a combo. Charger_vue fills a group dataset and
 * wraps its table in a DataView on the first call, and only refills it on later calls. Deleting a
 * group runs a validation, then a localized Yes/No confirmation, then the removal call, and
 * reports each outcome through message boxes or a success toast. Titre_Liste and
 * Edition_ligne_est_autorisee raise change notifications through SetProperty; the other properties
 * do not.
 */
using System;
using System.Collections.Concurrent;
using System.Data;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using CalreVo.Data;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{

    /// <summary>
    /// Liste des Groupes 
    /// </summary>
    public class VM_AdminListeGroupeUser : ViewModelBase
    {
        /// <summary>
        /// Service object created from the bag in the constructor; it fills the group list,
        /// validates and removes groups, and exposes ErrorMsg after a failed call.
        /// </summary>
        private claAppUser _oAppUser;
        private dsGroupeUser1 _ds_Liste;
        private DataView _dv_Liste;
        /// <summary>
        /// Environment dataset filled in Set_Combos during construction, so dv_ListeEnv can be read
        /// before Charger_vue has run.
        /// </summary>
        private dsEnv0 _ds_Liste_Env;

        private string _Titre_Liste;
        private bool _Edition_ligne_est_autorisee;

        public VM_AdminListeGroupeUser(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            _oAppUser = new claAppUser(_oBag);
            // Runs in the constructor, so the environment list is loaded even if Charger_vue is
            // never called.
            Set_Combos();
        }

        public void Charger_vue()
        { 

            // The first call creates the dataset and the view over its table; later calls refill
            // that same dataset instead of building a new view.
            if (this._ViewModel_est_Initialise == false)
            {

                ds_Liste = new dsGroupeUser1();

                this._oAppUser.Fill_Liste_Groupe_User(ds_Liste);

                this._dv_Liste = new DataView(ds_Liste.crmp_groupe_user);

                // An empty sort and an empty filter show every row of the table in table order.
                this._dv_Liste.Sort = "";
                this._dv_Liste.RowFilter = "";

                _ViewModel_est_Initialise = true;

            }
            else
                this._oAppUser.Fill_Liste_Groupe_User(ds_Liste); 
        }

        public dsGroupeUser1 ds_Liste
        {
            set { _ds_Liste = value; }
            get { return _ds_Liste; }
        }

        public DataView dv_Liste
        {
            set { _dv_Liste = value; }
            get { return _dv_Liste; }
        }

        //----------------------------------------------------------
        public DataView dv_ListeEnv
        {
            get 
            {
                // Returns the table's default view, which carries the *WEB filter set in
                // Set_Combos.
                return _ds_Liste_Env.crmp_env.DefaultView;
            }
        }

        public string Titre_Liste
        {
            get { return _Titre_Liste; }
            set { SetProperty(ref _Titre_Liste, value); }
        }


        public bool Edition_ligne_est_autorisee
        {
            get { return _Edition_ligne_est_autorisee; }
            set { SetProperty(ref _Edition_ligne_est_autorisee, value); }
        }
        //----------------------------------------------------------
        //----------------------------------------------------------
        //----------------------------------------------------------

        public Boolean Action_Supprimer_Groupe(Int32 p_id_groupe_user, String p_lib_groupe_user)
        {
            // méth
            String l_titre = _oLocal.GetText(Asy.IdRes, "ReflexRes.SuppGrpTitre", "Suppression du groupe");

            // Validation runs before the user is asked, so a group that cannot be removed never
            // reaches the confirmation; ErrorMsg is appended as the reason.
            if (_oAppUser.Validate_Remove_Groupe_User(p_id_groupe_user) == false)
            {
                MessageBox_Show_Stop(_oLocal.GetText(Asy.IdRes, "ReflexRes.Refl0080", "Impossible de supprimer le groupe.")
                     + "\n" + _oAppUser.ErrorMsg, l_titre);
                return false;
            }

            // The group label is passed as an argument to the localized question text.
            String l_question = _oLocal.GetText(Asy.IdRes, "ReflexRes.GrprSuppQstConfirm", "Confirmez-vous la suppression du groupe :", p_lib_groupe_user);
            StringTools.ConcatNewLine(ref l_question, _oLocal.GetText(Asy.IdRes, "ReflexRes.SuppressionIndiquee", "de l’ensemble du dépôt ?"));
            // No is passed as the default result; when the answer is No, false is returned and the
            // service is never called.
            if (MessageBox_Show(l_question, l_titre, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No) == System.Windows.MessageBoxResult.No)
                return false;

            return this.Model_Supprimer(p_id_groupe_user); // appel méth interne
        }
        //----------------------------------------------------------
        //----------------------------------------------------------
        //----------------------------------------------------------
        protected bool Model_Supprimer(Int32 p_id_groupe_user)
        {
            // méth
            String l_sMessage;
            // On a service failure, the error text and ErrorMsg are shown in an error box and
            // false is returned; on success, a toast with an empty body is sent.
            if (_oAppUser.Remove_Groupe_User(p_id_groupe_user) == false)
            {
                l_sMessage = _oLocal.GetText(Asy.IdRes, "ReflexRes.Msg_Erreur_Service_Message", "Erreur service") + "\n" + _oAppUser.ErrorMsg;
                MessageBox_Show_Error(l_sMessage, _oLocal.GetText(Asy.IdRes, "ReflexRes.Msg_Erreur_Service_Titre", "Relationnelle SELLARO"));
                return false;
            }

            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "ReflexRes.GroupeSupprimeToastT", "Groupe supprimé"),
                                  "");
            return true;
        }

        private void Set_Combos()
        {
            claAppEnv oAppEnv = new claAppEnv(_oBag);
            _ds_Liste_Env = new dsEnv0();
            oAppEnv.Fill_Liste_Env(_ds_Liste_Env, true);
            // Hides rows whose coenv equals '*WEB'; the filter is set on DefaultView, the same
            // view that dv_ListeEnv returns.
            _ds_Liste_Env.crmp_env.DefaultView.RowFilter = "(not coenv='*WEB')";
        }
        //----------------------------------------------------------
        //----------------------------------------------------------
        //----------------------------------------------------------
        public string Construire_Filtre_soundex(claSoundex p_oSoundex, string p_Texte_saisi)
        {
            // Starts empty, so the returned text holds only the single LIKE clause on desoundex
            // built from Ref_Exactly.
            string l_retour = string.Empty;

            // sélectionne les résultats contenant le soundex complet recherchée
            SqlTools.addLikeMidFilter(ref l_retour, p_oSoundex.Ref_Exactly, new string[] { "desoundex" });

            return l_retour;
        }
        //----------------------------------------------------------
        //----------------------------------------------------------
        //----------------------------------------------------------
    } // claasse

} // ns
