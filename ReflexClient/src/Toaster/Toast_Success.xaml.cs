/*
 * Code-behind for the success toast: it keeps its owning notification, builds the XAML content,
 * binds it to that notification and closes it when the close button is clicked.
 */
using System.Windows;
using System.Windows.Controls;

using ToastNotifications.Core;
using ReflexClient.Common;

namespace ReflexClient.Toaster
{
	/// <summary>
	/// Interaction logic for Toast_Success.xaml
	/// </summary>
	public partial class Toast_Success : NotificationDisplayPart
	{
		private ToastNotification_Success _CustomNotification;

		#region Constructeur


		public Toast_Success(ToastNotification_Success customNotification)
		{
			this._CustomNotification = customNotification;

			// Loads the XAML-defined content before binding.
			this.InitializeComponent();

			this.Bind(customNotification);
		}

		#endregion Constructeur

		#region Properties

		private void CloseButton_Click(object sender, RoutedEventArgs e)
		{
			Notification.Close();
		}

		#endregion Properties
	}
}
