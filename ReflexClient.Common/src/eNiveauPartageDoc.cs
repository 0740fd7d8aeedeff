/// <summary>
/// Byte values 0..2 share their numbers with the first three members of eNiveauPartageXusers.
/// </summary>
public enum eNiveauPartageDoc : byte
{
	Prive,
	Partage,
	Reference,
	// Other names the parts give these values, and values they add
	prt_Prive = Prive,
	partage_doc_en_priv = Prive,
	Particulier = Prive,
	peut_lire = Partage,
	lecture = Partage,
	Societe = Partage,
	document_de_ref_en_vue_effort = Reference,
}
