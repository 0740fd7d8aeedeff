using System.Windows.Media;

namespace ReflexClient.Controles.Cube
{
    /// <summary>A title of the cube (title, sub-title, axis title, empty cube text): a label, a text and their fonts.</summary>
    public class vswCubeTitle
    {
        public vswCubeTitle()
        {
            Label = "";
            Text = "";
            TextFontSize = vswCube.ct_StyleFontSize;
            LabelFontSize = vswCube.ct_StyleFontSize;
        }

        public string Label { get; set; }
        /// <summary>Axis title: the word before the first axis name and the word between two axis names.</summary>
        public string Label1 { get; set; } = "";
        public string Label2 { get; set; } = "";
        public string Text { get; set; }
        public Typeface LabelTypeface { get; set; }
        public double LabelFontSize { get; set; }
        public Typeface TextTypeface { get; set; }
        public double TextFontSize { get; set; }
    }
}
