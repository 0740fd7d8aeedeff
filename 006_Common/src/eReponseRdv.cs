/// <summary>
/// Byte values 0..4; Inconnue at 0 is kept apart from Non_repondu at 1.
/// </summary>
public enum eReponseRdv : byte
{
	Inconnue,
	Non_repondu,
	Peut_etre,
	OUI,
	NON
}
