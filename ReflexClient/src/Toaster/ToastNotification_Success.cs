/*
 * Success notification whose view, a Toast_Success, is created on the first read of DisplayPart
 * and then reused.
 */
using ToastNotifications.Core;

namespace ReflexClient.Toaster
{
	public class ToastNotification_Success : NotificationBase
	{
		/// <summary>
		/// Cached view, null until DisplayPart is first read.
		/// </summary>
		private Toast_Success _DisplayPart;
		public override NotificationDisplayPart DisplayPart
		{
			get
			{
				if (null == this._DisplayPart)
					_DisplayPart = new Toast_Success(this);

				return _DisplayPart;
			}
		}

		public ToastNotification_Success(string p_message, MessageOptions p_options)
			: base(p_message, p_options)
		{
		} 
	}
}
