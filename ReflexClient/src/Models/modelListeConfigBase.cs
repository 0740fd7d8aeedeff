using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using ReflexClient.Common;

namespace ReflexClient.Models
{
	/// <summary>
	/// Model de la configuration de base des listes.
	/// </summary>
	public class modelListeConfigBase : modelBase
	{
		#region Membres privés de la classe

		private bool _chk_init_filtre1 = false; // Indique si le filtre A est actif à l'initialisation.
		private bool _chk_init_filtre2 = false; // Indique si le filtre B est actif à l'initialisation.
		private bool _chk_init_favoris = false; // Indique si l'affichage est limité aux favoris à l'initialisation.
		private bool _chk_init_recents = false; // Indique si l'affichage est limité aux récents à l'initialisation.
		private bool _chk_init_nouveaux = false; // Indique si l'affichage est limité aux nouveaux à l'initialisation.
		private bool _activer_filtre_avance = false; // Indique si le filtre avancé est actif.
		private string _filtre_avance = ""; // Valeur du filtre avancé.
		private ObservableCollection<claXMLListeFiltre> _list_filtres = new ObservableCollection<claXMLListeFiltre>();

		// Collections de 3 tris pour pouvoir gérer un tri secondaire le cas échéant.
		private string[] _sort_field = new string[3];
		private string[] _sort_label = new string[3];
		private bool[] _sort_asc = new bool[3];

		#endregion

		#region Constructeur(s)

		public modelListeConfigBase()
		{
			sort_field0 = string.Empty;
			sort_label0 = string.Empty;
			sort_asc0 = false;

			sort_field1 = string.Empty;
			sort_label1 = string.Empty;
			sort_asc1 = false;

			sort_field2 = string.Empty;
			sort_label2 = string.Empty;
			sort_asc2 = false;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Indique si le filtre A est actif à l'initialisation.
		/// </summary>
		public bool chk_init_filtre1 { get { return _chk_init_filtre1; } set { SetProperty<bool>(ref _chk_init_filtre1, value); } }

		/// <summary>
		/// Indique si le filtre B est actif à l'initialisation.
		/// </summary>
		public bool chk_init_filtre2 { get { return _chk_init_filtre2; } set { SetProperty<bool>(ref _chk_init_filtre2, value); } }

		/// <summary>
		/// Indique si l'affichage est limité aux favoris à l'initialisation.
		/// </summary>
		public bool chk_init_favoris { get { return _chk_init_favoris; } set { SetProperty<bool>(ref _chk_init_favoris, value); } }

		/// <summary>
		/// Indique si l'affichage est limité aux récents à l'initialisation.
		/// </summary>
		public bool chk_init_recents { get { return _chk_init_recents; } set { SetProperty<bool>(ref _chk_init_recents, value); } }

		/// <summary>
		/// Indique si l'affichage est limité aux nouveaux à l'initialisation.
		/// </summary>
		public bool chk_init_nouveaux{ get { return _chk_init_nouveaux; } set { SetProperty<bool>(ref _chk_init_nouveaux, value); } }

		/// <summary>
		/// Indique si le filtre avancé est actif.
		/// </summary>
		public bool activer_filtre_avance { get { return _activer_filtre_avance; } set { SetProperty<bool>(ref _activer_filtre_avance, value); } }

		/// <summary>
		/// Valeur du filtre avancé.
		/// </summary>
		public string filtre_avance { get { return _filtre_avance; } set { SetProperty<string>(ref _filtre_avance, value); } }

		/// <summary>
		/// Collection des critères de filtrage de la liste en cours.
		/// </summary>
		public ObservableCollection<claXMLListeFiltre> list_filtres { get { return _list_filtres; } set { _list_filtres = value; } }

		/// <summary>
		/// Collection des champs de tri de la liste en cours.
		/// </summary>
		[NoChangeControl()]
		public string[] sort_field { get { return _sort_field; } }

		/// <summary>
		/// Collection des libellés des champs de tri de la liste en cours.
		/// </summary>
		[NoChangeControl()]
		public string[] sort_label { get { return _sort_label; } }

		/// <summary>
		/// Collection des ordres de tri à utiliser par liste en cours.
		/// </summary>
		[NoChangeControl()]
		public bool[] sort_asc { get { return _sort_asc; } }

		/// <summary>
		/// Champ de tri principal.
		/// </summary>
		public string sort_field0 { get { return _sort_field[0]; } set { SetProperty<string>(ref _sort_field[0], value); } }

		/// <summary>
		/// Libellé du champ de tri principal.
		/// </summary>
		public string sort_label0 { get { return _sort_label[0]; } set { SetProperty<string>(ref _sort_label[0], value); } }

		/// <summary>
		/// Ordre de tri principal.
		/// </summary>
		public bool sort_asc0 { get { return _sort_asc[0]; } set { SetProperty<bool>(ref _sort_asc[0], value); } }

		/// <summary>
		/// Champ de tri secondaire.
		/// </summary>
		public string sort_field1 { get { return _sort_field[1]; } set { SetProperty<string>(ref _sort_field[1], value); } }

		/// <summary>
		/// Libellé du champ de tri secondaire.
		/// </summary>
		public string  sort_label1 { get { return _sort_label[1]; } set { SetProperty<string>(ref _sort_label[1], value); } }

		/// <summary>
		/// Ordre de tri secondaire.
		/// </summary>
		public bool sort_asc1 { get { return _sort_asc[1]; } set { SetProperty<bool>(ref _sort_asc[1], value); } }

		/// <summary>
		/// Champ de tri tertiaire.
		/// </summary>
		public string sort_field2 { get { return _sort_field[2]; } set { SetProperty<string>(ref _sort_field[2], value); } }

		/// <summary>
		/// Libellé du champ de tri tertiaire.
		/// </summary>
		public string sort_label2 { get { return _sort_label[2]; } set { SetProperty<string>(ref _sort_label[2], value); } }

		/// <summary>
		/// Ordre de tri tertiaire.
		/// </summary>
		public bool sort_asc2 { get { return _sort_asc[2]; } set { SetProperty<bool>(ref _sort_asc[2], value); } }

		#endregion

		#region Méthodes

		public override bool HasChanges(Dictionary<string, object> p_Values)
		{
			return base.HasChanges(p_Values) ? true : ListFiltresHasChanges(p_Values);
		}

		private bool ListFiltresHasChanges(Dictionary<string, object> p_Values)
		{
			var newFiltres = p_Values["list_filtres"] as List<object>;

			if (newFiltres == null) return true;

			var nb = newFiltres.Count;
			if (nb != list_filtres.Count()) return true;

			for (int i = 0; i < list_filtres.Count(); i++)
			{
				// Une modif par enrichissement sera forcément à la fin de la collection.
				if (!list_filtres[i].Equals((claXMLListeFiltre)newFiltres[i])) return true;
			}

			return false;
		}

		#endregion
	}
}
