/// <summary>
/// Privileges are short codes. A member without an explicit value is one more than the member
/// before it, so OptionCubeConsoSynchroSources is 17. The alias names reuse the code of the member
/// they name, so only the first fourteen names have distinct codes.
/// </summary>
public enum ePrivilege : short
{
	SuperUser = 1,
	ServeurUsersAdministrer,
	ServeurParametresAdministrer,
	OptionModifierCRM = 4,
	OptionVoirEnrAnnules,
	OptionReactiverEnrAnnules,
	/// <summary>
	/// Codes 7 to 9 have no name here.
	/// </summary>
	OptionVoirToutesLesSocietes = 10,
	OptionCubesAdministrer = 16,
	OptionCubeConsoSynchroSources,
	OptionModifierCubes,
	// Other names the parts give these values, and values they add
	CRM_Lecture,
	/// <summary>
	/// Acces_Non_Commercial is 20, because CRM_Lecture continues from OptionModifierCubes (18) as
	/// 19.
	/// </summary>
	Acces_Non_Commercial,
	Changer_Login,
	TALK_ENABLED,
	SuperAdmin = SuperUser,
	crmp_admin = SuperUser,
	Admin_Users = ServeurUsersAdministrer,
	crmp_admin_user = ServeurUsersAdministrer,
	Admin_Parametres = ServeurParametresAdministrer,
	eAdministration = ServeurParametresAdministrer,
	CRM_Modification = OptionModifierCRM,
	/// <summary>
	/// Five names share code 6.
	/// </summary>
	MODIF = OptionReactiverEnrAnnules,
	Reactivation = OptionReactiverEnrAnnules,
	Reactivation_etablissement_autorisee = OptionReactiverEnrAnnules,
	modif_fiche_inactive = OptionReactiverEnrAnnules,
	MAJData_N3 = OptionReactiverEnrAnnules,
	CubeAdministration = OptionCubesAdministrer,
	AutoriserSynchronisationCubes = OptionCubeConsoSynchroSources,
}
