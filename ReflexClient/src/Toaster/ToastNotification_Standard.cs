/*
 * Define a notification whose display part is a Toast_Standard, created on first request and then
 * reused for later requests.
 */
namespace ReflexClient.Toaster
{
    using ToastNotifications.Core;

    public class ToastNotification_Standard : NotificationBase
    {
        private Toast_Standard m_defaultDisplayPart;

        public override NotificationDisplayPart DisplayPart => this.m_defaultDisplayPart ?? (this.m_defaultDisplayPart = new Toast_Standard(this));

        public ToastNotification_Standard(string p_message, MessageOptions p_options) : base(p_message, p_options)
        {
        }
    }
}
