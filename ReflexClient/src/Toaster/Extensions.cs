using ToastNotifications;
using ToastNotifications.Core;
using ReflexClient.Common;

namespace ReflexClient.Toaster
{
    public static class Extensions
    {
        public static void Send_Toast_Success(this Notifier notifier, string title, string message)
        {
            // Show the notification with your custom notification template:
            // Factory method Notifier.Notify expects a lambda method returning a Notification object when called.
            notifier.Notify<ToastNotification_Success>(() => new ToastNotification_Success(
                message,
                new MessageOptions
                {
                    Tag = "",
                    FreezeOnMouseEnter = true,
                    UnfreezeOnMouseLeave = true,
                    ShowCloseButton = false
                }));
        }

        public static void Send_Toast_Information(this Notifier p_notifier, string p_title, string p_message)
        {
            // Show the notification with your custom notification template:
            // Factory method Notifier.Notify expects a lambda method returning a Notification object when called.
            p_notifier.Notify<ToastNotification_Standard>(() => new ToastNotification_Standard(
                p_message,
                new MessageOptions
                {
                    Tag = eMessengerNotification.Message,
                    FreezeOnMouseEnter = true,
                    UnfreezeOnMouseLeave = true,
                    ShowCloseButton = true
                }));
        }

        public static void Send_Toast_Warning(this Notifier p_notifier, string p_title, string p_message)
        {
            p_notifier.Notify<ToastNotification_Standard>(() => new ToastNotification_Standard(
                p_message,
                new MessageOptions
                {
                    Tag = eMessengerNotification.Warning,
                    FreezeOnMouseEnter = true,
                    UnfreezeOnMouseLeave = true,
                    ShowCloseButton = true
                }));
        }

        public static void Send_Toast_Error(this Notifier p_notifier, string p_title, string p_message)
        {
            // Show the notification with your custom notification template:
            // Factory method Notifier.Notify expects a lambda method returning a Notification object when called.
            p_notifier.Notify<ToastNotification_Standard>(() => new ToastNotification_Standard(
                p_message, 
                new MessageOptions
                {
                    Tag = eMessengerNotification.Connexion,
                    FreezeOnMouseEnter = true,
                    UnfreezeOnMouseLeave = true,
                    ShowCloseButton = true
                }));
        }
    }
}
