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
	AbsenceDesignee,
	// Other names the parts give these values, and values they add
	RdvReel_ODMReelle,
	evt_demat_modifie_dans_reflex,
	evt_demat_annule_dans_reflex,
	cours_reel_annule,
	evt_demat_creee_reflex = ReflexClient,
}
