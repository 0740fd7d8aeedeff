/// <summary>
/// Byte values 0..2 share their numbers with the first three members of eNiveauPartageXusers.
/// </summary>
public enum eNiveauPartageDoc : byte
{
	Prive,
	Partage,
	Reference
}
