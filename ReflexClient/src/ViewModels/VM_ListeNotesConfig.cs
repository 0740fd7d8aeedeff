/*
 * Provides the configuration view model for the notes list: the lists that feed the quick-filter
 * controls and the SQL text built from the chosen filter values. The constructor prepares a user
 * view over the cached people table and a private copy of the memo categories with an "all notes"
 * row of id 0. Construire_SQL_Filtres_rapides then reads the model's user, category,
 * creation-horizon sliders and attachment checkbox, and ANDs one condition per active choice onto
 * the caller's filter. The model must be a modelListeNotesConfig, because the method casts to that
 * type without checking.
 */
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.Common;
using System.Data;
using ReflexClient.AppLayer;
using ReflexClient.Models;
using System;
namespace ReflexClient.ViewModels
{
    public class VM_ListeNotesConfig : VM_ListeDonneesConfigBase
    {
        // Clés des textes du filtre rapide des notes (panFiltreRapideNotes) ; leur texte n'est pas
        // dans les sources, GetText montre la clé.
        public const string IDR_PANEL_FILTRE_RAPIDE_CHAMP_RECHERCH_NOTE = "IDR_PANEL_FILTRE_RAPIDE_CHAMP_RECHERCH_NOTE";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_USER = "IDR_PANEL_FILTRE_RAPIDE_TSW_USER";
        public const string IDR_PANEL_FILTRE_RAPIDE_CATEGORIE_MEMO = "IDR_PANEL_FILTRE_RAPIDE_CATEGORIE_MEMO";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_SOCIETE = "IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_SOCIETE";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE = "IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_CONTACT = "IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_CONTACT";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_SED = "IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_SED";
        public const string IDR_PANEL_FILTRE_RAPIDE_ACTIVITE_DATE_CREA1 = "IDR_PANEL_FILTRE_RAPIDE_ACTIVITE_DATE_CREA1";
        public const string IDR_PANEL_FILTRE_RAPIDE_PJ_ONLY = "IDR_PANEL_FILTRE_RAPIDE_PJ_ONLY";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_OPPORT = "IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_OPPORT";
        public const string IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_ACTIVITE = "IDR_PANEL_FILTRE_RAPIDE_TSW_FICHE_ACTIVITE";
        public const string IDR_WATERMARK_RECHERCHER_NOTE_HDR1 = "IDR_WATERMARK_RECHERCHER_NOTE_HDR1";
        public const string IDR_WATERMARK_RECHERCHER_HDR2 = "IDR_WATERMARK_RECHERCHER_HDR2";
        public const string IDR_PANEL_FILTRE_RAPIDE_CHAMP_RECHERCH_FICHE = "IDR_PANEL_FILTRE_RAPIDE_CHAMP_RECHERCH_FICHE";
        public const string IDR_WATERMARK_RECHERCHER_HDR1 = "IDR_WATERMARK_RECHERCHER_HDR1";
        public const string IDR_PANEL_FILTRE_RAPIDE_AUCUN_HORIZON = "IDR_PANEL_FILTRE_RAPIDE_AUCUN_HORIZON";
        public const string IDR_PANEL_FILTRE_RAPIDE_NOTES_JOURS = "IDR_PANEL_FILTRE_RAPIDE_NOTES_JOURS";
        public const string IDR_PANEL_FILTRE_RAPIDE_NOTES_DEPUIS = "IDR_PANEL_FILTRE_RAPIDE_NOTES_DEPUIS";
        public const string IDR_PANEL_FILTRE_RAPIDE_NOTES_UNE_PERIODE = "IDR_PANEL_FILTRE_RAPIDE_NOTES_UNE_PERIODE";


      

        /// <summary>
        /// Builds both data views once, so later changes to the people or category cache are not
        /// picked up by this instance.
        /// </summary>
        public VM_ListeNotesConfig(claBag p_oBag, ClaAppLayer p_oBaseCliente, VM_ListeNotes p_VM_Liste) : base(p_oBag, p_oBaseCliente, p_VM_Liste)
        {

        

            dv_User = new DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne);
            // Only people whose USER_FILTER column equals this fixed value are offered in the user
            // choice.
            dv_User.RowFilter = string.Format("USER_FILTER = {0}", 42);

            // Copy() gives this instance its own table, so the "all notes" row added below stays
            // out of the shared cache.
            this._dtCategorieMemo = (dsCategorieMem0.crmp_categorie_memDataTable)_oBaseCliente.Cache.ds_CategorieMem.crmp_categorie_mem.Copy();

