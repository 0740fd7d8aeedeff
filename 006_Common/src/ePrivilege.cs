/// <summary>
/// Defined values are 1..6, 10 and 16..18; the gaps have no named member.
/// </summary>
public enum ePrivilege : short
{
	SuperUser = 1,
	ServeurUsersAdministrer,
	ServeurParametresAdministrer,
	OptionModifierCRM = 4,
	OptionVoirEnrAnnules,
	OptionReactiverEnrAnnules,
	OptionVoirToutesLesSocietes = 10,
	OptionCubesAdministrer = 16,
	OptionCubeConsoSynchroSources,
	OptionModifierCubes
}
