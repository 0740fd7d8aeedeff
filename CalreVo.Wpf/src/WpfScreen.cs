/*
 * Wraps a Windows Forms screen and reports its working area in WPF device-independent units.
 * GetScreenFrom finds the screen that holds a WPF window's handle. It then reads the window's
 * device transform scale into coef_dpiX and coef_dpiY, and falls back to 1.0 if that lookup
 * throws. GetWorkingArea divides the pixel working area by those factors, so with the default 1.0
 * factors it returns plain pixels.
 */
using System.Linq;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    public class WpfScreen
    {
        #region properties
        System.Windows.Forms.Screen _screen;

        //DPI Coefs
        double _coef_dpiX = 1.0;
        /// <summary>
        /// Ratios of device pixels to WPF units on each axis, where 1.0 means no scaling.
        /// </summary>
        double _coef_dpiY = 1.0;
        #endregion

        #region constructor
        /// <summary>
        /// Internal, so code outside the assembly gets instances only through GetScreenFrom, which
        /// also sets the DPI factors.
        /// </summary>
        internal WpfScreen(System.Windows.Forms.Screen screen)
        {
            _screen = screen;
        }
        #endregion

        #region public_methods
        /// <summary>
        /// Is primary screen
        /// </summary>
        public bool IsPrimary
        {
            get { return _screen.Primary; }
        }

        /// <summary>
        /// Device name
        /// </summary>
        public string DeviceName
        {
            get { return _screen.DeviceName; }
        }

        public double coef_dpiX
        {
            get { return _coef_dpiX; }
            internal set { _coef_dpiX = value; }
        }

        public double coef_dpiY
        {
            get { return _coef_dpiY; }
            internal set { _coef_dpiY = value; }
        }
        #endregion

        #region factory pattern
        public static WpfScreen GetScreenFrom(Window p_window_WPF)
        {
            //from WPF Window
            WindowInteropHelper windowInteropHelper = new WindowInteropHelper(p_window_WPF);
            System.Windows.Forms.Screen screen = System.Windows.Forms.Screen.FromHandle(windowInteropHelper.Handle);

            var wpfScreen = new WpfScreen(screen);

            //get dpi
            try
            {
                // FromVisual returns null for a window that is not yet connected to a presentation
                // source, and the resulting exception is caught below, leaving both factors at
                // 1.0.
                PresentationSource source = PresentationSource.FromVisual(p_window_WPF);

                // M11 and M22 are the horizontal and vertical scale to device pixels, for example
                // 1.5 at 144 DPI.
                wpfScreen.coef_dpiX = source.CompositionTarget.TransformToDevice.M11;
                wpfScreen.coef_dpiY = source.CompositionTarget.TransformToDevice.M22;
            }
            catch
            {
                wpfScreen.coef_dpiX = 1.0;
                wpfScreen.coef_dpiY = 1.0;
            }

            return wpfScreen;
        }

        public Rect GetWorkingArea()
        {
            Rect vRect_temp = WpfHelper.ConvertToRect(_screen.WorkingArea);
            // For example, a 2880x1800 pixel working area with both factors at 1.5 gives a
            // 1920x1200 rect in WPF units.
            return new Rect(vRect_temp.Left / coef_dpiX, vRect_temp.Top / coef_dpiY,
                vRect_temp.Width / coef_dpiX, vRect_temp.Height / coef_dpiY);
        }
        #endregion
    }
}