            // Id 0 stands for "no category": the filter method adds a category condition only when
            // the id is above 0. The row is added only if the cache has none.
            dsCategorieMem0.crmp_categorie_memRow row = _dtCategorieMemo.FindByid_categorie_memo(0);
            if (row == null)
            {

                row = this._dtCategorieMemo.Newcrmp_categorie_memRow();

                row.id_categorie_memo = 0;
                row.code_couleur = 0;
                row.id_env = 0;
                row.lib_categorie_memo = _oLocal.GetText(Asy.IdRes, "TLTE_LIB_ALL_MEMO", "Toutes les notes");
                row.annule = false;
                row.num_ordre = 0;

                this._dtCategorieMemo.Addcrmp_categorie_memRow(row);
            }



            this.dv_Categorie_memo = this._dtCategorieMemo.DefaultView;
            // Sorting on num_ordre first places the added row, whose num_ordre is 0, among the
            // lowest-ordered entries.
            this.dv_Categorie_memo.Sort = "num_ordre, LIB_CATEGORIE_MEMO";

        }

        /// <summary>
        /// Creation-horizon steps in months, used with AddMonths in the filter method. The last
        /// entry, int.MaxValue, is the only one above 99, and the filter method treats a value
        /// above 99 as "no limit".
        /// </summary>
        private readonly int[] _tabSliderHorizon = new int[]
        {
            0,
            1,
            2,
            3,
            6,
            9,
            12,
            18,
            24,
            int.MaxValue
        };
        public int[] tab_Slider_Horizon
        {
            get { return _tabSliderHorizon; }
        }



        /// <summary>
        /// Private copy of the categories that dv_Categorie_memo exposes, including the added id 0
        /// row.
        /// </summary>
        private dsCategorieMem0.crmp_categorie_memDataTable _dtCategorieMemo;

        private System.Data.DataView _dvUser;
        /// <summary>
        /// The setter goes through the base SetProperty under the property's own name, like
        /// dv_Categorie_memo below.
        /// </summary>
        public System.Data.DataView dv_User
        {
            get
            {
                return this._dvUser;
            }
            set
            {
                this.SetProperty<System.Data.DataView>(ref this._dvUser, value, "dv_User");
            }
        }
        private System.Data.DataView _dvCategorieMemo;
        public System.Data.DataView dv_Categorie_memo
        {
            get
            {
                return this._dvCategorieMemo;
            }
            set
            {
                this.SetProperty<System.Data.DataView>(ref this._dvCategorieMemo, value, "dv_Categorie_memo");
            }
        }



        /// <summary>
        /// p_filtre may already hold conditions; each active choice is joined to it through
        /// SqlTools.addAnd, and an inactive choice leaves it unchanged.
        /// </summary>
        public void Construire_SQL_Filtres_rapides(ref string p_filtre)
        {

            modelListeNotesConfig oMo = (modelListeNotesConfig) Model;

            // A user id of 0 or less adds no condition. Otherwise the filter keeps notes where
            // that user is either the correspondent or the owner.
            if (oMo.id_user > 0)
            {
                string v_filtre_correspondant = string.Format("(id_user_correspondant = {0} OR id_user = {0})", oMo.id_user);
                SqlTools.addAnd(ref p_filtre, v_filtre_correspondant);
            }

            if (oMo.id_categorie_memo > 0)
            {
                SqlTools.addAnd(ref p_filtre, string.Format("(id_categorie_memo = {0})", oMo.id_categorie_memo));            }


            // The slider positions are turned into month counts through tab_Slider_Horizon, so
            // both bounds follow the steps in that table.
            int v_horizon_min = WpfHelper.Convert_Slider_Index_To_Value(oMo.sld_horizon_creation_min, tab_Slider_Horizon);
            int v_horizon_max = WpfHelper.Convert_Slider_Index_To_Value(oMo.sld_horizon_creation_max, tab_Slider_Horizon);

            DateTime v_date = DateTime.Now;
            string v_date_fin;


            // The minimum keeps only older notes. With v_horizon_min = 3, the bound is now minus
            // three months plus one day, and DT_CREAT must not exceed it.
            if  (v_horizon_min > 0)
            {
                v_date = DateTime.Now;
                v_date_fin = DateTimeTools.DateToSQLServer(v_date.AddMonths(-v_horizon_min).AddDays(1));
                SqlTools.addAnd(ref p_filtre, " DT_CREAT <= " + v_date_fin);
                SqlTools.addAnd(ref p_filtre, " DT_CREAT <= " + v_date_fin);
            }

            // The maximum keeps only recent notes. With v_horizon_max = 6, DT_CREAT must be at or
            // after now minus six months, and the int.MaxValue step skips this bound.
            if (v_horizon_max < 99)
            {

                v_date = DateTime.Now;
                v_date_fin = DateTimeTools.DateToSQLServer(v_date.AddMonths(-v_horizon_max));
                SqlTools.addAnd(ref p_filtre, " DT_CREAT >= " + v_date_fin);
            }


            // Keeps only notes that have an attached file path.
            if (oMo.chk_pj_uniquement)
            {
                SqlTools.addAnd(ref p_filtre, "ASC_PATH_FILE IS NOT NULL");
            }

        }
    }
}
