/// <summary>
/// Byte values 0..3; Aucun is 0 and is the default.
/// </summary>
public enum eDomaineDoc : byte
{
	Aucun,
	Listes_CRM,
	Cubes,
	Listes_Cubes
}
