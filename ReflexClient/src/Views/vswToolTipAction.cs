/*
 * Holds an action name and an image name as plain read-write properties; the empty constructor
 * lets an instance be created first and filled through the setters.
 */
using System.Windows;

namespace ReflexClient.Views
{
    public class vswToolTipAction
    {
        private string _NomAction;
        private string _NomImage;

        public string NomAction
        {
            get
            {
                return _NomAction;
            }
            set
            {
                _NomAction = value;
            }
        }

        public string NomImage
        {
            get
            {
                return _NomImage;
            }
            set
            {
                _NomImage=value;
            }
        }

        public vswToolTipAction()
        {
        }
    }
}
