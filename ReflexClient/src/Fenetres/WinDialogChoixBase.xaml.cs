/*
 * Shows a list of databases from a DataTable and preselects the one saved as the user's last base.
 * On OK or a double-click, it stores the chosen Id, prefixed with a fixed label, in Nom_base and
 * sets DialogResult to true. Charger must be called after construction to fill the list. The
 * prefix is removed when matching the saved value and added back when the choice is stored, so
 * both sides use the same format.
 */
using System.Data;
using System.Windows;
using System.Windows.Input;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// WinDialogChoixBase.xaml の相互作用ロジック
    /// </summary>

    public partial class WinDialogChoixBase : WindowBase
    {

        /// <summary>
        /// Sorted view over the table given to Charger, kept so Find can locate the saved base by
        /// Id.
        /// </summary>
        private DataView _dwBase;
        public string _Nom_base = "";

        public WinDialogChoixBase(Common.claBag p_oBag)
            : base(p_oBag)
        {
            InitializeComponent();
            Initialiser();
        }

        // Préfixe des bases dans le registre (voir claRfxSession.Charger_Liste_Bases)
        private const string cPrefixe_Base = @"Pour la base courante :";

        /// <summary>Textes de la fenêtre et colonnes de la liste des bases (Id, Nom, Commentaire)</summary>
        private void Initialiser()
        {
            this.Title = _oLocal.GetText(Asy.IdRes, "Titre_ChoixBase", "Choix de la base", new string[] { });
            lbl_description.Content = _oLocal.GetText(Asy.IdRes, "Msg_ChoixBase", "Choisissez la base de données :", new string[] { });
            btn_OK.Content = _oLocal.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_OK");

            col_Colonne1.Header = _oLocal.GetText(Asy.IdRes, "Col_Base", "Base", new string[] { });
            col_Colonne1.DisplayMemberBinding = new System.Windows.Data.Binding("Id");
            col_Colonne2.Header = _oLocal.GetText(Asy.IdRes, "Col_Nom", "Nom", new string[] { });
            col_Colonne2.DisplayMemberBinding = new System.Windows.Data.Binding("Nom");
            col_Colonne3.Header = _oLocal.GetText(Asy.IdRes, "Col_Commentaire", "Commentaire", new string[] { });
            col_Colonne3.DisplayMemberBinding = new System.Windows.Data.Binding("Commentaire");
        }

        public void Charger(DataTable p_dtBase)
        {
            int Position = 0;

            _dwBase = new DataView(p_dtBase);
            lvw_bases.ItemsSource = _dwBase;
            // Find searches on the sort key, so the view must be sorted by Id before Find is
            // called. The ListView displays this same sorted view, so the index Find returns
            // matches SelectedIndex.
            _dwBase.Sort = "Id";


            // The first row is the default selection and stays selected when no saved base
            // matches.
            lvw_bases.SelectedIndex = Position;

            _Nom_base = _oBag.UserGlobalSettings.Lastbase;

            if (_Nom_base.Length > 0)
            {
                // For example, a saved value of "Pour la base courante :X" leads to Find("X"). A
                // saved value without the prefix, or an Id not in the view, gives -1 and leaves
                // row 0 selected.
                int IndexBase = _Nom_base.StartsWith(cPrefixe_Base) ? _dwBase.Find(_Nom_base.Substring(cPrefixe_Base.Length)) : -1;
                if (IndexBase > -1)
                {
                    lvw_bases.SelectedIndex = IndexBase;
                    lvw_bases.ScrollIntoView(lvw_bases.SelectedItem);
                }
            }

        }

        public string Nom_base
        {
            get { return _Nom_base; }
        }


        private void BaseWindow_Loaded(object sender, RoutedEventArgs e)
        {
            btn_OK.Focus();
        }

        private void lvw_bases_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // A double-click reuses the OK path, so it does nothing when no row is selected.
            this.btn_OK_Click(sender, new RoutedEventArgs());
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            DataRowView selRow = lvw_bases.SelectedItem as DataRowView;
            if (selRow != null)
            {
                // Stored in the prefixed form that Charger expects to find in Lastbase the next
                // time.
                _Nom_base = cPrefixe_Base + selRow.Row["Id"].ToString();
                this.DialogResult = true;
                this.Close();
            }
        }

        private void Border_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Lets the user drag the window by its border.
            if (e.ChangedButton == MouseButton.Left) this.DragMove();
        }
    }
}
