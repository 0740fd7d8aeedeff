/*
 * Holds the look of one cube element as plain fields with defaults. Setting the back or fore
 * colour raises IsColorSet, and setting the typeface or font size raises IsFontSet, while the bar
 * colours, colorization and format leave both flags alone. Copy transfers every field, flags
 * included, and gives the copy its own clone of the number format. Clone builds a default style
 * and fills it through Copy.
 */
using System;
using System.Windows;
using System.Windows.Media;
using ReflexClient.Common;
using ReflexCube;

namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// Look of a level, header or measure: colours, font, colorization of the values and number
    /// format. IsColorSet and IsFontSet tell whether the colours or the font were given.
    /// </summary>
    [Serializable]
    public class vswCubeStyle : ICloneable
    {
        private Typeface m_Typeface = null;
        private double m_FontSize = vswCube.ct_StyleFontSize;
        private int m_Colorization = 1;
        private Color m_BackColor = Colors.White;
        private Color m_ForeColor = Colors.Black;
        private Color m_BarDarkColor = Colors.YellowGreen;
        private Color m_BarLightColor = Color.FromArgb(255, 182, 239, 59);
        /// <summary>
        /// Both flags start false and change only through the setters below or through Copy.
        /// </summary>
        private bool m_IsColorSet = false;
        private bool m_IsFontSet = false;
        private VSCubeFormat m_Format = new VSCubeFormat(eCubeStyleMesure.Number);

        public vswCubeStyle()
        {
        }

        public Color BackColor { get { return m_BackColor; } set { m_BackColor = value; m_IsColorSet = true; } }
        public Color ForeColor { get { return m_ForeColor; } set { m_ForeColor = value; m_IsColorSet = true; } }
        /// <summary>
        /// Unlike BackColor and ForeColor, changing a bar colour does not mark the colours as set.
        /// </summary>
        public Color BarDarkColor { get { return m_BarDarkColor; } set { m_BarDarkColor = value; } }
        public Color BarLightColor { get { return m_BarLightColor; } set { m_BarLightColor = value; } }
        public int Colorization { get { return m_Colorization; } set { m_Colorization = value; } }
        public Typeface Typeface { get { return m_Typeface; } set { m_Typeface = value; m_IsFontSet = true; } }
        public double FontSize { get { return m_FontSize; } set { m_FontSize = value; m_IsFontSet = true; } }
        public VSCubeFormat Format { get { return m_Format; } set { m_Format = value; } }

        internal bool IsColorSet { get { return m_IsColorSet; } }
        internal bool IsFontSet { get { return m_IsFontSet; } }

        public virtual void Copy(vswCubeStyle p_Source)
        {
            m_Typeface = p_Source.Typeface;
            m_FontSize = p_Source.FontSize;
            // The flags are copied as fields, and the colour and font fields are written directly
            // rather than through the setters, so the copy's flags match the source's instead of
            // all becoming true.
            m_IsColorSet = p_Source.IsColorSet;
            m_IsFontSet = p_Source.IsFontSet;
            m_BackColor = p_Source.BackColor;
            m_ForeColor = p_Source.ForeColor;
            m_BarDarkColor = p_Source.BarDarkColor;
            m_BarLightColor = p_Source.BarLightColor;
            // The format is cloned so that editing the copy's format leaves the source's format
            // unchanged, whereas the typeface is shared by reference.
            m_Format = (VSCubeFormat)p_Source.Format.Clone();
            m_Colorization = p_Source.Colorization;
        }

        public virtual object Clone()
        {
            vswCubeStyle v_Style = new vswCubeStyle();
            v_Style.Copy(this);
            return v_Style;
        }
    }
}
