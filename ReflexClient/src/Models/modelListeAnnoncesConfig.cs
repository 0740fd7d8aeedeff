namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration des propriétés de la liste des annonces.
	/// </summary>
	public class modelListeAnnoncesConfig : modelListeConfigBase
	{
		#region Membres privés de la classe

		private bool _chk_passe = false;
		private bool _chk_annules = false;

		#endregion

		#region Constructeur(s)

		public modelListeAnnoncesConfig()
		{
		}

		#endregion

		#region Properties

		public bool chk_passe { get { return _chk_passe; } set { SetProperty<bool>(ref _chk_passe, value); } }

		public bool chk_annules { get { return _chk_annules; } set { SetProperty<bool>(ref _chk_annules, value); } }

		#endregion
	}
}
