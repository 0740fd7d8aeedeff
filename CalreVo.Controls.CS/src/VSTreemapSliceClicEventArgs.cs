/*
 * Bundles a clicked slice with the mouse button and the X and Y values, and pairs them with a
 * delegate type for handlers of that event. Every value is set once in the constructor and exposed
 * only through getters.
 */
namespace CalreVo.Controls
{
    public delegate void VSTreemapSliceClicEventHandler(object sender, VSTreemapSliceClicEventArgs e);

    public class VSTreemapSliceClicEventArgs : System.EventArgs
    {
        private VSTreemapSlice _Slice;

        private System.Windows.Forms.MouseButtons _MouseButton;
        /// <summary>
        /// X and Y are stored just as the caller passes them, with no check or change.
        /// </summary>
        private int _X;
        private int _Y;

        public VSTreemapSliceClicEventArgs(VSTreemapSlice Slice, System.Windows.Forms.MouseButtons MouseButton, int X, int Y)
        {
            _Slice = Slice;

            _MouseButton = MouseButton;
            _X = X;
            _Y = Y;
        }

        public VSTreemapSlice Slice
        {
            get { return _Slice; }
        }

        public System.Windows.Forms.MouseButtons MouseButton
        {
            get { return _MouseButton; }
        }

        public int X
        {
            get { return _X; }
        }

        public int Y
        {
            get { return _Y; }
        }
    }
}
