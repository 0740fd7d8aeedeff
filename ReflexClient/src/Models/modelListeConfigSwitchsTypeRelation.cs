namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration des propriétés de la liste des relations qui ont en commun 0 ou n switchs de type de relation.
	/// </summary>
	public class modelListeConfigSwitchsTypeRelation : modelListeConfigBase
	{
		#region Membres privés de la classe

		private bool _chk_suspects = true; // On affiche les types Suspect.
		private bool _chk_prospects = true;  // On affiche les types Prospect.
		private bool _chk_clients = true; // On affiche les types Client.
		private bool _chk_fournisseurs = true; // On affiche les types Fourniseur.
		private bool _chk_partenaires = false; // On affiche les types Partenaire.
		private bool _chk_concurrents = false; // On affiche les types Concurrent.
		private bool _chk_sans_societe = false; // On affiche les contacts sans société.
		private bool _chk_annules = false;

		#endregion

		#region Constructeur(s)

		public modelListeConfigSwitchsTypeRelation()
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Indique si les suspects sont visibles.
		/// </summary>
		public bool chk_suspects { get { return _chk_suspects; } set { SetProperty<bool>(ref _chk_suspects, value); } }

		/// <summary>
		/// Indique si les prospects sont visibles.
		/// </summary>
		public bool chk_prospects { get { return _chk_prospects; } set { SetProperty<bool>(ref _chk_prospects, value); } }

		/// <summary>
		/// Indique si les clients sont visibles.
		/// </summary>
		public bool chk_clients { get { return _chk_clients; } set { SetProperty<bool>(ref _chk_clients, value); } }

		/// <summary>
		/// Indique si les fournisseurs sont visibles.
		/// </summary>
		public bool chk_fournisseurs { get { return _chk_fournisseurs; } set { SetProperty<bool>(ref _chk_fournisseurs, value); } }

		/// <summary>
		/// Indique si les partenaires sont visibles.
		/// </summary>
		public bool chk_partenaires { get { return _chk_partenaires; } set { SetProperty<bool>(ref _chk_partenaires, value); } }

		/// <summary>
		/// Indique si les concurrents sont visibles.
		/// </summary>
		public bool chk_concurrents { get { return _chk_concurrents; } set { SetProperty<bool>(ref _chk_concurrents, value); } }

		/// <summary>
		/// Indique si les contacts sans société sont visibles.
		/// </summary>
		public bool chk_sans_societe { get { return _chk_sans_societe; } set { SetProperty<bool>(ref _chk_sans_societe, value); } }

		public bool chk_annules { get { return _chk_annules; } set { SetProperty<bool>(ref _chk_annules, value); } }
		#endregion
	}
}
