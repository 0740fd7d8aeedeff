/*
 * Eight values zero to seven; Message, zero, is the default.
 */
namespace ReflexClient.Common
{
	public enum eMessengerNotification
	{
		Message,
		Information,
		Success,
		Warning,
		Error,
		Connexion,
		Notifications_Login,
		Notifications_Logout,
	}
}
