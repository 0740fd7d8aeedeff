/// <summary>
/// Byte values 0..2 in order of decreasing access; reordering changes their meaning.
/// </summary>
public enum eAutorisationProfilChamp : byte
{
	modification,
	consultation,
	invisible
}
