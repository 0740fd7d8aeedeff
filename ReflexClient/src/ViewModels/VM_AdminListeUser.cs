/*
 * A view model that loads the administrator user list into a typed dataset, exposes it through a
 * DataView for binding, and deactivates a user after a yes/no confirmation. Charger_vue builds the
 * dataset and the view only on its first call, guarded by the base class's initialised flag; later
 * calls refill that same dataset instead. Action_Desactiver_User asks the question and hands over
 * to Model_Desactiver, which writes the change through the shared user app-layer object and
 * reports failure in an error box or success in a toast.
 */
using System.Data;
using System.Windows;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
    public class VM_AdminListeUser : ViewModelBase
    {
        private claAppUser _oAppUser;
        private dsUser1 _oDs_Liste;
        private DataView _Data_View;
        private string _Titre_Liste = string.Empty;
        private bool _id_edition_linge_est_autorisee = true;

        // ------------------------------------------------------
        //-------------- CONSTRUCTEUR ---------------------------
        // ------------------------------------------------------
        public VM_AdminListeUser(claBag p_oBag, ClaAppLayer p_oBaseCliente = null) : base(p_oBag, p_oBaseCliente)
        {
            // The single user app-layer object, built from the base class's bag, serves both the
            // list loading and the deactivation.
            _oAppUser = new claAppUser(_oBag);
            // An empty view so dv_Liste is not null before Charger_vue has run.
            _Data_View = new DataView();
        }

       
        // -----------------------------------------------
        //-------------- API PUBLIC ---------------------
        // -----------------------------------------------
        public void Charger_vue()
        {
            //--INITIALISATION DES DATA
            // ----------------------------------------
            if (_ViewModel_est_Initialise == false)
            {
                ds_Liste = new dsUser1();

                //--CHARGEMENT DES DATA
                _oAppUser.Fill_Liste_User_Admin(ds_Liste);

                // The view wraps the crmp_user table of ds_Liste; because the else branch refills
                // this same dataset instance, the view stays attached to it when the screen is
                // revisited.
                _Data_View = new DataView(ds_Liste.crmp_user);
                // Empty filter and sort mean every row shows, in table order.
                _Data_View.RowFilter = "";
                _Data_View.Sort = "";

                // Set only after the first load, so a second call skips creating a new dataset and
                // view and takes the refill branch.
                _ViewModel_est_Initialise = true;
            }
            // au cas où on revient en arriere
            else
            {
                //--CHARGEMENT DES DATA
                _oAppUser.Fill_Liste_User_Admin(ds_Liste);                
            }
        }

        /// <summary>
        /// Désactivation d'un utilisateur après confirmation (comme celle d'une restriction)
        /// </summary>
        public bool Action_Desactiver_User(int p_id_user, string p_nom_user)
        {
            string l_titre = _oLocal.GetText(Asy.IdRes, "Désactivation d'un utilisateur", "User deactivation");
            string l_msg = _oLocal.GetText(Asy.IdRes, "Souhaitez-vous désactiver l'utilisateur {0} ?", "Do you want to deactivate the user {0}?", p_nom_user);

            // The last argument is passed as the default result; only a No answer stops here, and
            // a Yes goes on to the database write.
            if (MessageBox_Show(l_msg, l_titre, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
                return false;

            // The caller gets true only when the database write succeeded.
            return Model_Desactiver(p_id_user);
        }

        //================================================================
        //------------------- METHODES INTERNES --------------------------
        //================================================================
        protected bool Model_Desactiver(int p_id_user)
        {
            //---1--Enregistrement dans la base de données
            if(_oAppUser.Desactiver_User(p_id_user) == false)
            {
                var Msg_Erreur_base = _oLocal.GetText(Asy.IdRes, "Msg_Erreur_base", "Msg_Erreur_base");

                // The localized prefix and the app layer's ErrorMsg are joined directly, with no
                // separator between them.
                MessageBox_Show_Error($"{_oLocal.GetText(Asy.IdRes, "Msg_Erreur_base_desactiver_utilisateur", "Msg_Erreur_base_desactiver_utilisateur")}{_oAppUser.ErrorMsg}", Msg_Erreur_base);
                return false;
            }
            
            //---2--succès
            Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "Msg_Succes_desactivation_utilisateur", "Msg_Succes_desactivation_utilisateur"), "");
            
            return true;
        }

        

        //==============================================================
        //------------------- METHODES PRIVEES --------------------------
        //==============================================================
        //cela permet de constuire le filtre à partir d'une saisie utilisateur
        public string Construire_Filtre_soundex(claSoundex p_oSoundex,string p_Texte_saisi)
        {
            // Starts empty so addLikeMidFilter can append to it by reference.
            var ret_filtre = string.Empty;

            //--1--elements de saisie valides
            SqlTools.addLikeMidFilter(ref ret_filtre, p_oSoundex.Ref_Exactly, new[] { "email" });

            return ret_filtre;
        }
        // --------------- result-----------------
        public dsUser1 ds_Liste
        {
            // Plain field access without SetProperty, unlike Titre_Liste and
            // Edition_ligne_est_autorisee.
            get { return _oDs_Liste; }
            set { _oDs_Liste = value; }
        }
        public DataView dv_Liste
        {
            get { return _Data_View; }
            set { _Data_View = value; }
        }
        public string Titre_Liste
        {
            get { return _Titre_Liste; }
            set { SetProperty(ref _Titre_Liste, value); }            
        }

        // --------------- internes-----------------
        public bool Edition_ligne_est_autorisee
        {
            // Defaults to true, so line editing is allowed until something sets it otherwise.
            get { return _id_edition_linge_est_autorisee; }
            set { SetProperty(ref _id_edition_linge_est_autorisee, value); }
        }
        

    }
}
