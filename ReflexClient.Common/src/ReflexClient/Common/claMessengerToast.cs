/*
 * Carries one messenger notification as plain data: its kind, a message and a title, each a
 * read-write property over a private field with no checks.
 */
namespace ReflexClient.Common
{
    public class claMessengerToast
    {
        private eMessengerNotification _Notification;

        private string _Titre;

        private string _Message;

        public eMessengerNotification Notification
        {
            get
            {
                return _Notification;
            }
            set
            {
                _Notification = value;
            }
        }

        public string Titre
        {
            get
            {
                return _Titre;
            }
            set
            {
                _Titre = value;
            }
        }

        public string Message
        {
            get
            {
                return _Message;
            }
            set
            {
                _Message = value;
            }
        }

        /// <summary>
        /// Titre is not a parameter, so callers set it afterward through the property if a title is
        /// needed.
        /// </summary>
        public claMessengerToast(eMessengerNotification p_Notification, string p_Message)
        {
            Notification = p_Notification;
            Message = p_Message;
            // The title starts empty rather than null, so Titre reads non-null until a caller
            // assigns it.
            Titre = "";
        }
    }
}
