/// <summary>
/// Starts at 1; Client1 is 7, and the explicit 8 and 14 continue the sequence without gaps.
/// </summary>
public enum eParametreERP : byte
{
	FamilleStatistique = 1,
	FamilleStatPF,
	ParamEnteteLivraison,
	FamilleStatAffret,
	ParamEnteteCommande,
	Devise,
	Client1,
	ParamEnteteCommandeAch = 8,
	ParamDevis1,
	ParamDevis2,
	ParamDevis3,
	Client2,
	Client3,
	/// <summary>
	/// Values run 14..17, ending with DependanceProd at 17.
	/// </summary>
	ParamLigneCommande1 = 14,
	ParamLigneCommande2,
	ParamLigneCommande3,
	DependanceProd
}
