/*
 * Turns an icon kind value from one of the MahApps.Metro icon packs into a DrawingImage for use as
 * an image source in bindings. PackIconImageSourceConverter checks the runtime type of the value,
 * creates the matching per-pack converter with its own Thickness and delegates to it; a value of
 * no listed kind gives null. Each per-pack converter parses the pack's path markup into a
 * Geometry, then fills and strokes it with one brush. Entypo and FontAwesome paths are also
 * mirrored vertically, while Material, MaterialLight and Modern images keep the path's
 * orientation. Conversion runs one way only.
 */
using System;
using System.Windows.Markup;
using System.Windows.Media;
using MahApps.Metro.IconPacks;

namespace CalreVo.Wpf
{
    public partial class PackIconImageSourceConverter : MarkupExtension, System.Windows.Data.IValueConverter
    {
        /// <summary>
        /// Stroke width handed to whichever per-pack converter is chosen; 0.25 matches the base
        /// class default.
        /// </summary>
        private double thickness = 0.25;
        public double Thickness
        {
            get { return this.thickness; }
            set { this.thickness = value; }
        }

        /// <summary>
        /// The image of any pack's icon kind, drawn by that pack's converter with this Thickness.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            System.Windows.Data.IValueConverter converter;
            // A new converter is built on each call, so a changed Thickness applies to the next
            // conversion. The parameter passes through unchanged, and the base class uses it as
            // the brush, with black when it is absent.
            if (value is PackIconMaterialKind) converter = new PackIconMaterialImageSourceConverter { Thickness = Thickness };
            else if (value is PackIconMaterialLightKind) converter = new PackIconMaterialLightImageSourceConverter { Thickness = Thickness };
            else if (value is PackIconFontAwesomeKind) converter = new PackIconFontAwesomeImageSourceConverter { Thickness = Thickness };
            else if (value is PackIconEntypoKind) converter = new PackIconEntypoImageSourceConverter { Thickness = Thickness };
            else if (value is PackIconModernKind) converter = new PackIconModernImageSourceConverter { Thickness = Thickness };
            else if (value is PackIconOcticonsKind) converter = new PackIconOcticonsImageSourceConverter { Thickness = Thickness };
            else return null;
            return converter.Convert(value, targetType, parameter, culture);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Returning the instance lets the converter be written as a markup extension directly
        /// inside a binding, with no resource declaration.
        /// </summary>
        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return this;
        }
    }

    public class PackIconEntypoImageSourceConverter : PackIconImageSourceConverterBase<PackIconEntypoKind>
    {
        protected override ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness)
        {
            var pack = new PackIconEntypo { Kind = (PackIconEntypoKind)value };

            // The same brush fills the shape and draws its outline at penThickness, so a larger
            // Thickness thickens the icon's edges.
            var newGeometry = new GeometryDrawing
            {
                Geometry = Geometry.Parse(pack.Data),
                Brush = foregroundBrush,
                Pen = new Pen(foregroundBrush, penThickness)
            };

            // ScaleTransform(1, -1) flips the path upside down: a point at y = 5 is drawn at y =
            // -5. Only the Entypo and FontAwesome converters apply this flip.
            var inverseTransformedImage = new DrawingGroup
            {
                Children = { newGeometry },
                Transform = new ScaleTransform(1.0, -1.0)
            };

            return new DrawingImage { Drawing = inverseTransformedImage };
        }
    }

    public class PackIconFontAwesomeImageSourceConverter : PackIconImageSourceConverterBase<PackIconFontAwesomeKind>
    {
        protected override ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness)
        {
            var pack = new PackIconFontAwesome { Kind = (PackIconFontAwesomeKind)value };

            var newGeometry = new GeometryDrawing
            {
                Geometry = Geometry.Parse(pack.Data),
                Brush = foregroundBrush,
                Pen = new Pen(foregroundBrush, penThickness)
            };

            var inverseTransformedImage = new DrawingGroup
            {
                Children = { newGeometry },
                Transform = new ScaleTransform(1.0, -1.0)
            };

            return new DrawingImage { Drawing = inverseTransformedImage };
        }
    }

    public class PackIconMaterialImageSourceConverter : PackIconImageSourceConverterBase<PackIconMaterialKind>
    {
        protected override ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness)
        {
            var pack = new PackIconMaterial { Kind = (PackIconMaterialKind)value };

            var newGeometry = new GeometryDrawing
            {
                Geometry = Geometry.Parse(pack.Data),
                Brush = foregroundBrush,
                Pen = new Pen(foregroundBrush, penThickness)
            };

            // No transform here, so Material paths are drawn as parsed.
            var inverseTransformedImage = new DrawingGroup
            {
                Children = { newGeometry }
            };

            return new DrawingImage { Drawing = inverseTransformedImage };
        }
    }

    public class PackIconMaterialLightImageSourceConverter : PackIconImageSourceConverterBase<PackIconMaterialLightKind>
    {
        protected override ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness)
        {
            var pack = new PackIconMaterialLight { Kind = (PackIconMaterialLightKind)value };

            var newGeometry = new GeometryDrawing
            {
                Geometry = Geometry.Parse(pack.Data),
                Brush = foregroundBrush,
                Pen = new Pen(foregroundBrush, penThickness)
            };

            var inverseTransformedImage = new DrawingGroup
            {
                Children = { newGeometry }
            };

            return new DrawingImage { Drawing = inverseTransformedImage };
        }
    }

    public partial class PackIconModernImageSourceConverter : PackIconImageSourceConverterBase<PackIconModernKind>
    {
        protected override ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness)
        {
            var pack = new PackIconModern { Kind = (PackIconModernKind)value };

            var newGeometry = new GeometryDrawing
            {
                Geometry = Geometry.Parse(pack.Data),
                Brush = foregroundBrush,
                Pen = new Pen(foregroundBrush, penThickness)
            };

            // Builds the same drawing as the Material converter, inline and without a flip.
            return new DrawingImage { Drawing = new DrawingGroup { Children = { newGeometry } } };
        }
    }
}
