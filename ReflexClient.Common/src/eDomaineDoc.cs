/// <summary>
/// Byte values 0..3; Aucun is 0 and is the default.
/// </summary>
public enum eDomaineDoc : byte
{
	Aucun,
	Listes_CRM,
	Cubes,
	Listes_Cubes,
	// Other names the parts give these values, and values they add
	DOM_GROUPECONTACT,
	Normal = Aucun,
	CRM = Listes_CRM,
	Liste = Listes_CRM,
	Absence = Listes_CRM,
	DOC_AU_FORMAT_FLUX = Listes_CRM,
	module = Listes_CRM,
	Cube = Cubes,
	cube = Cubes,
	dmd_ModeleCUBE = Cubes,
	dmd_CUBESGEST = Listes_Cubes,
}
