/// <summary>
/// Byte values 0..2; Aucun is 0, the default when no module is set.
/// </summary>
public enum eModuleReflex : byte
{
	Aucun,
	CRM,
	CUBES,
	// Other names the parts give these values, and values they add
	ADM,
	DES,
	SOCIETE = CRM,
	ModuleDossier = CRM,
	CUBE = CUBES,
	Cubes = CUBES,
}
