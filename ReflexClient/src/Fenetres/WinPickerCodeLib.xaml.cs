/*
 * Modal picker that lists the code and label rows of the caller's DataSet in a checkbox grid and
 * turns the ticked rows into a filter expression. The caller sets ds_ListeCodes, DataTableName,
 * FilterExpression and the options, then calls Charger. Charger parses the incoming expression to
 * pre-tick rows, builds the columns, binds a copy of the table and applies the row filter. Clicks
 * on the grid toggle the Coche column of that copy. OK rebuilds FilterExpression from the ticks,
 * in multi-select or single-select form, and closes with DialogResult true. The table names
 * BailleurCat and LocationCat add a category combo that narrows the grid by TypeCategorie.
 */
using System.Linq;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Collections.Generic;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.Controles;
using CalreVo.Kernel; // specifique SqlTools
using CalreVo.Wpf;
using System;
using System.Linq.Expressions;
using ReflexClient;
using ReflexClient.AppLayer;

namespace ReflexClient.Fenetres
{
	public partial class WinPickerCodeLib : WindowBase
	{
		/// <summary>
		/// Copy of the caller's first table made by ChargerDonneesGrille. All ticking happens here,
		/// and both validation paths read every row of it whatever the current view filter hides.
		/// </summary>
		private DataTable DrTbl;
		/// <summary>
		/// View over DrTbl that is bound to the grid. Its RowFilter decides which rows are visible,
		/// and ControleGrilleCoche ticks only those.
		/// </summary>
		private DataView DrVw;
		private ToolTip ttFiltre = new ToolTip();
		/// <summary>
		/// Characters that mark an entry as a pattern rather than a plain code. Such entries are
		/// never matched to rows, but Valider_Selection_Swap carries them through unchanged.
		/// </summary>
		private char[] cInterdit = new Char[] { '<', '>', ':', '*', '%' };
		/// <summary>
		/// Inclusion and exclusion parts of the incoming FilterExpression as split by InitFiltres,
		/// with their entries still separated by ';'.
		/// </summary>
		private string strFiltreInclus = "";
		private string strFiltreExclus = "";
		/// <summary>
		/// Table name. BailleurCat and LocationCat enable the category combo and its TypeCategorie
		/// filter.
		/// </summary>
		private string get_strSql_DataTable = "";
		private string strFiltreGrille = "";
		private string strFilterExpression = "";						// sélection au moment du retour
		private string strLibelle = "";
		private bool HasOptionSelectMultiple = false;
		private bool HasOptionSelectLibelle = false;
		private string strTitreColonneCode = "";
		private string strTitreColonneLibelle = "";
		private eVswDataType HasOptionTypeColonneCode;
		private List<string> list_Result = new List<string>();
		private List<string> list_result_Lib = new List<string>();
		private DataSet ds_Result;
		/// <summary>
		/// Set by InitFiltres when the incoming expression was read as an inclusion list. It lets
		/// Valider_Selection_Swap keep the plain exclusion codes.
		/// </summary>
		private bool IsFilterIncluded;
		private vswDataGridCheckBoxColumn ColCheckbox;
		private bool IsAdd = false;

		/// <summary>
		/// ChargerTrad runs here, so column titles set through the properties after construction
		/// replace the localized defaults.
		/// </summary>
		public WinPickerCodeLib(claBag p_oBag) : base(p_oBag, null)
		{
			InitializeComponent();
			ChargerTrad();
		}

		#region Proprietes ============================================================================================================

		/// <summary>
		/// Must be set before Charger. Tables[0] needs Code and Libelle columns, plus TypeCategorie
		/// for the category tables. It must not already hold HasSelection or Coche, because
		/// InitFiltres adds them and DataColumnCollection.Add throws on a duplicate name.
		/// </summary>
		public DataSet ds_ListeCodes
		{
			get { return ds_Result; }
			set { ds_Result = value; }
		}

		public string DataTableName
		{
			get { return get_strSql_DataTable; }
			set { get_strSql_DataTable = value; }
		}

		public string FiltreGrille
		{
			get { return strFiltreGrille; }
			set { strFiltreGrille = value; }
		}

		/// <summary>
		/// On input, InitFiltres reads ';'-separated codes, optionally as "inclusions =
		/// exclusions". On OK the value is replaced by the '|' form built by
		/// Valider_Selection_Swap, or by a single code.
		/// </summary>
		public string FilterExpression
		{
			get { return strFilterExpression; }
			set { strFilterExpression = value; }
		}

		public string Libelle_Liste
		{
			get { return strLibelle; }
			set { strLibelle = value; }
		}

