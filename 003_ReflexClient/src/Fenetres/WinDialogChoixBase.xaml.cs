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

        private DataView _dwBase;
        public string _Nom_base = "";

        public WinDialogChoixBase(Common.claBag p_oBag)
            : base(p_oBag)
        {
            InitializeComponent();
            Initialiser();
        }

        public void Charger(DataTable p_dtBase)
        {
            int Position = 0;

            _dwBase = new DataView(p_dtBase);
            lvw_bases.ItemsSource = _dwBase;
            _dwBase.Sort = "";


            lvw_bases.SelectedIndex = Position;

            _Nom_base = _oBag.UserGlobalSettings.Lastbase;

            if (_Nom_base.Length > 0)
            {
                int IndexBase = _dwBase.Find(_Nom_base.Substring("B##".Length));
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
            this.btn_OK_Click(sender, new RoutedEventArgs());
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            DataRowView selRow = lvw_bases.SelectedItem as DataRowView;
            if (selRow != null)
            {
                _Nom_base = "B##" + selRow.Row["BASE_NOM"].ToString();
                this.DialogResult = true;
                this.Close();
            }
        }

        private void Border_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left) this.DragMove();
        }
    }
}
