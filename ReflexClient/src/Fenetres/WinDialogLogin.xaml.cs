/*
 * Login dialog in which the caller sets Login, Password, Message and SansSynchro, then calls
 * Charger, or Charger_Mode_VSW for a fixed administrator account, before showing it. On OK, the
 * entered values are copied back into the same properties and DialogResult becomes true. These
 * properties serve as both input and output, so they hold the user's entries only after a true
 * result. An empty or whitespace login keeps the dialog open and shows a message.
 */
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// WinDialogLogin.xaml の相互作用ロジック
    /// </summary>
    public partial class WinDialogLogin : WindowBase
    {
        private string _Login = "";
        private string _Password = "";
        private string _Message = "";
        private bool _sans_synchro = false;

        public string Login { get { return _Login; } set { _Login = value; } }
        public string Password { get { return _Password; } set { _Password = value; } }
        public string Message { get { return _Message; } set { _Message = value; } }
        public bool SansSynchro { get { return _sans_synchro; } set { _sans_synchro = value; } }

        public WinDialogLogin(Common.claBag p_oBag)
            : base(p_oBag)
        {
            InitializeComponent();
            Initialiser();

        }

        private void Initialiser()
        {
            this.Title = _oLocal.GetText(Asy.IdRes, "Titre", "Some date");

            lbl_Login.Content = _oLocal.GetText(Asy.IdRes, "lblident", "Identifiant");
            lbl_Password.Content = _oLocal.GetText(Asy.IdRes, "lblpasse", "Mot de passe");
            btn_OK.Content = _oLocal.GetText(Asy.IdRes, "btnok", "OK");
            chk_SansSynchro.Content = _oLocal.GetText(Asy.IdRes, "Lchksans", "Synchroniser tous les schémas");
        }

        public void Charger()
        {
            txt_Message.Text = Message;
            txt_Login.Text = Login;
            chk_SansSynchro.IsChecked = SansSynchro;
            // In this mode the cancel button is hidden, so OK is the only button that closes the
            // dialog with a result.
            btn_Cancel.Visibility = Visibility.Collapsed;
            txt_Password.Password = Password;
        }

        public void Charger_Mode_VSW()
        {
            txt_Message.Text = "A telecharger et applique ?";
            chk_SansSynchro.IsChecked = false;

            // The login is fixed and its field and label are hidden, so the non-empty check in
            // btn_OK_Click passes and only the password is asked for. The cancel button stays
            // visible with new text.
            Login = "Administrateur";

            txt_Login.Text = "Administrateur";
            txt_Login.Visibility = Visibility.Collapsed;
            exp_options.Visibility = Visibility.Collapsed;
            btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "BAGRechercher", "Rechercher");
            lbl_Login.Visibility = Visibility.Collapsed;
            txt_Password.Password = "";
            btn_OK.Content = "OK";

        }

        private void BaseWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Focus goes to the password field when a login is prefilled but no password is;
            // otherwise it goes to the login field.
            if (Login.Length > 0 && Password.Length == 0)
            { txt_Password.Focus(); return; }
            txt_Login.Focus();
        }

        private void Grid_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Lets the user drag the window by clicking anywhere on the grid.
            if (e.ChangedButton == MouseButton.Left) this.DragMove();

        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // The check reads the text box rather than the Login property, so a prefilled box also
            // satisfies it.
            if (string.IsNullOrWhiteSpace(txt_Login.Text))
            {
                string strMessageErreur = _oLocal.GetText(Asy.IdRes, "connexionNom", "Connexion Administrateur");
                DialogService.MessageBox_Show(strMessageErreur, "");
                txt_Login.Focus();
                return;
            }

            Login = txt_Login.Text;
            Password = txt_Password.Password;
            // IsChecked is a nullable bool, and comparing it to true turns null into false.
            SansSynchro = chk_SansSynchro.IsChecked == true; // ca rend les valeur explicite

            DialogResult = true;
            Close();
            return;
        }
    }
}
