/*
 * Provides a toolbar whose buttons callers drive by key: each public method resolves a key with
 * f_FindButton and then reads or writes the matching button's state. Keys that resolve to nothing,
 * or to a button of the wrong type, are silently ignored, and IsChecked reports false for them.
 * The toolbar also carries a Level dependency property that defaults to 1.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    public partial class MetroToolBar : MetroBaseBar
    {
        public MetroToolBar()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// There is no validation callback, so zero or negative values are stored as given.
        /// </summary>
        public static readonly DependencyProperty LevelProperty = DependencyProperty.Register(
            nameof(Level),
            typeof(int),
            typeof(MetroToolBar),
            new FrameworkPropertyMetadata(
                1,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                LevelChanged));

        [Description("Level")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int Level {
            get => (int)this.GetValue(LevelProperty);
            set => this.SetValue(LevelProperty, value);
        }

        private static void LevelChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Flips the current state, so two calls with the same key restore the original; the is
        /// test fails for a null lookup, so an unknown key does nothing.
        /// </summary>
        public void SwitchButton(object p_ButtonKey)
        {
            var btn = this.f_FindButton(p_ButtonKey);
            if (btn is MetroToolButton)
            {
                (btn as MetroToolButton).IsChecked = !(btn as MetroToolButton).IsChecked;
            };
        }

        public void CheckButton(object p_ButtonKey)
        {
            var btn = this.f_FindButton(p_ButtonKey);
            if (btn is MetroToolButton)
            {
                (btn as MetroToolButton).IsChecked = true;
            };
        }

        public void UncheckButton(object p_ButtonKey)
        {
            var btn = this.f_FindButton(p_ButtonKey);
            if (btn is MetroToolButton)
            {
                (btn as MetroToolButton).IsChecked = false;
            };
        }

        /// <summary>
        /// A false result cannot tell an unchecked button apart from a key that matched no
        /// MetroToolButton.
        /// </summary>
        public bool IsChecked(object p_ButtonKey)
        {
            var btn = this.f_FindButton(p_ButtonKey);
            if (btn is MetroToolButton)
            {
                return (btn as MetroToolButton).IsChecked;
            };
            return false;
        }

        /// <summary>
        /// Uses as rather than is, so a failed lookup and a button of another type both give null
        /// and skip the assignment.
        /// </summary>
        public void SetColorButton(object p_ButtonKey, Brush p_brush)
        {
            var btn = this.f_FindButton(p_ButtonKey) as MetroToolColorButton;
            if (btn != null)
            {
               btn.BarColorBrush = p_brush;
            };
        }
    }
}
