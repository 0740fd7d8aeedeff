/*
 * A drop-down panel that a ToggleButton opens and closes by animating its MaxHeight, and that
 * places itself horizontally under that button when it opens. Basculer_Ouvert_Ferme stores the
 * button and, only while opening, raises the _enPositionnement flag around a forced layout;
 * OnRender reads that flag, the button and ParentWindow to choose the alignment, margin and
 * AnchorOffset. The two animations' Completed handlers then set the resting state: a large
 * MaxHeight after opening, hidden after closing. Fermer and FermerAvecMouseOverPopup uncheck the
 * button and hide the panel at once, without animation.
 */
namespace CalreVo.Wpf
{
    #region USING

    using System;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Media;
    using System.Windows.Media.Animation;

    #endregion

    #region CLASSE MetroBasePopup

    public class MetroBasePopup : UserControl
    {
        #region PROPERTY_DEPENDANCE

        /// <summary>
        /// Defaults to 7 until OnRender sets it to the horizontal distance from the panel's left
        /// edge to the centre of the button.
        /// </summary>
        public static readonly DependencyProperty AnchorOffsetProperty = DependencyProperty.Register(nameof(AnchorOffset), typeof(int), typeof(MetroBasePopup), new FrameworkPropertyMetadata(7, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnAnchorOffsetChanged));
        public static readonly DependencyProperty AnchorVisibilityProperty = DependencyProperty.Register(nameof(AnchorVisibility), typeof(Visibility), typeof(MetroBasePopup), new FrameworkPropertyMetadata(Visibility.Visible, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnAnchorVisibilityChanged));

        #endregion PROPERTY_DEPENDANCE

        #region MEMBRE PRIVE

        // ATTRIBUTS
        DoubleAnimation _animOuverture, _animFermeture;
        private ToggleButton _btn;
        bool _enPositionnement;
        private Window _parentWindow;

        #endregion MEMBRE PRIVE

        #region CONSTRUCTEUR

        /// <summary>
        /// Starts hidden and top-aligned; both animations target MaxHeight and use
        /// FillBehavior.Stop, so at the end of each one MaxHeight falls back to its local value,
        /// which the Completed handlers set.
        /// </summary>
        public MetroBasePopup()
        {
            this.Visibility = Visibility.Hidden;
            this.VerticalAlignment = VerticalAlignment.Top;

            _animOuverture = new DoubleAnimation();
            _animOuverture.From = 0;
            _animOuverture.To = 400;
            _animOuverture.DecelerationRatio = 0.33;
            _animOuverture.Duration = TimeSpan.FromSeconds(0.33);
            _animOuverture.AutoReverse = false;
            _animOuverture.FillBehavior = FillBehavior.Stop;
            _animOuverture.Completed += AnimationOuverture_Completed;

            _animFermeture = new DoubleAnimation();
            // ActualHeight is still 0 here; Basculer_Ouvert_Ferme sets From again before each
            // close.
            _animFermeture.From = this.ActualHeight;
            _animFermeture.To = 0;
            _animFermeture.AccelerationRatio = 0.33;
            _animFermeture.Duration = TimeSpan.FromSeconds(0.33);
            _animFermeture.AutoReverse = false;
            _animFermeture.FillBehavior = FillBehavior.Stop;
            _animFermeture.Completed += AnimationFermeture_Completed;
        }

        #endregion CONSTRUCTEUR

        #region PROPRIETE

        public Window ParentWindow
        {
            get
            {
                // The window is looked up on first use and kept; while GetWindow finds none, each
                // later read tries again.
                if (_parentWindow == null)
                {
                    _parentWindow = Window.GetWindow(this);
                }
                return _parentWindow;
            }
            set { _parentWindow = value; }
        }

