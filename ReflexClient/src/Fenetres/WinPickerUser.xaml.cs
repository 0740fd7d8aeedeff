/*
 * A dialog that lists either users or groups from a caller-supplied dataset in a grid, and lets
 * the caller read back the chosen rows afterwards. The caller sets ds_ListeGroupeUser,
 * SelectionMultiplePermise and User_NR_Visible, then calls Charger, which builds the columns,
 * binds a DataView over groupes_et_users and applies the first filter. The radio buttons and the
 * grid's column filters rebuild that view's RowFilter. In multiple mode, clicking a row flips its
 * "selected" value, and the column's header filter sets that value on every visible row. OK closes
 * the dialog with DialogResult true.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.Common;
using ReflexClient.Controles;

namespace ReflexClient.Fenetres
{
    public partial class WinPickerUser : WindowBase
    {
        /// <summary>
        /// This view is the grid's ItemsSource, and AppliquerFiltre rewrites its RowFilter and
        /// Sort. It stays null until Charger has run.
        /// </summary>
        private DataView dv_Liste;
        private vswDataGridTextColumn col_Nom;
        /// <summary>
        /// This column is created only when multiple selection is allowed, yet
        /// AppliquerSelectionFiltre reads it with no null check.
        /// </summary>
        private vswDataGridCheckBoxColumn col_Selection;
        private dsGroupeUser2 m_dsListeGroupeUser;
        private bool m_SelectionMultiplePermise;
        /// <summary>
        /// When this is false, the user list is narrowed to rows where var = 0.
        /// </summary>
        private bool m_UserNRVisible;

        public WinPickerUser(claBag p_oBag) : base(p_oBag)
        {
            InitializeComponent();
            Traduire();
        }

        public dsGroupeUser2 ds_ListeGroupeUser
        {
            get
            {
                return m_dsListeGroupeUser;
            }
            set
            {
                m_dsListeGroupeUser = value;
            }
        }

        public bool SelectionMultiplePermise
        {
            get
            {
                return m_SelectionMultiplePermise;
            }
            set
            {
                m_SelectionMultiplePermise = value;
            }
        }

        public bool User_NR_Visible
        {
            get
            {
                return m_UserNRVisible;
            }
            set
            {
                m_UserNRVisible = value;
            }
        }

        private void rad_Type_Checked(object sender, RoutedEventArgs e)
        {
            if (_Fenetre_est_Initialisee)
            {
                AppliquerFiltre();
            }
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = new bool?(true);
            Close();
        }

        private void _Grid_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (m_SelectionMultiplePermise)
            {
                DataGridCellInfo currentCell = _Grid.CurrentCell;
                DataRowView dataRowView = currentCell.Item as DataRowView;
                if (dataRowView != null)
                {
                    // Because multiple mode sorts on "selected desc", flipping the value makes the
                    // view re-sort, so the row can move to the top of the list or away from it.
                    dataRowView.Row["selected"] = !(bool)dataRowView.Row["selected"];
                }
            }
        }

        protected virtual void _Grid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Only a double-click over a row confirms the dialog, so double-clicks on headers or
            // empty space are ignored.
            if (_Grid.IsMouseOverRow(e))
            {
                btn_OK_Click(sender, new RoutedEventArgs());
            }
        }

        private void _Grid_FilterChanged(object sender, EventArgs e)
        {
            if (_Fenetre_est_Initialisee)
            {
                AppliquerFiltre();
            }
        }

        private void _Grid_FullSelectionChanged(object sender, EventArgs e)
        {
            if (_Fenetre_est_Initialisee)
            {
                AppliquerSelectionFiltre();
            }
        }

        private void Traduire()
        {
            Title = "";
            rad_User.Content = _oLocal.GetText(Asy.IdRes, "User", "User", new string[0]);
            rad_Groupe.Content = _oLocal.GetText(Asy.IdRes, "Groupe_de_Users", "Groupe_de_Users", new string[0]);
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Terminé", "Terminé", new string[0]);
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "undocmd_7", "undocmd_7", new string[0]);
        }

        public void Charger()
        {
            lbl_description.Content = _oLocal.GetText(Asy.IdRes, "Cliquez_sur", "Cliquez_sur", new string[0]);
            rad_User.IsChecked = true;
            if (m_SelectionMultiplePermise)
            {
                // Extended lets several rows be highlighted at once, while single mode keeps the
                // grid's default selection mode.
                _Grid.SelectionMode = DataGridSelectionMode.Extended;
            }
            InitialiserColonnes();
            Lier_Liste();
            AppliquerFiltre();
        }

        /// <summary>Les groupes et utilisateurs fournis (ds_ListeGroupeUser) dans la grille</summary>
        private void Lier_Liste()
        {
            dv_Liste = new DataView(m_dsListeGroupeUser.groupes_et_users);
            _Grid.ItemsSource = dv_Liste;
        }

        private void InitialiserColonnes()
        {
            // Clearing the columns first keeps repeated calls to Charger from adding duplicate
            // columns.
            _Grid.Columns.Clear();
            if (m_SelectionMultiplePermise)
            {
                col_Selection = _Grid.AddCheckBoxColumn("selected");
                col_Selection.Header = "";
                col_Selection.MinWidth = 30.0;
                col_Selection.IsSelectColumn = true;
                col_Selection.SetFormat(false);
            }
            col_Nom = _Grid.AddTextColumn("Name");
            col_Nom.SetFormat(eVswDataType.EString, "*");
            col_Nom.Width = new DataGridLength(1.0, DataGridLengthUnitType.Star);
            col_Nom.MinWidth = 250.0;
        }

        /// <summary>
        /// Application de tri, de recherche textuelle et de filtre sur la source de données de la Grid
        /// </summary>
        private void AppliquerFiltre()
        {
            string filter = default(string);
            if (rad_User.IsChecked == true)
            {
                col_Nom.Header = _oLocal.GetText(Asy.IdRes, "Utilisateurs", "Utilisateurs", new string[0]);
                // objType is compared as quoted text. The byte formats as '1' for users, and the
                // group branch below uses '2'.
                filter = string.Format("objType = '{0}'", (byte)1);
                if (!m_UserNRVisible)
                {
                    SqlTools.addAnd(ref filter, "var = 0");
                }
            }
            else
            {
                col_Nom.Header = _oLocal.GetText(Asy.IdRes, "Groupes", "Groupes", new string[0]);
                filter = string.Format("objType = '{0}'", (byte)2);
            }
            // The current selection is dropped before the filter changes, because rows that were
            // selected may no longer be visible.
            _Grid.UnselectAll();
            _Grid.BuildFilter();
            // The grid's own filter expression is appended only when it parsed without error, so
            // bad filter text is ignored instead of breaking the whole expression.
            if (!_Grid.SyntaxError)
            {
                SqlTools.addAnd(ref filter, _Grid.FilterExpression);
            }
            try
            {
                dv_Liste.RowFilter = filter;
            }
            catch
            {
                // If the combined filter still throws, "0 = 1" matches no row, so the view comes
                // up empty instead of keeping its old filter.
                dv_Liste.RowFilter = "0 = 1";
            }
            if (m_SelectionMultiplePermise)
            {
                // Rows with selected set to true sort before unchecked rows, and each group is
                // then ordered by Name.
                dv_Liste.Sort = "selected desc, Name";
            }
            else
            {
                dv_Liste.Sort = "Name";
            }
            if (dv_Liste.Count > 0)
            {
                // After filtering, the first visible row becomes current whenever any row remains.
                _Grid.SelectedIndex = 0;
            }
        }

        private void AppliquerSelectionFiltre()
        {
            bool flag;
            // FilterIsChecked has three states. When it is null, the header filter is cleared and
            // the existing flags are left untouched.
            if (col_Selection.FilterIsChecked == true)
            {
                flag = true;
            }
            else if (col_Selection.FilterIsChecked == false)
            {
                flag = false;
            }
            else
            {
                return;
            }
            // Only rows that pass the current RowFilter are enumerated. For example, while groups
            // are shown, checking the header sets selected on every visible group, and users keep
            // their own flags.
            foreach (DataRowView rowView in dv_Liste)
            {
                ((dsGroupeUser2.groupes_et_usersRow)rowView.Row).selected = flag;
            }
        }
    }
}
