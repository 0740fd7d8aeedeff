/*
 * Drives a page that lists the cube types available to the current user and, through a child view
 * model, the models of the selected cube. The first Charger_vue call builds a dataset with one row
 * per user cube, keyed by the cube type number, and binds it to a single DataView kept for the
 * page's lifetime. Later calls either only re-raise the list events or, when
 * Page_doit_etre_raffraichie is set, also reload the models. Selection restores the saved choice
 * for the Doc_infos page and falls back to the first row, and the child's ViewModel_Initialized
 * event triggers the first load of models.
 */
using ReflexClient.Common;
using ReflexCube;
using System;
using System.Data;
using System.Linq;
using System.Windows.Input;
using CalreVo.Wpf;

namespace ReflexClient.ViewModels
{
    public class VM_PageCubes : ViewModelBase, IViewModelPage
    {
        protected ReflexClient.WinForm.claWinUser _oUser;
        protected ePage _Id_Page;
        protected dsListeDoc _ds_ListeCubes;
        /// <summary>
        /// Created once in the constructor and afterwards only pointed at new tables, so anything
        /// bound to this view keeps the same instance across reloads.
        /// </summary>
        protected System.Data.DataView _dv_ListeCubes;
        string _nom_page = string.Empty;
        string _nom_Ressource_Menu = string.Empty;
        /// <summary>
        /// Set from outside; Reafficher_vue reads it to choose between a refresh and only
        /// re-raising the list events, and Initialiser and Raffraichir_page_courante clear it.
        /// </summary>
        protected bool _Page_doit_etre_raffraichie = false;
        private string _Titre_Liste = string.Empty;

        VM_ListeModelesCube _VM_ListeModeles;

        private object _SelectedItem;

        private ICommand _cmd_Charger_Liste_Modeles;

        #region Constructeurs
        public VM_PageCubes(Common.claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente, ReflexClient.WinForm.claWinUser p_oUser, ePage p_Id_Page)
            :base(p_oBag, p_oBaseCliente)
        {
            this._oUser = p_oUser;
            this._Id_Page = p_Id_Page;
            this._dv_ListeCubes = new System.Data.DataView();
            this.Titre_Liste = _oBag.Local.GetText(Asy.IdRes, "VM_Page_Cubes_Titre_liste", "");
            this.Nom_Ressource_Menu = "PAGE_CUBES";

            // The child is built for Doc_infos, the same page key used to read the saved cube
            // selection.
            _VM_ListeModeles = new VM_ListeModelesCube(_oBag,_oBaseCliente,p_oUser,ePage.Doc_infos);
            _VM_ListeModeles.ViewModel_Initialized+=_VM_ListeModeles_ViewModel_Initialized;
        }

        #endregion Constructeurs


        #region Methodes Publiques

        /// <summary>
        /// Entry point when the page is shown: the first call builds the list and raises
        /// ViewModel_Initialized, and every later call goes through Reafficher_vue.
        /// </summary>
        public void Charger_vue()
        {
            if (!this._ViewModel_est_Initialise)
            {
                this.Initialiser();
            }
            else
            {
                this.Reafficher_vue();
            }
        }

        private void Initialiser()
        {
            this.Charger_listview();

            this.Page_doit_etre_raffraichie = false;

            // Set before raising the event so that a handler calling Charger_vue or
            // Raffraichir_page_courante sees the page as initialized.
            this._ViewModel_est_Initialise = true;

            Raise_ViewModel_Initialized(new System.EventArgs());
        }

        public void Reafficher_vue()
        {
            // In neither branch is the dataset rebuilt; without the flag only the two list events
            // are raised, so listeners redraw from the existing view.
            if (this.Page_doit_etre_raffraichie)
            {
                this.Raffraichir_page_courante();
            }
            else
            {
                Raise_ListeCubes_Actualisation(new System.EventArgs());
                Raise_ListeCubes_est_Actualisee(new System.EventArgs());
            }
        }

        /// <summary>
        /// Does nothing before initialization; otherwise it raises both list events on the existing
        /// data, reloads the models for the child's current Contexte_TypeCube and clears the
        /// refresh flag.
        /// </summary>
        public void Raffraichir_page_courante()
        {
            if (!this._ViewModel_est_Initialise)
            {
                return;
            }

            Raise_ListeCubes_Actualisation(new System.EventArgs());

            Raise_ListeCubes_est_Actualisee(new System.EventArgs());

            //Actualiser les modeles
            Action_Charger_Liste_Modeles((int)_VM_ListeModeles.Contexte_TypeCube);


            this.Page_doit_etre_raffraichie = false;
        }


