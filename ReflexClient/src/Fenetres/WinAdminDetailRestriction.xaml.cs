/*
 * Dialog window for editing one restriction: the constructor builds a domain-specific view model
 * for CRM or Cubes, subscribes it to the dialog service, hooks its load event, initialises it and
 * binds it as DataContext before setting the label length limit and texts. The caller then runs
 * Charger, which selects the sub-domain and creates, opens or duplicates a restriction. The
 * visibility filter control answers the view model's filter requests while the window is loaded.
 * The advanced filter is edited in a modal SQL editor, and OK closes the window only if saving
 * succeeds.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CalreVo.Wpf;
using CalreVo.Kernel;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.ViewModels;

namespace ReflexClient.Fenetres
{
	public partial class WinAdminDetailRestriction : WindowBase
    {
        #region Variables

        /// <summary>
        /// Holds either the CRM or the Cubes view model; it stays unset when the constructor gets
        /// any other domain.
        /// </summary>
        private VM_AdminDetailRestriction _oModelView;

        /// <summary>
        /// Domain passed by the caller; it selects the view model, the label wording and whether
        /// the text length limit is applied.
        /// </summary>
        protected eModuleReflex _id_Domaine;
        private byte _id_env_admin;
        private String _lib_env_admin;
        protected claSoundex _oSoundex;

        protected bool _flag_Afficher_rang;

        #endregion

        #region Constante

        private const String ck_Init_Lib_restriction = "xxxxx";

        #endregion

        #region Constructeur

        public WinAdminDetailRestriction(
            claBag p_oBag
            , ClaAppLayer p_oBaseCliente
            , eModuleReflex p_id_domaine
            , byte p_id_env_admin
            , String p_lib_env_admin
            ) : base(p_oBag, p_oBaseCliente)
        {
            this.InitializeComponent();

            _id_Domaine = p_id_domaine;

            _id_env_admin = p_id_env_admin;
            _lib_env_admin = p_lib_env_admin;

            _oSoundex = new claSoundex();

            // Each domain gets its own view model subclass, built with the same bag, client base
            // and environment id.
            if (_id_Domaine == eModuleReflex.CRM)
            {
                _oModelView = new VM_AdminDetailRestriction_CRM(
                    _oBag
                    , _oBaseCliente
                    , _id_env_admin
                );
            }
            else if (_id_Domaine == eModuleReflex.Cubes)
            {
                _oModelView = new VM_AdminDetailRestriction_Cubes(
                    _oBag
                    , _oBaseCliente
                    , _id_env_admin
                );
            }
            else
            {
                // For any other domain the constructor stops here, so no DataContext, length limit
                // or label text is set.
                return;
            }

            this.DialogService_Abonner(_oModelView);

            // Subscribed before Initialiser, so a Model_Charge raised during initialisation is
            // already handled.
            _oModelView.Model_Charge += this.ev_ModelView_Charge;

            _oModelView.Initialiser();

            base.DataContext = _oModelView;

            this.Switch_AfficherSousDomaine();

            this.Afficher_Libelles();
        }

        private void this__Loaded(object sender, RoutedEventArgs e)
        {
            // The filter control supplies the filter list and its SQL expression on the view
            // model's request; detaching on Unloaded stops the view model from calling a control
            // that is no longer shown.
            _oModelView.Demande_Liste_Filtres += lst_Slots_Filtres_Visibilite.ev_Filtres_Construire_Liste_Filtres;
            _oModelView.Demande_Expression_Filtres += lst_Slots_Filtres_Visibilite.ev_Filtres_Construire_SQL_Filtres;
        }

        private void this__Unloaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Any exception while detaching is ignored, so unloading the window does not fail
                // here.
                _oModelView.Demande_Liste_Filtres -= lst_Slots_Filtres_Visibilite.ev_Filtres_Construire_Liste_Filtres;
                _oModelView.Demande_Expression_Filtres -= lst_Slots_Filtres_Visibilite.ev_Filtres_Construire_SQL_Filtres;
            }
            catch { }
        }

        #endregion

        #region Setup

        private void Switch_AfficherSousDomaine()
        {
            if (_id_Domaine == eModuleReflex.CRM)
            {
                // Copies the dataset column's MaxLength onto the text box, so typed text cannot be
                // longer than the label column accepts; only CRM applies this limit.
                this.txt_Lib_restriction.MaxLength = _oModelView.ds_DetailRestriction.crmp_restriction.lib_restrictionColumn.MaxLength;
            }
        }

        private void Afficher_Libelles()
        {
            if (_id_Domaine == eModuleReflex.CRM)
            {
                // Each label text is looked up by resource id, with the French text as the
                // default; CRM and Cubes use different wording and other domains set none.
                lbl_Lib_restriction.Text = _oLocal.GetText(Asy.IdRes, "4401111100000002", "Critère") + LocalText.ck_2P;
            }
            else if (_id_Domaine == eModuleReflex.Cubes)
            {
                lbl_Lib_restriction.Text = _oLocal.GetText(Asy.IdRes, "4401111300000001", "Intitulé") + LocalText.ck_2P;
            }

            // The environment label ends with the environment name received by the constructor.
            lbl_lib_env.Text = _oLocal.GetText(Asy.IdRes, "4401111100000003", "Environnement du critère") + LocalText.ck_12P + _lib_env_admin;

            this.exp_visibilite.Header = this._oLocal.GetText(Asy.IdRes, "4401111100000008", "Filtre devant être satisfait par l'enregistrement pour que le critère soit prise en compte");

            this.chk_actif.Content = this._oLocal.GetText(Asy.IdRes, "4401111100000009", "Critère actif");

            this.bar_boutons.btn_Cancel.Content = this._oLocal.GetText(Asy.IdRes, "4401111100000010", "Annuler");

            this.bar_boutons.btn_OK.Content = this._oLocal.GetText(Asy.IdRes, "4401111100000011", "Valider");
        }

        #endregion

        #region Gestion affichage

        private void ev_ModelView_Charge(Object sender, EventArgs e)
        {
            // Each model load refills the filter control from the model's visibility filters,
            // using the view model's reference field and group tables.
            this.lst_Slots_Filtres_Visibilite.Charger(_oModelView.Model.list_filtres_visibilite, _oModelView.dt_ChampRef, _oModelView.dt_Groupe);
        }

        private void UserControl_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            var oKey = e.Key;
        }

        #endregion

        #region Evenements : ouverture éditeur SQL

        private void ev_ExpertButtonClick(Object sender, EventArgs e)
        {
            WinDialogEditeurSQL oWin = new WinDialogEditeurSQL(this._oBag);

            oWin.Owner = Window.GetWindow(this);

            // An existing advanced filter keeps its saved activation state; with no filter the box
            // starts checked, so a newly written filter is active by default.
            if (!string.IsNullOrEmpty(_oModelView.Model.filtre_avance))
            {
                oWin.chk_Activer.IsChecked = _oModelView.Model.activer_filtre_avance;
            }
            else
            {
                oWin.chk_Activer.IsChecked = true;
            }
            oWin.SE.Text = _oModelView.Model.filtre_avance;

            Remplir_Fields(oWin);

            //Handler

            oWin.Demande_Test_Syntaxe += this.ev_Demande_TestSyntaxe;

            oWin.NomFichier_Aide = "";

            // Changes are written back only when the editor closes with OK; the syntax test
            // handler stays attached while the dialog is open. Empty text always forces activation
            // off: clearing the text with the box checked stores an empty filter with
            // activer_filtre_avance false.
            if (oWin.ShowDialog() == true)
            {
                if (!string.IsNullOrEmpty(oWin.SE.Text))
                {
                    _oModelView.Model.activer_filtre_avance = oWin.chk_Activer.IsChecked.Value;
                }
                else
                {
                    _oModelView.Model.activer_filtre_avance = false;
                }

                _oModelView.Model.filtre_avance = oWin.SE.Text;

            }

            //Handler

            oWin.Demande_Test_Syntaxe -= this.ev_Demande_TestSyntaxe;
        }

        private void Remplir_Fields(WinDialogEditeurSQL p_editeur)
        {
            // Only CRM adds column lists, and only for the two sub-domains matched below; for any
            // other case the editor gets no column list.
            switch (_oModelView.id_Domaine)
            {
                case eModuleReflex.CRM:

                    byte oSD = _oModelView.id_Sous_domaine;

                    switch (oSD)
                    {
                        case (byte)eModuleCube.ged_doc:

                            // The table name is the shared column prefix plus the table suffix,
                            // used both as the list key and to fetch its columns from the client
                            // base.
                            p_editeur.AddColumnList(ReflexDbTableTools._pre_col + "doc", "Liste des champs du fichier 'Document'", this._oBaseCliente.Fill_Liste_Colonnes(ReflexDbTableTools._pre_col + "doc"));
                            break;

                        case (byte)eModuleCube.comptabilite:

                            p_editeur.AddColumnList(ReflexDbTableTools._pre_col + "cpt_lig_ecr", "Liste des champs du fichier 'Ligne Ecriture comptable'", this._oBaseCliente.Fill_Liste_Colonnes(ReflexDbTableTools._pre_col + "cpt_lig_ecr"));

                            break;
                    }

                    break;
            }
        }

        #endregion

        #region Chargement

        /// <summary>
        /// Ouvre la restriction de la liste dans le sous-domaine choisi (nouvelle, ouverte ou dupliquée)
        /// </summary>
        public bool Charger(ActionRequestEventArgs p_oArgs, System.Collections.Generic.KeyValuePair<byte, string> p_Sous_domaine)
        {
            // The sub-domain is loaded first, so the action that follows runs within it.
            _oModelView.Charger_Sous_Domaine(p_Sous_domaine);

            // Add creates a new restriction, Modify opens Id_Selected and Duplicate copies it; any
            // other action returns false without loading anything.
            switch (p_oArgs.Action)
            {
                case eActionRequest.MAJ_Ajouter:
                    return _oModelView.Action_Nouvelle_Restriction();
                case eActionRequest.MAJ_Modifier:
                    return _oModelView.Action_Ouvrir_Restriction(p_oArgs.Id_Selected);
                case eActionRequest.MAJ_Dupliquer:
                    return _oModelView.Action_Dupliquer_Restriction(p_oArgs.Id_Selected);
                default:
                    return false;
            }
        }

        /// <summary>
        /// L'éditeur SQL demande le test (ou la requête) du filtre avancé qu'il contient
        /// </summary>
        private void ev_Demande_TestSyntaxe(object sender, RequestEventArgs e)
        {
            // e.Data must be an object array holding the editor's filter text at index 0 and the
            // request kind at index 1; any other shape makes these casts throw.
            object[] oData = (object[])e.Data;
            string sFiltre = _oModelView.Model.filtre_avance;

            // The editor's unsaved text replaces the model filter only for the test, and the saved
            // filter is put back afterwards, so testing never changes what gets saved.
            _oModelView.Model.filtre_avance = (string)oData[0];
            e.Completed = _oModelView.Action_Tester_Syntaxe((eDemandeRequeteSQL)oData[1]);
            e.Message = _oModelView.Msg_Test_Syntaxe;
            e.Result = _oModelView.LastRequest;
            _oModelView.Model.filtre_avance = sFiltre;
        }

        #endregion

        #region Events(Récupérés)

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // The window closes with a true result only when saving reports success; otherwise it
            // stays open for correction.
            if (_oModelView.Saisie_Enregistrer(false))
            {
                this.DialogResult = true;
                this.Close();
            }
        }

        #endregion

	}
}
