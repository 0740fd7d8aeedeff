/*
 * Provides a button control whose inner toggle, _btn, comes from markup and can be reset to
 * unchecked by a routed-event handler. It builds on a base control that keeps Text, Icon,
 * BadgeValue and Command as dependency properties. All state lives in the WPF property system, so
 * bindings, styles and the CLR wrappers all read and write through GetValue and SetValue. SetIcon
 * turns any UIElement into the Icon value by wrapping it in a new Canvas.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
    public partial class MetroAppButton : MetroBaseButton
    {
        public MetroAppButton()
        {
            // Loads the associated markup and assigns named parts such as _btn, so it has to run
            // before anything touches _btn.
            this.InitializeComponent();
        }

        /// <summary>
        /// Matches the RoutedEventHandler signature so it can be attached to a routed event; it
        /// ignores both arguments, and repeated calls leave _btn unchecked.
        /// </summary>
        private void UnCheckButton(object sender, RoutedEventArgs e)
        {
            _btn.IsChecked = false;
        }
    }

    public class MetroBaseButton : UserControl
    {
        /// <summary>
        /// AffectsRender forces a re-render on change, and BindsTwoWayByDefault makes a binding
        /// without an explicit Mode write edits back to its source; the default is an empty string,
        /// not null.
        /// </summary>
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register(
            nameof(Text),
            typeof(string),
            typeof(MetroBaseButton),
            new FrameworkPropertyMetadata(
                string.Empty,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                TextChanged));

        /// <summary>
        /// Typed as object so it can hold any content, such as the Canvas built by SetIcon; null
        /// means no icon.
        /// </summary>
        public static readonly DependencyProperty IconProperty = DependencyProperty.Register(
            nameof(Icon),
            typeof(object),
            typeof(MetroBaseButton),
            new FrameworkPropertyMetadata(
                null,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                IconChanged));

        /// <summary>
        /// Held as a string, so a numeric count must be formatted by the caller.
        /// </summary>
        public static readonly DependencyProperty BadgeValueProperty = DependencyProperty.Register(
            nameof(BadgeValue),
            typeof(string),
            typeof(MetroBaseButton),
            new FrameworkPropertyMetadata(
                string.Empty,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                BadgeValueChanged));

        /// <summary>
        /// Registered without metadata, so it defaults to null, has no change callback and binds
        /// one-way unless the binding says otherwise.
        /// </summary>
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.Register(
                nameof(Command),
                typeof(System.Windows.Input.ICommand),
                typeof(MetroBaseButton));

        [Description("Text"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Text
        {
            get => (string)this.GetValue(TextProperty);
            set => this.SetValue(TextProperty, value);
        }

        private static void TextChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
        }

        [Description("Icon"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public object Icon
        {
            get => this.GetValue(IconProperty);
            set => this.SetValue(IconProperty, value);
        }

        private static void IconChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
        }

        [Description("BadgeValue"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string BadgeValue
        {
            get => (string)this.GetValue(BadgeValueProperty);
            set => this.SetValue(BadgeValueProperty, value);
        }

        private static void BadgeValueChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
        }

        [Description("Command"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public System.Windows.Input.ICommand Command {
            get => (System.Windows.Input.ICommand)this.GetValue(CommandProperty);
            set => this.SetValue(CommandProperty, value);
        }

        /// <summary>
        /// Each call replaces the previous Icon with a new Canvas; p_Element must not already have
        /// a parent, because WPF throws InvalidOperationException when an element is added to a
        /// second panel.
        /// </summary>
        public void SetIcon(UIElement p_Element)
        {
            var canvas = new Canvas();
            canvas.Children.Add(p_Element);
            this.Icon = canvas;
        }
    }
}
