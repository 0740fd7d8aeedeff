/*
 * Render a standard toast whose icon and background are chosen by the notification's tag. The
 * constructor binds the notification, loads the XAML, turns the tag into an eMessengerNotification
 * (falling back to Message), picks resource keys by that value and then reads them from the
 * control's resources into two dependency properties. If a lookup fails, it uses no icon and a
 * LemonChiffon background. The close button closes the bound notification.
 */
namespace ReflexClient.Toaster
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    using ReflexClient.Common;
    using ToastNotifications.Core;

    /// <summary>
    /// Standard <see cref="NotificationDisplayPart"/>.
    /// </summary>
    public partial class Toast_Standard
    {
        #region Dependency Properties

        /// <summary>
        /// Toast icon to be displayed in the icon canvas.
        /// </summary>
        public static readonly DependencyProperty ToastIconProperty
           = DependencyProperty.Register(
               nameof(ToastIcon),
               typeof(object),
               typeof(Toast_Standard),
               new FrameworkPropertyMetadata(
                    default(object),
                    FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Brush value used to display the toast background-color.
        /// </summary>
        public static readonly DependencyProperty ToastBackgroundProperty
            = DependencyProperty.Register(
                nameof(ToastBackground),
                typeof(Brush),
                typeof(Toast_Standard),
                new FrameworkPropertyMetadata(
                    Brushes.LemonChiffon,
                    FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        #endregion

        /// <summary>
        /// Kept so the constructor can read the notification's Options.Tag after binding.
        /// </summary>
        private ToastNotification_Standard customNotification;

        public Toast_Standard(ToastNotification_Standard customNotification)
        {
            this.customNotification = customNotification;

            // Bind hands the notification to the base display part, and the close handler later
            // reaches it through Notification.
            Bind(customNotification);
            InitializeComponent();

            // Message is the fallback when the tag is not a defined member, and Message lands in
            // the default branch below.
            eMessengerNotification ntf = eMessengerNotification.Message;

            if (Enum.IsDefined(typeof(eMessengerNotification), this.customNotification.Options.Tag))
            {
                ntf = ( eMessengerNotification )this.customNotification.Options.Tag;
            }

            // Starts empty so that cases without an icon look up no icon resource.
            string IconResourceName = "";
            string toastBackgroundResourceName;
            // Only Login, Logout and Connexion get their own keys. For example, a Warning tag from
            // Send_Toast_Warning falls to default: the icon name stays empty and the background
            // key becomes ToastDefaultBackgroundKey.
            switch (ntf)
            {
                case eMessengerNotification.Notifications_Login:
                    IconResourceName = "CheckedIconVisual";
                    toastBackgroundResourceName = "ToastSuccessBackgroundKey";
                    break;
                case eMessengerNotification.Notifications_Logout:
                    IconResourceName = "InformationIconVisual";
                    toastBackgroundResourceName = "ToastInformationBackgroundKey";
                    break;
                case eMessengerNotification.Connexion:
                    IconResourceName = "ErrorIconVisual";
                    toastBackgroundResourceName = "ToastErrorBackgroundKey";
                    break;
                default:
                    toastBackgroundResourceName = "ToastDefaultBackgroundKey";
                    break;
            }

            // Resources are read only after InitializeComponent has loaded the XAML, so these
            // lookups must stay after that call.
            try
            {
                // Load icon from resources.
                ToastIcon = Resources[IconResourceName] as Canvas;

                // Load custom color from resources.
                var customToastBackground = Resources[toastBackgroundResourceName] as Color?;
                // The resource must be stored as a Color. A Brush or missing entry makes the "as"
                // cast give null and takes the fallback branch.
                if (customToastBackground != null)
                {
                    ToastBackground = new SolidColorBrush(customToastBackground.Value);
                }
                else
                {
                    // Custom background color not found, use some default.
                    ToastBackground = Brushes.LemonChiffon;
                }
            }
            catch
            {
                // Use some defaults if we cannot load custom configuration resources.
                ToastIcon = null;
                // Matches the dependency property's registered default, so a failed load looks the
                // same as never setting a background.
                ToastBackground = Brushes.LemonChiffon;
            }
        }

        /// <summary>
        /// Toast icon to be displayed in the icon canvas.
        /// </summary>
        public object ToastIcon
        {
            get { return GetValue(ToastIconProperty); }
            set { SetValue(ToastIconProperty, value); }
        }

        /// <summary>
        /// Brush value used to display the toast background-color.
        /// </summary>
        public Brush ToastBackground
        {
            get { return (Brush)GetValue(ToastBackgroundProperty); }
            set { SetValue(ToastBackgroundProperty, value); }
        }

        #region Event handlers

        private void CloseButton_OnClick(object sender, RoutedEventArgs e)
        {
            // Closes the owning notification set by Bind, not this control directly.
            this.Notification.Close();
        }

        #endregion
    }
}
