/// <summary>
/// Starts at 400, so the members run 400..405; insert only at the end.
/// </summary>
public enum eClePrivilegeProfilRegis : short
{
	crm_activer = 400,
	module_crm_1,
	module_crm_3,
	geolocalisation_activer,
	geolocalisation_maj_auto,
	geolocalisation_saisie_manuelle,
	// Other names the parts give these values, and values they add
	masquer_opport,
	ConsulterPersonnes,
	crm_activee = crm_activer,
}
