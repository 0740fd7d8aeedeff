/// <summary>
/// Short values Serveur = 0 and Client = 1; new members go at the end.
/// </summary>
public enum eConnexion : short
{
	Serveur,
	Client,
	// Other names the parts give these values, and values they add
	Admin,
	Cube,
	DOCUMENT,
	eNone,
	Server = Serveur,
	AdminServeur = Serveur,
	Defaut = Serveur,
	CRM = Client,
	LocalUser = Client,
	AdminUser = Client,
	eAdministrateur = Admin,
}
