/*
 * Base class for list configuration handlers: it holds a typed dataset of field and group
 * definitions for a list and reads it from a language-specific XML file. Subclasses implement the
 * abstract hooks that supply groups, complete categories and fill the primary table. Initialiser
 * must run before the helpers that read _dsListeConfig, or the dsListeConfig setter must fill it
 * first, because it stays null until then. A subclass sets _Nom_Fichier before calling
 * Initialiser. After that, the other methods read or rewrite rows of the dtListeChamp table:
 * comparing them with a document's field array, reordering them, disabling them by group, building
 * new list parameters from them, or appending standard date and user columns.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using CalreVo.Kernel;

namespace ReflexClient.AppLayer
{
	/// <summary>
	/// Subclasses supply the group table, the category completion, a new list parameter object and
	/// the filling of the primary data table.
	/// </summary>
	public abstract class claAppListeParamRoot : claAppRoot
	{
		#region Déclaration interne
		//--------------------------

		protected ClaLocalisation _oLocal;
		protected ClaAppLayer _oBaseCliente;

		//-- Config liste --//
		protected Common.dsListeConfig _dsListeConfig = null;

		//-- Construction de la liste --//
		protected DataSet _dsListeData = null;
		protected DataTable _dt_Primaire = null;

		protected string _Filtre_Primaire = "";
		protected string _Filtre_Secondaire = "";

		/// <summary>
		/// Base name of the configuration file. The full path is BaseDirectory + "/Config/" + this
		/// name + the current language + ".xml".
		/// </summary>
		protected string _Nom_Fichier = "";

		/// <summary>
		/// Only exposed read-only here, so any refusal message has to be written by a subclass.
		/// </summary>
		protected string _MessageRefus = "";
		#endregion

		#region Protected STUB
		//-------------------

		public abstract Common.dsListeConfig.dtListeGroupeDataTable Get_table_Groupes();
		/// <summary>
		/// Called only after the XML file has been read successfully, so implementations can rely
		/// on a filled dtListeChamp.
		/// </summary>
		protected abstract void Completer_Table_Categories();
		public abstract Common.claXMLListeParamRoot Get_New_ListeParam();
		protected abstract void Fill_DataTable_Primaire(Common.dsListeConfig.dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete);
		#endregion

		public claAppListeParamRoot(Common.claBag p_oBag, ClaAppLayer p_oBaseCliente)
			: base(p_oBag)
		{
			// The localisation object is cached from the bag and later used to fetch the labels of
			// the added date columns.
			_oLocal = p_oBag.Local;
			_oBaseCliente = p_oBaseCliente;
		}

		#region Public STUB
		//-----------------

		public string MessageRefus
		{
			get { return _MessageRefus; }
		}

		public Common.dsListeConfig dsListeConfig
		{
			get { return _dsListeConfig; }
			set { _dsListeConfig = value; }
		}

		public string Filtre_Primaire
		{
			get { return _Filtre_Primaire; }
			set { _Filtre_Primaire = value; }
		}

		public string Filtre_Secondaire
		{
			get { return _Filtre_Secondaire; }
			set { _Filtre_Secondaire = value; }
		}
		#endregion

		/// <summary>
		/// Fonction de comparaison de la liste des champs 
		/// de la table de configuration et de la liste des champs de la requete
		/// </summary>
		/// <param name="p_dtChamps"></param>
		/// <param name="p_Tableau_Champs"></param>
		/// <returns></returns>
		//--------------------------
		public bool Liste_Recuperer_Champs(Common.dsListeConfig.dtListeChampDataTable p_dtChamps, List<Common.claXMLListeParamChamp> p_Tableau_Champs)
		{
			// The caller's list is copied before being cleared, because it is rebuilt in place and
			// the old content is still needed for the comparison.
			Common.claXMLListeParamChamp[] Tableau_Champs_COPIE = new Common.claXMLListeParamChamp[p_Tableau_Champs.Count];
			Common.claXMLListeParamChamp[] Tableau_Champs_Schema = new Common.claXMLListeParamChamp[0];

			Common.claXMLListeParamChamp oXMLTableau_Champs;
			Int32 i = 0;

			p_Tableau_Champs.CopyTo(Tableau_Champs_COPIE);
			// The method has a side effect besides its result: the caller's list is replaced with
			// the currently checked fields.
			p_Tableau_Champs.Clear();

			//-- Constitution du tableau de nom de champs satisfaisant a la requete
			foreach (Common.dsListeConfig.dtListeChampRow oDataRow in (from Common.dsListeConfig.dtListeChampRow dtRow in p_dtChamps
																	   where dtRow.Order > -1 && dtRow.Checked == true
																	   orderby dtRow.Order
																	   select dtRow))
			{
				// Only rows with Order > -1 and Checked are taken, sorted by Order, and each one
				// carries its name and width.
				oXMLTableau_Champs = new Common.claXMLListeParamChamp();

				oXMLTableau_Champs.FieldName = oDataRow.FieldName;
				oXMLTableau_Champs.Width = oDataRow.Width;

				p_Tableau_Champs.Add(oXMLTableau_Champs);
			}

			Tableau_Champs_Schema = new Common.claXMLListeParamChamp[p_Tableau_Champs.Count]; ;

			p_Tableau_Champs.CopyTo(Tableau_Champs_Schema);

			//-- COMPARAISON --/

			if (Tableau_Champs_Schema.Count() != Tableau_Champs_COPIE.Count())
			{
				// A different count means the selection changed. For example, 3 fields before and
				// 2 checked now returns true.
				return true;
			}
			else
			{

				//-- Comparaison de chacun des champs pour voir si il y une difference
				for (i = 0; i < Tableau_Champs_COPIE.Count(); i++)
				{
					//-- Ya Difference --//
					if (Tableau_Champs_Schema[i].FieldName != Tableau_Champs_COPIE[i].FieldName)
					{
						// Fields are compared by position and name only, and widths are ignored.
						// For example, [A,B] before and [B,A] now returns true.
						return true;
					}
				}
				//-- Pas de differences --//
				return false;
			}
		}

		/// <summary>
		/// Positionner les champs de la liste dans l'ordre du tableau des champs d'un document (à partir
		/// de p_Ordre_Debut, avec sa largeur) ; les champs absents du tableau n'ont plus de position.
		/// Le choix des champs affichés (Checked) reste celui de la table.
		/// </summary>
		//--------------------------
		public void Liste_Positionner_Champs(Common.dsListeConfig.dtListeChampDataTable p_dtChamps, List<Common.claXMLListeParamChamp> p_Tableau_Champs, int p_Ordre_Debut)
		{
			// Positions are numbered from p_Ordre_Debut and advance only for fields that are
			// found. Starting at 0 with [X, Unknown, Y], X gets 0 and Y gets 1.
			int Ordre = p_Ordre_Debut;

			foreach (Common.dsListeConfig.dtListeChampRow oDataRow in p_dtChamps)
			{
				// Every row is reset first, so fields missing from the array fall out of the Order
				// > -1 queries used elsewhere.
				oDataRow.Order = -1;
			}

			foreach (Common.claXMLListeParamChamp oChamp in p_Tableau_Champs)
			{
				Common.dsListeConfig.dtListeChampRow oDataRow = p_dtChamps.FindByFieldName(oChamp.FieldName);
				// Names unknown to the table are skipped without using up a position.
				if (oDataRow == null) continue;

				oDataRow.Order = Ordre++;
				// A width of zero or less keeps the width already in the table.
				if (oChamp.Width > 0) oDataRow.Width = oChamp.Width;
			}
		}

		/// <summary>
		/// Désactiver Champ hors groupe
		/// </summary>
		/// <param name="p_dtChamps"></param>
		/// <param name="p_dtGroupes"></param>
		//------------------------
		public void Desactiver_champs_hors_groupe(Common.dsListeConfig.dtListeChampDataTable p_dtChamps, Common.dsListeConfig.dtListeGroupeDataTable p_dtGroupes)
		{
			List<String> oListeGroupName = new List<string>();

			foreach (Common.dsListeConfig.dtListeGroupeRow oDataRow in p_dtGroupes)
			{
				// The group names are collected once, then each field is checked against this
				// list.
				oListeGroupName.Add(oDataRow.GroupName);
			}
			foreach (Common.dsListeConfig.dtListeChampRow oDataRow in p_dtChamps)
			{
				if (oListeGroupName.Contains(oDataRow.GroupName) == false)
				{
					// Fields whose group is not listed are hidden from both the grid and the
					// filter, while their Checked flag is left unchanged.
					oDataRow.GridEnabled = false;
					oDataRow.FilterEnabled = false;
				}
			}
		}

		public virtual void Initialiser()
		{
			// The return value is ignored. If the file is missing, the handler ends up with an
			// empty, freshly created dataset, and categories are not completed.
			f_Schema_Lire_Fichier_XML(_Nom_Fichier);
		}

		//-- Gestion du placement 
		protected void Ajouter_Champ_New_ListeParam(Common.claXMLListeParamRoot p_ListeParam, string p_FieldName)
		{
			// A field name absent from the configuration adds nothing to the list.
			Common.dsListeConfig.dtListeChampRow oDr = _dsListeConfig.dtListeChamp.FindByFieldName(p_FieldName);

			if (oDr != null)
			{
				Common.claXMLListeParamChamp oXMLTableau_Champs_Schema = new Common.claXMLListeParamChamp();

				oXMLTableau_Champs_Schema.FieldName = p_FieldName;
				// The width comes from the configuration row and not from the caller.
				oXMLTableau_Champs_Schema.Width = oDr.Width;

				p_ListeParam.Tableau_Champs.Add(oXMLTableau_Champs_Schema);
			}
		}

		//-- Tri d'une nouvelle liste sur un champ de la configuration (rang et sens)
		protected void Ajouter_Tri_New_ListeParam(Common.claXMLListeParamRoot p_ListeParam, string p_FieldName, int p_Ordre, bool p_Ascendant)
		{
			// Sorts on fields unknown to the configuration are dropped silently.
			if (_dsListeConfig.dtListeChamp.FindByFieldName(p_FieldName) == null) return;

			p_ListeParam.Tableau_Tri.Add(new Common.claXMLListeParamTri { FieldName = p_FieldName, Ordre = p_Ordre, Ascendant = p_Ascendant });
		}

		//-- Nouvelle liste : les champs cochés de la configuration, dans leur ordre
		protected T New_ListeParam_Champs_Coches<T>() where T : Common.claXMLListeParamRoot, new()
		{
			T oListeParam = new T();

			// Uses the same filter and order as Liste_Recuperer_Champs, so a new list starts with
			// exactly the fields that are checked and positioned.
			foreach (Common.dsListeConfig.dtListeChampRow oDataRow in (from Common.dsListeConfig.dtListeChampRow dtRow in _dsListeConfig.dtListeChamp
																	   where dtRow.Order > -1 && dtRow.Checked == true
																	   orderby dtRow.Order
																	   select dtRow))
			{
				Ajouter_Champ_New_ListeParam(oListeParam, oDataRow.FieldName);
			}

			return oListeParam;
		}

		#region Schema
		//------------

		private bool f_Schema_Lire_Fichier_XML(string Nom_Fichier)
		{
			//-- INITIALISATION --//
			_dsListeConfig = new Common.dsListeConfig();

			//-- PATH --/
			var PathFichierXMLSchema = AppDomain.CurrentDomain.BaseDirectory + "/Config/" + Nom_Fichier + _oBag.Local.Language + ".xml";

			// The dataset was replaced before this check, so any previous configuration is
			// discarded even when the file does not exist.
			if (System.IO.File.Exists(PathFichierXMLSchema) == true)
			{
				//-- Lecture du fichier XML --//
				_dsListeConfig.ReadXml(PathFichierXMLSchema);

				//-- Classement des categories --/
				Completer_Table_Categories();

				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Unlike the main loader, this merges an entity file into the existing _dsListeConfig,
		/// which must already be set.
		/// </summary>
		protected bool f_Schema_Lire_Fichier_XML_Entite(eSchemaTable p_id_schema_table)
		{
			string Nom_Fichier = "";

			switch (p_id_schema_table)
			{
				case eSchemaTable.Contact:
					Nom_Fichier = "cco_Contacts";
					break;
				default:
					// Only Contact has a file name, so any other table returns false without
					// touching the dataset.
					return false;
			}

			string PathFichierXMLSchema = AppDomain.CurrentDomain.BaseDirectory + "/Config/" + Nom_Fichier + _oBag.Local.Language + ".xml";

			if (System.IO.File.Exists(PathFichierXMLSchema) == true)
			{
				//-- Remplama de l'objet schema --//
				Common.dsListeConfig dsListeConfigSchemaFiltre = new Common.dsListeConfig();

				//-- Lecture du fichier XML --//
				dsListeConfigSchemaFiltre.ReadXml(PathFichierXMLSchema);
				// DataSet.Merge adds the new rows, and rows whose primary key matches an existing
				// row update that row instead of duplicating it.
				_dsListeConfig.Merge(dsListeConfigSchemaFiltre);

				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Completion de champ datetime __delta_modif,__date_modif,__date_creation,__delta_creation
		/// </summary>
		/// <param name="p_dtChamps"></param>
		/// <param name="p_feminin"></param>
		protected void f_Completer_table_Champs_Dates_Users(Common.dsListeConfig.dtListeChampDataTable p_dtChamps, bool p_feminin)
		{
			// New columns are placed after the highest existing PickerPosition. With a maximum of
			// 12, the seven rows added below get positions 13 through 19.
			Int32 iPosition = (int)p_dtChamps.Compute("MAX(PickerPosition)", "");

			//-- Completion de la table --/
			Common.dsListeConfig.dtListeChampRow oDr;


			iPosition = iPosition + 1;

			//-- __date_modif --/
			oDr = p_dtChamps.AddNewRow("__date_modif");
			// Each label is fetched by resource id, with the French text as fallback. p_feminin
			// only chooses between the gendered header forms.
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1264", "Date de modification", new string[] { });
			if (p_feminin == false)
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "120", "Modifié le", new string[] { });
			}
			else
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "285", "Modifiée le", new string[] { });
			}
			oDr.id_Style = 2;
			oDr.Width = 100;
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			oDr.GridEnabled = true;
			oDr.FilterEnabled = true;

			iPosition = iPosition + 1;

			//-- __delta_modif --//
			oDr = p_dtChamps.AddNewRow("__delta_modif");
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1393", "Delta modif", new string[] { });
			oDr.id_Style = 4;
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			// The delta rows get no header and no grid flag, so they serve for filtering only,
			// through the join table named here.
			oDr.FilterEnabled = true;
			oDr.JoinTable = "TABLE_JOINTURE";

			iPosition = iPosition + 1;

			//-- __date_modif;__delta_modif --//
			oDr = p_dtChamps.AddNewRow("__date_modif;__delta_modif");
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1393", "Delta modif", new string[] { });
			if (p_feminin == false)
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "1429", "Delta modification", new string[] { });
			}
			else
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "1429", "Delta modification", new string[] { });
			}
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			// The Order and Checked values of these rows are not set here.
			oDr.GridEnabled = true;
			oDr.Width = 150;

			iPosition = iPosition + 1;

			//-- __date_creation --/
			oDr = p_dtChamps.AddNewRow("__date_creation");
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1193", "Date de création", new string[] { });
			if (p_feminin == false)
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "184", "Créé le", new string[] { });
			}
			else
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "261", "Créée le", new string[] { });
			}
			oDr.id_Style = 2;
			oDr.Width = 100;
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			oDr.GridEnabled = true;
			oDr.FilterEnabled = true;

			iPosition = iPosition + 1;

			//-- __delta_creation --//
			oDr = p_dtChamps.AddNewRow("__delta_creation");
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1427", "Delta création", new string[] { });
			oDr.id_Style = 4;
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			oDr.FilterEnabled = true;
			oDr.JoinTable = "TABLE_JOINTURE";

			iPosition = iPosition + 1;

			//-- FORMAT DEMANDE POUR QUE C'EST ANGLAIS EST BIEN CA TYPE DATE --//

			oDr = p_dtChamps.AddNewRow("__date_modif;__date_creation"); // creation
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1427", "Delta création", new string[] { });
			if (p_feminin == false)
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "1435", "Créé / Modifié le", new string[] { });
			}
			else
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "1436", "Créée / Modifiée le", new string[] { });
			}
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			oDr.GridEnabled = true;
			oDr.Width = 150;
			iPosition = iPosition + 1;

			// A combined user column, enabled for both the grid and the filter.
			oDr = p_dtChamps.AddNewRow("__logusermodif;__logusercre");
			oDr.LongName = _oLocal.GetText(Asy.IdRes, "1243", "Créé par", new string[] { });
			if (p_feminin == false)
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "1472", "Créateur / Modificateur", new string[] { });
			}
			else
			{
				oDr.HeaderText = _oLocal.GetText(Asy.IdRes, "1473", "Créatrice / Modificatrice", new string[] { });
			}
			oDr.id_Style = 2;
			oDr.GroupName = "Infos_Creation";
			oDr.PickerPosition = iPosition;
			oDr.GridEnabled = true;
			oDr.FilterEnabled = true;
			oDr.Width = 100;
		}

		// Gestion des durées de clients. Calcul spécifique c_ttes_duree_DATEDIFF_CALENDRIER_cte
		protected void f_Completer_table_Champs_Duree_calendrier(Common.dsListeConfig.dtListeChampDataTable p_dtChamps)
		{
			Common.dsListeConfig.dtListeChampRow oDr;
			oDr = p_dtChamps.FindByFieldName("c_ttes_duree_DATEDIFF_CALENDRIER_cte");
			// Nothing happens if the configuration has no such field.
			if (oDr != null)
			{
				// The SQL select is overridden with an expression that yields the month and year
				// of c_ttes_date_inscription_cte as text joined by ';'.
				oDr.SQLSelect = " CAST(MONTH(c_ttes_date_inscription_cte) as nvarchar) + ';' + CAST(YEAR(c_ttes_date_inscription_cte) as nvarchar)";
			}
		}

		#endregion
	}
}
