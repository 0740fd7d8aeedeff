using System.ComponentModel;

/// <summary>
/// Description texts hold the display labels; the byte values 0..4 follow the declared order.
/// </summary>
public enum eModeSynchro : byte
{
	[Description("Batch")]
	Batch,
	[Description("Démarrage Application")]
	DemarrageAppli,
	[Description("Arrêt Application")]
	ArretAppli,
	[Description("Ponctuel")]
	Ponctuel,
	[Description("Timer")]
	Timer,
	// Other names the parts give these values, and values they add
	Synchro_Complete,
	Synchro_Ped,
	Synchro_Postevente,
	eSynchroAcceptFull,
	mcDescendante,
	tLocalCollecteSiG,
	Session = Ponctuel,
	Synchro_Timer = Timer,
}
