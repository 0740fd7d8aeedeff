/*
 * Code-behind for a popup menu. It exposes three Visibility dependency properties, all defaulting
 * to Visible, and handles menu clicks: opening a version-specific news page and the user guide
 * from the Ressources folder, showing an update-info window, applying a chosen theme or accent
 * colour, and opening a website. Each handler except the style one casts ParentWindow to
 * WindowBase, so the popup must be hosted in one, or the cast throws InvalidCastException.
 */
using ReflexClient.Fenetres;
using System;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Controles
{
    /// <summary>
    ///  control menu principal
    /// </summary>
    public partial class ctlPopupMenu : MetroBasePopup
    {
        /// <summary>
        /// Registered with a default of Visible, so the value stays Visible until a setter, binding
        /// or style changes it. The same pattern repeats for the theme and accent-colour
        /// properties.
        /// </summary>
        public static readonly DependencyProperty DocVisibilityProperty = DependencyProperty.Register("DocVisibility", typeof(Visibility), typeof(ctlPopupMenu), new UIPropertyMetadata(Visibility.Visible, DocVisibilityPropertyChangedCallback));
        /// <summary>
        /// visibility documentation
        /// </summary>
        [System.ComponentModel.Description("DocVisibility")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]

        public Visibility DocVisibility
        {
            // Goes through the dependency property system rather than a backing field, so bindings
            // and styles reach the same value.
            get { return (Visibility)GetValue(DocVisibilityProperty); }
            set { SetValue(DocVisibilityProperty, value); }
        }

        private static void DocVisibilityPropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {

        }

        public static readonly DependencyProperty ThemesVisibilityProperty = DependencyProperty.Register("ThemesVisibility", typeof(Visibility), typeof(ctlPopupMenu), new UIPropertyMetadata(Visibility.Visible, ThemesVisibilityPropertyChangedCallback));
        /// <summary>
        /// visibility theme
        /// </summary>
        [System.ComponentModel.Description("ThemesVisibility")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]

        public Visibility ThemesVisibility
        {
            get { return (Visibility)GetValue(ThemesVisibilityProperty); }
            set { SetValue(ThemesVisibilityProperty, value); }
        }

        private static void ThemesVisibilityPropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {

        }

        public static readonly DependencyProperty AccentColorsVisibilityProperty = DependencyProperty.Register("AccentColorsVisibility", typeof(Visibility), typeof(ctlPopupMenu), new UIPropertyMetadata(Visibility.Visible, AccentColorsVisibilityPropertyChangedCallback));
        /// <summary>
        /// visibilité accent colors
        /// </summary>
        [System.ComponentModel.Description("AccentColorsVisibility")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]

        public Visibility AccentColorsVisibility
        {
            get { return (Visibility)GetValue(AccentColorsVisibilityProperty); }
            set { SetValue(AccentColorsVisibilityProperty, value); }
        }

        private static void AccentColorsVisibilityPropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {

        }
        
        /// <summary>
        /// constructeur
        /// </summary>
        public ctlPopupMenu()
        {
            this.InitializeComponent();
        }

        private void mnu_Nouveautes_Click(object sender, RoutedEventArgs e)
        {
            // The executing assembly is the one that contains this control, so its version picks
            // the news page.
            var assembly = System.Reflection.Assembly.GetExecutingAssembly();
            string filename = string.Format("Nouveau_v{0}.{1}.html", assembly.GetName().Version.Major, assembly.GetName().Version.Minor);
            ((WindowBase)this.ParentWindow).DialogService.Start_Process_File($@"{AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/')}\Ressources\{filename}", true);
        }

        private void mnu_Notes_Maj_Click(object sender, RoutedEventArgs e)
        {
            // The parent window's Bag and BaseCliente are handed to the new window, and the parent
            // is passed as its owner when it is shown.
            WindowBase Win = (WindowBase)ParentWindow;
            WinMajPlusInfos cw_win = new WinMajPlusInfos(Win.Bag, Win.BaseCliente);
            cw_win.f_Afficher(true, Win);
        }

        private void mnu_Doc_Utilisateur_Click(object sender, RoutedEventArgs e)
        {
            ((WindowBase)this.ParentWindow).DialogService.Start_Process_File($@"{AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/')}\Ressources\ReflexInfo.html", true);
        }

        /// <summary>
        /// DataContext holds either a theme item or a colour item. Each `as` cast yields null for
        /// the other type, so at most one ChangeAction runs, and a null action is skipped.
        /// </summary>
        private void mnu_Style_Click(object sender, RoutedEventArgs e)
        {
            // Thème ou couleur d'accent choisi : l'appliquer
            object oChoix = ((FrameworkElement)sender).DataContext;
            (oChoix as CalreVo.Wpf.Metro.MetroThemeMenuData)?.ChangeAction?.Invoke();
            (oChoix as CalreVo.Wpf.Metro.MetroColorMenuData)?.ChangeAction?.Invoke();
        }

        /// <summary>
        /// Launched through the parent window's dialog service, like the file-opening handlers.
        /// </summary>
        private void mnu_SiteWeb_Click(object sender, RoutedEventArgs e)
        {
            ((WindowBase)this.ParentWindow).DialogService.Start_Process(@"http://www.software-vendor.example");
        }
    }
}
