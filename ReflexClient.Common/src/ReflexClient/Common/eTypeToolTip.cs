/*
 * Eight values zero to seven; Date, zero, is the default.
 */
namespace ReflexClient.Common
{
	public enum eTypeToolTip
	{
		Date,
		Contact,
		Personne,
		Professionnel,
		Opportunity,
		RDV,
		Session,
		Info_Agenda,
	}
}
