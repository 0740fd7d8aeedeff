/*
 * Wraps the inner text box txt_Value and two buttons in a user control that exposes their activity
 * as its own events and properties. Each private handler takes an event from an inner control and
 * raises a matching public event with this control as sender. Value and IsReadOnly are dependency
 * properties whose change callbacks restyle the control: the text color follows whether Value is
 * empty, and the background shade follows IsReadOnly. Watermark stores nothing itself and reads
 * and writes the MahApps attached watermark on txt_Value.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.ComponentModel;
using MahApps.Metro.Controls;

namespace ReflexClient.Controles
{
    public partial class ctlTextAndButtons : UserControl
    {
        /// <summary>
        /// Backing store for Index; nothing in this class reads it, so any meaning comes from
        /// whoever assigns it.
        /// </summary>
        int _Index;

        public ctlTextAndButtons()
        {
            InitializeComponent();
        }

        #region EVENT

        /// <summary>
        /// Each forwarding handler passes the original args object unchanged, so subscribers can
        /// cast it back to MouseButtonEventArgs, TextChangedEventArgs or KeyEventArgs.
        /// </summary>
        public event RoutedEventHandler RightButtonClick;
        public event RoutedEventHandler ClearButtonClick;
        public event RoutedEventHandler TextBoxClickLeft;
        public event RoutedEventHandler TextBoxLostFocus;
        public event RoutedEventHandler TextBoxTextChanged;
        public event RoutedEventHandler TextBoxPreviewKeyDown;

        #endregion
        #region CODE_BEHIND

        /// <summary>
        /// Clearing Value first fires OnValueChanged if the text was non-empty, which turns it
        /// gray. ClearButtonClick subscribers therefore already see an empty Value, and focus
        /// returns to the text box only after they have run.
        /// </summary>
        private void CLEAR_BUTTON(object sender, RoutedEventArgs e)
        {
            Value = string.Empty;
            if (ClearButtonClick != null)
                ClearButtonClick(this, e);
            txt_Value.Focus();
        }

        private void RIGHT_BUTTON(object sender, RoutedEventArgs e)
        {
            if (RightButtonClick != null)
                RightButtonClick(this, e);
        }

        private void TXT_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

            // TextBoxClickLeft is raised only when the mouse-up came from a TextBox.
            if (sender is TextBox)
            {

                if (TextBoxClickLeft != null)
                    TextBoxClickLeft(this, e);
            }
        }

        private void TXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (TextBoxLostFocus != null)
                TextBoxLostFocus(this, e);
        }

        private void TXT_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (TextBoxTextChanged != null)
                TextBoxTextChanged(this, e);
        }

        private void TXT_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (TextBoxPreviewKeyDown != null)
                TextBoxPreviewKeyDown(this, e);
        }
        #endregion
        #region PROPRIETE
        /// <summary>
        /// Category, Browsable and Description only shape how the property appears in a designer's
        /// property grid. Index is a plain property and raises no change notification.
        /// </summary>
        [Category("Controle"), Browsable(true), Description("Index du controle")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int Index { get { return _Index; } set { _Index = value; } }

        [Category("Controle"), Browsable(true), Description("Texte en filigrane")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Watermark
        {
            // Watermark is a CLR property rather than a dependency property, so it cannot be a
            // binding target. Reads and writes go straight to TextBoxHelper's attached property on
            // txt_Value.
            get
            {
                return TextBoxHelper.GetWatermark(txt_Value); ;
            }
            set
            {
                TextBoxHelper.SetWatermark(txt_Value, value);
            }
        }

        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(string), typeof(ctlTextAndButtons), new PropertyMetadata(OnValueChanged));
        [Category("Controle"), Browsable(true), Description("Value")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Value { get { return (string)GetValue(ValueProperty); } set { SetValue(ValueProperty, value); } }
        /// <summary>
        /// Runs only when Value actually changes. Text such as "abc" gives a black foreground,
        /// while null or "" gives gray. Value defaults to null and no callback fires for that
        /// default, so the foreground stays untouched until the first change.
        /// </summary>
        private static void OnValueChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
            ctlTextAndButtons c = (ctlTextAndButtons)o;
            if (!string.IsNullOrEmpty(c.Value))
                c.txt_Value.Foreground = Brushes.Black;
            else
                c.txt_Value.Foreground = Brushes.Gray;
        }

        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register("IsReadOnly", typeof(bool), typeof(ctlTextAndButtons), new PropertyMetadata(OnIsReadOnlyChanged));
        [Category("Controle"), Browsable(true), Description("IsReadOnly")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsReadOnly { get { return (bool)GetValue(IsReadOnlyProperty); } set { SetValue(IsReadOnlyProperty, value); } }
        /// <summary>
        /// IsReadOnly defaults to false. True paints a light gray background (248,248,248) and
        /// false paints white, with a new brush on each change. This callback only changes the
        /// background and does not touch txt_Value.
        /// </summary>
        private static void OnIsReadOnlyChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
            ctlTextAndButtons c = o as ctlTextAndButtons;
            if (c != null)
            {
                if (c.IsReadOnly)
                    c.Background = new SolidColorBrush(Color.FromRgb(248, 248, 248));
                else
                    c.Background = new SolidColorBrush(Color.FromRgb(255, 255, 255));
            }
        }

        public static readonly DependencyProperty ClearButtonVisibleProperty = DependencyProperty.Register("ClearButtonVisible", typeof(bool), typeof(ctlTextAndButtons), new PropertyMetadata(OnButtonVisibleChanged));
        [Category("Controle"), Browsable(true), Description("ClearButtonVisible")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool ClearButtonVisible { get { return (bool)GetValue(ClearButtonVisibleProperty); } set { SetValue(ClearButtonVisibleProperty, value); } }
        private static void OnButtonVisibleChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
        }

        public static readonly DependencyProperty DropDownButtonVisibleProperty = DependencyProperty.Register("DropDownButtonVisible", typeof(bool), typeof(ctlTextAndButtons), new PropertyMetadata(OnDropDownButtonVisibleChanged));
        [Category("Controle"), Browsable(true), Description("DropDownButtonVisible")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool DropDownButtonVisible { get { return (bool)GetValue(DropDownButtonVisibleProperty); } set { SetValue(DropDownButtonVisibleProperty, value); } }
        private static void OnDropDownButtonVisibleChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Background is registered on this class under the same name as the inherited Control
        /// property, so reads and writes made through this type use this registration.
        /// </summary>
        public static readonly DependencyProperty BackgroundProperty = DependencyProperty.Register("Background", typeof(Brush), typeof(ctlTextAndButtons), new PropertyMetadata(OnBackgroundChanged));
        [Category("Controle"), Browsable(true), Description("Background")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Brush Background { get { return (Brush)GetValue(BackgroundProperty); } set { SetValue(BackgroundProperty, value); } }
        private static void OnBackgroundChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
        }

        #endregion
    }
}
