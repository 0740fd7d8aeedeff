/*
 * Holds the notes list's own filter settings on top of the shared list configuration it inherits:
 * two search texts, two integer selectors, a min/max pair and six flags. Every setter routes
 * through SetProperty, so these values are tracked like the inherited ones. The inherited
 * HasChanges then also compares the inherited filter collection.
 */
namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration des propriétés de la liste des notes.
	/// </summary>
	public class modelListeNotesConfig : modelListeConfigBase
	{
		#region Membres privés de la classe

		/// <summary>
		/// Both search texts start as empty strings rather than null, like txt_rechercher in the
		/// list base.
		/// </summary>
		private string _txt_rechercher_notes = "";
		private string _txt_rechercher_fiches = "";
		private int _id_user = 0;
		private int _id_categorie_memo = 0;
		/// <summary>
		/// The min and max bounds are separate fields, set independently and both starting at zero;
		/// neither setter compares one with the other.
		/// </summary>
		private int _sld_horizon_creation_min = 0;
		private int _sld_horizon_creation_max = 0;
		/// <summary>
		/// The six flags below all start false.
		/// </summary>
		private bool _chk_pj_uniquement = false;
		private bool _chk_fiche_societe = false;
		private bool _chk_fiche_groupe = false;
		private bool _chk_fiche_contact = false;
		private bool _chk_fiche_opport = false;
		private bool _chk_fiche_activite = false;

		#endregion

		#region Constructeur(s)

		public modelListeNotesConfig()
		{

		}

		#endregion

		#region Properties

		public string txt_rechercher_notes { get { return _txt_rechercher_notes; } set { SetProperty<string>(ref _txt_rechercher_notes, value); } }

		public string txt_rechercher_fiches { get { return _txt_rechercher_fiches; } set { SetProperty<string>(ref _txt_rechercher_fiches, value); } }

		public int id_user { get { return _id_user; } set { SetProperty<int>(ref _id_user, value); } }

		public int id_categorie_memo { get { return _id_categorie_memo; } set { SetProperty<int>(ref _id_categorie_memo, value); } }

		public int sld_horizon_creation_min { get { return _sld_horizon_creation_min; } set { SetProperty<int>(ref _sld_horizon_creation_min, value); } }

		public int sld_horizon_creation_max { get { return _sld_horizon_creation_max; } set { SetProperty<int>(ref _sld_horizon_creation_max, value); } }

		public bool chk_pj_uniquement { get { return _chk_pj_uniquement; } set { SetProperty<bool>(ref _chk_pj_uniquement, value); } }

		public bool chk_fiche_societe { get { return _chk_fiche_societe; } set { SetProperty<bool>(ref _chk_fiche_societe, value); } }

		public bool chk_fiche_groupe { get { return _chk_fiche_groupe; } set { SetProperty<bool>(ref _chk_fiche_groupe, value); } }

		public bool chk_fiche_contact { get { return _chk_fiche_contact; } set { SetProperty<bool>(ref _chk_fiche_contact, value); } }

		public bool chk_fiche_opport { get { return _chk_fiche_opport; } set { SetProperty<bool>(ref _chk_fiche_opport, value); } }

		public bool chk_fiche_activite { get { return _chk_fiche_activite; } set { SetProperty<bool>(ref _chk_fiche_activite, value); } }

		#endregion
	}
}
