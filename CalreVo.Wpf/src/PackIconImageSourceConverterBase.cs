using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using System.Windows.Markup;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    public abstract partial class PackIconImageSourceConverterBase<TKind> : MarkupExtension, IValueConverter
    {
        #region Fields

        private double thickness = 0.25;

        #endregion Fields

        #region Properties

        /// <remarks>The default value is 0.25.</remarks>
        public double Thickness
        {
            get { return this.thickness; }
            set { this.thickness = value; }
        }

        /// <summary>
        /// Builds the drawable for one icon kind, and penThickness sets the outline width.
        /// </summary>
        protected abstract ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness);
        #endregion Properties

        #region Methods

        /// <summary>
        /// The image of the icon kind held by value, drawn with the brush given as parameter (black
        /// without one); null when value is no kind of this pack.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (!(value is TKind))
                return null;
            var foregroundBrush = parameter as Brush ?? Brushes.Black;
            return CreateImageSource(value, foregroundBrush, Thickness);
        }

        /// <summary>
        /// One-way only, so a binding that writes back throws.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Returning itself lets XAML use the converter inline as a markup extension, each use with
        /// its own settings.
        /// </summary>
        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return this;
        }

        #endregion Methods
    }
}
