using System;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// Définit les arguments d'un évènement de clic de souris sur un objet "vswCubeBox"
    /// </summary>
    public class vswCubeClicEventArgs : EventArgs
    {

        private vswCubeBox _box;
        private System.Windows.Point _point;

        public vswCubeClicEventArgs(vswCubeBox box, Point point)
        {
            _box = box;
            _point = point;
        }

        public vswCubeBox Box
        {
            get { return _box; }
        }
        public Point Point
        {
            get { return _point; }
        }
    }
}