		public bool SelectionMultiplePermise
		{
			get { return HasOptionSelectMultiple; }
			set { HasOptionSelectMultiple = value; }
		}

		public bool SelectionLibelle
		{
			get { return HasOptionSelectLibelle; }
			set { HasOptionSelectLibelle = value; }
		}

		public string Titre_Colonne_Code
		{
			get { return strTitreColonneCode; }
			set { strTitreColonneCode = value; }
		}

		public string Titre_Colonne_Libelle
		{
			get { return strTitreColonneLibelle; }
			set { strTitreColonneLibelle = value; }
		}

		public eVswDataType Type_Colonne_Code
		{
			get { return HasOptionTypeColonneCode; }
			set { HasOptionTypeColonneCode = value; }
		}

		public List<string> Code_Choisi
		{
			get { return list_Result; }
			set { list_Result = value; }
		}

		public List<string> Libelle_Choisi
		{
			get { return list_result_Lib; }
			set { list_result_Lib = value; }
		}

		public bool Ajouter
		{
			get { return IsAdd; }
			set { IsAdd = value; }
		}
		#endregion

		#region Methodes spécifiques ==================================================================================================
		private void ChargerTrad()
		{
			this.Title = "";
			bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "btn_OK", Asy.Valeur, new string[] { });
			bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "btn_Cancel", Asy.Valeur, new string[] { });
			strTitreColonneCode = _oLocal.GetText(Asy.IdRes, "GRILLE-Colonne-Title-Code", Asy.Valeur, new string[] { });
			rad_Exclure.Content = _oLocal.GetText(Asy.IdRes, "BOUTONS-Exclude", Asy.Valeur, new string[] { }) + " :";
			strTitreColonneLibelle = _oLocal.GetText(Asy.IdRes, "GRILLE-Colonne-Title-Libelle", Asy.Valeur, new string[] { });
			rad_Inclure.Content = _oLocal.GetText(Asy.IdRes, "BOUTONS-Include", Asy.Valeur, new string[] { }) + " :";
		}

		/// <summary>
		/// Chargement de la liste et de la grille
		/// </summary>
		public void Charger()
		{
			lbl_description.Content = _oLocal.GetText(Asy.IdRes, "listePublique", Asy.Valeur, new string[] { strLibelle });

			switch (get_strSql_DataTable)
			{
				case "BailleurCat":
				case "LocationCat":
				{
					pan_Filtre.Visibility = Visibility.Visible;
					ChargerFiltreProfil();
					break;
				}
				default:
				{
					pan_Filtre.Visibility = Visibility.Collapsed;
					break;
				}
			}
			// Order matters: InitFiltres adds Coche and HasSelection before ChargerDonneesGrille
			// copies the table, and the combo is filled before FiltrerGrille reads its index.
			InitFiltres();
			if (get_strSql_DataTable == "BailleurCat")
				ChargerListeBailleurCat();
			else
				ChargerGridCodeLib();
			ChargerDonneesGrille();
			FiltrerGrille();
		}
		
		/// <summary>
		/// Validation du dialog
		/// </summary>
		private bool Valider_Selection_Swap()
		{
			string strSeparateur = "";

			string[] strSaisiCode;
			List<string> listStrCode = new List<string>();
			List<string> listStrCode_Ex = new List<string>();

			#region traitement de l'ancien style de code
			// Pattern entries from the incoming expression are kept verbatim. Plain codes are
			// dropped here and come back only if their row is still ticked.
			if (strFiltreInclus.Length > 0)
			{
				strSaisiCode = strFiltreInclus.Split(';');
				for (int i = 0; i <= strSaisiCode.GetUpperBound(0); i++)
				{
					if (strSaisiCode[i].IndexOfAny(cInterdit) != -1)
						listStrCode.Add(strSaisiCode[i]);
				}
			}

			if (strFiltreExclus.Length > 0)
			{
				strSaisiCode = strFiltreExclus.Split(';');
				for (int i = 0; i <= strSaisiCode.GetUpperBound(0); i++)
				{
					if (strSaisiCode[i].IndexOfAny(cInterdit) != -1)
						listStrCode_Ex.Add(strSaisiCode[i]);
				}
			}
			#endregion


			// Every ticked row, visible or not, goes to the inclusion or the exclusion list
			// according to the radio buttons, as its Code or, with SelectionLibelle, its Libelle.
			foreach (DataRow row in DrTbl.Rows)
			{
				if ((bool)row["Coche"])
				{
					string strCode;
					if (!HasOptionSelectLibelle)
						strCode = Convert.ToString(row["Code"]);
					else
						strCode = Convert.ToString(row["Libelle"]);

					if (rad_Inclure.IsChecked == true)
						listStrCode.Add(strCode);
					else
						listStrCode_Ex.Add(strCode);
				}
			}

			// In include mode the grid shows only the inclusions, so plain exclusion codes from
			// the incoming expression are kept as they were.
			if (IsFilterIncluded)
			{
				if (rad_Inclure.IsChecked == true && strFiltreExclus.Length > 0)
				{
					strSaisiCode = strFiltreExclus.Split(';');
					for (int i = 0; i <= strSaisiCode.GetUpperBound(0); i++)
					{
						if (strSaisiCode[i].IndexOfAny(cInterdit) == -1)
							listStrCode_Ex.Add(strSaisiCode[i]);
					}
				}
			}

			// Example: ticked A and B in include mode, with X carried over, gives "A|B|Exclude:X".
			// With exclusions only, the result starts with "|Exclude:". Every entry is trimmed.
			strFilterExpression = "";
			foreach (string strPremierCode in listStrCode)
			{
				if (strSeparateur == "")
					strFilterExpression += strPremierCode.Trim();
				else
					strFilterExpression += strSeparateur + strPremierCode.Trim();
				strSeparateur = "|";
			}

			if (listStrCode_Ex.Count > 0)
			{
				strFilterExpression += "|Exclude:";
				strSeparateur = "";
			}

			foreach (string strPremierCode in listStrCode_Ex)
			{
				if (strSeparateur == "")
					strFilterExpression += strPremierCode.Trim();
				else
					strFilterExpression += strSeparateur + strPremierCode.Trim();
				strSeparateur = "|";
			}
			return true;																	// valider
		}

		/// <summary>
		/// Single selection takes the first ticked row in DrTbl table order and uses its trimmed
		/// Code or Libelle. With no tick the result is an empty string. It always returns true, so
		/// the dialog closes with DialogResult true.
		/// </summary>
		private bool get_Selection_Caddie()
		{
			string strResult = "";
			string strCode;

			if (rad_Exclure.IsChecked == true)
				strResult = "";

			foreach (DataRow row in DrTbl.Rows)
			{
				if ((bool)row["Coche"])
				{
					if (!HasOptionSelectLibelle)
						strCode = Convert.ToString(row["Code"]);
					else
						strCode = Convert.ToString(row["Libelle"]);
					strResult += strCode.Trim();
					break;
				}
			}
			strFilterExpression = strResult;
			return true;														// valider
		}

		// -----------------------------------------
		private void V_Annuler_Swap()
		{
			DataGridCellInfo curCell = _Grid.CurrentCell;

			if (curCell.Item as DataRowView == null)
				return;

			#region Mise à jour des champs cachés
			// Clears HasSelection on every row of the caller's table, then sets it on the clicked
			// grid row, which belongs to the DrTbl copy.
			foreach (DataRow drReset in ds_ListeCodes.Tables[0].Rows)
				drReset["HasSelection"] = false;
			((DataRowView)curCell.Item).Row["HasSelection"] = true;
			#endregion

			this.DialogResult = get_Selection_Caddie();
			this.Close();
		}

		/// <summary>
		/// Uses the same rank-to-type mapping as FiltrerGrille: index 0 gives "1", and no selection
		/// gives an empty string.
		/// </summary>
		private string get_FiltreCategorie()
		{
			if (cbo_Filtre.SelectedIndex == -1)
				return "";
			return "" + (cbo_Filtre.SelectedIndex + 1).ToString();
		}

		private void InitFiltres()
		{
			List<string> list_result = new List<string>();
			string strValue = null;
			bool bTrouve = false;
			strFiltreInclus = "";
			strFiltreExclus = "";
			// Text before " = " is the inclusion part and text after the '=' is the exclusion
			// part. Example: "A;B = C" gives the inclusion part "A;B", and any further " = " in
			// the exclusion part collapses to a space.
			int iPos = strFilterExpression.IndexOf(" = ");

			string[] strSaisiCode;
			if (iPos > -1)
			{
				// inclusion
				if (iPos > 0)
					strFiltreInclus = strFilterExpression.Substring(0, iPos);

				if (iPos + 2 < strFilterExpression.Length)
					strFiltreExclus = strFilterExpression.Substring(iPos + 2);

				strFiltreExclus = strFiltreExclus.Replace(" = ", " ");

				if (strFiltreInclus.Length > 0)
				{
					strSaisiCode = strFiltreInclus.Split(';');
					for (int i = 0; i <= strSaisiCode.GetUpperBound(0); i++)
					{
						if (strSaisiCode[i].IndexOfAny(cInterdit) == -1)
						{
							list_result.Add(strSaisiCode[i]);
							bTrouve = true;
						}
					}
				}

				// Include mode is chosen when at least one plain inclusion code exists. Otherwise
				// the exclusion codes pre-tick rows and Exclure is checked, even when the
				// exclusion part is empty.
				if (bTrouve)
				{
					this.rad_Inclure.IsChecked = true;
					this.IsFilterIncluded = true;
				}
				else
				{
					if (strFiltreExclus.Length > 0)
					{
						strSaisiCode = strFiltreExclus.Split(';');
						for (int i = 0; i <= strSaisiCode.GetUpperBound(0); i++)
						{
							if (strSaisiCode[i].IndexOfAny(cInterdit) == -1)
								list_result.Add(strSaisiCode[i]);
						}
					}
					this.rad_Exclure.IsChecked = true;
					this.IsFilterIncluded = false;
				}
			}
			else
			{
				// Without " = " the whole expression is an inclusion list, so "A;B" ticks the rows
				// A and B.
				strFiltreInclus = strFilterExpression;
				if (strFiltreInclus.Length > 0)
				{
					strSaisiCode = strFiltreInclus.Split(';');
					for (int i = 0; i <= strSaisiCode.GetUpperBound(0); i++)
					{
						if (strSaisiCode[i].IndexOfAny(cInterdit) == -1)
							list_result.Add(strSaisiCode[i]);
					}
				}
				this.rad_Inclure.IsChecked = true;
				this.IsFilterIncluded = true;
			}

			ds_ListeCodes.Tables[0].Columns.Add("HasSelection", Type.GetType("System.Boolean"));
			ds_ListeCodes.Tables[0].Columns.Add("Coche", Type.GetType("System.Boolean"));

			foreach (DataRow row in ds_ListeCodes.Tables[0].Rows)
			{
				if (!HasOptionSelectLibelle)
					strValue = Convert.ToString(row["Code"]);
				else
					strValue = Convert.ToString(row["Libelle"]);

				// A row is matched on its Code, or its Libelle with SelectionLibelle, against the
				// listed entries. Coche starts equal to HasSelection.
				row["HasSelection"] = list_result.Contains(strValue.Trim());
				row["Coche"] = row["HasSelection"];
			}
		}

		/// <summary>
		/// Filtre par type de catégorie (tables BailleurCat, LocationCat) : un choix par type, du
		/// type 1 au plus grand type de la liste (FiltrerGrille filtre sur le rang + 1).
		/// </summary>
		private void ChargerFiltreProfil()
		{
			cbo_Filtre.Items.Clear();
			DataTable dtCodes = ds_ListeCodes.Tables[0];
			if (!dtCodes.Columns.Contains("TypeCategorie"))
				return;

			// Non-numeric and non-positive types are ignored. Example: types 1 and 3 give the
			// items "1", "2" and "3".
			int iTypeMax = 0;
			foreach (DataRow row in dtCodes.Rows)
			{
				int iType;
				if (int.TryParse(Convert.ToString(row["TypeCategorie"]), out iType) && iType > iTypeMax)
					iTypeMax = iType;
			}
			for (int iType = 1; iType <= iTypeMax; iType++)
				cbo_Filtre.Items.Add(iType.ToString());
		}

		/// <summary>Grille des catégories de bailleurs : les mêmes colonnes code et libellé.</summary>
		private void ChargerListeBailleurCat()
		{
			ChargerGridCodeLib();
		}

		private void ChargerGridCodeLib()
		{
			_Grid.Columns.Clear();
			// Checkbox column bound to Coche. It serves as the select column, and its header
			// filter state drives ControleGrilleCoche.
			ColCheckbox = _Grid.AddCheckBoxColumn("Coche");
			ColCheckbox.IsSelectColumn = true;
			ColCheckbox.Header = "";
			ColCheckbox.MinWidth = 30;
			ColCheckbox.SetFormat(false);

			vswDataGridTextColumn vswDataGridTextColumnCod = _Grid.AddTextColumn("Code");
			vswDataGridTextColumnCod.Header = strTitreColonneCode;
			vswDataGridTextColumnCod.Width = 80;
			vswDataGridTextColumnCod.MinWidth = 80;
			// The Code column is formatted with the caller's Type_Colonne_Code; the Libelle column
			// always uses String.
			vswDataGridTextColumnCod.SetFormat(HasOptionTypeColonneCode, "");

			vswDataGridTextColumn vswDataGridTextColumnLib = _Grid.AddTextColumn("Libelle");
			vswDataGridTextColumnLib.Header = strTitreColonneLibelle;
			vswDataGridTextColumnLib.Width = new DataGridLength(1.0, DataGridLengthUnitType.Star);
			vswDataGridTextColumnLib.MinWidth = 120;
			vswDataGridTextColumnLib.SetFormat(eVswDataType.String, "");
		}

		private void ChargerDonneesGrille()
		{
			// DataView.ToTable copies the rows, so ticks made in the grid do not reach the
			// caller's table. DrVw is then rebuilt over the copy.
			DrVw = new DataView();
			DrVw.Table = ds_ListeCodes.Tables[0];      // Je crée un dataView temporaire pour le tri
			DrVw.Sort = "";
			DrTbl = DrVw.ToTable();			// Copie de la DataTable
			DrVw = new DataView();
			DrVw.Table = DrTbl;
			_Grid.ItemsSource = DrVw;
		}

		private void ControleGrilleCoche()
		{
			bool IsTrue;
			// A null FilterIsChecked leaves the ticks unchanged. True or false ticks or unticks
			// every row that currently passes the view filter.
			if ((ColCheckbox.FilterIsChecked != null) && (ColCheckbox.FilterIsChecked == true))
			{
				IsTrue = true;
			}
			else if ((ColCheckbox.FilterIsChecked != null) && (ColCheckbox.FilterIsChecked == false))
			{
				IsTrue = false;
			}
			else
			{
				return;
			}
			foreach (DataRowView row in DrVw)
			{
				row.Row["Coche"] = IsTrue;
			}
		}

		private void FiltrerGrille()
		{
			// Starts from the caller's FiltreGrille. Combo rank 0 adds TypeCategorie = '1', rank 1
			// adds '2', and so on.
			string strGrilleMaitre = strFiltreGrille;

			if ((DataTableName == "BailleurCat") || (DataTableName == "LocationCat"))
			{
				if (cbo_Filtre.SelectedIndex > -1)
				{
					SqlTools.addAnd(ref strGrilleMaitre, "TypeCategorie = '" + (cbo_Filtre.SelectedIndex + 1) + "'");
				}
			}

			_Grid.UnselectAll();
			_Grid.BuildFilter();
			// The grid's own filter text is added only when it parsed. If RowFilter rejects the
			// combined expression, the filter is cleared and all rows show.
			if (!_Grid.SyntaxError)
				SqlTools.addAnd(ref strGrilleMaitre, _Grid.FilterExpression);
			try
			{
				DrVw.RowFilter = strGrilleMaitre;
			}
			catch
			{
				DrVw.RowFilter = "";
			}
			DrVw.Sort = "";

			// Puts the selection on the first visible row, if any.
			if (DrVw.Count > 0)
				_Grid.SelectedIndex = 0;
		}
		#endregion;

		#region Gestion évènements ====================================================================================================

		private void cbo_Filtre_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// Filtering runs only once the window reports it is initialised, so selection changes
			// made while loading do not trigger it.
			if (this._Fenetre_est_Initialisee)
				FiltrerGrille();
		}

		private void btn_OK_Click(object sender, RoutedEventArgs e)
		{
			// Multi-select builds the include/exclude expression, while single-select keeps only
			// the first ticked row.
			if (HasOptionSelectMultiple)
				this.DialogResult = Valider_Selection_Swap();
			else
				this.DialogResult = get_Selection_Caddie();

			this.Close();
		}

		/// <summary>
		/// Click sur la grille, gérer le CAddie
		/// </summary>
		private void _Grid_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			// A left click anywhere on a row cell flips that row's Coche, not only a click in the
			// checkbox column.
			DataGridCellInfo curCell = _Grid.CurrentCell;
			if ((!(curCell.Item is DataRowView)) )
				return;

			DataRowView dv = (DataRowView)(curCell.Item);
			if (dv == null)
				return;
			dv.Row["Coche"] = !(bool)(dv.Row["Coche"]);
		}

		protected virtual void _Grid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
		{
			if (!_Grid.IsMouseOverRow(e))
				return;

			IvswDataGridColumn curCol = _Grid.CurrentColumn as IvswDataGridColumn;
			if (curCol == null)
				return;

			// Only a double-click in the checkbox column ends the dialog, using the
			// single-selection result.
			if (curCol.FieldName == "Coche")
				V_Annuler_Swap();

		}

		private void _Grid_FilterChanged(object sender, EventArgs e)
		{
			if (_Fenetre_est_Initialisee)
				FiltrerGrille();
		}

		private void _Grid_FullSelectionChanged(object sender, EventArgs e)
		{
			// Reacts to a change in the checkbox column header state by ticking or unticking the
			// visible rows.
			if (_Fenetre_est_Initialisee)
				ControleGrilleCoche();
		}
		#endregion

	}
}
