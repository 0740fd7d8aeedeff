/// <summary>
/// Values match eNiveauPartageDoc for 0..2 and add Partage_par_X as 3.
/// </summary>
public enum eNiveauPartageXusers : byte
{
	Prive,
	Partage,
	Reference,
	Partage_par_X,
	// Other names the parts give these values, and values they add
	Acces_utilisateur_proprietaire,
	Societe = Partage,
	Groupe = Partage,
	Acces_libre = Reference,
	Tous = Reference,
	Personnes = Partage_par_X,
}
