/*
 * A message-box window. The constructor fills in the title, the text and a symbol, and shows only
 * the buttons that the MessageBoxButton value calls for. Each answer button stores its
 * MessageBoxResult in Result and then closes the window, so the caller reads Result after closing.
 * If the window is closed any other way, Result stays None.
 */
using System.Windows;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// The message box of claRfxDialogService: a text, an icon, the buttons of a MessageBoxButton
    /// and a button copying the text to the clipboard. Result is the button chosen.
    /// </summary>
    public partial class WinDialogMessage : WindowBase
    {
        public WinDialogMessage(string p_Message, string p_Titre, MessageBoxImage p_Image, MessageBoxButton p_Boutons)
        {
            InitializeComponent();

            Title = p_Titre;
            txt_Message.Text = p_Message;
            txt_Icone.Text = Icone(p_Image);
            Result = MessageBoxResult.None;

            // OK and OKCancel show the OK button; YesNo and YesNoCancel show Yes and No; Cancel
            // appears only in the two layouts that end in Cancel.
            btn_OK.Visibility = p_Boutons == MessageBoxButton.OK || p_Boutons == MessageBoxButton.OKCancel ? Visibility.Visible : Visibility.Collapsed;
            btn_YES.Visibility = p_Boutons == MessageBoxButton.YesNo || p_Boutons == MessageBoxButton.YesNoCancel ? Visibility.Visible : Visibility.Collapsed;
            btn_NO.Visibility = btn_YES.Visibility;
            btn_Cancel.Visibility = p_Boutons == MessageBoxButton.OKCancel || p_Boutons == MessageBoxButton.YesNoCancel ? Visibility.Visible : Visibility.Collapsed;
            btn_OK.IsDefault = btn_OK.Visibility == Visibility.Visible;
            // When OK is hidden (YesNo or YesNoCancel), Yes becomes the button that Enter
            // triggers.
            btn_YES.IsDefault = !btn_OK.IsDefault;
        }

        public MessageBoxResult Result { get; private set; }

        private static string Icone(MessageBoxImage p_Image)
        {
            switch (p_Image)
            {
                case MessageBoxImage.Error: return "⛔";
                case MessageBoxImage.Warning: return "⚠";
                case MessageBoxImage.Question: return "?";
                case MessageBoxImage.Information: return "ℹ";
                // Enum aliases such as Hand, Exclamation or Asterisk share their values with the
                // cases above and so get the same symbols; None gets an empty text.
                default: return "";
            }
        }

        private void Fermer(MessageBoxResult p_Result)
        {
            Result = p_Result;
            Close();
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e) { Fermer(MessageBoxResult.OK); }
        private void btn_YES_Click(object sender, RoutedEventArgs e) { Fermer(MessageBoxResult.Yes); }
        private void btn_NO_Click(object sender, RoutedEventArgs e) { Fermer(MessageBoxResult.No); }
        private void btn_Cancel_Click(object sender, RoutedEventArgs e) { Fermer(MessageBoxResult.Cancel); }

        private void btn_Copy_Click(object sender, RoutedEventArgs e)
        {
            Clipboard.SetText(Title + "\r\n" + txt_Message.Text);
        }
    }
}
