/// <summary>
/// Byte values 0..2 in order of decreasing access; reordering changes their meaning.
/// </summary>
public enum eAutorisationProfilChamp : byte
{
	modification,
	consultation,
	invisible,
	// Other names the parts give these values, and values they add
	AutorisationComplete = modification,
	AutorisationConsultation = consultation,
	AutorisationInvisible = invisible,
}
