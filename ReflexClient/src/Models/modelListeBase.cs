using System;
using System.Collections.Generic;

namespace ReflexClient.Models
{
	/// <summary>
	/// Model de modèle de base pour les listes.
	/// </summary>
	public class modelListeBase : modelBase
	{
		protected modelListeConfigBase _back_Config;

		#region Membres privés de la classe

		private int _id_liste = -1;
		private int _id_user_prop = -1;
		private string _nom_user_prop = "";
		private bool _estproprietaire = false;
		private bool _favori = false;

		private string _nom_liste = "";
		private eNiveauPartageDoc _niveau_part = 0;
		private List<Tuple<short, int>> _list_users_partage = new List<Tuple<short, int>>();

		private string _txt_rechercher = string.Empty;
		private bool _chk_filtre1 = false;
		private bool _chk_filtre2 = false;
		private bool _chk_favoris = false;
		private bool _chk_recents = false;
		private bool _chk_nouveaux = false;

		#endregion

		#region Properties

		/// <summary>
		/// Configuration de base des listes.
		/// </summary>
		[NoChangeControl()]
		public modelListeConfigBase ConfigBase { get { return _back_Config; } }

		/// <summary>
		/// Identifiant de la liste.
		/// </summary>
		[NoChangeControl()]
		public int Id_liste { get { return _id_liste;  } set { _id_liste = value; } }

		/// <summary>
		/// Identifiant de l'utilisateur propriétaire.
		/// </summary>
		[NoChangeControl()]
		public int Id_user_prop { get { return _id_user_prop; } set { _id_user_prop = value; } }

		/// <summary>
		/// Nom de l'utilisateur propriétaire.
		/// </summary>
		[NoChangeControl()]
		public string Nom_user_prop { get { return _nom_user_prop; } set { _nom_user_prop = value; } }

		/// <summary>
		/// Indique si l'utilisateur est propriétaire de la liste.
		/// </summary>
		[NoChangeControl()]
		public bool EstProprietaire { get { return _estproprietaire; } set { _estproprietaire = value; } }

		/// <summary>
		/// Indique si la liste est favorite.
		/// </summary>
		[NoChangeControl()]
		public bool Favori { get { return _favori; } set { _favori = value; } }

		/// <summary>
		/// Nom de la liste.
		/// </summary>
		public string Nom_liste { get { return _nom_liste; } set { SetProperty<string>(ref _nom_liste, value); } }

		/// <summary>
		/// Niveau de partage.
		/// </summary>
		public eNiveauPartageDoc niveau_part { get { return _niveau_part; } set { SetProperty<eNiveauPartageDoc>(ref _niveau_part, value); } }

		/// <summary>
		/// Liste des utilisateurs partagés.
		/// </summary>
		[NoChangeControl()]
		public List<Tuple<short, int>> list_users_partage { get { return _list_users_partage; } set { SetProperty<List<Tuple<short, int>>>(ref _list_users_partage, value); } }

		/// <summary>
		/// Valeur du champ recherche de la liste.
		/// </summary>
		public string txt_rechercher { get { return _txt_rechercher; } set { SetProperty<string>(ref _txt_rechercher, value); } }

		/// <summary>
		/// Indique si le filtre A est actif.
		/// </summary>
		public bool chk_filtre1 { get { return _chk_filtre1; } set { SetProperty<bool>(ref _chk_filtre1, value); } }

		/// <summary>
		/// Indique si le filtre B est actif.
		/// </summary>
		public bool chk_filtre2 { get { return _chk_filtre2; } set { SetProperty<bool>(ref _chk_filtre2, value); } }

		/// <summary>
		/// Indique si on affiche seulement les favoris.
		/// </summary>
		public bool chk_favoris { get { return _chk_favoris; } set { SetProperty<bool>(ref _chk_favoris, value); } }

		/// <summary>
		/// Indique si on affiche seulement les récents.
		/// </summary>
		public bool chk_recents { get { return _chk_recents; } set { SetProperty<bool>(ref _chk_recents, value); } }

		/// <summary>
		/// Indique si on affiche seulement les nouveaux.
		/// </summary>
		public bool chk_nouveaux { get { return _chk_nouveaux; } set { SetProperty<bool>(ref _chk_nouveaux, value); } }

		#endregion
	}
}
