/// <summary>
/// Byte values 0..5 in declared order; new origins go at the end.
/// </summary>
public enum eOrigineCreationEvt : byte
{
	ReflexClient,
	RdvOrganisateur,
	RdvInvite,
	RdvDesigne,
	TacheDesignee,
	AbsenceDesignee
}
