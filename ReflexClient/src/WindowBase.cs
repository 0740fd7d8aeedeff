/*
 * Provides a MahApps Metro window base that holds the shared bag, localisation, application layer
 * and a dialog service, and routes message boxes and toasts through that service. Window loading
 * re-frames a window placed with Positionner, then runs the derived-class init hook, and only then
 * sets the initialised flag, which unloading clears again. The owner's and the window's own
 * screens are looked up once and cached, then reused by the framing, height and screen-coordinate
 * helpers.
 */
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;
using ReflexClient.ViewModels;
using MahApps.Metro;
using CalreVo.Kernel;
using ReflexClient.AppLayer;
using ReflexClient.Classes;
using MahApps.Metro.Controls;
using ReflexClient.Common;
using System.Windows.Input;

namespace ReflexClient
{
    public class WindowBase : MetroWindow
    {
        /// <summary>
        /// Can stay null when the parameterless constructor is used; the Bag setter can supply it
        /// later.
        /// </summary>
        protected claBag _oBag = null;

        protected ClaLocalisation _oLocal;
        protected ClaAppLayer _oBaseCliente;
        protected claRfxDialogService _oDialogService;
        /// <summary>
        /// Set only after Fenetre_Initialiser_heritage returns on Loaded and cleared on Unloaded,
        /// so derived init code still sees false.
        /// </summary>
        protected bool _Fenetre_est_Initialisee;
        /// <summary>
        /// Set by Positionner; when it is false, Loaded skips Recadrer and leaves WPF's own
        /// placement untouched.
        /// </summary>
        bool _InitalPositionSpecified;

        /// <summary>
        /// Cached screens: looked up on first use and never refreshed, so later calls keep the
        /// first screen found even if the window moves to another one.
        /// </summary>
        WpfScreen _CurrentScreen;
        WpfScreen _OwnerScreen;
        /// <summary>
        /// Largest Top seen by SetMaxHeight; it starts at 0, so a window with Top at or above 0
        /// never reaches the height logic.
        /// </summary>
        double _Top;
        #region Constructors

        public WindowBase() : base()
        {
            _oLocal = null;
            // No bag exists here, so the dialog service is built with the window only, and _oLocal
            // stays null.
            _oDialogService = new claRfxDialogService(this);
            this.Title = string.Empty;
            this.Loaded += new System.Windows.RoutedEventHandler(this.on_Fenetre_Chargee);
            this.Unloaded += new System.Windows.RoutedEventHandler(this.on_Fenetre_Fermee);
        }

        public WindowBase(claBag p_oBag, ClaAppLayer p_oBaseCliente = null) : base()
        {
            _oBag = p_oBag;
            // Null-conditional read: a null bag leaves localisation null instead of throwing.
            _oLocal = p_oBag?.Local;
            _oBaseCliente = p_oBaseCliente;
            _oDialogService = new claRfxDialogService(this, p_oBag);
            this.Title = string.Empty;
            this.Loaded += new System.Windows.RoutedEventHandler(on_Fenetre_Chargee);
            this.Unloaded += new System.Windows.RoutedEventHandler(on_Fenetre_Fermee);
        }
        #endregion Constructors

        /// <summary>
        /// Récupérer une fois pour toute les instances du service de Dialog
        /// </summary>
        public claRfxDialogService DialogService
        {
            get
            {
                return _oDialogService;
            }
            set
            {
                _oDialogService = value;
            }
        }

        public claBag Bag
        {
            get
            {
                return _oBag;
            }
            set
            {
                // Pushes the new bag into the current dialog service so both keep the same bag; it
                // is skipped if DialogService was set to null.
                _oBag = value;
                if (_oDialogService != null)
                    _oDialogService.Bag = _oBag;
            }
        }

        /// <summary>
        /// Pour accès à certaines applications du base Cliente
        /// </summary>
        public ClaAppLayer BaseCliente
        {
            get
            {
                return _oBaseCliente;
            }
        }

        /// <summary>
        /// Registered without metadata, so the default is false; the same holds for WindowIsBusy,
        /// and BusyMessage defaults to null.
        /// </summary>
        public static readonly DependencyProperty AllowUpdateProperty =
            DependencyProperty.Register("AllowUpdate", typeof(bool), typeof(WindowBase));

