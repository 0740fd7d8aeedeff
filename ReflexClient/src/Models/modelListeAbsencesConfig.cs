/*
 * Holds the absences list's own filter settings (two integer selectors and two flags) on top of
 * the shared list configuration it inherits. Each setter goes through SetProperty from the model
 * base, so writes here join the same change handling as the inherited sort and filter settings.
 */
namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration des propriétés de la liste des absences.
	/// </summary>
	public class modelListeAbsencesConfig : modelListeConfigBase
	{
		#region Membres privés de la classe

		/// <summary>
		/// Both identifiers start at zero.
		/// </summary>
		private int _id_user_agenda = 0;
		private int _id_motif_absence = 0;
		private bool _chk_passe = false;
		private bool _chk_annules = false;

		#endregion

		#region Constructeur(s)

		public modelListeAbsencesConfig()
		{
		}

		#endregion

		#region Properties

		public int id_user_agenda { get { return _id_user_agenda; } set { SetProperty<int>(ref _id_user_agenda, value); } }

		public int id_motif_absence { get { return _id_motif_absence; } set { SetProperty<int>(ref _id_motif_absence, value); } }

		public bool chk_passe { get { return _chk_passe; } set { SetProperty<bool>(ref _chk_passe, value); } }

		public bool chk_annules { get { return _chk_annules; } set { SetProperty<bool>(ref _chk_annules, value); } }

		#endregion
	}
}
