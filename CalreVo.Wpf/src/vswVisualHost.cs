/*
 * Shows one WPF Visual through a UIElement by reporting it as the element's only visual child, so
 * the visual-tree walk reaches it through the two overrides below.
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
    //=======================================================
    /// <summary>
    /// Permet d'afficher dans une form windows un visuel pour WPF
    /// </summary>
    public class vswVisualHost : UIElement
    {
        //----------------------------------------------
        private Visual _visual;
        public Visual Visual
        {
            get { return _visual; }
            set { _visual = value; }
        }

        //----------------------------------------------
        protected override int VisualChildrenCount
        {
            // One child when Visual is set, zero when it is null.
            get { return Visual == null ? 0 : 1; }
        }

        //----------------------------------------------
        protected override Visual GetVisualChild(int index)
        { 
            // The index is ignored because at most one child is ever reported.
            return Visual; 
        }
    }
}
