/*
 * Shows the users of Reflex in an administration list that can be searched, filtered and edited.
 * The constructor sets up the standard list panel for the User table, routes its row actions to
 * this window and binds a VM_AdminListeUser view model as DataContext. New, open and duplicate
 * requests open a modal detail window, while delete requests deactivate the user through the view
 * model; after either one succeeds the view model reloads and Flag_Recharger_User is raised.
 * Charger must be called once to load the rows, bind the grid and apply the first filter.
 * Filtering joins the quick search, the "show cancelled" check box and the grid's column filter
 * into one RowFilter.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Data;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using Asy = CalreVo.Kernel.Asylum;
using SqlTools = CalreVo.Kernel.SqlTools;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Liste (Grille + Filtres + Boutons + etc.) des utilisateurs pour l'administration de Reflex.
    /// </summary>
    public partial class WinAdminListeUser : WinListeSimple
    {
        /// <summary>
        /// Taken from the list panel once Initialiser has run, so it stays null until then.
        /// </summary>
        private CalreVo.Wpf.vswDataGrid _Grid;
        private ReflexClient.ViewModels.VM_AdminListeUser vm;
        /// <summary>
        /// Set to true whenever a user is saved in the detail window or deactivated, so the caller
        /// can tell that user data changed; it is never reset here.
        /// </summary>
        public bool Flag_Recharger_User;
        //------------------------------------------------------------------------------------------
        //-- CONSTRUCTEURS
        //------------------------------------------------------------------------------------------
        //
        //------------------------------------------------------------------------------------------
        public WinAdminListeUser(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            //-----------------------------------------------------------------
            InitializeComponent();  //-- inclure les widgets
            //-----------------------------------------------------------------
            pan_ListeStandard.btn_Dupliquer_est_visible = true;
            maj_Local();   //-- Internationalisation

            // Table id and label column are given to the panel before Initialiser is called.
            this.Id_Table = eSchemaTable.User;
            pan_ListeStandard.Nom_col_Libelle = "User_Name";

            //-- Init plus ou moins classique de la grille
            { pan_ListeStandard.Initialiser(_oBag, p_oBaseCliente, eSchemaTable.User); }
            // Must follow Initialiser, because the panel's grid is read from it.
            _Grid = pan_ListeStandard.Grid;

            pan_Description.Visibility = Visibility.Collapsed;

            pan_ListeStandard.Demande_Action_Liste += Pan_ListeStandard_Demande_Action_Liste;
            this.Width = 800;

            // The view model is built after the panel, and it becomes the DataContext only as the
            // last step.
            vm = new ReflexClient.ViewModels.VM_AdminListeUser(_oBag, p_oBaseCliente);
            DialogService_Abonner(vm);
            // Only the close button stays; this window has no OK action.
            bar_boutons.btn_OK_est_Visible = false;
            chk_voir_annules.Visibility = Visibility.Visible;
            this.DataContext = vm;
        }
        //------------------------------------------------------------------------------------------
        //-- ACTIONS SUR LES BOUTONS DE LIGNE
        //------------------------------------------------------------------------------------------
        //-- Appeler la fenetre du détail de User
        //------------------------------------------------------------------------------------------
        private void Ouvrir_Detail_User(ActionRequestEventArgs oEvent)
        {
            // One detail window serves new, open and duplicate, and the action is passed to it
            // through Charger.
            var win_DetailUser = new WinAdminDetailUser(this._oBag, vm.BaseCliente);
            win_DetailUser.Top = this.Top + 32;
            win_DetailUser.Left = this.Left + 32;
            // The owner is this window's own owner, not this window, and the 32-pixel offset keeps
            // both windows visible.
            win_DetailUser.Owner = this.Owner;
            win_DetailUser.Charger(oEvent);

            // Nothing is reloaded unless the dialog returns true; a cancelled dialog leaves the
            // list as it was.
            if (win_DetailUser.ShowDialog() == true)
            {
                vm.Charger_vue();
                // Selection is applied again after the reload, with the id cast to Int16 to match
                // the ID_USER column read in Grille_Positionner.
                Grille_Positionner((Int16)oEvent.Id_Selected);
                this.Flag_Recharger_User = true;
            }
            return;
        }
        //------------------------------------------------------------------------------------------
        //-- Désactiver l'User
        //------------------------------------------------------------------------------------------
        private void Pan_ListeStandard_Demande_Action_Liste(object sender, ActionRequestEventArgs e)
        {
            // Any action other than these four is ignored.
            switch (e.Action)
            {
                case eActionRequest.NouveauUser:
                case eActionRequest.OuvrirUser:
                case eActionRequest.DupliquerUser:
                    Ouvrir_Detail_User(e);
                    return;

                case eActionRequest.Supprimer:
                    Desactiver_User(e);
                    return;
            }
        }

        //------------------------------------------------------------------------------------------
                private void Desactiver_User(ActionRequestEventArgs oEvent)
        {
            // The list reloads and the flag is raised only when the view model reports that the
            // deactivation succeeded.
            if (vm.Action_Desactiver_User(oEvent.Id_Selected, oEvent.Name_Selected) == true)
            {
                vm.Charger_vue();
                this.Flag_Recharger_User = true;
            }
            return;
        }
        //------------------------------------------------------------------------------------------
        //-- Internationalisation de chaque widget.
        //------------------------------------------------------------------------------------------
        private void maj_Local()
        {
            // The title and the description label share resource key _1561.
            this.Title = this._oLocal.GetText(Asy.IdRes, "_1561",  /*_M*/"Administration des Users", System.Array.Empty<string>());

            //-----------------------------------------------------------------
            //-- Je traite les labels dont je me suis occupé.
            //-----------------------------------------------------------------
            lbl_description.Content = this._oLocal.GetText(Asy.IdRes, "_1561",  /*_M*/"Administration des Users", System.Array.Empty<string>());

            //-----------------------------------------------------------------
            //-- Je traite les widgets de gérés par d'autres extérieurs
            //-----------------------------------------------------------------
            bar_boutons.btn_Cancel.Content = this._oLocal.GetText(Asy.IdRes, "_1591", "Fermer", System.Array.Empty<string>());

            chk_voir_annules.Content = this._oLocal.GetText(Asy.IdRes, "_1392", "User Annulés");
            txt_Rechercher.Watermark = this._oLocal.GetText(Asy.IdRes, "_2283", "Rechercher des utilisateurs...");
            return;
        }   //-- Fin de la méthode maj_Local.

        //------------------------------------------------------------------------------------------
        public void Charger()
        {
            // The view is loaded first, then dv_Liste is bound, then the filter is applied,
            // because filtering works on the bound view.
            this.vm.Charger_vue();
            Construire_texte_description();
            _Grid.ItemsSource = this.vm.dv_Liste;
            Grille_Filtrer_Liste();
        }
        //------------------------------------------------------------------------------------------
        private void Construire_texte_description()
        {
        }
        //------------------------------------------------------------------------------------------
        protected override void Grille_Filtrer_Liste()
        {
            string strFiltre = "";
            bool flag_FiltreOk = true;

            // When there is no data the method returns early and leaves the current RowFilter as
            // it is.
            if (this.vm.ds_Liste == null) return;
            if (this.vm.ds_Liste.Tables.Count == 0) return;
            if (this.vm.ds_Liste.Tables[0].Columns.Count == 0) return;
            if (this.vm.ds_Liste.Tables[0].Rows.Count == 0) return;

            // flag_FiltreOk is still true here, so the quick filter is always included.
            if (flag_FiltreOk) SqlTools.addAnd(ref strFiltre, g_Filtre_Rapide());

            if (flag_FiltreOk)
            {
                // If the grid's column filter has a syntax error, the whole filter is cleared and
                // every row shows, quick search included.
                _Grid.BuildFilter();
                if (_Grid.SyntaxError == false)
                    SqlTools.addAnd(ref strFiltre, _Grid.FilterExpression);
                else
                {
                    flag_FiltreOk = false;
                    this.vm.dv_Liste.RowFilter = "";
                }
            }

            if (flag_FiltreOk)
            {
                try
                {
                    // Comparisons in the filter ignore case; if RowFilter rejects the combined
                    // expression, the catch clears it and all rows show.
                    this.vm.dv_Liste.Table.CaseSensitive = false;
                    this.vm.dv_Liste.RowFilter = strFiltre;
                }
                catch
                {
                    this.vm.dv_Liste.RowFilter = "";
                }
            }
            return;
        }   //-- Fin méthode Filtrer_Liste

        //---------------------------------------------------------------
        protected void Grille_Positionner(Int16 p_id_user)
        {
            try
            {
                // No match gives null, which clears the selection; a column that is not Int16
                // makes Field throw, and the empty catch leaves the selection unchanged.
                var drFound = (from v in this.vm.dv_Liste.Cast<DataRowView>()
                          where v.Row.Field<Int16>("ID_USER") == p_id_user
                          select v).FirstOrDefault();
                _Grid.SelectedItem = drFound;
            }
            catch
            {
            }

            return;
        }
        //------------------------------------------------------------------------------------------
        private string g_Filtre_Rapide()
        {
            System.Nullable<Boolean> flag_Voir_Annules_est_Ok = default(System.Nullable<Boolean>);
            string rtn_string = "";
            // The rank flag is kept in _flag_Afficher_rang for use outside this method, and the
            // soundex filter is built from the same search text.
            _flag_Afficher_rang = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            rtn_string = this.vm.Construire_Filtre_soundex(_oSoundex, txt_Rechercher.Text);

            //---------------------------------------
            //-- Filtrer sur User Eliminé ---
            flag_Voir_Annules_est_Ok = chk_voir_annules.IsChecked;
            // IsChecked is nullable, so only an unchecked box hides inactive users; a null state
            // shows them as well. For example, with the box unchecked, "actif = true" is added
            // after the soundex filter with addAnd.
            if (flag_Voir_Annules_est_Ok == false)
            {
                SqlTools.addAnd(ref rtn_string, /*_M*/"actif = true");
            }
            return rtn_string;
        }   //-- Fin du calcul du filtre
    }   //-- Fin de la classe WinAdminListeUser
}   //-- Fin du namespace ReflexClient.Fenetres
