/*
 * Builds SQL text fragments for a data cube from the cube field schema in hr.dtCubeChamp and the
 * measure selection in io. Private_BuildSQL walks the field names in il and picks the fragments by
 * each field's setup: HS_ snippets used as given, plain columns, decoded foreign-key columns
 * left-joined to a display table, boolean CASE expressions, or actor description dimensions handed
 * to Private_BuildSQLDscActor. Private_CompleteSQL then appends join openings and measure names
 * for the selected measures to it, and adds one final join to iu when any table reference involved
 * contains C_CST_TABLE_J. Both methods only append to it, iw and iu and never reset them, so each
 * call adds to the text already held there.
 */
using System;
using System.Data;
using System.Linq;
using ReflexClient.BusinessLayer.CCLObjectLayer;
using ReflexClient.Common;
using VSData10;
using ReflexClient.DataLayer;

namespace ReflexClient.DataLayer
{
	public partial class claDataCubeExtractor : claDataAccess4
	{
        #region Méthodes privées

        /// <summary>
        /// Appends fragments for each cube field to it, iw and iu, in the order the names come from
        /// il. A configuration error stops the whole method through f_Throw_Error and return, and
        /// leaves in place whatever earlier fields already appended.
        /// </summary>
        private void Private_BuildSQL()
        {
            dsCubeSchema.dtCubeChampRow l_dtCubeChampRow = null;
            String l_TableRef;
            String l_DisplayTable;
            String l_MyDisplayTable;
            String l_ExternalTable;
            String l_DisplayWhere;
            String l_JoinColumn;
            // Declared outside the loop, so the flag carries over from one field to the next
            // unless it is assigned again.
            Boolean l_IsOuterJoin = false;

            foreach ( String l_FieldNameCube in il)
            {
                // Names with no matching schema row are skipped without any message.
                l_dtCubeChampRow = hr.dtCubeChamp.FindByFieldName(l_FieldNameCube);

                if (l_dtCubeChampRow != null)
                {
                    // A non-empty HS_SQLSelect takes precedence over Cube_CatStyle, and its three
                    // HS_ snippets are used as given.
                    if (!String.IsNullOrEmpty(l_dtCubeChampRow.HS_SQLSelect))
                    {//Champs calculé de type standard
                        it += " , " + l_dtCubeChampRow.HS_SQLSelect.Trim();
                        // The separator is added only when the snippet lacks one, so a snippet
                        // that already ends with C_SQL_VIRGULE does not get a second.
                        if (!(l_dtCubeChampRow.HS_SQLSelect.TrimEnd().EndsWith(claDataCubeExtractor.C_SQL_VIRGULE)))
                        {
                            it += claDataCubeExtractor.C_SQL_VIRGULE;
                        }

                        iw += " , " + l_dtCubeChampRow.HS_SQLGroupBy.Trim();
                        if (!(l_dtCubeChampRow.HS_SQLGroupBy.TrimEnd().EndsWith(claDataCubeExtractor.C_SQL_VIRGULE)))
                        {
                            iw += claDataCubeExtractor.C_SQL_VIRGULE;
                        }

                        // Unlike the select and group-by snippets, the join snippet gets no
                        // trailing separator.
                        iu += " , " + l_dtCubeChampRow.HS_SQLJoin.Trim();
                    }
                    else
                    {
                        switch (l_dtCubeChampRow.Cube_CatStyle)
                        {
                            case (Byte)eCubeStyleCat.C_CAT_CST:
                                if (l_dtCubeChampRow.DisplayTableId == Convert.ToInt16(eSchemaTable.eACTOR_DSC))
                                {//Dimension commune par les acteurs
                                    // Errors raised inside the helper end with its own return, and
                                    // the continue here then moves on to the next field.
                                    Private_BuildSQLDscActor(l_dtCubeChampRow, claDataCubeExtractor.C_CST_ACTORDSC_PREFIX, l_FieldNameCube);
                                    continue;
                                }

                                if (String.IsNullOrEmpty(l_dtCubeChampRow.Cube_DisplayFieldName.Trim()))
                                {//Champs Standard : non décode
                                    // A field with no display name is a raw fact-table column, so
                                    // a positive table id is contradictory. For example, id 5 with
                                    // an empty display name is rejected and the build stops.
                                    if (l_dtCubeChampRow.DisplayTableId > 0)
                                    {//On peut pas être clé étrangère sans nom de table
                                        f_Throw_Error("Le champs '" + l_dtCubeChampRow.FieldName + "' de la structure du cube défini comme une clé étrangère sans le renseignement de la description !", "", "claDataCubeExtractor.BuildSQL", "");
                                        return;
                                    }

                                    //Champs réel de la table de fait
                                    it += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;
                                    // continue skips all join handling, so no fragment is added to
                                    // iu for this field.
                                    iw += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;
                                    continue;
                                }

                                // Ids above 255 mean the label comes from Cube_DisplaySQLSelect,
                                // which is appended to it right after the column. No join is made.
                                if (l_dtCubeChampRow.DisplayTableId > 255)
                                {//Default récupéré via un SQL libre
                                    it += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE + l_dtCubeChampRow.Cube_DisplaySQLSelect + claDataCubeExtractor.C_SQL_VIRGULE;
                                    // Here iw gets a literal " ," rather than C_SQL_VIRGULE.
                                    iw += " , " + l_FieldNameCube + " ,";
                                    continue;
                                }

                                // Reached only with a display name set, so an id of 0 leaves no
                                // table to join.
                                if (l_dtCubeChampRow.DisplayTableId == 0)
                                {//On peut pas être clé étrangère sans nom de table
                                    f_Throw_Error("Le champs '" + l_dtCubeChampRow.FieldName + "' de la structure du cube défini comme une clé étrangère sans le renseignement du Numéro de table de définition !", "", "claDataCubeExtractor.BuildSQL", "");
                                    return;
                                }

                                //Default issue d'un join
                                l_TableRef = hq.Get_NomTable(l_dtCubeChampRow.DisplayTableId);
                                // The default alias is built from the id. For example,
                                // DisplayTableId 12 with no DisplayAlias gives
                                // C_CST_OTHER_ALIAS_PREFIX followed by "12".
                                if (String.IsNullOrEmpty(l_dtCubeChampRow.DisplayAlias.Trim()))
                                {
                                    l_DisplayTable = claDataCubeExtractor.C_CST_OTHER_ALIAS_PREFIX + l_dtCubeChampRow.DisplayTableId.ToString();
                                }
                                else
                                {
                                    l_DisplayTable = l_dtCubeChampRow.DisplayAlias;
                                }
                                if (!String.IsNullOrEmpty(l_dtCubeChampRow.DisplayColumn.Trim()))
                                {//le couplet ID et Libellé sont différents
                                    l_JoinColumn = l_dtCubeChampRow.DisplayColumn;
                                }
                                else
                                {//l'id et libelle sont les mesmes
                                    // With no DisplayColumn, the fact column and the display table
                                    // column share the same name.
                                    l_JoinColumn = l_FieldNameCube;
                                }

                                // The join column must contain C_CST_PREFIX_EXTERNDATA. The kept
                                // part starts at that marker, so the marker stays in the name. If
                                // the marker is absent, IndexOf returns -1 and Substring throws
                                // ArgumentOutOfRangeException.
                                l_ExternalTable = claDataCubeExtractor.C_SQL_PREFIX_EXTERN + l_JoinColumn.Substring(l_JoinColumn.IndexOf(claDataCubeExtractor.C_CST_PREFIX_EXTERNDATA));

                                // The raw key column is always emitted before its decoded label.
                                it += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;
                                iw += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;

                                // When hy.ContainsCategorie returns true, a missing label falls
                                // back to '-' instead of TextNull.
                                if (hy.ContainsCategorie(l_dtCubeChampRow.Cube_DisplayFieldName))
                                {
                                    String l_SQLExtern = claDataCubeExtractor.C_SQL_COALESCE + l_DisplayTable + "." + l_ExternalTable + "," + claDataCubeExtractor.C_SQL_TYP_TXT + " (" + l_dtCubeChampRow.Cube_DisplayFieldName + "),'-' )";
                                    it += l_SQLExtern + " AS " + l_dtCubeChampRow.Cube_DisplayFieldName + " , ";
                                    iw += l_SQLExtern + " , ";
                                }
                                else if (String.IsNullOrEmpty(l_dtCubeChampRow.TextNull.Trim()))
                                {//Sans libellé par défaut
                                    it += l_DisplayTable + "." + l_ExternalTable + " AS " + l_dtCubeChampRow.Cube_DisplayFieldName + claDataCubeExtractor.C_SQL_VIRGULE;
                                    iw += l_DisplayTable + "." + l_ExternalTable + claDataCubeExtractor.C_SQL_VIRGULE;
                                }
                                else
                                {//Avec libellé par défaut
                                    // A missing label is replaced with the TextNull setting. The
                                    // group-by side keeps the plain column without the COALESCE.
                                    it += claDataCubeExtractor.C_SQL_COALESCE + l_DisplayTable + "." + l_ExternalTable + " , " + claDataCubeExtractor.C_SQL_COALESCE_TXT + " (" + l_dtCubeChampRow.TextNull + ")) AS " + l_dtCubeChampRow.Cube_DisplayFieldName + " , ";
                                    iw += l_DisplayTable + "." + l_ExternalTable + claDataCubeExtractor.C_SQL_VIRGULE;
                                }

                                // Reset for every field, because these variables live outside the
                                // loop.
                                l_DisplayWhere = "";
                                l_MyDisplayTable = "";
                                // DisplayParent names the display table column to match. The
                                // fact-side value is CodParent if given, otherwise DisplayParent
                                // itself. With only CodParent set, CodParent is used on both
                                // sides.
                                if (!String.IsNullOrEmpty(l_dtCubeChampRow.DisplayParent.Trim()))
                                {//Analyse du du lien parent du champs
                                    l_MyDisplayTable = l_dtCubeChampRow.DisplayParent;
                                    if (!String.IsNullOrEmpty(l_dtCubeChampRow.CodParent.Trim()))
                                    {
                                        l_DisplayWhere = l_dtCubeChampRow.CodParent;
                                    }
                                    else
                                    {
                                        l_DisplayWhere = l_MyDisplayTable;

                                    }
                                }
                                else if (!String.IsNullOrEmpty(l_dtCubeChampRow.CodParent.Trim()))
                                {//Analyse du du lien parent du champs
                                    l_DisplayWhere = l_dtCubeChampRow.CodParent;
                                    l_MyDisplayTable = l_dtCubeChampRow.CodParent;
                                }
                                // Without a parent link, the join matches on the key column alone.
                                // Otherwise the parent condition is ANDed in front of the key
                                // match.
                                if (String.IsNullOrEmpty(l_DisplayWhere))
                                {
                                    iu += claDataCubeExtractor.C_SQL_OJ_LEFT + l_TableRef + claDataCubeExtractor.C_SQL_AS + l_DisplayTable + claDataCubeExtractor.C_SQL_OJ_ON + l_FieldNameCube + claDataCubeExtractor.C_SQL_EQUAL + l_DisplayTable + claDataCubeExtractor.C_SQL_DOT + l_JoinColumn;
                                }
                                else
                                {
                                    iu += claDataCubeExtractor.C_SQL_OJ_LEFT + l_TableRef + claDataCubeExtractor.C_SQL_AS + l_DisplayTable + claDataCubeExtractor.C_SQL_OJ_ON + l_DisplayWhere + claDataCubeExtractor.C_SQL_EQUAL + l_DisplayTable + claDataCubeExtractor.C_SQL_DOT + l_MyDisplayTable + claDataCubeExtractor.C_SQL_AND + l_FieldNameCube + claDataCubeExtractor.C_SQL_EQUAL + l_DisplayTable + claDataCubeExtractor.C_SQL_DOT + l_JoinColumn;
                                }

                                // A table name starting with C_CST_VUE always sets the flag. For
                                // other tables the flag is passed by ref, so Get_PrimaryKeyTable
                                // may overwrite it.
                                if (l_TableRef.StartsWith(claDataCubeExtractor.C_CST_VUE))
                                {//Les vues ne peuvent pas utilisé des jointures externe car pas de column id
                                    l_IsOuterJoin = true;
                                }
                                else
                                {
                                    hq.Get_PrimaryKeyTable(l_dtCubeChampRow.DisplayTableId, ref l_IsOuterJoin);
                                }

                                // C_SQL_PLUS_OPERATOR and the alias are added before the closing
                                // C_SQL_CP_SPACE only when the flag is set.
                                if (l_IsOuterJoin)
                                {//passage en outer join quand le squelette de clé est pas unique
                                    iu += claDataCubeExtractor.C_SQL_PLUS_OPERATOR + l_DisplayTable + claDataCubeExtractor.C_SQL_CP_SPACE;
                                }
                                else
                                {
                                    iu += claDataCubeExtractor.C_SQL_CP_SPACE;
                                }
                                break;
                            // A boolean field needs all three settings: BoolFieldName, TextTrue
                            // and TextFalse. The first one missing stops the build.
                            case (Byte)eCubeStyleCat.C_CAT_BOOL:
                                if (String.IsNullOrEmpty(l_dtCubeChampRow.BoolFieldName))
                                {
                                    f_Throw_Error("Le champs '" + l_dtCubeChampRow.FieldName + "' de la structure du cube défini comme un booleen sans le renseignement de la colonne boolean !", "", "claDataCubeExtractor.BuildSQL", "");
                                    return;
                                }

                                if (String.IsNullOrEmpty(l_dtCubeChampRow.TextTrue))
                                {
                                    f_Throw_Error("Le champs '" + l_dtCubeChampRow.FieldName + "' de la structure du cube défini comme un booleen sans le renseignement de la valeur True !", "", "claDataCubeExtractor.BuildSQL", "");
                                    return;
                                }

                                if (String.IsNullOrEmpty(l_dtCubeChampRow.TextFalse))
                                {
                                    f_Throw_Error("Le champs '" + l_dtCubeChampRow.FieldName + "' de la structure du cube défini comme un booleen sans le renseignement de la valeur False !", "", "claDataCubeExtractor.BuildSQL", "");
                                    return;
                                }

                                // The generated text has the form "field = BoolFieldName AND field
                                // CASE TextTrue ELSE TextFalse END", followed by a separator.
                                it += " , " + l_FieldNameCube + " = " + l_dtCubeChampRow.BoolFieldName + claDataCubeExtractor.C_SQL_AND + l_FieldNameCube + " CASE " + l_dtCubeChampRow.TextTrue + " ELSE " + l_dtCubeChampRow.TextFalse + " END , ";
                                // The field name goes to iw twice, without the leading " , " used
                                // by the other categories.
                                iw += l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;
                                break;
                            case (Byte)eCubeStyleCat.C_CAT_STD:
                                it += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;
                                iw += " , " + l_FieldNameCube + claDataCubeExtractor.C_SQL_VIRGULE;
                                break;
                            // Any other category adds nothing for this field.
                            default:
                                break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a description dimension for an actor field. It puts a left join opening and the
        /// display column into it, an alias pair into iw, and a join into iu. The iu join matches
        /// on the code and numfiche keys and on typ_generique.
        /// </summary>
        private void Private_BuildSQLDscActor(dsCubeSchema.dtCubeChampRow p_dtCubeChampRow, String p_Prefix, string p_FieldCubeName)
        {
            #region Controles
            //Controle 1
            if (String.IsNullOrEmpty(p_dtCubeChampRow.Cube_DisplayFieldName.Trim()))
            {//Libellé d'affichage du cube
                // Both checks end with f_Catch_Error and return before anything is appended, so
                // only this field is left out.
                f_Catch_Error("La dimension dsc_... " + p_dtCubeChampRow.FieldName + " ne contient pas le champs Cube_DisplayFieldName !", "", "claDataCubeExtractor.Private_BuildSQLDsc", "");
                return;
            }

            //Controle 2
            if (String.IsNullOrEmpty(p_dtCubeChampRow.Typ_Generique.Trim()))
            {//Typage générique de l'acteur
                f_Catch_Error("La dimension dsc_... " + p_dtCubeChampRow.FieldName + " ne contient pas le paramétrage du champs Typ_Generique !", "", "claDataCubeExtractor.Private_BuildSQLDsc", "");
                return;
            }
            #endregion

            #region Construction du SQL

            //Table connexe Default
            String l_MyDisplayTable = (String.IsNullOrEmpty(p_dtCubeChampRow.DisplayAlias.Trim()) ? claDataCubeExtractor.C_CST_ACTORDSC_PREFIX + p_dtCubeChampRow.Typ_Generique.ToLower() : p_dtCubeChampRow.DisplayAlias);

            //Construction de la left Join
            if (p_FieldCubeName == p_dtCubeChampRow.FieldName)
            {
                // When the requested cube name is the schema field itself, the alias is just the
                // prefix plus that name.
                it += claDataCubeExtractor.C_SQL_OJ_LEFT + claDataCubeExtractor.C_SQL_TABLE_ACTORDSC + claDataCubeExtractor.C_SQL_AS + p_Prefix + "_" + p_FieldCubeName + claDataCubeExtractor.C_SQL_OJ_ON;
            }
            else
            {
                // When the names differ, the schema field name is added after C_SQL_AND_DSC to
                // tell the joins apart.
                it += claDataCubeExtractor.C_SQL_OJ_LEFT + claDataCubeExtractor.C_SQL_TABLE_ACTORDSC + claDataCubeExtractor.C_SQL_AS + p_Prefix + "_" + p_FieldCubeName + claDataCubeExtractor.C_SQL_AND_DSC + p_dtCubeChampRow.FieldName + claDataCubeExtractor.C_SQL_OJ_ON;
            }

            //Gestion des colonnes en display
            it += l_MyDisplayTable + "." + p_dtCubeChampRow.Cube_DisplayFieldName + claDataCubeExtractor.C_SQL_VIRGULE;
            // The display alias is the lower-cased Typ_Generique after C_CST_ACTORDSC_PREFIX
            // unless DisplayAlias is set. For example, Typ_Generique "CLI" gives the prefix
            // followed by "cli". The same alias is used in the iu join and in its quoted
            // typ_generique test.
            iw += " , " + p_Prefix + "_" + p_FieldCubeName + claDataCubeExtractor.C_SQL_VIRGULE + l_MyDisplayTable + claDataCubeExtractor.C_SQL_VIRGULE;

            //Gestion du Where (Join)
            iu += claDataCubeExtractor.C_SQL_OJ_LEFT + claDataCubeExtractor.C_SQL_TABLE_ACTORDSC + claDataCubeExtractor.C_SQL_AS + l_MyDisplayTable + claDataCubeExtractor.C_SQL_OJ_ON + p_Prefix + claDataCubeExtractor.C_SQL_DOT_HK_CODETIERS_TP_GTH + claDataCubeExtractor.C_SQL_EQUAL + l_MyDisplayTable + claDataCubeExtractor.C_SQL_DOT_HK_CODETIERS_TP_GTH + claDataCubeExtractor.C_SQL_AND + l_MyDisplayTable + ".typ_generique = '" + p_dtCubeChampRow.Typ_Generique + "'" + claDataCubeExtractor.C_SQL_AND + p_Prefix + "_" + p_FieldCubeName + claDataCubeExtractor.C_SQL_DOT_HK_NUMFICHE_TP_GTH + claDataCubeExtractor.C_SQL_EQUAL + l_MyDisplayTable + claDataCubeExtractor.C_SQL_DOT_HK_NUMFICHE_TP_GTH + claDataCubeExtractor.C_SQL_CP_SPACE;
            #endregion

        }

        /// <summary>
        /// Appends a join opening and a measure name to it for each selected measure, in Position
        /// order. It ends with one join into iu if any table reference involved contains
        /// C_CST_TABLE_J. p_GenAsStandard chooses which measures get a real table reference: those
        /// whose schema External flag equals it.
        /// </summary>
        private void Private_CompleteSQL(eDemandeRequeteSQL p_TypeRequete, Boolean p_GenAsStandard)
        {
            Boolean l_IsExists = false;
            Boolean l_GenAsCstNull = false;
            String l_GenTableRef = "";
            String l_TypTableRef = "";
            DataRow[] l_dtCubeMesureSelectRow;
            dsCubeConfig.dtCubeMesureSelectRow l_CurRow;
            dsCubeSchema.dtCubeChampRow l_dtCubeChampRow = null;

            // Measures flagged IsCalc_Main or IsCalc_Typ are excluded. The rest are ordered by the
            // Position column.
            l_dtCubeMesureSelectRow = ((DataTable)io).Select((io.IsCalc_MainColumn.ColumnName + " = False AND " + io.IsCalc_TypColumn.ColumnName + " = False"), io.PositionColumn.ColumnName);//--On exclu egalement les mesures qui sont issues du filtre where
            for (int l_CurMesure = 0; l_CurMesure < l_dtCubeMesureSelectRow.Length; l_CurMesure++)
            {
                l_CurRow = ((dsCubeConfig.dtCubeMesureSelectRow)l_dtCubeMesureSelectRow[l_CurMesure]);

                // For the temporal axis request, only the first selected measure is used and the
                // loop stops there. With no selected rows, nothing is appended.
                if (p_TypeRequete == eDemandeRequeteSQL.eAxeTemporel)
                {
                    l_GenTableRef = jw(hw, ir.NomSQL_AxeTemporel, hv);
                    it += claDataCubeExtractor.C_SQL_OJ_LEFT + l_GenTableRef + claDataCubeExtractor.C_SQL_OJ_ON;
                    if (l_GenTableRef.ToLower().Contains(claDataCubeExtractor.C_CST_TABLE_J))
                    {
                        l_IsExists = true;
                    }
                    break;
                }

                // Measures whose FieldName_Typ has no schema row are skipped entirely.
                l_dtCubeChampRow = hr.dtCubeChamp.FindByFieldName(l_CurRow.FieldName_Typ);
                if (l_dtCubeChampRow != null)
                {//--Gestion des mesures issues du select simple (sans filtre Where)
                 //Récupération de l'origine de la table d'affichage
                    l_GenTableRef = l_dtCubeChampRow.Cube_SQLSelect;
                    l_TypTableRef = hv;
                    // The External flag is always read from the FieldName_Typ row, even when
                    // FieldName_Gen switches the table reference below.
                    l_GenAsCstNull = l_dtCubeChampRow.External;

                    // When FieldName_Gen is set, its row supplies the table reference, and
                    // FieldName_Typ replaces hv as the third jw argument.
                    if (l_CurRow.FieldName_Gen.Length > 0)
                    {
                        // FieldName_Gen must name an existing schema row. A missing row leaves
                        // l_dtCubeChampRow null, and the next line throws NullReferenceException.
                        l_dtCubeChampRow = hr.dtCubeChamp.FindByFieldName(l_CurRow.FieldName_Gen);
                        l_GenTableRef = l_dtCubeChampRow.Cube_SQLSelect;
                        l_TypTableRef = l_CurRow.FieldName_Typ;
                    }

                    // If the External flag does not match the requested mode, only the closing
                    // C_SQL_CP_SPACE is written, with no table reference.
                    if (p_GenAsStandard != l_GenAsCstNull)
                    {
                        it += claDataCubeExtractor.C_SQL_CP_SPACE;
                    }
                    else
                    {
                        if (!String.IsNullOrEmpty(l_GenTableRef))
                        {
                            l_GenTableRef = jw(l_GenTableRef, ir.NomSQL_AxeTemporel, l_TypTableRef);
                            it += claDataCubeExtractor.C_SQL_OJ_LEFT + l_GenTableRef + claDataCubeExtractor.C_SQL_OJ_ON;
                            if (l_GenTableRef.ToLower().Contains(claDataCubeExtractor.C_CST_TABLE_J))
                            {
                                l_IsExists = true;
                            }
                        }
                        else
                        {
                            // Without a Cube_SQLSelect, FieldName_Typ itself is used as the table
                            // reference.
                            it += claDataCubeExtractor.C_SQL_OJ_LEFT + l_CurRow.FieldName_Typ.ToString() + claDataCubeExtractor.C_SQL_OJ_ON;
                        }
                    }


                    // The measure name is appended for every measure found in the schema,
                    // whichever branch ran above.
                    it += claDataCubeExtractor.C_SQL_MESURE + l_CurRow.CubeName + claDataCubeExtractor.C_CHAR_COMMA;
                    // Matching is done on lower-cased text, so this finds C_CST_TABLE_J only as
                    // written in lower case.
                    if (l_CurRow.FieldName_Typ.ToLower().StartsWith(claDataCubeExtractor.C_CST_TABLE_J))
                    {
                        l_IsExists = true;
                    }
                }
            }

            // Besides the measures, ib and id are checked for C_CST_TABLE_J.
            if ((ib.ToLower().Contains(claDataCubeExtractor.C_CST_TABLE_J)) || (id.ToLower().Contains(claDataCubeExtractor.C_CST_TABLE_J)))
            {
                l_IsExists = true;
            }

            if (l_IsExists)
            {
                // Added at most once, however many references matched.
                iu += claDataCubeExtractor.C_SQL_OJ_LEFT + ht + claDataCubeExtractor.C_SQL_OJ_ON + ju() + claDataCubeExtractor.C_SQL_CP_SPACE;
            }
        }

        #endregion
    }
}
