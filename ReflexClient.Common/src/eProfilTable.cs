/// <summary>
/// Only 0, 1, 3 and 50 are named; etablissement and meta_societe are set explicitly.
/// </summary>
public enum eProfilTable : byte
{
	aucun,
	societe,
	etablissement = 3,
	meta_societe = 50,
	// Other names the parts give these values, and values they add
	soc = societe,
	etab = etablissement,
}
