/*
 * A search box raises Filter_Changed when the user presses Return, clicks the search button, or
 * empties the text to blank, passing that input's event arguments on. Text is a dependency
 * property that binds two-way by default, and Watermark reads and writes the inner text box's
 * MahApps watermark.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.ComponentModel;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlTextRecherche.xaml
    /// </summary>
    public partial class ctlTextRecherche : UserControl
    {
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event EventHandler Filter_Changed;
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(ctlTextRecherche),
new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault | FrameworkPropertyMetadataOptions.AffectsRender, OnChanged));

        public ctlTextRecherche()
        {
            InitializeComponent();
        }

        protected void Raise_Filter_Changed(EventArgs e)
        {
            // Copying the delegate to a local means a handler removed between the null check and
            // the call cannot make the call fail.
            var handler = Filter_Changed;
            if (handler != null)
                handler(this, e);
        }

        protected void txt_Rechercher_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
                Raise_Filter_Changed(e);
        }

        protected void txt_Rechercher_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Only blank or whitespace-only text raises the event, so clearing the box resets the
            // filter while ordinary typing waits for Return or the button.
            if(string.IsNullOrWhiteSpace(txt_Rechercher.Text))
                Raise_Filter_Changed(e);
        }

        protected void btn_Recherche_Click(object sender, RoutedEventArgs e)
        {
            Raise_Filter_Changed(e);
        }

        public String Watermark
        {
            get
            {
                return MahApps.Metro.Controls.TextBoxHelper.GetWatermark(txt_Rechercher);
            }
            set
            {
                // The getter returns the stored string with this suffix, so reading Watermark and
                // assigning it back appends the suffix a second time.
                MahApps.Metro.Controls.TextBoxHelper.SetWatermark(txt_Rechercher, value + " <Espace> Multi");
            }
        }

        [Description("Text"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public new string Text
        {
            get
            {
                return (string)GetValue(TextProperty);
            }
            set
            {
                SetValue(TextProperty, value);
            }
        }
        private static void OnChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            
        }

        /// <summary>
        /// This method hides UIElement.Focus, so a call through a UIElement reference runs the base
        /// method on the control itself rather than on the inner text box.
        /// </summary>
        public void Focus()
        {
            txt_Rechercher.Focus();
        }
    }
}
