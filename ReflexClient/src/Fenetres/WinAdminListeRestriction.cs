/*
 * Shows an administration grid of user restrictions for one environment, with an environment
 * combo, a restriction-type combo and a search box as filters. The constructor builds the extra
 * filter controls, binds the view model, hooks the list panel's action requests and then
 * translates the labels. Charger must be called afterwards to fill the combos, load the view,
 * build the columns and apply the first filter. Add, modify and duplicate open a modal detail
 * window built from the selected environment row and type, while delete is passed to the view
 * model. Either success reloads the view and sets Flag_Recharger_User.
 */
using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.ViewModels;
using System.Windows;
using System.Data;
using System.Linq;
using CalreVo.Kernel;

namespace ReflexClient.Fenetres
{
    public partial class WinAdminListeRestriction : WinListeSimple
    {
        /// <summary>
        /// The module decides the titles and the type list; only Cubes and ModuleDossier get
        /// translated texts, and only ModuleDossier fills the type combo here.
        /// </summary>
        private eModuleReflex _Module;
        private CalreVo.Wpf.vswDataGrid _Grid;
        private System.Windows.Controls.TextBlock lbl_Filtre;
        private System.Windows.Controls.ComboBox cbo_Type;
        private ReflexClient.ViewModels.VM_AdminListeRestriction _VM;
        /// <summary>
        /// Becomes true after any successful edit or deactivation and is never reset in this class,
        /// so it records whether anything changed while the window was open.
        /// </summary>
        public bool Flag_Recharger_User;

        public WinAdminListeRestriction(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente, eModuleReflex p_module) : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();
            _Module = p_module;
            // Must run before Traduire_Fenetre and Charger, because it creates lbl_Filtre and
            // cbo_Type, which both of them use.
            Configurer_Fenetre();
            _VM = new VM_AdminListeRestriction(_oBag, p_oBaseCliente);
            DialogService_Abonner(_VM);
            DataContext = _VM;
            pan_ListeStandard.Nom_col_Libelle = ar.a("", 60344);
            pan_ListeStandard.Initialiser(_oBag, p_oBaseCliente, eSchemaTable.TRestrictionEnvUser, null);
            pan_ListeStandard.btn_Dupliquer_est_visible = true;
            pan_ListeStandard.Demande_Action_Liste += Action_Demande_Liste;
            Traduire_Fenetre();
        }

        private void Action_Demande_Liste(object sender, ActionRequestEventArgs e)
        {
            // Add, modify and duplicate share one dialog, which receives the event args to tell
            // them apart; delete deactivates; any other action is ignored.
            switch (e.Action)
            {
                case eActionRequest.MAJ_Ajouter:
                case eActionRequest.MAJ_Modifier:
                case eActionRequest.MAJ_Dupliquer:
                    Modifier_Restriction(e);
                    return;

                case eActionRequest.MAJ_Supprimer:
                    Desactiver_Restriction(e);
                    return;
            }
        }

