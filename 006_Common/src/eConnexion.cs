/// <summary>
/// Short values Serveur = 0 and Client = 1; new members go at the end.
/// </summary>
public enum eConnexion : short
{
	Serveur,
	Client
}
