/*
 * Names eleven event colours by the ids 1 to 11; zero names none.
 */
namespace CalreVo.Sync.Google
{
	public enum eCouleurEvtGoogle
	{
		Pale_Blue = 1,
		Sage = 2,
		Mauve = 3,
		Flamingo = 4,
		Banana = 5,
		Orange = 6,
		Peacock = 7,
		Gray = 8,
		Blueberry = 9,
		Green = 10,
		Red = 11
	}
}
