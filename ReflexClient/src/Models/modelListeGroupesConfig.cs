namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration des propriétés de la liste des groupes.
	/// </summary>
	public class modelListeGroupesConfig : modelListeConfigBase
	{
		#region Membres privés de la classe

		private bool _chk_annules = false;

		#endregion

		#region Constructeur(s)

		public modelListeGroupesConfig()
		{
		}

		#endregion

		#region Properties

		public bool chk_annules { get { return _chk_annules; } set { SetProperty<bool>(ref _chk_annules, value); } }

		#endregion
	}
}
