/// <summary>
/// Only 1 and 3 are defined; 0 and 2 fall outside any named member.
/// </summary>
public enum eModuleCRM : byte
{
	AGENDA = 1,
	OPPORTUNITES = 3,
	// Other names the parts give these values, and values they add
	OFFRE_GROUPEE,
	Agenda = AGENDA,
	Rdv = AGENDA,
	Tache = AGENDA,
	Opportunites = OPPORTUNITES,
	crmd_opport = OPPORTUNITES,
	Opport = OPPORTUNITES,
	Opportunite = OPPORTUNITES,
}
