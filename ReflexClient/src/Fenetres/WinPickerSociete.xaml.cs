/*
 * A dialog lets the user pick one company from a list. The constructor only creates the
 * data-access objects and sets the labels; Charger must then run to load the companies into a
 * DataView bound to the grid. Each call to Fill_grid rebuilds the view's RowFilter from the search
 * text, the six relation-type switches and the grid's own filter boxes. When search text is
 * present, it ranks the visible rows and sorts them with the best rank first. OK or a double-click
 * on a row copies the selected row's id, name and town into the three public properties and closes
 * with DialogResult true, or false if no row is selected.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinPickerSociete.xaml
    /// </summary>
    public partial class WinPickerSociete : WindowBase
    {

        #region Attributs
        /// <summary>
        /// Supplies the field configuration; it must be initialised before its dsListeConfig is
        /// read in the constructor.
        /// </summary>
        protected claAppListeParamSocietes _App_ListeParam;

        /// <summary>
        /// Loads the company rows and builds the text-search filter used by Fill_grid.
        /// </summary>
        protected claAppSociete _App_Societe;

        /// <summary>
        /// Holds the search state: InitSearchRank in Fill_grid prepares it from the typed text, and
        /// CalcSearchRank then scores each row against that state.
        /// </summary>
        protected claSoundex _oSoundex;
        #endregion
        #region Constructeurs
        public WinPickerSociete(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();
            _App_ListeParam = new claAppListeParamSocietes(_oBag, _oBaseCliente);
            _App_ListeParam.Initialiser();
            _App_Societe = new claAppSociete(_oBag);
            _oSoundex = new claSoundex();
            // This field table is shared with ConstruireSqlListeSocietes, which adds the columns
            // it needs before the query is run.
            _dtlistechamp = _App_ListeParam.dsListeConfig.dtListeChamp;
            // Only captions are set here; no data is loaded until Charger is called.
            InitialiserComposants();
        }
        private void InitialiserComposants()
        {
            this.Title = "";
            lbl_description.Content = _oLocal.GetText(Asy.IdRes, "", "");
            txt_Rechercher.Watermark = _oLocal.GetText(Asy.IdRes, "", "") + "";
            tsw_suspects.OnLabel = _oLocal.GetText(Asy.IdRes, "", "");
            tsw_prospects.OnLabel = _oLocal.GetText(Asy.IdRes, "", "");
            tsw_clients.OnLabel = _oLocal.GetText(Asy.IdRes, "", "");
            tsw_fournisseurs.OnLabel = _oLocal.GetText(Asy.IdRes, "", "");
            tsw_partenaires.OnLabel = _oLocal.GetText(Asy.IdRes, "", "");
            tsw_concurrents.OnLabel = _oLocal.GetText(Asy.IdRes, "", "");
            // The off label reuses the on label, so each switch shows the same text in both
            // states.
            tsw_suspects.OffLabel = tsw_suspects.OnLabel;
            tsw_prospects.OffLabel = tsw_prospects.OnLabel;
            tsw_clients.OffLabel = tsw_clients.OnLabel;
            tsw_fournisseurs.OffLabel = tsw_fournisseurs.OnLabel;
            tsw_partenaires.OffLabel = tsw_partenaires.OnLabel;
            tsw_concurrents.OffLabel = tsw_concurrents.OnLabel;
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "", "");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "", "");
        }
        #endregion


        #region Méthodes

        protected override void Fenetre_Initialiser_heritage()
        {
        }

        /// <summary>
        /// The order is required: the switches must be set before Fill_grid reads IsChecked.Value,
        /// the view must exist before Fill_grid sets its RowFilter, and the rank column must exist
        /// before Fill_grid changes its Visibility.
        /// </summary>
        public void Charger()
        {
            InitialiserFiltres();
            ConstruireSqlListeSocietes();
            InitialiserColonnes();
            Fill_grid();

            txt_Rechercher.Focus();
        }
        #endregion

        #region propriétés
        /// <summary>
        /// Filled by this_ValiderChoix; it stays empty, and Id_Choisi stays 0, if nothing is
        /// validated.
        /// </summary>
        public string Libelle_Choisi
        {
            get
            {
                return _Libelle_Choisi;
            }
            set
            {
                _Libelle_Choisi = value;
            }
        }
        private string _Libelle_Choisi = "";

        public int Id_Choisi
        {
            get
            {
                return _Id_Choisi;
            }
            set
            {
                _Id_Choisi = value;
            }
        }
        private int _Id_Choisi;


        public string Ville_Choisie
        {
            get
            {
                return _Ville_Choisie;
            }
            set
            {
                _Ville_Choisie = value;
            }
        }
        private string _Ville_Choisie = "";
        #endregion

        #region Evenements

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // When no row is selected, the window still closes, with DialogResult false.
            this.DialogResult = this_ValiderChoix();
            this.Close();
        }
        private CalreVo.Wpf.vswDataGridTemplateColumn cAppel;
        private CalreVo.Wpf.vswDataGridTemplateColumn c_AppelColumn
        {
            get
            {
                return cAppel;
            }
            set
            {
                cAppel = value;
            }
        }

        private ToolTip toolTip = new ToolTip();
        private char[] interduit = new char[] { '<', '>', ':', '*', '%' };

        protected virtual void _Grid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // uniquement si on est sur une ligne
            if (_Grid.IsMouseOverRow(e))
            {
                // On simule un click sur le bouton OK. 
                // tout est nécessaire comme lorsque l'on appuie sur le bouton (sélection and co.)
                btn_OK_Click(sender, new RoutedEventArgs());
            }
        }



        /// <summary>
        /// Re-runs the search and ranking with the current filters once the window is initialised.
        /// </summary>
        private void _oSoundex_OnSearchRankSearch(object sender, EventArgs e)
        {
            // si la fenêtre n'est pas initialisée (chargée) alors on ne déclenche pas les événements.
            if (!this._Fenetre_est_Initialisee)
                return;

            this.Fill_grid();
        }

        /// <summary>
        /// Reads the three values from the selected row; when no row is selected it returns false
        /// and the properties keep their earlier values.
        /// </summary>
        private bool this_ValiderChoix()
        {
            var oRow = _Grid.GetSelectedRow();
            if (oRow == null)
                return false;
            // The id field is forced into the query by ConstruireSqlListeSocietes, so it is
            // present in every row.
            this.Id_Choisi = (int)oRow[ReflexBI.cChampId];
            this.Libelle_Choisi = (string)oRow["raisonsociale"];
            this.Ville_Choisie = (string)oRow["VILLE"];
            return true;
        }
        #endregion

        #region liste des sociétés

        /// <summary>Tous les types de relation sont montrés à l'ouverture</summary>
        private void InitialiserFiltres()
        {
            tsw_suspects.IsChecked = true;
            tsw_prospects.IsChecked = true;
            tsw_clients.IsChecked = true;
            tsw_fournisseurs.IsChecked = true;
            tsw_partenaires.IsChecked = true;
            tsw_concurrents.IsChecked = true;
        }

        /// <summary>
        /// Colonnes de la grille : le rang de la recherche (montré pendant une recherche, Fill_grid),
        /// la raison sociale et la ville que la sélection rend
        /// </summary>
        private void InitialiserColonnes()
        {
            // Clearing first keeps a second Charger call from adding the columns twice.
            _Grid.Columns.Clear();

            // The rank column starts hidden, and Fill_grid shows it only while a search is active.
            c_AppelColumn = new vswDataGridTemplateColumn(ReflexSiteConstantes.c_Soundex_Rank_Soc)
            {
                CanUserReorder = false,
                CanUserSort = true,
                Width = 80,
                Visibility = Visibility.Collapsed
            };
            // Sorting on this column uses the rank values that Fill_grid writes into the table.
            c_AppelColumn.SortMemberPath = ReflexSiteConstantes.c_Soundex_Rank_Soc;
            _Grid.Columns.Add(c_AppelColumn);

            vswDataGridTextColumn oColSociete = _Grid.AddTextColumn("raisonsociale");
            oColSociete.Header = _oLocal.GetText(Asy.IdRes, "raisonsociale");
            // The name takes whatever width is left after the fixed 200-pixel town column.
            oColSociete.Width = new DataGridLength(1, DataGridLengthUnitType.Star);
            oColSociete.SetFormat(eVswDataType.String, "");

            vswDataGridTextColumn oColVille = _Grid.AddTextColumn("VILLE");
            oColVille.Header = _oLocal.GetText(Asy.IdRes, "VILLE");
            oColVille.Width = new DataGridLength(200);
            oColVille.SetFormat(eVswDataType.String, "");
        }

        DataSet _ListeSocietes;
        DataView _ListeSocietesDV;
        dsListeConfig.dtListeChampDataTable _dtlistechamp;
        /// <summary>
        /// Set on every Fill_grid call; true means the view is sorted by rank instead of by the
        /// search field.
        /// </summary>
        bool est_SearchRank = false;
        private void ConstruireSqlListeSocietes()
        {
            this._ListeSocietes = new DataSet();
            // The search field must be loaded because both the row filter and CalcSearchRank read
            // it.
            _dtlistechamp.RequireField(ReflexSiteConstantes.c_SRC_Soundex_Soc);
            _dtlistechamp.RequireField(ReflexBI.cChampId);
            // Ne pas prendre les sociétés annulées
            _App_Societe.InclureAnnules = false;

            // Only the first table filled here is used by the view.
            _App_Societe.Fill_Liste(_ListeSocietes, _dtlistechamp, eDemandeRequeteSQL.Leger);

            _ListeSocietesDV = new DataView();
            _ListeSocietesDV.Table = _ListeSocietes.Tables[0];
            // The default order is the search field; Fill_grid restores it whenever the search
            // text is empty.
            _ListeSocietesDV.Sort = ReflexSiteConstantes.c_SRC_Soundex_Soc;
            this._Grid.ItemsSource = _ListeSocietesDV;
        }

        private void Fill_grid()
        {
            // on construit la liste des filtres:
            string p_filtre = "";

            // Filtre Recherche: est_SearchRank signifie qu'il y a du texte dans la zone de saisie
            est_SearchRank = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            // The text filter is built from the same text and search object that InitSearchRank
            // just prepared.
            p_filtre = _App_Societe.Construire_Filtre_soundex(_oSoundex, txt_Rechercher.Text, ReflexSiteConstantes.c_SRC_Soundex_Soc);

            // on construit les restrictions liées aux type de relation Prospects, Partenaires, Clients, Fournisseurs
            f_Construire_SQL_TypeRelation(ref p_filtre);

            // on filtre par les boxes de tri
            _Grid.BuildFilter();

            // je prend le filtre, sauf en cas d'erreur de syntaxe de la grille
            if (!_Grid.SyntaxError)
                CalreVo.Kernel.SqlTools.addAnd(ref p_filtre, _Grid.FilterExpression);
            // If the combined filter expression cannot be parsed, the view falls back to no filter
            // at all and shows every loaded row, whatever the switch settings.
            try
            {
                _ListeSocietesDV.RowFilter = p_filtre;
            }
            catch
            {
                _ListeSocietesDV.RowFilter = "";
            }
            if (est_SearchRank)
            {
                // Ranks are collected first and written afterwards, so no row changes while the
                // view is being enumerated, even when the view is still sorted by rank from an
                // earlier search.
                Dictionary<int, int> windex = new Dictionary<int, int>();
                foreach (DataRowView row in _ListeSocietesDV)
                {
                    // Dictionary.Add would throw if the same RSO_ID appeared twice in the filtered
                    // view.
                    windex.Add((Int32)row.Row["RSO_ID"], _oSoundex.CalcSearchRank((String)row.Row[ReflexSiteConstantes.c_SRC_Soundex_Soc]));
                }
                foreach (KeyValuePair<int, int> lindex in windex)
                {
                    // Find looks the row up by the table's primary key using the RSO_ID value.
                    // Only rows that pass the filter get a new rank, and hidden rows keep old
                    // values but stay filtered out.
                    _ListeSocietes.Tables[0].Rows.Find(lindex.Key)[ReflexSiteConstantes.c_Soundex_Rank_Soc] = lindex.Value;
                }
                // Example: visible rows ranked 5, 12 and 8 are shown in the order 12, 8, 5.
                _ListeSocietesDV.Sort = ReflexSiteConstantes.c_Soundex_Rank_Soc + " DESC";
                c_AppelColumn.Visibility = Visibility.Visible;
            }
            else
            {
                _ListeSocietesDV.Sort = ReflexSiteConstantes.c_SRC_Soundex_Soc;
                c_AppelColumn.Visibility = Visibility.Collapsed;
            }
            // Selecting the first row lets OK work at once; on an empty list the selection is left
            // as it was.
            if (_ListeSocietesDV.Count > 0)
                _Grid.SelectedIndex = 0;
        }

        /// <summary>
        /// Pairs each switch with an RSO_TYPE value from 1 to 6, following the order of the
        /// switches, and passes its checked state to addCheckedFilter. addCheckedFilter fills two
        /// separate strings, and each is then ANDed onto the caller's filter.
        /// </summary>
        public void f_Construire_SQL_TypeRelation(ref string p_filtre)
        {
            string filtreType = "";
            string filtreCoches = "";
            string champ_Type = "RSO_TYPE";

            CalreVo.Kernel.SqlTools.addCheckedFilter(ref filtreCoches, ref filtreType, tsw_suspects.IsChecked.Value, champ_Type, 1);
            CalreVo.Kernel.SqlTools.addCheckedFilter(ref filtreCoches, ref filtreType, tsw_prospects.IsChecked.Value, champ_Type, 2);
            CalreVo.Kernel.SqlTools.addCheckedFilter(ref filtreCoches, ref filtreType, tsw_clients.IsChecked.Value, champ_Type, 3);
            CalreVo.Kernel.SqlTools.addCheckedFilter(ref filtreCoches, ref filtreType, tsw_fournisseurs.IsChecked.Value, champ_Type, 4);
            CalreVo.Kernel.SqlTools.addCheckedFilter(ref filtreCoches, ref filtreType, tsw_partenaires.IsChecked.Value, champ_Type, 5);
            CalreVo.Kernel.SqlTools.addCheckedFilter(ref filtreCoches, ref filtreType, tsw_concurrents.IsChecked.Value, champ_Type, 6);

            CalreVo.Kernel.SqlTools.addAnd(ref p_filtre, filtreCoches);
            CalreVo.Kernel.SqlTools.addAnd(ref p_filtre, filtreType);
        }

        /// <summary>
        /// Refreshes the list as the search text changes, but only once the window is initialised.
        /// </summary>
        private void txt_Rechercher_Filter_Changed(object sender, EventArgs e)
        {
            // si la fenêtre n'est pas initialisée (chargée) alors on ne déclenche pas les événements.
            if (!this._Fenetre_est_Initialisee)
                return;

            this.Fill_grid();
        }


        /// <summary>
        /// Any switch change recomputes the whole filter and ranking through Fill_grid.
        /// </summary>
        private void checkbox_Click(object sender, EventArgs e)
        {
            // si la fenêtre n'est pas initialisée (chargée) alors on ne déclenche pas les événements.
            if (!this._Fenetre_est_Initialisee)
                return;

            this.Fill_grid();
        }

        #endregion

    }
}
