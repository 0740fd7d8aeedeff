using System;
using System.Windows;
using System.Windows.Media;
using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// A box of the cube grid (cell, header box, corner): its place in the grid, its colours, the
    /// sides whose border is drawn and whether the user selected it.
    /// </summary>
    public class vswCubeBox : ICloneable
    {
        private Rect m_Rect = new Rect(0, 0, 150, 50);
        private bool m_Selected = false;
        private Color m_BackColor = Colors.White;
        private Color m_BorderColor = Colors.Black;
        private Color m_SelectedBorderColor = Colors.Blue;
        private Color m_ContainerBackColor = Colors.White;
        private eCubeSide m_BorderVisible = eCubeSide.All;

        public vswCubeBox()
        {
        }

        public virtual void Copy(vswCubeBox p_Source)
        {
            m_Rect = p_Source.Rect;
            m_Selected = p_Source.Selected;
            m_BackColor = p_Source.BackColor;
            m_BorderColor = p_Source.BorderColor;
            m_SelectedBorderColor = p_Source.SelectedBorderColor;
            m_ContainerBackColor = p_Source.ContainerBackColor;
            m_BorderVisible = p_Source.BorderVisible;
        }

        public virtual object Clone()
        {
            vswCubeBox v_Result = new vswCubeBox();
            v_Result.Copy(this);
            return v_Result;
        }

        /// <summary>Place and size in the grid, in absolute coordinates.</summary>
        public Rect Rect { get { return m_Rect; } set { m_Rect = value; } }

        /// <summary>The area the selection handles take around the box.</summary>
        public Rect SelectionRect
        {
            get
            {
                Rect v_Rect = m_Rect;
                v_Rect.Inflate(7, 7);
                return v_Rect;
            }
        }

        public int X { get { return (int)m_Rect.X; } set { m_Rect.X = value; } }
        public int Y { get { return (int)m_Rect.Y; } set { m_Rect.Y = value; } }
        public int Width { get { return (int)m_Rect.Width; } set { m_Rect.Width = Math.Max(0, value); } }
        public int Height { get { return (int)m_Rect.Height; } set { m_Rect.Height = Math.Max(0, value); } }

        public bool Selected { get { return m_Selected; } set { m_Selected = value; } }
        public Color BackColor { get { return m_BackColor; } set { m_BackColor = value; } }
        public Color BorderColor { get { return m_BorderColor; } set { m_BorderColor = value; } }
        public Color SelectedBorderColor { get { return m_SelectedBorderColor; } set { m_SelectedBorderColor = value; } }
        public Color ContainerBackColor { get { return m_ContainerBackColor; } set { m_ContainerBackColor = value; } }

        /// <summary>The sides whose border is drawn.</summary>
        public eCubeSide BorderVisible { get { return m_BorderVisible; } set { m_BorderVisible = value; } }
    }
}