        /// <summary>
        /// Libere les ressources
        /// </summary>
        public override void Terminer()
        {
            // The base is released first, then the child view model.
            base.Terminer();

            _VM_ListeModeles.Terminer();

        }
        #endregion Methodes Publiques

        public ePage Id_Page
        {
            get { return this._Id_Page; }
        }

        /// <summary>
        /// Indique si la page doit etre raffraichie
        /// </summary>
        public bool Page_doit_etre_raffraichie
        {
            get { return _Page_doit_etre_raffraichie; }
            set { _Page_doit_etre_raffraichie = value; }
        }

        public string Nom_page
        {
            get { return this._nom_page; }
            set { this._nom_page = value; }
        }

        public string Nom_Ressource_Menu
        {
            get { return this._nom_Ressource_Menu; }
            set { this._nom_Ressource_Menu = value; }
        }

        public dsListeDoc ds_ListeCubes
        {
            get { return _ds_ListeCubes; }
            set { _ds_ListeCubes = value; }
        }

        public System.Data.DataView dv_ListeCubes 
        { 
            get { return this._dv_ListeCubes; } 
            set { _dv_ListeCubes = value; } 
        }

        public string Titre_Liste
        {
            get { return this._Titre_Liste; }
            set { base.SetProperty(ref this._Titre_Liste, value, "Titre_Liste"); }
        }



        public VM_ListeModelesCube VM_ListeModeles
        {
            get { return _VM_ListeModeles; }
            set { base.SetProperty(ref _VM_ListeModeles, value, "VM_ListeModeles"); }
        }


        /// <summary>
        /// Item Selecitonné
        /// </summary>
        public object SelectedItem
        {
            get
            {
                return _SelectedItem;
            }
            set
            {
                SetProperty(ref _SelectedItem, value, "SelectedItem");
            }
        }

        #region Evenenement ViewModel_Initialized
        public event EventHandler ViewModel_Initialized;

        protected void Raise_ViewModel_Initialized(EventArgs e)
        {
            // The delegate is copied to a local before the null test so the test and the call use
            // the same snapshot even if a subscriber detaches in between; the other Raise methods
            // follow the same pattern.
            var handler = this.ViewModel_Initialized;

            if (handler == null)
                return;
            handler(this, e);
        }
        #endregion Evenenement ViewModel_Initialized


        #region Evenenement ListeCubes_Actualisation
        public event EventHandler ListeCubes_Actualisation;

        protected void Raise_ListeCubes_Actualisation(EventArgs e)
        {
            var handler = this.ListeCubes_Actualisation;

            if (handler == null)
                return;
            handler(this, e);
        }
        #endregion Evenenement ListeCubes_Actualisation

        #region Evenement ListeCubes_est_Actualisee
        public event EventHandler ListeCubes_est_Actualisee;

        protected void Raise_ListeCubes_est_Actualisee(EventArgs e)
        {
            var handler = this.ListeCubes_est_Actualisee;

            if (handler == null)
                return;
            handler(this, e);
        }
        #endregion Evenenement ListeCubes_est_Actualisee

        private void _VM_ListeModeles_ViewModel_Initialized(object sender, EventArgs e)
        {
            // Restores the saved selection; the result is the saved id if it is listed, otherwise
            // the first listed cube, or the saved id unchanged when the list is empty.
            int v_idDoc = this.f_Liste_Selectionner_cube(this._oBaseCliente.UserBaseSettings.Page_Selection[ePage.Doc_infos]);

            // Example: saved id 3 with user cubes 1 and 5 returns the first view row's id, which
            // is in the table, so its models load; with no cubes, 3 comes back, is not found, and
            // nothing loads.
            if (this._ds_ListeCubes.dtDoc.Rows.Contains(v_idDoc))
            {
                Action_Charger_Liste_Modeles(v_idDoc);
            }
        }

