/*
 * Shows the profile-field rows of one profile in a grid and lets the user add, edit or delete
 * them. The constructor hides the unused parts of the shared list window and routes the list
 * panel's action requests here. Charger then stores the profile id, loads the view model, binds
 * the grid to its DataView and applies the filter. Insert and Update open a modal detail window,
 * and Delete goes through the view model. Each successful result reloads the view for the stored
 * profile id.
 */
using ReflexClient.Common;
using ReflexClient.ViewModels;
using System;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using CalreVo.Wpf;
using static CalreVo.Kernel.SqlTools;


namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Interaction logic for WinAdminListeProfilChamp.xaml
    /// </summary>
    public partial class WinAdminListeProfilChamp : WinListeSimple
    {
        private vswDataGrid        _Grid;
        private VM_AdminListeProfilChamp _oVM;
        /// <summary>
        /// Profile whose fields are listed. It stays -1 until Charger is called, and every reload
        /// and the detail window receive this value.
        /// </summary>
        private int _idProfil = - 1;

        #region Constructeur
        public WinAdminListeProfilChamp (
          claBag                          p_oBag
        , ReflexClient.AppLayer.ClaAppLayer   p_oBaseCliente
        ) : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();
            Width = 800;
            Id_Table = eSchemaTable.profil__champ;

            _Grid = pan_ListeStandard.Grid;

            pan_Description.Visibility = Visibility.Collapsed;
            chk_voir_annules.Visibility = Visibility.Collapsed;
            bar_boutons.btn_OK_est_Visible = false;
            _oVM = new VM_AdminListeProfilChamp(_oBag, p_oBaseCliente);

            DialogService_Abonner(_oVM);
            DataContext = _oVM;

            pan_ListeStandard.Nom_col_Libelle            = "";
            pan_ListeStandard.Initialiser(_oBag, p_oBaseCliente, Id_Table);
            pan_ListeStandard.btn_Dupliquer_est_visible = false;

            // Insert, update and delete requests from the list panel all arrive here; any other
            // action is ignored.
            pan_ListeStandard.Demande_Action_Liste += new ActionRequestEventHandler(On_Demande_Action_Liste);

            Traduction();
        }
        #endregion Constructeur

        #region Evenements
        private void On_Demande_Action_Liste(object sender, ActionRequestEventArgs e)
        {
            switch (e.Action)
            {
                case eActionRequest.Insert:
                case eActionRequest.Update:
                    EnvoyerAction_MAJ(e);
                    break;
                case eActionRequest.Delete:

                    EnvoyerAction_Supprimer(e);
                    break;
            }
        }
        #endregion Evenements

        #region Methodes

        private void EnvoyerAction_MAJ(ActionRequestEventArgs p_Action)
        {
            
            WinAdminDetailProfilChamp win = new WinAdminDetailProfilChamp(_oBag, _oVM.BaseCliente);
            // Places the detail window 32 units right of and below this window's top-left corner.
            win.Top = (this.Top + 32);
            win.Left = (this.Left + 32);

            // The detail window is owned by this window's owner, not by this window.
            win.Owner = Owner;

            win.Charger(p_Action, _oVM.ds_Liste, _idProfil);

            // Only a true dialog result reloads the list; cancelling leaves the grid as it was.
            if (win.ShowDialog() == true)
            {
                _oVM.Charger_vue(_idProfil);
            }
        }
        private void EnvoyerAction_Supprimer(ActionRequestEventArgs p_Action)
        {
            int    v_id_profil_champ;
            string v_profil__champ;


            // With no selected row, the delete request is dropped without any message.
            DataRowView selectedCell = _Grid.SelectedItem as DataRowView;
            if (selectedCell != null)
            {
                v_id_profil_champ = (int)selectedCell.Row["id_profil_champ"];
                v_profil__champ   = (string)selectedCell.Row["profil__champ"];

                // The view model performs the delete and returns whether it succeeded; the list is
                // reloaded only on success.
                if (_oVM.Action_Supprimer_Habilit(v_id_profil_champ, v_profil__champ))
                {
                    _oVM.Charger_vue(_idProfil);
                }
            }
        }
        private void Traduction()
        {
            this.Title          = _oLocal.GetText(Asy.IdRes, "WinAdminListeProfilChamp");
            txt_Rechercher.Watermark = _oLocal.GetText(Asy.IdRes, "win_AdminListeProfil_col_filter");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "BTN_CLOSE");
        }

        /// <summary>
        /// Must be called after construction. The profile id set here is used by every later
        /// reload, and the grid is rebound to the view model's DataView only after loading.
        /// </summary>
        public void Charger(int p_idProfil)
        {
            _idProfil = p_idProfil;
            _oVM.Charger_vue(_idProfil);
            Traduction();
            _Grid.ItemsSource = _oVM.dv_Liste;
            Grille_Filtrer_Liste();
        }

        protected override void Grille_Filtrer_Liste()
        {
            bool flag_filter_valid = true;

            string v_filtre = "";
            // si la vue n'existe pas on sort
            if (_oVM.ds_Liste == null)
                return;
            // Returning early on an empty dataset leaves any earlier RowFilter in place.
            if ((_oVM.ds_Liste.Tables.Count   == 0)
             || (_oVM.ds_Liste.Tables[0].Columns.Count == 0)
             || (_oVM.ds_Liste.Tables[0].Rows.Count    == 0))
                return;

            // construire le filtre
            if (flag_filter_valid)
                addAnd(ref v_filtre, Construire_Filtre_soundex());

            if (flag_filter_valid)
            {
                
                // The grid turns its column filters into an expression. On a syntax error, all
                // filtering, including the search text, is dropped and every row is shown.
                _Grid.BuildFilter();
                if (!_Grid.SyntaxError)
                    addAnd(ref v_filtre, _Grid.FilterExpression);
                else
                {
                    flag_filter_valid = false;
                    _oVM.dv_Liste.RowFilter = "";
                }
            }

            // affecter le filtre ou le supprimer si complet ou vide
            if (flag_filter_valid)
            {
                try
                {
                    // Turning off case sensitivity makes the filter's string comparisons ignore
                    // case. If the combined expression is rejected, the filter is cleared instead.
                    _oVM.dv_Liste.Table.CaseSensitive = false;
                    _oVM.dv_Liste.RowFilter = v_filtre;
                }
                catch
                {
                    _oVM.dv_Liste.RowFilter = "";
                }
            }
        }

        protected void Grille_Positionner(short p_id_profil_champ)
        {
            try
            {
                // When no row matches, FirstOrDefault yields null and the selection is cleared.
                // Any exception during the lookup leaves the selection unchanged.
                DataRowView v_row1 = (from DataRowView iv in _oVM.dv_Liste
                                     where (short)iv.Row["id_profil_champ"] == p_id_profil_champ
                                     select iv).FirstOrDefault();
                _Grid.SelectedItem = v_row1;
            }
            catch
            {

            }
        }
        private string Construire_Filtre_soundex()
        {
            // The soundex helper is first initialised with the search text, which also decides
            // whether the rank is shown. Only then does the view model build the filter from it.
            _flag_Afficher_rang = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            return _oVM.Construire_Filtre_soundex(_oSoundex, txt_Rechercher.Text);
        }
        #endregion Methodes
    }
}
