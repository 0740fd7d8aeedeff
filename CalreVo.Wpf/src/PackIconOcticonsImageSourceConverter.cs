/*
 * Converter that draws an Octicons icon kind as an ImageSource by parsing the icon's path data
 * into a geometry drawing.
 */
using MahApps.Metro.IconPacks;
using System.Windows.Media;

namespace CalreVo.Wpf {
  public class PackIconOcticonsImageSourceConverter : PackIconImageSourceConverterBase<PackIconOcticonsKind> {
    #region Methods

    protected override ImageSource CreateImageSource(object value, Brush foregroundBrush, double penThickness) {
      // The value must be a boxed PackIconOcticonsKind, or the unboxing cast throws.
      var iconData = new PackIconOcticons { Kind = (PackIconOcticonsKind)value };

      // The same brush fills the shape and strokes its outline at penThickness.
      var geometry = new GeometryDrawing {
        Geometry = Geometry.Parse(iconData.Data),
        Brush = foregroundBrush,
        Pen = new Pen(foregroundBrush, penThickness)
      };

      var drawingGroup = new DrawingGroup {
        Children = { geometry, }
      };

      return new DrawingImage {
        Drawing = drawingGroup
      };
    }

    #endregion // Methods
  }
}
