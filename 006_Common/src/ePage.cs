/// <summary>
/// GROUPES is set to 4, so 3 is unused; the following members run 5..13.
/// </summary>
public enum ePage : short
{
	ACCUEIL,
	SOCIETES,
	CONTACTS,
	GROUPES = 4,
	AGENDA,
	CUBES,
	OPPORTUNITES,
	NOTES,
	RDV,
	TACHES,
	ABSENCES,
	PRIVE,
	ANNONCES
}
