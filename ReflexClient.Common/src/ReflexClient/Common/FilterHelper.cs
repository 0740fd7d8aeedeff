/*
 * Turns user filter rows into SQL WHERE fragments for two kinds of screens: parameterised lists,
 * whose fields are described by a list field table, and tables (cubes), whose fields are
 * categories or time axes. For each filter, the field's metadata is looked up, and a vswFilter is
 * set up with a column name, table alias, data type and SQL options; vswFilter.BuildFilter then
 * produces the expression. For lists, several filters are merged into one condition, and the table
 * aliases they need are gathered along the way. The two shared helpers map list field styles to
 * filter data types and tell whether a filter text holds a single value.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using CalreVo.Wpf;

namespace ReflexClient.Common
{
    public class FilterHelper
    {
        #region Liste

        /// <summary>
        /// Filters are grouped in order: a filter with Or set is ORed into the current group, and
        /// any other filter first ANDs the finished group into the result and then starts a new
        /// one. Example: A, B(Or), C gives "A or B" ANDed with C. The first failing filter stops
        /// the loop, and p_sql is then "error".
        /// </summary>
        public static bool BuildFilterExpression_List(List<claXMLListeFiltre> p_Tableau_Filtres, dsListeConfig.dtListeChampDataTable p_dt_ChampRef, string p_alias_table, out string p_sql)
        {
            string P_Filtre_AND = "";
            string P_Filtre_OR = "";
            List<string> Tableau_TableAlias = new List<string>();
            string P_Exemple_Filtre = "";
            foreach (claXMLListeFiltre item_filtre in p_Tableau_Filtres)
            {
                if (!BuildFilterExpression(item_filtre, p_dt_ChampRef, p_alias_table, ref Tableau_TableAlias, out P_Exemple_Filtre))
                {
                    p_sql = "error";
                    return false;
                }
                if (item_filtre.Or)
                {
                    CalreVo.Kernel.SqlTools.addOr(ref P_Filtre_OR, P_Exemple_Filtre);
                }
                else
                {
                    // The group being closed is empty for the first non-Or filter.
                    CalreVo.Kernel.SqlTools.addAnd(ref P_Filtre_AND, P_Filtre_OR);
                    P_Filtre_OR = P_Exemple_Filtre;
                }
            }
            // Closes the last open group, which the loop never flushes.
            CalreVo.Kernel.SqlTools.addAnd(ref P_Filtre_AND, P_Filtre_OR);
            p_sql = P_Filtre_AND;
            return true;
        }

        /// <summary>
        /// Builds one list filter, and has two side effects: it marks the field row as Required,
        /// and it adds the table alias it needs to p_Liste_TableAliasMeta. It returns false with
        /// p_sql "" when the field is unknown, and with "invalid" when BuildFilter rejects the
        /// text.
        /// </summary>
        public static bool BuildFilterExpression(claXMLListeFiltre p_item_filtre, dsListeConfig.dtListeChampDataTable p_dt_ChampRef, string p_alias_table, ref List<string> p_Liste_TableAliasMeta, out string p_sql)
        {
            p_sql = "";
            // DataRowCollection.Find searches the primary key, so p_dt_ChampRef must be keyed on
            // the field name.
            dsListeConfig.dtListeChampRow Item_FieldRef = (dsListeConfig.dtListeChampRow)p_dt_ChampRef.Rows.Find(p_item_filtre.FieldName);
            if (Item_FieldRef == null)
            {
                // Erreur
                return false;
            }
            Item_FieldRef.Required = true;

            vswFilter Filter = new CalreVo.Wpf.vswFilter();
            
            Filter.ColumnName = Item_FieldRef.ColumnName;
            Filter.FieldName = p_item_filtre.FieldName;
            Filter.Engine = CalreVo.Wpf.eVswFilterEngine.SQL;
            Filter.DefaultOperator = CalreVo.Wpf.eVswFilterOperator.Auto;

            // Alias rules: an explicit TableAlias wins, and its JoinColumn replaces the column. A
            // joined field takes the main alias only if its name starts with "#" or "&", and gets
            // no alias otherwise. A plain field always takes the main alias.
            if (!string.IsNullOrEmpty(Item_FieldRef.TableAlias))
            {
                Filter.TableAlias = Item_FieldRef.TableAlias;
                if (!string.IsNullOrEmpty(Item_FieldRef.JoinColumn)) Filter.ColumnName = Item_FieldRef.JoinColumn;
            }
            else
            {
                if (!string.IsNullOrEmpty(Item_FieldRef.JoinTable))
                {
                    if (Item_FieldRef.FieldName.StartsWith("#") || Item_FieldRef.FieldName.StartsWith("&"))
                    {
                        Filter.TableAlias = p_alias_table;
                    }
                    else
                    {
                        Filter.TableAlias = "";
                    }
                }
                else
                {
                    Filter.TableAlias = p_alias_table; //si dt_ChampRef = dt_Champ
                }
            }

            eSchemaStyleChampListe Id_Style = eSchemaStyleChampListe.String;
            // A style byte that is not a defined enum member keeps String, which maps to Text.
            if (Enum.IsDefined(Id_Style.GetType(), (byte)Item_FieldRef.id_Style))
            {
                Id_Style = (eSchemaStyleChampListe)(byte)Item_FieldRef.id_Style;
            }
            Filter.ColumnType = Convert_IdStyle_to_FilterColumnType(Id_Style);

            Filter.ColumnCast = Item_FieldRef.ColumnCast;
            // Only fields without an alias carry their own SQL select and true/false expressions.
            // Aliased fields are recorded once in the alias list, unless the name starts with "&".
            if (string.IsNullOrWhiteSpace(Filter.TableAlias))
            {
                Filter.SQL_Select = Item_FieldRef.SQLSelect;
                Filter.SQL_True = Item_FieldRef.SQLTrue;
                Filter.SQL_False = Item_FieldRef.SQLFalse;
                Filter.SQLDateFormat = "";
            }
            else
            {
                if (!p_item_filtre.FieldName.StartsWith("&"))
                {
                    if (!p_Liste_TableAliasMeta.Contains(Filter.TableAlias))
                    {
                        p_Liste_TableAliasMeta.Add(Filter.TableAlias);
                    }
                }
            }

            string P_Filter_Text = p_item_filtre.FilterText;
            // BuildFilter takes the text by reference and may change it.
            if (Filter.BuildFilter(ref P_Filter_Text))
            {
                p_sql = Filter.FilterExpression;
                return true;
            }
            p_sql = "invalid";
            return false;
        }

        #endregion

        #region Tableau

        /// <summary>
        /// Builds one cube filter. The field is looked up first among categories and then among
        /// time axes; if it is in neither, the method returns false with p_sql "". The column name
        /// is the bare field name, with no alias, cast or custom SQL. On success,
        /// p_ContainsUniqueValue is worked out from the filter text as BuildFilter left it. On
        /// failure, p_sql is "error".
        /// </summary>
        public static bool BuildFilterExpression(claXMLListeFiltre p_item_filtre, dsCubeConfig.dtCubeCategorieDataTable p_dt_CatRef, dsCubeConfig.dtCubeAxeTemporelDataTable p_dt_AxeTemporel, out string p_sql, out bool p_ContainsUniqueValue)
        {
            p_ContainsUniqueValue = false;
            p_sql = "";
            bool ChampTrouve = false;
            vswFilter Filter = new vswFilter();
            dsCubeConfig.dtCubeCategorieRow Item_FieldRef = (dsCubeConfig.dtCubeCategorieRow)p_dt_CatRef.Rows.Find(p_item_filtre.FieldName);
            if (Item_FieldRef != null) //Catégories
            {
                ChampTrouve = true;
                //Déduire le type du préfixe du nom de catégorie
                if (Item_FieldRef.ColumnType == 1)
                {
                    Filter.ColumnType = CalreVo.Wpf.eVswDataType.Boolean;
                }
                else
                {
                    if (Item_FieldRef.FieldName.StartsWith("#"))
                    {
                        Filter.ColumnType = CalreVo.Wpf.eVswDataType.Integer;
                    }
                    else
                    {
                        Filter.ColumnType = CalreVo.Wpf.eVswDataType.Text;
                    }
                }
            }
            if (!ChampTrouve) //Contrôler si c'est un axe temporel
            {
                if ((dsCubeConfig.dtCubeAxeTemporelRow)p_dt_AxeTemporel.Rows.Find(p_item_filtre.FieldName) != null)
                {
                    ChampTrouve = true; //On a trouvé le mot clé
                    // Time axes are always filtered as dates.
                    Filter.ColumnType = CalreVo.Wpf.eVswDataType.Date;
                }
            }
            if (!ChampTrouve) return false; //Erreur

            Filter.FieldName = p_item_filtre.FieldName;
            Filter.Engine = CalreVo.Wpf.eVswFilterEngine.SQL;
            Filter.DefaultOperator = CalreVo.Wpf.eVswFilterOperator.Auto;
            Filter.ColumnCast = false;
            Filter.SQL_Select = "";
            Filter.SQL_True = "";
            Filter.SQL_False = "";
            Filter.SQLDateFormat = "";
            Filter.ColumnName = p_item_filtre.FieldName; //Attention, la valeur du QuerySelect dans le designer est @ + FieldName!!!
            string P_Filter_Text = p_item_filtre.FilterText;
            if (Filter.BuildFilter(ref P_Filter_Text))
            {
                p_sql = Filter.FilterExpression;
                p_ContainsUniqueValue = ContainsUniqueValue(P_Filter_Text, Filter.ColumnType);
                return true;
            }
            p_sql = "error";
            return false;

        }
        #endregion


        // Methodes communes:

        public static bool ContainsUniqueValue(string p_Valeur, CalreVo.Wpf.eVswDataType p_DataType)
        {
            // A blank text is never a single value, and a boolean filter always is. For other
            // types, the words "AND" and "OR" are removed (case-sensitive), and the text counts as
            // single only if no range, list or wildcard sign is left. Example: "12" gives true,
            // while "12;15" and "AB*" give false.
            if (string.IsNullOrEmpty(p_Valeur.Trim()))
            {
                return false;
            }

            if (p_DataType == CalreVo.Wpf.eVswDataType.Boolean)
            {
                return true;
            }

            char[] separators = new char[] { '<', '>', ';', ':', '*', '%' };
            return (p_Valeur.Replace("AND", "").Replace("OR", "").IndexOfAny(separators) == -1);
        }

        /// <summary>
        /// Date and DateTime both become Date. DureeMin, DureeJ and DureeCal become Integer, while
        /// DureeH becomes Number. Any style not listed, String included, becomes Text.
        /// </summary>
        public static CalreVo.Wpf.eVswDataType Convert_IdStyle_to_FilterColumnType(eSchemaStyleChampListe p_Id_Style)
        {
            switch (p_Id_Style)
            {
                case eSchemaStyleChampListe.Date:
                    return CalreVo.Wpf.eVswDataType.Date;
                case eSchemaStyleChampListe.DateTime:
                    return CalreVo.Wpf.eVswDataType.Date;
                case eSchemaStyleChampListe.Integer:
                    return CalreVo.Wpf.eVswDataType.Integer;
                case eSchemaStyleChampListe.Decimal:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.Montant:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.Montant2d:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.PoidsT:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.PoidsKG:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.Surface:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.Boolean:
                    return CalreVo.Wpf.eVswDataType.Boolean;
                case eSchemaStyleChampListe.Pourcent:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.RTF:
                    return CalreVo.Wpf.eVswDataType.RTF;
                case eSchemaStyleChampListe.DureeMin:
                    return CalreVo.Wpf.eVswDataType.Integer;
                case eSchemaStyleChampListe.DureeH:
                    return CalreVo.Wpf.eVswDataType.Number;
                case eSchemaStyleChampListe.DureeJ:
                    return CalreVo.Wpf.eVswDataType.Integer;
                case eSchemaStyleChampListe.DureeCal:
                    return CalreVo.Wpf.eVswDataType.Integer;
                default:
                    return  CalreVo.Wpf.eVswDataType.Text;
            }
        }
    }
}
