/// <summary>
/// Only 1 and 3 are defined; 0 and 2 fall outside any named member.
/// </summary>
public enum eModuleCRM : byte
{
	AGENDA = 1,
	OPPORTUNITES = 3
}
