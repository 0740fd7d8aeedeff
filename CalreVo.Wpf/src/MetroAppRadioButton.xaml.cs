/*
 * Provides a radio-style variant of the shared base button that adds a GroupName dependency
 * property and lets code set the inner _btn's checked state directly. Select and Unselect write
 * only _btn.IsChecked.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
    public partial class MetroAppRadioButton : MetroBaseButton
    {
        public MetroAppRadioButton()
        {
            // Must run before Select or Unselect, because both write to _btn, which the markup
            // load assigns.
            this.InitializeComponent();
        }

        /// <summary>
        /// Registered on this subclass only; it defaults to an empty string and, like the base
        /// properties, binds two-way by default.
        /// </summary>
        public static readonly DependencyProperty GroupNameProperty = DependencyProperty.Register(
            nameof(GroupName),
            typeof(string),
            typeof(MetroAppRadioButton),
            new FrameworkPropertyMetadata(
                String.Empty,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                GroupNameChanged));

        [Description("GroupName")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string GroupName {
            get => (string)this.GetValue(GroupNameProperty);
            set => this.SetValue(GroupNameProperty, value);
        }

        private static void GroupNameChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
        }

        public void Select()
        {
            _btn.IsChecked = true;
        }

        public void Unselect()
        {
            _btn.IsChecked = false;
        }
    }
}
