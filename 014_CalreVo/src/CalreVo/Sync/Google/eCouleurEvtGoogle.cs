namespace CalreVo.Sync.Google
{
	/// <summary>
	/// Numbered from 1 to match the service's colour IDs; no value 0 is defined.
	/// </summary>
	public enum eCouleurEvtGoogle
	{
		Pale_Blue = 1,
		Pale_Green = 2,
		Mauve = 3,
		Pale_Red = 4,
		Yellow = 5,
		Orange = 6,
		Cyan = 7,
		Gray = 8,
		Blue = 9,
		Green = 10,
		Red = 11
	}
}