        #region RelayCommand
        public ICommand cmd_Charger_Liste_Modeles
        {
            get
            {
                if (_cmd_Charger_Liste_Modeles == null)
                {
                    // Created on first read and then reused, so the view always binds to the same
                    // command instance.
                    _cmd_Charger_Liste_Modeles = new RelayCommand(cmdAction_Charger_Liste_Modeles);
                }
                return _cmd_Charger_Liste_Modeles;
            }
        }
        #endregion RelayCommand

        #region Methodes Privees

        /// <summary>
        /// Charge la liste des modeles liés au type de cube
        /// </summary>
        public void Action_Charger_Liste_Modeles(int p_id_TypeCube)
        {
            // Only forwards to the child, which owns the models list; a row id here is the cube
            // type number, since rows are added from eTypeCube values.
            _VM_ListeModeles.Action_Charger_Liste_Modeles(p_id_TypeCube);
        }
        #endregion Methodes Privees


        #region operations manipulant les DataRowView
        /// <summary>
        /// Rows.Contains looks the id up through the table's primary key.
        /// </summary>
        protected int f_Liste_Selectionner_cube(int p_id_cube)
        {
            if (_ds_ListeCubes.dtDoc.Rows.Contains(p_id_cube))
            {
                // A row present in the table may still be missing from the view; the id is then
                // returned without changing SelectedItem.
                System.Data.DataRowView v_drv = f_Find_Datarowview(p_id_cube);
                if (v_drv != null)
                {
                    this.SelectedItem = v_drv;
                }
                return p_id_cube;
            }
            // Fallback: the first row in the view's current order becomes the selection and its id
            // is returned.
            System.Data.DataRowView v_dv = _dv_ListeCubes.Cast<System.Data.DataRowView>().FirstOrDefault();
            if (v_dv != null)
            {
                int v_id_profil = (int)v_dv.Row[Common.dsListeDoc_Const.strColId_doc];

                this.SelectedItem = v_dv;
                return v_id_profil;
            }
            // Empty view: the requested id comes back unchanged and SelectedItem keeps its
            // previous value.
            return p_id_cube;

        }
        protected System.Data.DataRowView f_Find_Datarowview(int p_id_doc)
        {
            // Field<int> throws if the id column holds DBNull, so every row must carry an id.
            return _dv_ListeCubes.Cast<System.Data.DataRowView>().FirstOrDefault(drv => drv.Row.Field<int>(Common.dsListeDoc_Const.strColId_doc) == p_id_doc);
        }
        #endregion operations manipulant les DataRowView

        #region Methodes Publiques
        private void Charger_listview()
        {
            // Listeners learn the list is being rebuilt before the old data is dropped, and learn
            // it is done only after the saved selection is restored.
            Raise_ListeCubes_Actualisation(new System.EventArgs());

            //Initialiser la source des données
            this._ds_ListeCubes = new Common.dsListeDoc();
            // Detaching first leaves the view empty while the new dataset is filled; the view is
            // attached to the new table only once all rows exist.
            _dv_ListeCubes.Table = null;

            
            // One row per cube type in the user's list; the licence lookup by type must find a
            // row, because its NomCourtCube is read directly for the label.
            foreach (eTypeCube v_itemCube in _oUser.Liste_Cube_User)
            {
                dsCubeSchema.dtCubeInfoRow v_cubeRow = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube((short)v_itemCube);
                this._ds_ListeCubes.dtDoc.AddNewRow((int)v_itemCube).libelle_doc = v_cubeRow.NomCourtCube; 
            }

            
            //initialiser le databinding
            _dv_ListeCubes.Table = this._ds_ListeCubes.Tables[0];

            this.f_Liste_Selectionner_cube(this._oBaseCliente.UserBaseSettings.Page_Selection[ePage.Doc_infos]);

            Raise_ListeCubes_est_Actualisee(new System.EventArgs());

            // The id sort is set after the selection is restored, so the first-row fallback above
            // runs on the view's order at that moment.
            _dv_ListeCubes.Sort = Common.dsListeDoc_Const.strColId_doc;

        }
        #endregion Methodes Publiques

        #region RelayCommand
        /// <summary>
        /// The command parameter must be a boxed int; it is unboxed directly, so null or another
        /// type throws.
        /// </summary>
        void cmdAction_Charger_Liste_Modeles(object p_param1)
        {

            Action_Charger_Liste_Modeles((int)p_param1);
        }
        #endregion RelayCommand
    }
}
