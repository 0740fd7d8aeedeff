/*
 * Builds the select-list and join text for a cube request by walking the field names recorded for
 * the current request and appending fragments to the shared strings m_strBaseSQLSelect and
 * m_strBaseSQLJoin. Each field is looked up in the cube structure table and takes one branch: a
 * cached HS_ fragment, a CASE over a boolean field, a plain column, a generic-type join, a column
 * with DisplayTableId above 255, a display-table join, or a temporal-axis expression. A join to
 * the temporal-axis table is added at the end when any field or base table refers to @mesure. The
 * two helpers read the same structure table, one rebuilding the dimension name lists and one
 * blanking the cached HS_ fragments.
 */
#pragma warning disable 618
using System;
using System.Data.SqlClient;
using System.Collections;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
	public partial class claDataCubeExtractor : claDataAccess4
	{
		/// <summary>
		/// construction des clauses SQLSelect et SQLJoin du cube
		/// </summary>
		private void f_Create_JoinTables_Cube(eDemandeRequeteSQL @objBaseDemandeRequeteSQL)
		{
			string strSQLAxeTemporel = "";
			string strPrefixeAlias = "";
			dsCubeSchema.dtCubeChampRow objCubeChampRow;
			dsCubeSchema.dtCubeChampRow objCubeChampBoolRow;
			string strAliasTable = "";
			string strTableAddCol = "";
			string strAliasTableAddCol="";
			string strChampCodeAddCol="";
			string strChampLabelAddCol="";
			string strAliasTableId = "";
			string strColId = "";
			// Set by any field whose expression refers to @mesure, or by a base table name
			// containing it; it decides whether the single [G] join is added after the loop.
			bool bljoinGpAxeTempo = false;
			bool bSQL = false;

			// Fragments are appended in the order of
			// m_TableauFieldNameInsereDansBaseDemandeCourante, and names missing from the
			// structure table are skipped with nothing appended.
			foreach (string strFieldName in m_TableauFieldNameInsereDansBaseDemandeCourante)
			{
				objCubeChampRow = m_dsCubeStructure.dtCubeChamp.FindByFieldName(strFieldName);

				if (objCubeChampRow != null)
				{
					// A cached HS_SQLSelect wins over every other branch, and the continue skips
					// them all. Example: the cached text "X.Col" becomes ",X.Col]" in the select
					// and the HS_SQLJoin text is appended after a comma.
					if (!string.IsNullOrEmpty(objCubeChampRow.HS_SQLSelect))
					{
						m_strBaseSQLSelect = m_strBaseSQLSelect + "," + objCubeChampRow.HS_SQLSelect.Trim();
						if (!(objCubeChampRow.HS_SQLSelect.TrimEnd().EndsWith("]")))
						{
							m_strBaseSQLSelect = m_strBaseSQLSelect + "]";
						}
						m_strBaseSQLJoin = m_strBaseSQLJoin + "," + objCubeChampRow.HS_SQLJoin.Trim();
						continue;
					}

					// A blank JoinAlias falls back to "A" as the alias for the main table in every
					// fragment below.
					if (string.IsNullOrEmpty(objCubeChampRow.JoinAlias.Trim()))
					{
						strPrefixeAlias = "A";
					}
					else
					{
						strPrefixeAlias = objCubeChampRow.JoinAlias;
					}

					// Standard columns go through the boolean, plain and display-table branches;
					// any other list style is treated as a temporal-axis expression in the else
					// branch.
					if (objCubeChampRow.List_Id_Style == eListSQLColumn.StandardColumn)
					{
						// A boolean field needs both wordings; after f_Throw_Error the method
						// returns, keeping whatever earlier fields already appended.
						if (!string.IsNullOrEmpty(objCubeChampRow.BoolFieldName.Trim()))
						{
							if (string.IsNullOrEmpty(objCubeChampRow.TextTrue))
							{
								f_Throw_Error("Donnée cube " + objCubeChampRow.FieldName + " : Wording de la valeur OUI manquant.", "", "Erreur Structure du Cube", "");
								return;
							}
							if (string.IsNullOrEmpty(objCubeChampRow.TextFalse))
							{
								f_Throw_Error("Donnée cube " + objCubeChampRow.FieldName + " : Wording de la valeur NON manquant.", "", "Erreur Structure du Cube", "");
								return;
							}
							// The tested expression is the boolean row's List_SQLSelect, else its
							// Cube_SQLSelect, else alias.BoolFieldName; 0 maps to TextTrue and any
							// other value to TextFalse. If the boolean row is not found, nothing
							// is appended for this field.
							objCubeChampBoolRow = m_dsCubeStructure.dtCubeChamp.FindByFieldName(objCubeChampRow.BoolFieldName);
							if (objCubeChampBoolRow != null)
							{
								if (!string.IsNullOrEmpty(objCubeChampBoolRow.List_SQLSelect.Trim()))
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + objCubeChampRow.FieldName + " = Case " + objCubeChampBoolRow.List_SQLSelect + " When 0 Then '" + objCubeChampRow.TextTrue + "' Else '" + objCubeChampRow.TextFalse + "' End ";
								}
								else if (!string.IsNullOrEmpty(objCubeChampBoolRow.Cube_SQLSelect.Trim()))
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + objCubeChampRow.FieldName + " = Case " + objCubeChampBoolRow.Cube_SQLSelect + " When 0 Then '" + objCubeChampRow.TextTrue + "' Else '" + objCubeChampRow.TextFalse + "' End ";
								}
								else
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + objCubeChampRow.FieldName + " = Case " + strPrefixeAlias + "." + objCubeChampRow.BoolFieldName + " When 0 Then '" + objCubeChampRow.TextTrue + "' Else '" + objCubeChampRow.TextFalse + "' End ";
								}
							}
						}
						else
						{
							// Outside a display table the value is taken directly: List_SQLSelect,
							// else Cube_SQLSelect, else alias.CodColumn, else alias.FieldName.
							// Example: alias A, CodColumn Cod_X, FieldName Lib_X gives ",A.Cod_X
							// As Lib_X]".
							if (objCubeChampRow.List_InDisplayTable == false)
							{
								// La colonne associée doit etre intégrée telle quelle
								if (!string.IsNullOrEmpty(objCubeChampRow.List_SQLSelect.Trim()))
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + objCubeChampRow.List_SQLSelect + " As " + objCubeChampRow.FieldName + "]";
								}
								else if (!string.IsNullOrEmpty(objCubeChampRow.Cube_SQLSelect.Trim()))
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + objCubeChampRow.Cube_SQLSelect + " As " + objCubeChampRow.FieldName + "]";
								}
								else if (!string.IsNullOrEmpty(objCubeChampRow.CodColumn.Trim()))
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + "," + strPrefixeAlias + "." + objCubeChampRow.CodColumn + " As " + objCubeChampRow.FieldName + "]";
								}
								else
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + "," + strPrefixeAlias + "." + objCubeChampRow.FieldName + "]";
								}
							}
							else if (objCubeChampRow.DisplayTableId == Convert.ToInt16(eSchemaTable.TypeGeneriqueFilter))
							{
								// La colonne associée doit etre intégrée telle quelle
								if (string.IsNullOrEmpty(objCubeChampRow.CodColumn.Trim()))
								{
									// A generic-type join needs both CodColumn and Typ_Generique;
									// without them the build stops here.
									f_Throw_Error("Donnée cube " + objCubeChampRow.FieldName + " : CodColumn Vide.", "", "Erreur Structure du Cube", "");
									return;
								}
								if (string.IsNullOrEmpty(objCubeChampRow.Typ_Generique.Trim()))
								{
									f_Throw_Error("Donnée cube " + objCubeChampRow.FieldName + " : TypTypeGenerique Vide.", "", "Erreur Structure du Cube", "");
									return;
								}

								if (string.IsNullOrEmpty(objCubeChampRow.DisplayAlias.Trim()))
								{
									// The default alias is "D" followed by the lowercased type
									// code.
									strAliasTable = "D" + objCubeChampRow.Typ_Generique.ToLower();
								}
								else
								{
									strAliasTable = objCubeChampRow.DisplayAlias;
								}
								m_strBaseSQLSelect = m_strBaseSQLSelect + " , [" + strAliasTable + "." + objCubeChampRow.FieldName + "]";
								// The join matches Typ_Generique on both sides, pins the alias to
								// the literal type code, and matches CodColumn to the alias Id.
								m_strBaseSQLJoin = m_strBaseSQLJoin + " LEFT JOIN " + strAliasTable + " ON (" + strPrefixeAlias + ".Typ_Generique = " + strAliasTable + ".Typ_Generique AND " + strAliasTable + ".Typ_Generique = '" + objCubeChampRow.Typ_Generique + "' AND " + objCubeChampRow.CodColumn + " = " + strAliasTable + ".Id)";
							}
							else if (objCubeChampRow.DisplayTableId > 255)
							{
								// La colonne associée doit etre intégrée telle quelle
								if (!string.IsNullOrEmpty(objCubeChampRow.List_SQLSelect.Trim()))
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + objCubeChampRow.List_SQLSelect + "]";
								}
								else
								{
									m_strBaseSQLSelect = m_strBaseSQLSelect + ",[" + objCubeChampRow.FieldName + "]";
								}
							}
							else
							{
								strTableAddCol = m_objSC.Get_NomTable(objCubeChampRow.DisplayTableId);
								if (string.IsNullOrEmpty(objCubeChampRow.DisplayAlias.Trim()))
								{
									// The default alias is "D" followed by the table id, so id 12
									// gives "D12".
									strAliasTable = "D" + objCubeChampRow.DisplayTableId.ToString();
								}
								else
								{
									strAliasTable = objCubeChampRow.DisplayAlias;
								}

								if (!string.IsNullOrEmpty(objCubeChampRow.CodColumn.Trim()))
								{
									strChampCodeAddCol = objCubeChampRow.CodColumn;
								}

								else
								{
									// The code column is derived by replacing the first four
									// characters of FieldName, so "Lib_Pays" gives "Cod_Pays";
									// this needs a FieldName of at least four characters or
									// Substring throws.
									strChampCodeAddCol = "Cod_" + objCubeChampRow.FieldName.Substring(4);
								}

								if (!string.IsNullOrEmpty(objCubeChampRow.DisplayColumn.Trim()))
								{
									strChampLabelAddCol = objCubeChampRow.DisplayColumn;
								}
								else
								{
									strChampLabelAddCol = strChampCodeAddCol;
								}
								// The id column is "Id_" plus the text after the first underscore
								// of the label column, so "Lib_Pays" gives "Id_Pays"; with no
								// underscore IndexOf returns -1 and the whole name is kept, so
								// "Pays" also gives "Id_Pays".
								strColId = "Id_" + strChampLabelAddCol.Substring(strChampLabelAddCol.IndexOf("_") + 1);

								// With no TextNull the id column is selected and is aliased only
								// when its name differs from FieldName; otherwise a CASE maps -1
								// to TextNull.
								if (string.IsNullOrEmpty(objCubeChampRow.TextNull.Trim()))
								{
									if (strColId == objCubeChampRow.FieldName)
									{
										m_strBaseSQLSelect += strAliasTable + "." + strColId + "]";
									}
									else
									{
										m_strBaseSQLSelect += strAliasTable + "." + strColId + " As " + objCubeChampRow.FieldName + "]";
									}
								}
								else
								{
									m_strBaseSQLSelect += " ,Case " + strAliasTable + "." + strColId + " when -1 then '" + objCubeChampRow.TextNull + "' End As " + objCubeChampRow.FieldName + "]";
								}

								strAliasTableId = "";
								strAliasTableAddCol = "";
								// DisplayParent names the parent column on the display table and
								// CodParent the one on the main alias, each defaulting to the
								// other; when both are blank, strAliasTableId stays empty and no
								// parent condition is added.
								if (!string.IsNullOrEmpty(objCubeChampRow.DisplayParent.Trim()))
								{
									strAliasTableAddCol = objCubeChampRow.DisplayParent;

									if (!string.IsNullOrEmpty(objCubeChampRow.CodParent.Trim()))
									{
										strAliasTableId = objCubeChampRow.CodParent;
									}
									else
									{
										strAliasTableId = strAliasTableAddCol;
									}
								}
								else if (!string.IsNullOrEmpty(objCubeChampRow.CodParent.Trim()))
								{
									strAliasTableId = objCubeChampRow.CodParent;
									strAliasTableAddCol = objCubeChampRow.CodParent;
								}

								// Without a parent, the left side of the join is List_SQLSelect,
								// else Cube_SQLSelect, else alias.code column, and it is compared
								// with the display alias label column.
								if (string.IsNullOrEmpty(strAliasTableId))
								{
									// pas de gestion de parentté
									if (!string.IsNullOrEmpty(objCubeChampRow.List_SQLSelect))
									{
										m_strBaseSQLJoin += " LEFT JOIN " + strTableAddCol + "," + strAliasTable + " ON (" + objCubeChampRow.List_SQLSelect + " = " + strAliasTable + "." + strChampLabelAddCol;
									}
									else if (!string.IsNullOrEmpty(objCubeChampRow.Cube_SQLSelect))
									{
										m_strBaseSQLJoin += " LEFT JOIN " + strTableAddCol + "," + strAliasTable + " ON (" + objCubeChampRow.Cube_SQLSelect + " = " + strAliasTable + "." + strChampLabelAddCol;
									}
									else
									{
										m_strBaseSQLJoin += " LEFT JOIN " + strTableAddCol + "," + strAliasTable + " ON (" + strPrefixeAlias + "." + strChampCodeAddCol + " = " + strAliasTable + "." + strChampLabelAddCol;
									}
								}
								else
								{
									// gestion de la parentté
									m_strBaseSQLJoin += " LEFT JOIN " + strTableAddCol + "," + strAliasTable + " ON (" + strPrefixeAlias + "." + strAliasTableId + " = " + strAliasTable + "." + strAliasTableAddCol + " AND " + strPrefixeAlias + "." + strChampCodeAddCol + " = " + strAliasTable + "." + strChampLabelAddCol;
								}

								// The ON clause is still open at this point and is closed below;
								// tables whose name starts with "typege" also get a Typ_Generique
								// match before the closing parenthesis.
								if (strTableAddCol.StartsWith("typege"))
								{
									bSQL = true;
								}
								else
								{
									bSQL = false;
								}

								if (bSQL)
								{
									m_strBaseSQLJoin = m_strBaseSQLJoin + " AND " + strPrefixeAlias + ".Typ_Generique = " + strAliasTable + ".Typ_Generique ) ";
								}
								else
								{
									m_strBaseSQLJoin += " ) ";
								}
							}
						}
					}
					else
					{
						if (!(string.IsNullOrEmpty(objCubeChampRow.List_SQLSelect.Trim())))
						{
							// The @mesure-style placeholders are resolved by f_FormatSQLString
							// using the temporal-axis name and the cube's default measure field.
							strSQLAxeTemporel = f_FormatSQLString(objCubeChampRow.List_SQLSelect, m_objCubeDateFactory.NomSQL_AxeTemporel, m_objCubeRow.Def_Measure_FieldName);

							m_strBaseSQLSelect = m_strBaseSQLSelect + " ," + strSQLAxeTemporel + " AS " + objCubeChampRow.FieldName + "]";
							if (objCubeChampRow.List_SQLSelect.ToLower().Contains("@mesure"))
							{
								bljoinGpAxeTempo = true;
							}
						}
						else if (!(string.IsNullOrEmpty(objCubeChampRow.Cube_SQLSelect.Trim())))
						{
							strSQLAxeTemporel = f_FormatSQLString(objCubeChampRow.Cube_SQLSelect, m_objCubeDateFactory.NomSQL_AxeTemporel, m_objCubeRow.Def_Measure_FieldName);

							m_strBaseSQLSelect = m_strBaseSQLSelect + " ," + strSQLAxeTemporel + " AS " + objCubeChampRow.FieldName + "]";
							if (objCubeChampRow.Cube_SQLSelect.ToLower().Contains("@mesure"))
							{
								bljoinGpAxeTempo = true;
							}
						}
						else if ((objCubeChampRow.FieldName.ToLower().StartsWith("@mesure")))
						{
							// A field named from @mesure is summed under its own name and also
							// requires the [G] join.
							m_strBaseSQLSelect = m_strBaseSQLSelect + " ,sum(" + objCubeChampRow.FieldName + ") AS " + objCubeChampRow.FieldName + "]";
							bljoinGpAxeTempo = true;
						}
						else if (!string.IsNullOrEmpty(objCubeChampRow.CodColumn.Trim()))
						{
							m_strBaseSQLSelect = m_strBaseSQLSelect + "," + strPrefixeAlias + "." + objCubeChampRow.CodColumn + " As " + objCubeChampRow.FieldName + "]";
						}
						else
						{
							m_strBaseSQLSelect = m_strBaseSQLSelect + "," + strPrefixeAlias + "." + objCubeChampRow.FieldName + "]";
						}
					}
				}
			}
			if (m_NomTableEndoBase.ToLower().Contains("@mesure") || m_NomTableExoBase.ToLower().Contains("@mesure"))
			{
				bljoinGpAxeTempo = true;
			}

			if (bljoinGpAxeTempo)
			{
				// Only one [G] join is added, however many fields asked for it, and its condition
				// comes from f_CalculWhereClauseFromExceptionJoin.
				m_strBaseSQLJoin = m_strBaseSQLJoin + " LEFT JOIN " + m_NomTableAxeTempo + " [G] ON (" + f_CalculWhereClauseFromExceptionJoin() + ")";
			}
		}

		/// <summary>
		/// Rebuilds both dimension lists from rows with ToBusinessView = 1: Typ_Champ 1 goes to the
		/// column list and Typ_Champ 0 to the row list; other Typ_Champ values go to neither.
		/// </summary>
		private void f_MajColMoinsRecentes()
		{
			dsCubeSchema.dtCubeChampRow objCubeChampRow = null;
			m_TabFieldNameDimensionColonne = new System.Collections.ArrayList();
			// Recuperation dans le cube Champ les éléments de type Dimension Colonne
			foreach (System.Data.DataRowView currentObjCubeChampRow in new System.Data.DataView(m_dsCubeStructure.dtCubeChamp, "ToBusinessView = 1 and Typ_Champ=1", "", System.Data.DataViewRowState.CurrentRows))
			{
				objCubeChampRow = (dsCubeSchema.dtCubeChampRow)currentObjCubeChampRow.Row;
				m_TabFieldNameDimensionColonne.Add(objCubeChampRow.FieldName);
			}
			m_TabFieldNameDimensionLigne = new System.Collections.ArrayList();
			// Recuperation dans le cube Champ les éléments de type Dimension Ligne
			foreach (System.Data.DataRowView currentObjCubeChampRow1 in new System.Data.DataView(m_dsCubeStructure.dtCubeChamp, "ToBusinessView = 1 and Typ_Champ=0", "", System.Data.DataViewRowState.CurrentRows))
			{
				objCubeChampRow = (dsCubeSchema.dtCubeChampRow)currentObjCubeChampRow1.Row;
				m_TabFieldNameDimensionLigne.Add(objCubeChampRow.FieldName);
			}
		}

		/// <summary>
		/// Blanks the cached HS_ fragments on every row, so that the next build of joins falls
		/// through to the computed branches instead of reusing the cached text.
		/// </summary>
		private void f_DechargerSchemaCube()
		{
			foreach (System.Data.DataRow currentObjCubeChampRow in m_dsCubeStructure.dtCubeChamp.Rows)
			{
				dsCubeSchema.dtCubeChampRow objCubeChampRow = (dsCubeSchema.dtCubeChampRow)currentObjCubeChampRow;
				objCubeChampRow.HS_SQLSelect = "";
				objCubeChampRow.HS_SQLGroupBy = "";
				objCubeChampRow.HS_SQLJoin = "";
			}
		}

	}
}
