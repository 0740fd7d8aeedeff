/// <summary>
/// Short values 0..4 in declared order; inserting a member renumbers the later ones.
/// </summary>
public enum eDemandeRequeteSQL : short
{
	Execution,
	ComptageOuTest,
	Construction,
	TestMesure,
	Autonome
}
