/*
 * Window for listing and administering user groups, with an environment chosen in cbo_Env; data
 * lives in VM_AdminListeGroupeUser and the grid comes from the standard list panel. Callers build
 * the window and then call Charger, which loads the view, builds the grid column, binds the
 * environment combo and the grid, and applies the filter. Add, modify and duplicate requests from
 * the panel open a modal detail window, and delete goes through the view model. After any change
 * that succeeds, the list is reloaded and Flag_Recharger_User is set.
 */
using ReflexClient.Common;
using ReflexClient.ViewModels;
using System;
using System.Windows;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinAdminListeGroupeUser.xaml
    /// </summary>
    public partial class WinAdminListeGroupeUser : WinListeSimple
    {
        /// <summary>
        /// Taken from pan_ListeStandard in Pan_Liste_Controle, so it must be set before
        /// Initialiser_Grille or any filtering uses it.
        /// </summary>
        private CalreVo.Wpf.vswDataGrid _Grid;

        VM_AdminListeGroupeUser _oVM;

        /// <summary>
        /// Set to true after a successful insert, edit or delete; this class never resets it to
        /// false.
        /// </summary>
        public bool Flag_Recharger_User;

        public WinAdminListeGroupeUser(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            //-----------------------------
            // Initialiser les variables utilisées localement
            //-----------------------------
            Pan_Liste_Controle();

            // Pan_Liste_Controle runs before this so that _Grid and Id_Table are set before the
            // view model and panel are wired.
            _oVM = new VM_AdminListeGroupeUser(_oBag, p_oBaseCliente);
            DialogService_Abonner(_oVM);
            DataContext = _oVM;

            pan_ListeStandard.Initialiser(_oBag, p_oBaseCliente, eSchemaTable.GroupeUtilisateur, null);
            pan_ListeStandard.Demande_Action_Liste += new ActionRequestEventHandler(pan_ListeStandard_Demande_Action_Liste);

            Title = _oLocal.GetText(Asy.IdRes, "DESIGN_GRPUTILISATEUR", "DESCRIPTION");

            //-----------------------------
            // Initialiser les contrôles
            //-----------------------------
            lbl_description.Content = _oLocal.GetText(Asy.IdRes, "DESIGN_GRPUTILISATEUR", "DESCRIPTION");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "LIBELLES_GENERAUX", "FERMER");
            txt_Rechercher.Watermark = _oLocal.GetText(Asy.IdRes, "LIBELLES_GENERAUX", "RECHERCHER");
        }

        #region Evénements controles de la fenêtre

        private void Grille_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // Filters only when _Fenetre_est_Initialisee is true, so selection changes before that
            // point do not touch the row filter.
            if (_Fenetre_est_Initialisee) Grille_Filtrer_Liste();
        }

        #endregion
        #region ListeStandard

        private void pan_ListeStandard_Demande_Action_Liste(object sender, ActionRequestEventArgs e)
        {
            // Any other action from the panel is ignored here.
            switch (e.Action)
            {
                // Réservé au utilisateur admin
                case eActionRequest.MAJ_Ajouter:
                case eActionRequest.MAJ_Modifier:
                case eActionRequest.MAJ_Dupliquer:
                    // The three actions share one detail window, and Charger(e) passes the
                    // requested action on to it.
                    Action_Inserer(e);
                    return;

                case eActionRequest.MAJ_Supprimer:
                    Action_Supprimer(e);
                    return;
            }
        }

        #endregion ListeStandard

        #region methodeCRUD


        private void Action_Inserer(ActionRequestEventArgs e)
        {
            System.Data.DataRowView v_oEnv = cbo_Env.SelectedItem as System.Data.DataRowView;
            // With no environment selected, nothing happens and no window opens.
            if (v_oEnv == null) return;

            //----------------
            // Afficher la fenêtre de modification de la vue
            //----------------
            WinAdminDetailGroupeUser v_oWin = new WinAdminDetailGroupeUser(_oBag, _oVM.BaseCliente, ((dsEnv0.crmp_envRow)v_oEnv.Row).id_env, ((dsEnv0.crmp_envRow)v_oEnv.Row).lib_env)
            {
                // The detail window opens offset by 32 units down and right from this window and
                // shares its owner.
                Top = this.Top + 32,
                Left = this.Left + 32,
                Owner = this.Owner,
            };

            v_oWin.Charger(e);

            var v_DialogResult = v_oWin.ShowDialog();
            // ShowDialog returns a nullable bool, so only true reloads; false or null leaves the
            // list and flag unchanged.
            if (v_DialogResult == true)
            {
                // Recharger la liste et sélectionner le nouveau "collègue"
                _oVM.Charger_vue();

                Flag_Recharger_User = true;
            }
        }



        private void Action_Supprimer(ActionRequestEventArgs e)
        {
            // Supprimer le tempogrp sélectionné après confirmation
            var v_result = _oVM.Action_Supprimer_Groupe(e.Id_Selected, e.Name_Selected);
            // Only a true result reloads the view and raises the flag.
            if (v_result == true)
            {
                _oVM.Charger_vue();

                Flag_Recharger_User = true;
            }
        }

        #endregion methodeCRUD



        public void Charger()
        {
            //-----------------------------
            // Charger les Donnees
            //-----------------------------
            //ligne simple sans filtrage:
            _oVM.Charger_vue();

            Initialiser_Grille();

            //-----------------------------
            // Renvoyer la liste chargée à la grille
            //-----------------------------
            cbo_Env.ItemsSource = _oVM.dv_ListeEnv;

            // Selects the first environment, which Action_Inserer later reads when it opens the
            // detail window.
            cbo_Env.SelectedIndex = 0;

            // Bound after Initialiser_Grille so that the grid only shows the single description
            // column.
            _Grid.ItemsSource = _oVM.dv_Liste;

            Grille_Filtrer_Liste();
        }

        /// <summary>La grille de la liste, l'environnement à choisir ; pas de bouton OK</summary>
        private void Pan_Liste_Controle()
        {
            _Grid = pan_ListeStandard.Grid;
            Id_Table = eSchemaTable.GroupeUtilisateur;
            cbo_Env.Visibility = Visibility.Visible;
            bar_boutons.btn_OK_est_Visible = false;
        }

        /// <summary>Colonne du libellé des groupes</summary>
        private void Initialiser_Grille()
        {
            // Clears the columns first so that calling Charger again does not add the column
            // twice.
            _Grid.Columns.Clear();
            CalreVo.Wpf.vswDataGridTextColumn oColonne = _Grid.AddTextColumn("lib_groupe_user");
            oColonne.Header = _oLocal.GetText(Asy.IdRes, "DESIGN_GRPUTILISATEUR", "DESCRIPTION");
            // Star width of 1 makes the only column fill the grid's width.
            oColonne.Width = new System.Windows.Controls.DataGridLength(1, System.Windows.Controls.DataGridLengthUnitType.Star);
        }

        private string Grille_Filtre_Recherche()
        {
            // Sets _flag_Afficher_rang from InitSearchRank before the view model builds the
            // soundex filter from the same text.
            _flag_Afficher_rang = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            return _oVM.Construire_Filtre_soundex(_oSoundex, txt_Rechercher.Text);
        }

        protected override void Grille_Filtrer_Liste()
        {
            //-----------------------
            // Tester si SQL init est ok
            //-----------------------
            String v_SQL = "";

            Boolean v_oRetour = true;

            // Controler que les données minimum en liste sont présentes pour filtrer la vue
            ReflexClient.Common.dsGroupeUser1 oDs = _oVM.ds_Liste;
            // If the dataset is missing or its first table has no columns or rows, the method
            // returns early and leaves the current RowFilter as it is.
            if (oDs == null) return;
            if (_oVM.ds_Liste.Tables.Count == 0) return;
            if (_oVM.ds_Liste.Tables[0].Columns.Count == 0) return;
            if (_oVM.ds_Liste.Tables[0].Rows.Count == 0) return;

            // préparer le début de la requête en fonction du filtre de recherche
            // Recherche avec Débute par (TextSearchMask = "D")
            if (v_oRetour)
            {
                // addAnd joins the search expression onto v_SQL, which starts empty, so the result
                // is the search filter ANDed with the grid column filter.
                CalreVo.Kernel.SqlTools.addAnd(ref v_SQL, Grille_Filtre_Recherche());
            }
            // si erreur de syntaxe, alors la vue n'est pas filtrée
            if (v_oRetour)
            {
                _Grid.BuildFilter();
                // A column filter syntax error clears the whole row filter, search term included,
                // so every row is shown.
                if (_Grid.SyntaxError)
                {
                    v_oRetour = false;
                    _oVM.dv_Liste.RowFilter = "";
                }
                else
                {
                    CalreVo.Kernel.SqlTools.addAnd(ref v_SQL, _Grid.FilterExpression);
                }
            }
            // Exécuter la requête de recherche
            if (v_oRetour)
            {
                try
                {
                    // Turning off case sensitivity makes comparisons in the row filter ignore
                    // letter case.
                    _oVM.dv_Liste.Table.CaseSensitive = false;
                    _oVM.dv_Liste.RowFilter = v_SQL;
                }
                catch
                {
                    // If the combined expression is rejected, the filter is cleared and all rows
                    // are shown.
                    _oVM.dv_Liste.RowFilter = "";
                }
            }
        }
    }
}