        /// <summary>
        /// Offset de placement de l'ancre
        /// </summary>
        [Description("Offset de placement de l'ancre")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int AnchorOffset
        {
            get { return (int)GetValue(AnchorOffsetProperty); }
            set { SetValue(AnchorOffsetProperty, value); }
        }

        private static void OnAnchorOffsetChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Visibilité de l'ancre
        /// </summary>
        [Description("Visibilité de l'ancre")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Visibility AnchorVisibility
        {
            get { return (Visibility)GetValue(AnchorVisibilityProperty); }
            set { SetValue(AnchorVisibilityProperty, value); }
        }

        private static void OnAnchorVisibilityChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }

        #endregion PROPRIETE

        #region METHODE PUBLIQUE

        /// <summary>
        /// The button's IsChecked state chooses the direction, so it must already hold its new
        /// value when this is called.
        /// </summary>
        public void Basculer_Ouvert_Ferme(ToggleButton p_btn)
        {
            _btn = p_btn;
            // BASCULE MENU
            if (p_btn.IsChecked == true)
            {
                // MaxHeight 0 keeps the panel collapsed while it is made visible for layout, and
                // the flag lets OnRender place it during the forced UpdateLayout; it is cleared
                // before the animation so later renders leave the placement alone.
                _enPositionnement = true;
                this.MaxHeight = 0;
                this.Visibility = Visibility.Visible;
                this.UpdateLayout();
                _enPositionnement = false;
                // The animation grows to 400 whatever the content height; taller content only
                // shows fully when the Completed handler raises MaxHeight.
                this.BeginAnimation(MaxHeightProperty, _animOuverture);
            }
            else
            {
                _animFermeture.From = this.ActualHeight;
                this.BeginAnimation(MaxHeightProperty, _animFermeture);
            }
        }

        /// <summary>
        /// Closes only when the button is checked and the pointer is over neither the panel nor the
        /// button.
        /// </summary>
        public void Fermer(ToggleButton p_btn)
        {
            if (p_btn.IsChecked != true)
            {
                return;
            }
            if (this.IsMouseOver == true)
            {
                return;
            }
            if (p_btn.IsMouseOver == false)
            {
                p_btn.IsChecked = false;
                this.Visibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// Same close without the pointer checks.
        /// </summary>
        public void FermerAvecMouseOverPopup(ToggleButton p_btn)
        {
            if (p_btn.IsChecked == true)
            {
                p_btn.IsChecked = false;
                this.Visibility = Visibility.Hidden;
            }
        }

        #endregion METHODE PUBLIQUE

        #region METHODE PROTEGE

        protected override void OnRender(DrawingContext dc)
        {
            base.OnRender(dc);        // on appelle la méthode de base
            // Placement runs only while Basculer_Ouvert_Ferme holds the flag, and only if the
            // panel is visible and a button is known.
            if (_enPositionnement == false)
            {
                return;
            }

            if (this.Visibility == Visibility.Hidden)
            {
                return;
            }
            if (_btn == null)
            {
                return;
            }

            Point p = WpfHelper.GetLocation(_btn, ParentWindow);
            double demiLargeurBouton = _btn.ActualWidth / 2;
            double largeurDispo = ParentWindow.ActualWidth - this.ActualWidth;
            double xBouton = p.X;
            // Example: window width 800 and panel width 300 give 500; a button at x 120 and 40
            // wide gives left alignment, margin 120 and AnchorOffset 20. With the button at x 600
            // the panel is aligned right instead.
            if (largeurDispo > xBouton)
            {
                this.HorizontalAlignment = HorizontalAlignment.Left;
                this.Margin = new Thickness(xBouton, 0, 0, 0);
                this.AnchorOffset = (int)demiLargeurBouton;
            }
            else
            {
                this.HorizontalAlignment = HorizontalAlignment.Right;
                this.Margin = new Thickness(0);
                // Offset measured from the panel's own position: with the panel at x 500, the
                // button at x 600 and half-width 20, it is 120.
                this.AnchorOffset = (int)(xBouton - WpfHelper.GetLocation(this, ParentWindow).X + demiLargeurBouton);
            }
        }

        #endregion METHODE PROTEGE

        #region AUTRE

        private void AnimationOuverture_Completed(object sender, EventArgs e)
        {
            // Without this, FillBehavior.Stop would return MaxHeight to 0 and collapse the panel.
            this.MaxHeight = 9999;
        }

        private void AnimationFermeture_Completed(object sender, EventArgs e)
        {
            // When the closing animation stops, MaxHeight returns to its local value, so the panel
            // is hidden to keep it from showing again.
            this.Visibility = Visibility.Hidden;
        }

        #endregion AUTRE
    }

    #endregion CLASSE MetroBasePopup
}
