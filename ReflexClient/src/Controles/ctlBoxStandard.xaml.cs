/*
 * A user control that frames arbitrary content given through Contenu and offers an add button,
 * whose visibility and icon are dependency properties and whose click is re-raised as
 * AddButtonClick. Clicking the control gives it keyboard focus when it is focusable. The border
 * turns black while it holds focus and goes back to the GrayBrush3 application resource when focus
 * leaves.
 */
using ReflexClient.Fenetres;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using MahApps.Metro.IconPacks;
namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlBoxStandard.xaml
    /// </summary>
    public partial class ctlBoxStandard : UserControl
    {
        /// <summary>
        /// Contenu defaults to null and binds two-way by default, so a binding set in markup writes
        /// changes back to its source without Mode=TwoWay.
        /// </summary>
        public static readonly DependencyProperty ContenuProperty = DependencyProperty.Register("Contenu", typeof(object), typeof(ctlBoxStandard), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// Defaults to false and, like the other properties here, binds two-way by default.
        /// </summary>
        public static readonly DependencyProperty btn_Ajouter_est_VisibleProperty = DependencyProperty.Register("btn_Ajouter_est_Visible", typeof(bool), typeof(ctlBoxStandard), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// The registered default is null; the constructor replaces it on each instance with a plus
        /// icon.
        /// </summary>
        public static readonly DependencyProperty AddIconProperty = DependencyProperty.Register("AddIcon", typeof(object), typeof(ctlBoxStandard), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public ctlBoxStandard()
        {
            InitializeComponent();

            // A fresh Canvas with a 12x12 plus icon is built per instance because a visual element
            // can have only one parent, so it cannot serve as a shared static default. A value set
            // in markup on the control is applied after the constructor and replaces it.
            AddIcon = new Canvas() { Children = { new PackIconMaterial() { Kind = PackIconMaterialKind.Plus, Width = 12, Height = 12 } } };
        }

        [System.ComponentModel.Description("Contenu")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public object Contenu
        {
            get { return GetValue(ContenuProperty); }
            set { SetValue(ContenuProperty, value); }
        }
        [System.ComponentModel.Description("btn_Ajouter_est_Visible")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool btn_Ajouter_est_Visible
        {
            get { return (bool)GetValue(btn_Ajouter_est_VisibleProperty); }
            set { SetValue(btn_Ajouter_est_VisibleProperty, value); }
        }
        [System.ComponentModel.Description("AddIcon")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public object AddIcon
        {
            get { return GetValue(AddIconProperty); }
            set { SetValue(AddIconProperty, value); }
        }

        #region "Events"
        private void MainControl_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Focus is requested only when Focusable is true; the as-cast yields null when the
            // sender is not a UserControl.
            if (Focusable)
                Keyboard.Focus(sender as UserControl);
        }
        private void MainControl_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // A black border shows that the control holds keyboard focus.
            BorderBrush = Brushes.Black;
        }
        private void MainControl_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // The as-cast yields null for a missing resource or one that is not a Brush, and the
            // current border is then kept instead of failing.
            Brush brush = Application.Current.Resources["GrayBrush3"] as Brush;
            if (brush != null)
                BorderBrush = brush;

        }
        /// <summary>
        /// Gère le click sur le bouton "Ajouter"
        /// </summary>
        private void btn_ajouter_Click(object sender, RoutedEventArgs e)
        {
            // The null check skips raising the event when nothing is subscribed; the routed args
            // are passed as plain EventArgs, with this control as sender.
            if (AddButtonClick != null)
                AddButtonClick(this, e);
        }
        /// <summary>
        /// Définit un événement appelé lorsqu'on appuie sur le bouton Add (+)
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public event System.EventHandler AddButtonClick;
        #endregion
    }
}
