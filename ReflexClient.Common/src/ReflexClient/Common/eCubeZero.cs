/*
 * Six values zero to five; the later names alias cz_Normal or Empty.
 */
namespace ReflexClient.Common
{
	public enum eCubeZero
	{
		cz_Normal,
		Empty,
		Gray,
		Dash,
		DotsLine,
		LibelleZero,
		cmToujours = cz_Normal,
		Show_Empty = cz_Normal,
		Blank = Empty,
		BlankSpace = Empty,
		NonRenseigne = Empty,
	}
}