        [System.ComponentModel.Description("AllowUpdate")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(
            System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool AllowUpdate
        {
            get
            {
                return (bool)GetValue(AllowUpdateProperty);
            }
            set
            {
                SetValue(AllowUpdateProperty, value);
            }
        }


        /// <summary>
        /// WindowIsBusy DependancyProperty
        /// </summary>
        public static readonly DependencyProperty WindowIsBusyProperty =
            DependencyProperty.Register("WindowIsBusy", typeof(bool), typeof(WindowBase));

        /// <summary>
        /// Gets or sets the WindowIsBusy property. This dependency property 
        /// indicates if we need busy window.
        /// </summary>
        [System.ComponentModel.Description("WindowIsBusy")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(
            System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool WindowIsBusy
        {
            get
            {
                return (bool)GetValue(WindowIsBusyProperty);
            }
            set
            {
                SetValue(WindowIsBusyProperty, value);
            }
        }

        /// <summary>
        /// BusyMessage DependancyProperty
        /// </summary>
        public static readonly DependencyProperty BusyMessageProperty =
            DependencyProperty.Register("BusyMessage", typeof(string), typeof(WindowBase));

        /// <summary>
        /// Gets or sets the BusyMessage property.  This dependency property 
        /// indicates a message to the user.
        /// </summary>
        [System.ComponentModel.Description("BusyMessage")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(
            System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public string BusyMessage
        {
            get
            {
                return (string)GetValue(BusyMessageProperty);
            }
            set
            {
                SetValue(BusyMessageProperty, value);
            }
        }

        #region Interne
        /// <summary>
        /// Recadrage si la fenetre positionnée est en dehors de l'écran
        /// </summary>
        void on_Fenetre_Chargee(object p_oSender, RoutedEventArgs p_oArgs)
        {
            // Re-framing runs at Loaded time because it needs ActualWidth and ActualHeight.
            if (this._InitalPositionSpecified)
                Recadrer();

            Fenetre_Initialiser_heritage();
            this._Fenetre_est_Initialisee = true;
        }

        protected virtual void Fenetre_Initialiser_heritage()
        {

        }

        void on_Fenetre_Fermee(object p_oSender, RoutedEventArgs p_oArgs)
        {
            this._Fenetre_est_Initialisee = false;
            // Ends the dialog service's toasts when the window unloads.
            _oDialogService.Toaster_Terminer();
        }
        #endregion Interne

        #region Methodes publiques
        public void DialogService_Abonner(ViewModelBase p_ViewModel)
        {
            // Each call adds one more subscription, so subscribing the same view model twice makes
            // each request reach the dialog service twice.
            p_ViewModel.MessageBoxRequest += _oDialogService.ev_MessageBoxRequest;
            p_ViewModel.InputBoxRequest += _oDialogService.ev_InputBoxRequest;
        }

        public void Positionner(Point p_Location)
        {
            // Manual startup placement, so that Left and Top are kept when the window shows.
            this.WindowStartupLocation = WindowStartupLocation.Manual;
            this.Left = p_Location.X;
            this.Top = p_Location.Y;
            _InitalPositionSpecified = true;
        }

        /// <summary>
        /// S'asssurer que la fenetre sera affichée totalement sur l'écran
        /// </summary>
        public void Recadrer()
        {
            // Maximised or minimised windows are left as they are, and so is a window with no
            // owner, since the owner's screen supplies the working area.
            if (WindowState != System.Windows.WindowState.Normal)
                return;

            if (Owner == null)
                return;

            if (_OwnerScreen == null)
                _OwnerScreen = WpfScreen.GetScreenFrom(this.Owner);

            // Only the right and bottom edges are checked. Example: an area with Left 0 and Width
            // 1920 and a window at Left 1800 with ActualWidth 400 gives 2200 > 1920, so Left
            // becomes 1520; the top uses the same rule with Height.
            Rect _ListeBouttonArea = _OwnerScreen.GetWorkingArea();
            if (this.Left + this.ActualWidth > _ListeBouttonArea.Left + _ListeBouttonArea.Width)
                this.Left = _ListeBouttonArea.Left + _ListeBouttonArea.Width - this.ActualWidth;

            if (this.Top + this.ActualHeight > _ListeBouttonArea.Top + _ListeBouttonArea.Height)
                this.Top = _ListeBouttonArea.Top + _ListeBouttonArea.Height - this.ActualHeight;
        }

        /// <summary>
        /// Retourne les coordinées de l'élément à l'écran
        /// </summary>
        public Point GetLocation(Control p_element)
        {
            if (_CurrentScreen == null)
                _CurrentScreen = WpfScreen.GetScreenFrom(this);

            // PointToScreen of the control's top-left corner; each axis is then divided by the
            // cached screen's coef_dpiX and coef_dpiY.
            var pWindowPosition = p_element.PointToScreen(new Point(0, 0));
            return new Point(pWindowPosition.X / _CurrentScreen.coef_dpiX, pWindowPosition.Y / _CurrentScreen.coef_dpiY);
        }

        /// <summary>
        /// Retourne les coordinées du clic à l'écran
        /// </summary>
        public Point GetLocation(System.Windows.Input.MouseButtonEventArgs e)
        {
            // Turns the click position, relative to this window, into screen coordinates, then
            // scales it by the same coefficients as the control overload.
            Point pPoint = e.GetPosition(this);
            Point pScreenPoint = this.PointToScreen(pPoint);

            if (_CurrentScreen == null)
                _CurrentScreen = WpfScreen.GetScreenFrom(this);

            return new Point(pScreenPoint.X / _CurrentScreen.coef_dpiX, pScreenPoint.Y / _CurrentScreen.coef_dpiY);
        }

        /// <summary>Message d'erreur de saisie de l'utilisateur (filtre non valide, champ inconnu...).</summary>
        public void ReflexErreurUtilisateur(string p_Message, string p_Titre)
        {
            // These helpers call the dialog service directly, so an empty title is passed as is
            // and does not fall back to the window title.
            _oDialogService.MessageBox_Show(p_Message, p_Titre, MessageBoxImage.Error);
        }

        /// <summary>Avertissement à l'utilisateur (saisie incomplète).</summary>
        public void ReflexAvertissementUtilisateur(string p_Message, string p_Titre)
        {
            _oDialogService.MessageBox_Show(p_Message, p_Titre, MessageBoxImage.Warning);
        }

        /// <summary>Message d'erreur sous le titre de la fenêtre.</summary>
        public void ShowMyMessageBoxError(string p_Message)
        {
            _oDialogService.MessageBox_Show(p_Message, this.Title, MessageBoxImage.Error);
        }

        public void SetMaxHeight()
        {
            // Acts only when the window has moved down past the last recorded Top; _Top is updated
            // before the owner check, so a call made with no owner still records it.
            if (this.Top <= _Top)
                return;
            _Top = this.Top;
            if (Owner == null)
                return;

            if (_OwnerScreen == null)
                _OwnerScreen = WpfScreen.GetScreenFrom(this.Owner);

            var _area = _OwnerScreen.GetWorkingArea();
            // The height left below Top becomes MaxHeight unless it is less than MinHeight.
            // Example: Height 1080, Top 300 and MinHeight 200 give 780; Top 950 gives 130, so
            // MaxHeight drops to MinHeight.
            if (_area.Height - this.Top > this.MinHeight)
                this.MaxHeight = _area.Height - this.Top;
            else
                this.MaxHeight = this.MinHeight;
        }

        #endregion Methodes publiques

        #region Boite de Dialogue
        /// <summary>
        /// Boite de message, retourue toujours OK, envoi en log également
        /// </summary>
        internal MessageBoxResult AfficherMessage(string p_sMessage, string p_sTitle = "")
        {
            // The message is written to the application layer's log only when one was given to the
            // constructor; the box is then shown with the Hand icon and OK.
            if (_oBaseCliente != null)
                _oBaseCliente.Ajouter_Info_Journal(p_sMessage);
            return MessageBoxShow(p_sMessage, p_sTitle, MessageBoxImage.Hand, MessageBoxButton.OK);
        }

        internal MessageBoxResult Afficher_Info(string p_sMessage, string p_sTitle = "")
        {
            // Same box as AfficherMessage, but nothing is logged.
            return MessageBoxShow(p_sMessage, p_sTitle, MessageBoxImage.Hand, MessageBoxButton.OK);
        }

        internal MessageBoxResult Afficher_Avertissement(string p_sMessage, string p_sTitle = "")
        {
            return MessageBoxShow(p_sMessage, p_sTitle, MessageBoxImage.Exclamation, MessageBoxButton.OK);
        }

        /// <summary>
        /// Boite d'avertissement RFX
        /// </summary>
        internal MessageBoxResult MessageBoxShow(string p_sMessage, string p_sTitle = "",
                                    MessageBoxImage p_icon = MessageBoxImage.None,
                                    MessageBoxButton p_button = MessageBoxButton.OK,
                                    MessageBoxResult p_iDefaultValue = MessageBoxResult.None,
                                    MessageBoxOptions p_options = MessageBoxOptions.None)
        {
            // A null, empty or whitespace title is replaced with the window's Title before the
            // dialog service is called.
            if (string.IsNullOrWhiteSpace(p_sTitle))
                p_sTitle = this.Title;

            return _oDialogService.MessageBox_Show(p_sMessage, p_sTitle, p_icon, p_button, p_iDefaultValue, p_options);

        }

        #endregion Boite de Dialogue
    }
}
