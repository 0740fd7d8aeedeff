/// <summary>
/// Byte values 0..4; Inconnue at 0 is kept apart from Non_repondu at 1.
/// </summary>
public enum eReponseRdv : byte
{
	Inconnue,
	Non_repondu,
	Peut_etre,
	OUI,
	NON,
	// Other names the parts give these values, and values they add
	Aucune = Inconnue,
	None = Inconnue,
	Indefini = Inconnue,
	EnAttente = Non_repondu,
	AttenteReponses = Non_repondu,
	Sans_reponse = Non_repondu,
	Incertain = Peut_etre,
	Accepte = OUI,
	Accepté = OUI,
	Refus = NON,
	Refuse = NON,
}
