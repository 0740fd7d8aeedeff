/// <summary>
/// Values follow six tiers in a fixed order: suspect, prospect, client, fournisseur, partenaire,
/// concurrent.
/// </summary>
public enum eCleProfilRegis : short
{
	autorisation_saisie_suspect,
	autorisation_saisie_prospect,
	autorisation_saisie_client,
	autorisation_saisie_fournisseur,
	autorisation_saisie_partenaire,
	autorisation_saisie_concurrent,
	/// <summary>
	/// Entry allowed 0..5, ERP code entry 6..11.
	/// </summary>
	saisie_cod_erp_suspect,
	saisie_cod_erp_prospect,
	saisie_cod_erp_client,
	saisie_cod_erp_fournisseur,
	saisie_cod_erp_partenaire,
	saisie_cod_erp_concurrent,
	/// <summary>
	/// Transformations run 12..41, five targets per source tier, skipping the source itself.
	/// </summary>
	autorisation_transfo_suspect_prospect,
	autorisation_transfo_suspect_client,
	autorisation_transfo_suspect_fournisseur,
	autorisation_transfo_suspect_partenaire,
	autorisation_transfo_suspect_concurrent,
	autorisation_transfo_prospect_suspect,
	autorisation_transfo_prospect_client,
	autorisation_transfo_prospect_fournisseur,
	autorisation_transfo_prospect_partenaire,
	autorisation_transfo_prospect_concurrent,
	autorisation_transfo_client_suspect,
	autorisation_transfo_client_prospect,
	autorisation_transfo_client_fournisseur,
	autorisation_transfo_client_partenaire,
	autorisation_transfo_client_concurrent,
	autorisation_transfo_fournisseur_suspect,
	autorisation_transfo_fournisseur_prospect,
	autorisation_transfo_fournisseur_client,
	autorisation_transfo_fournisseur_partenaire,
	autorisation_transfo_fournisseur_concurrent,
	autorisation_transfo_partenaire_suspect,
	autorisation_transfo_partenaire_prospect,
	autorisation_transfo_partenaire_client,
	autorisation_transfo_partenaire_fournisseur,
	autorisation_transfo_partenaire_concurrent,
	autorisation_transfo_concurrent_suspect,
	autorisation_transfo_concurrent_prospect,
	autorisation_transfo_concurrent_client,
	autorisation_transfo_concurrent_fournisseur,
	autorisation_transfo_concurrent_partenaire,
	/// <summary>
	/// Deletion of companies is 42..47 and deletion of contacts is 48..53; inserting anywhere
	/// shifts every later value.
	/// </summary>
	autorisation_suppression_suspect,
	autorisation_suppression_prospect,
	autorisation_suppression_client,
	autorisation_suppression_fournisseur,
	autorisation_suppression_partenaire,
	autorisation_suppression_concurrent,
	autorisation_suppression_contact_suspect,
	autorisation_suppression_contact_prospect,
	autorisation_suppression_contact_client,
	autorisation_suppression_contact_fournisseur,
	autorisation_suppression_contact_partenaire,
	autorisation_suppression_contact_concurrent
}
