using System.Windows;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Shown once after the application was updated: the new version and a button opening the
    /// update notes (the documentation menu's file).
    /// </summary>
    public partial class WinMajPlusInfos : WindowBase
    {
        public WinMajPlusInfos(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            Title = _oLocal.GetText(Asy.IdRes, "WinMajPlusInfos_Titre", "Mise à jour");
            txt_Titre.Text = _oLocal.GetText(Asy.IdRes, "WinMajPlusInfos_Message", "L'application a été mise à jour.");
            txt_Version.Text = _oLocal.GetText(Asy.IdRes, "Version", "Version") + " " + claGlobalInfo.Version_Produit;
            btn_Notes_Maj.Content = _oLocal.GetText(Asy.IdRes, 58978, "Update Report", new string[] { });
            btn_Fermer.Content = _oLocal.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_OK", "OK");
        }

        /// <summary>Shows the window over p_Parent, as a dialog when p_Modal.</summary>
        public void f_Afficher(bool p_Modal, Window p_Parent = null)
        {
            if (p_Parent != null && p_Parent.IsLoaded) Owner = p_Parent;
            else WindowStartupLocation = WindowStartupLocation.CenterScreen;

            if (p_Modal) ShowDialog();
            else Show();
        }

        private void btn_Notes_Maj_Click(object sender, RoutedEventArgs e)
        {
            _oDialogService.Start_Process_File(2125, true);
        }

        private void btn_Fermer_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
    }
}