        private void cbo_Env_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // The guard skips work while the window is still being set up. Charger_Types can
            // replace the type list and reset it to its first item, which can raise
            // cbo_Type_SelectionChanged and refilter the grid.
            if (_Fenetre_est_Initialisee)
            {
                Charger_Types();
            }
        }

        private void cbo_Type_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            if (_Fenetre_est_Initialisee)
            {
                // A null SelectedValue means no type is selected, so filtering is skipped.
                if ((cbo_Type.SelectedValue != null))
                {
                    Grille_Filtrer_Liste();
                }
            }
        }

        private void Modifier_Restriction(ReflexClient.Common.ActionRequestEventArgs p_oArgs)
        {
            DataRowView oVolumeRow = cbo_Env.SelectedItem as DataRowView;
            // Nothing opens without a selected environment, because the detail window is built
            // from that row.
            if ((oVolumeRow == null))
            {
                return;
            }

            // Places the dialog 32 units right of and below this window's corner; for example,
            // Left 100 and Top 50 give 132 and 82.
            System.Windows.Point elementLocation = new System.Windows.Point(Left + 32d, Top + 32d);
            // The two environment columns are cast to byte and string, so the casts throw if the
            // table holds other types.
            WinAdminDetailRestriction oDetail = new WinAdminDetailRestriction(_oBag, _VM.BaseCliente, _Module, (byte)oVolumeRow.Row[ar.a("", 60814)], (string)oVolumeRow.Row[ar.a("", 60745)]);
            oDetail.Left = elementLocation.X;
            oDetail.Top = elementLocation.Y;
            // The dialog gets this window's owner, not this window.
            oDetail.Owner = Owner;
            // The type combo holds KeyValuePair<byte, string> items, so the selected item is
            // passed as that pair.
            oDetail.Charger(p_oArgs, (System.Collections.Generic.KeyValuePair<byte, string>)cbo_Type.SelectedItem);
            var result = oDetail.ShowDialog();
            // ShowDialog returns a nullable bool; only an explicit true reloads the list, and
            // false or null leaves it as it is.
            if (result == true)
            {
                _VM.Charger_vue();
                // After the reload, the row whose id equals the request's selected id, narrowed to
                // short, is selected again.
                Grille_Positionner((short)p_oArgs.Id_Selected);
                Flag_Recharger_User = true;
            }
        }

        private void Desactiver_Restriction(ReflexClient.Common.ActionRequestEventArgs p_oArgs)
        {
            // The view model deactivates the restriction using the selected id and name, and
            // returns true on success. Unlike an edit, no row is selected again afterwards.
            var result = _VM.Action_Desactiver_Restriction(p_oArgs.Id_Selected, p_oArgs.Name_Selected);
            if (result)
            {
                _VM.Charger_vue();
                Flag_Recharger_User = true;
            }
        }

        // ==============================================================================================
        private void Configurer_Fenetre()
        {
            Width = 800;

            pan_Filtre1.Children.Add(lbl_Filtre = new System.Windows.Controls.TextBlock { VerticalAlignment = System.Windows.VerticalAlignment.Center, Margin = new System.Windows.Thickness(0) });
            // The display and value paths come from resources, so they must match the properties
            // of the items that Charger_Types puts in the combo.
            pan_Filtre1.Children.Add(cbo_Type = new System.Windows.Controls.ComboBox { Width = 200, Margin = new System.Windows.Thickness(10, 3, 0, 3), DisplayMemberPath = ar.a("", 58127), SelectedValuePath = ar.a("", 61557) });
            cbo_Type.SelectionChanged += cbo_Type_SelectionChanged;

            // Masquer les informations de la grille
            pan_Description.Visibility = System.Windows.Visibility.Hidden;

            // Rendre visible la liste des environnements
            cbo_Env.Visibility = System.Windows.Visibility.Visible;
            // This cached grid is used for building columns, filtering and selecting rows again.
            _Grid = pan_ListeStandard.Grid;
            bar_boutons.btn_OK_est_Visible = false;
            Id_Table = eSchemaTable.TRestrictionEnvUser;
            // Voir tous les types de restriction, y compris annulés
            chk_voir_annules.Visibility = System.Windows.Visibility.Visible;
        }
        // ==============================================================================================
        private void Traduire_Fenetre()
        {
            eModuleReflex module = _Module;
            if ((module == eModuleReflex.Cubes))
            {
                base.Title = _oLocal.GetText(Asy.IdRes, ar.a("", 63361), ar.a("", 57447));
                lbl_Filtre.Text = _oLocal.GetText(Asy.IdRes, ar.a("", 59540), ar.a("", 59374));
            }
            else if ((module == eModuleReflex.ModuleDossier))
            {
                string sWindowTitle = _oLocal.GetText(Asy.IdRes, ar.a("", 61443), ar.a("", 62448));
                base.Title = sWindowTitle;
                lbl_Filtre.Text = _oLocal.GetText(Asy.IdRes, ar.a("", 59351), ar.a("", 58963));
            }
            else
            {
                // Other modules return here, so the description, checkbox, cancel button and
                // watermark keep their defaults.
                return;
            }

            // The description label is emptied; its panel is hidden in Configurer_Fenetre.
            lbl_description.Content = "";
            chk_voir_annules.Content = _oLocal.GetText(Asy.IdRes, ar.a("", 59418), ar.a("", 59033));
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, ar.a("", 62748), ar.a("", 58134));
            txt_Rechercher.Watermark = _oLocal.GetText(Asy.IdRes, ar.a("", 62896), ar.a("", 58074));

        }
        // ==============================================================================================
        public void Charger()
        {
            // Charger listes déroulantes
            Charger_Types();
            cbo_Env.ItemsSource = _VM.dv_ListeEnv;
            // The first environment is selected by default; Modifier_Restriction relies on a
            // selection being present.
            cbo_Env.SelectedIndex = 0;

            // Charger vue
            _VM.Charger_vue();

            // Charger grille
            Creer_Colonnes();
            // The grid is bound only after its columns are rebuilt, and filtering straight away
            // makes the first display reflect the search text and column filters.
            _Grid.ItemsSource = _VM.dv_Liste;
            Grille_Filtrer_Liste();
        }
        // ==============================================================================================
        private void Charger_Types()
        {
            eModuleReflex module = _Module;
            if ((module == eModuleReflex.ModuleDossier))
            {
                System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<byte, string>> source;
                source = new System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<byte, string>>();
                // Only two types are offered, keyed 1 and 3; the key is the combo's SelectedValue,
                // and the pair goes to the detail window.
                source.Add(new System.Collections.Generic.KeyValuePair<byte, string>(1, _oLocal.GetText(Asy.IdRes, ar.a("", 59514), ar.a("", 63111))));
                source.Add(new System.Collections.Generic.KeyValuePair<byte, string>(3, _oLocal.GetText(Asy.IdRes, ar.a("", 59937), ar.a("", 59483))));
                cbo_Type.ItemsSource = source;
                cbo_Type.SelectedIndex = 0;
            }
            else if ((module == eModuleReflex.Cubes))
            {
                // For Cubes the item source is not changed here; only the selection is reset to
                // the first entry.
                cbo_Type.SelectedIndex = 0;
            }
        }
        // ==============================================================================================
        private void Creer_Colonnes()
        {
            // Clearing first keeps repeated Charger calls from adding the columns twice.
            _Grid.Columns.Clear();
            {
                System.Windows.Controls.DataGridColumn oColonneCoche = _Grid.AddCheckBoxColumn(ar.a("", 57494));
                oColonneCoche.Header = _oLocal.GetText(Asy.IdRes, ar.a("", 57437), ar.a("", 59771));
                oColonneCoche.Width = new System.Windows.Controls.DataGridLength(50, System.Windows.Controls.DataGridLengthUnitType.Auto);
            }
            {
                System.Windows.Controls.DataGridColumn oColonneTexte = _Grid.AddTextColumn(ar.a("", 62977));
                oColonneTexte.Header = _oLocal.GetText(Asy.IdRes, ar.a("", 59123), ar.a("", 61009));
                // The star unit lets the text column take the width the checkbox column leaves.
                oColonneTexte.Width = new System.Windows.Controls.DataGridLength(50, System.Windows.Controls.DataGridLengthUnitType.Star);
            }
        }
        // ==============================================================================================
        protected override void Grille_Filtrer_Liste()
        {
            string sLocalExpression = "";
            // Only a syntax error in the grid's column filter turns this off; the error then
            // clears every filter, the search included.
            bool bAppliquerFiltre = true;

            var dsListeRestriction = _VM.ds_Liste;
            // With no data the method returns without touching RowFilter, so any earlier filter
            // stays in place.
            if (dsListeRestriction == null || dsListeRestriction.Tables.Count == 0 || dsListeRestriction.Tables[0].Columns.Count == 0 || dsListeRestriction.Tables[0].Rows.Count == 0) return;

            if (bAppliquerFiltre)
            {
                // The search filter and the grid's column filter are combined with SqlTools.addAnd
                // into one DataView expression.
                SqlTools.addAnd(ref sLocalExpression, Construire_Filtre());
            }

            if (bAppliquerFiltre)
            {
                _Grid.BuildFilter();
                if (!_Grid.SyntaxError)
                {
                    SqlTools.addAnd(ref sLocalExpression, _Grid.FilterExpression);
                }
                else
                {
                    bAppliquerFiltre = false;
                    _VM.dv_Liste.RowFilter = "";
                }
            }

            if (bAppliquerFiltre)
            {
                try
                {
                    // Comparisons in the expression ignore case for the whole underlying table.
                    _VM.dv_Liste.Table.CaseSensitive = false;
                    _VM.dv_Liste.RowFilter = sLocalExpression;
                }
                catch
                {
                    // An invalid combined expression makes RowFilter throw; the filter is then
                    // cleared, so every row is shown.
                    _VM.dv_Liste.RowFilter = "";
                }
            }
        }

        /// <summary>Filtre de la recherche saisie (soundex), comme les autres listes d'administration</summary>
        private string Construire_Filtre()
        {
            // The rank flag is set from the search text before the soundex filter is built from
            // the same text.
            _flag_Afficher_rang = _oSoundex.InitSearchRank(txt_Rechercher.Text);
            return _VM.Construire_Filtre_soundex(_oSoundex, txt_Rechercher.Text);
        }

        protected void Grille_Positionner(short p_id_restriction)
        {
            try
            {
                // The first row whose id column equals the id is selected, and null clears the
                // selection. If Field<short> throws because of a different column type or DBNull,
                // the error is swallowed and the selection is left unchanged.
                DataRowView oItem = _VM.dv_Liste.Cast<DataRowView>().FirstOrDefault(oRow => oRow.Row.Field<short>(ar.a("", 59854)) == p_id_restriction);

                _Grid.SelectedItem = oItem;
            }
            catch
            { }
        }
    }
}
