/// <summary>
/// Byte values 0..2; Aucun is 0, the default when no module is set.
/// </summary>
public enum eModuleReflex : byte
{
	Aucun,
	CRM,
	CUBES
}
