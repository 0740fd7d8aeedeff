/*
 * Listens on the messenger's detail context for a selection of exactly one company, loads that
 * company's detail row through the company application layer, and copies its fields into a tooltip
 * model that the view binds to. Init_Ds is expected to run before any selection arrives, because
 * Show_Details fills the dataset it creates. Each load replaces Model with a new instance; the
 * group and country labels come from extra lookups.
 */
using CalreVo.Wpf;

using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.Models;
using ReflexClient.Fenetres;


namespace ReflexClient.ViewModels
{
    /// <summary>
    /// View model de l'entreprise sur la fiche entreprise
    /// </summary>
    class VM_EntrepriseInfo : ViewModelBase
    {
        #region Private variables
        private claAppSociete _oAppSoc;
        private claAppGroupe _oAppGroupe;
        private claAppGeo _oAppGeo;
        #endregion

        #region Propriétés

        protected modelSocieteToolTip _monModel;

        private dsSociete0 _dsSociete;
        private dsSociete0.crmd_societeRow _Row;

        #endregion

        #region Constructor
        public VM_EntrepriseInfo(claBag oBag, ClaAppLayer oAppLayer) : base(oBag, oAppLayer)
        {
            // The geography layer is not built here because it depends on each loaded row's
            // environment id.
            _oAppSoc = new claAppSociete(_oBag);
            _oAppGroupe = new claAppGroupe(_oBag);
            Register_Messenger();
        }
        #endregion

        /// <summary>
        /// Initiialise le jeu de données
        /// </summary>
        public void Init_Ds()
        {
            // Calling this again replaces the dataset, so rows from earlier loads are dropped.
            _dsSociete = new dsSociete0();
            _dsSociete.crmd_societe.IdentifyColumns();
        }

        /// <summary>
        /// Ds
        /// </summary>
        public dsSociete0 DsEnvsoc
        {
            get { return this._dsSociete; }
        }

        /// <summary>
        /// Contenu client en cours de modification par l'utilisateur
        /// </summary>
        public modelSocieteToolTip Model

        {
            get
            {
                return _monModel;
            }
            set
            {
                SetProperty(ref _monModel, value);
            }
        }

        /// <summary>
        /// Implmenter les notices d'événements nécessaires au VM
        /// </summary>
        public void Register_Messenger()
        {
            //Enregistre des actions pour les notices du messager
            Messenger.Default.Register<claMessengerSelection>(this, (claMessengerSelection value) =>
            {
                // A multi-item or empty selection is ignored and leaves the current Model
                // unchanged.
                switch (value.Id_Table)
                {
                    case eSchemaTable.crmd_societe:
                        if (value.ItemList.Count == 1) Show_Details(value.ItemList[0].Id);
                        break;
                }
            }, eMessengerContext.PageInfo_Detail);
        }

        /// <summary>
        /// Montre la fiche détaillée de l'entreprise
        /// </summary>
        public void Show_Details(int pTransporteurId)
        {
            //Charger les données détaillées
            Model = new modelSocieteToolTip();
            // The metadata dataset only serves the fill call and is discarded afterwards.
            dsMetaData0 dsMetaData = new dsMetaData0();

            _oAppSoc.Fill_Detail_Societe(_dsSociete, dsMetaData, pTransporteurId);

            // No row is treated as a failure: the layer's error message is shown, and Model stays
            // as the empty instance created above.
            if ((_dsSociete == null) || (_dsSociete.crmd_societe.Rows.Count == 0))
            {
                MessageBox_Show_Error(_oAppSoc.ErrorMsg, "Erreur SQL");
                return;
            }
            else
            {
                // Only the first row is used.
                _Row = _dsSociete.crmd_societe[0];
                Init_Model();
            }
        }

        /// <summary>
        /// Init des propriétés du modèle
        /// </summary>
        private void Init_Model()
        {
            Model.id_societe = _Row.id_societe;
            //Init libellé, après l'ID
            if (_Row.id_societe > 0) { Model.lib_id_societe = string.Format("EN {0}", _Row.id_societe); }
            else { Model.lib_id_societe = ""; }

            Model.lib_societe = _Row.lib_societe;
            Model.code_departem_fr = _Row.code_departem_fr;
            Model.ville = _Row.ville;

            Model.tel_princip = _Row.teleph_princip;
            Model.tel_second = _Row.teleph_second;
            Model.email = _Row.email;
            Model.site_web = _Row.site_web;

            Model.est_favoris = _Row.favori;

            // With no group id, lib_groupe keeps the new model's default value.
            if (_Row.id_groupe > 0)
            {
                Model.lib_groupe = _oAppGroupe.Get_Lib_Groupe(_Row.id_groupe);
            }

            //Pays : libellé
            _oAppGeo = new claAppGeo((int)_Row.id_env);
            ReflexClient.Common.dsPays0.crmp_paysRow oRowLocal = _oAppGeo.ds_Pays.crmp_pays.FindBycod_pays(_Row.cod_pays);
            // An unknown country code leaves lib_pays unset.
            if (oRowLocal != null)
            {
                Model.lib_pays = oRowLocal.lib_pays;
            }
        }

    }
}
