/// <summary>
/// Int values 0..5; Inactive is 0, the default for an unset mode.
/// </summary>
public enum eModeSaisie
{
	Inactive,
	Consultation,
	Creation,
	Modification,
	Duplication,
	Abandon
}
