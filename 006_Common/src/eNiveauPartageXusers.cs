/// <summary>
/// Values match eNiveauPartageDoc for 0..2 and add Partage_par_X as 3.
/// </summary>
public enum eNiveauPartageXusers : byte
{
	Prive,
	Partage,
	Reference,
	Partage_par_X
}
