/// <summary>
/// Byte-backed: Compteur is zero and the default, CLE_ID_BASE_IDENTITY is one.
/// </summary>
public enum eTypeCle : byte
{
	Compteur,
	CLE_ID_BASE_IDENTITY,
}
