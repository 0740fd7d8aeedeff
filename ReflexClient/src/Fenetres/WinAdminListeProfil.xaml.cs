/*
 * Shows the profile list in a grid and routes the list panel's action requests. The constructor
 * sets up the view model, the list panel and its event, and Charger then loads the data, builds
 * the columns, binds the grid and filters it. Adding, viewing or duplicating a profile opens a
 * modal detail window, and deactivating calls the view model. After either succeeds, the list is
 * reloaded and Flag_Recharger_Profil is set. Filtering joins the search and active-only criteria
 * with the grid's own filter expression, and shows every row when the expression is invalid.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Documents;
using System.Data;
using Microsoft.VisualBasic;
using CalreVo.Kernel;
using System.Windows.Controls;
using ReflexClient.ViewModels;
using ReflexClient.Fenetres;

using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Interaction logic for WinAdminListeProfil.xaml
    /// </summary>
    public partial class WinAdminListeProfil : WinListeSimple
    {

        private CalreVo.Wpf.vswDataGrid _Grid;
        VM_AdminListeProfil _oVM;
        /// <summary>
        /// Set to true after each successful edit or deactivation. Nothing in this class sets it
        /// back to false.
        /// </summary>
        public bool Flag_Recharger_Profil;
        
        public WinAdminListeProfil(claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {           
            InitializeComponent();

            // Ajouter toute autre initialisation à la suite de l'appel InitializeComponent
            
            Width = 800;
            Id_Table = eSchemaTable.PROFIL;
            // The grid is kept here because Charger, the column setup, filtering and positioning
            // all use _Grid.
            _Grid = this.pan_ListeStandard.Grid;
            pan_Description.Visibility = System.Windows.Visibility.Collapsed;
            chk_voir_annules.Visibility = System.Windows.Visibility.Visible;
            bar_boutons.btn_OK_est_Visible = false;
            
            _oVM = new VM_AdminListeProfil(this._oBag, this._oBaseCliente);
            DialogService_Abonner(_oVM);
            DataContext = _oVM;

            pan_ListeStandard.Nom_col_Libelle = "";
            pan_ListeStandard.Initialiser(this._oBag, this._oBaseCliente, eSchemaTable.PROFIL, null);
            pan_ListeStandard.btn_Dupliquer_est_visible = true;
            // Every list action goes through ActionEventHandler, which picks the edit or
            // deactivate path.
            pan_ListeStandard.Demande_Action_Liste += new ActionRequestEventHandler(ActionEventHandler);

            //restaurer la position de la fenêtre et du splitter
            Restaurer_Positions();

        }

        private void ActionEventHandler(object sender, ActionRequestEventArgs e)
        {
            // Add, detail and duplicate all open the same detail window with the request's
            // arguments. Actions not listed here are ignored.
            switch (e.Action)
            {
                case eActionRequest.REDIRECTION_LIGNE_AJOUTER:
                case eActionRequest.REDIRECTION_LIGNE_DETAIL:
                case eActionRequest.REDIRECTION_LIGNE_DUPLIQUER:
                    this.ActionEditer(e);
                    break;
                case eActionRequest.REDIRECTION_LIGNE_USAGER_DESACTIVER:
                    ActionSupprimer(e);
                    break;
            }
        }
        private void ActionEditer(ActionRequestEventArgs e)
        {
            WinAdminDetailProfil l_win = new WinAdminDetailProfil(this._oBag, this._oVM.BaseCliente);
            l_win.Top = this.Top + 32;
            l_win.Left = this.Left + 32;
            // The detail window gets this window's owner, not this window, as its owner.
            l_win.Owner = this.Owner;
            l_win.Charger(e);

            var l_retour = l_win.ShowDialog();



            // Only a true dialog result reloads the list. A false or null result, such as closing
            // the window, leaves the list as it was.
            switch (l_retour)
            {
                case true:
                    this._oVM.Charger_vue();
                    // Selects the edited row again by its id, because reloading the view replaces
                    // the rows the grid showed.
                    Grille_Positionner((short)e.Id_Selected);
                    this.Flag_Recharger_Profil = true;
                    break;
            }

        }
        private void ActionSupprimer(ActionRequestEventArgs e)
        {
            bool l_retour = _oVM.Action_Desactiver_Profil(e.Id_Selected, e.Name_Selected);
            
            
            // Reloads the list only when the view model reports that the deactivation succeeded.
            if (l_retour)
            {
                this._oVM.Charger_vue();
                this.Flag_Recharger_Profil = true;
            }


        }
        //recharger le contenu
        public void Charger()
        {
            // The data must load before binding and filtering, because the filter reads ds_Liste
            // and writes dv_Liste.RowFilter.
            this._oVM.Charger_vue();
            Configurer_Grille();
            _Grid.ItemsSource = this._oVM.dv_Liste;
            Grille_Filtrer_Liste();


        }
        
        protected override void Grille_Filtrer_Liste()
        {
        
            String l_filtre = "";
            
            if(this._oVM.ds_Liste==null)
            {
                return;
            }


            // With no table, no columns or no rows, the current RowFilter is left unchanged.
            if (this._oVM.ds_Liste.Tables.Count == 0 || this._oVM.ds_Liste.Tables[0].Columns.Count == 0 || this._oVM.ds_Liste.Tables[0].Rows.Count == 0)
            {
                return;
            }

            SqlTools.addAnd(ref l_filtre, this.GetCriteresCouleur());

            _Grid.BuildFilter();
            // A syntax error in the grid's filter clears all filtering, including the search and
            // active-only criteria.
            if (_Grid.SyntaxError)
            {
                this._oVM.dv_Liste.RowFilter = "";
                return;
            }
            SqlTools.addAnd(ref l_filtre, _Grid.FilterExpression);

            try
            {
                // Makes comparisons in the filter ignore case.
                this._oVM.dv_Liste.Table.CaseSensitive = false;
                this._oVM.dv_Liste.RowFilter = l_filtre;
            }
            catch
            {
                // If the combined expression is rejected, the filter is cleared and every row is
                // shown.
                this._oVM.dv_Liste.RowFilter = "";
            }

        }

        /// <summary>
        /// La fenêtre s'ouvre au centre de sa propriétaire (aucune position n'est gardée d'une
        /// ouverture à l'autre)
        /// </summary>
        private void Restaurer_Positions()
        {
            WindowStartupLocation = WindowStartupLocation.CenterOwner;
        }

        /// <summary>Colonnes de la liste : libellé du profil, actif</summary>
        private void Configurer_Grille()
        {
            // Clearing first keeps a second call to Charger from adding the columns twice.
            _Grid.Columns.Clear();

            CalreVo.Wpf.vswDataGridTextColumn oLibelle = _Grid.AddTextColumn("lib_profil");
            oLibelle.Header = _oLocal.GetText(Asy.IdRes, "fe_nom_profil", Asy.Valeur);
            // The star width lets the name column take the space the other column leaves.
            oLibelle.Width = new DataGridLength(1, DataGridLengthUnitType.Star);

            CalreVo.Wpf.vswDataGridCheckBoxColumn oActif = _Grid.AddCheckBoxColumn("actif");
            oActif.Header = _oLocal.GetText(Asy.IdRes, "actif", Asy.Valeur);
        }

        /// <summary>Critères de la liste : la recherche saisie, et les profils inactifs seulement si demandé</summary>
        private string GetCriteresCouleur()
        {
            string l_filtre = "";

            // Also sets _flag_Afficher_rang from the search text.
            _flag_Afficher_rang = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            SqlTools.addAnd(ref l_filtre, this._oVM.Construire_Filtre_soundex(_oSoundex, txt_Rechercher.Text));

            // IsChecked is a nullable bool, so an unset box counts as unchecked. For example, an
            // unchecked box adds "actif = true", which hides inactive profiles.
            if (chk_voir_annules.IsChecked != true)
                SqlTools.addAnd(ref l_filtre, "actif = true");

            return l_filtre;
        }

        protected void Grille_Positionner(System.Int16 p_id_profil)
        {

            try
            {

                // FirstOrDefault gives null when no row matches, which clears the selection. If
                // id_profil is DBNull, Field<int> throws, and the empty catch leaves the selection
                // unchanged.
                DataRowView drFound = this._oVM.dv_Liste.Cast<DataRowView>().FirstOrDefault(a => a.Row.Field<int>("id_profil") == p_id_profil);
                _Grid.SelectedItem = drFound;
            }
            catch
            { }
        }

    }
}
