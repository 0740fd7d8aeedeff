/*
 * Builds an SQL SELECT statement as plain text from fragments gathered by the Add methods. Each
 * fragment is appended with a trailing comma or spaces, and SupprimerMulti trims the separators
 * left at the end just before Construire_Requete or ListeParam_Construire_Requete joins the parts
 * into Command. Where clauses are combined through SqlTools.addAnd. The ListeParam helpers add one
 * select column per data column, keeping only columns that are checked in the field table and are
 * not in an exclusion list.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace ReflexClient.Common
{
    public partial class claRequeteSQL
    {
        private string n_Select = "";
        private string n_GroupBy = "";
        private string n_Join = "";
        private string n_From = "";
        private string n_Where = "";
        private string n_Command = "";

        public string Command
        {
            get { return n_Command; }
            set { n_Command = value; }
        }

        public string Select
        {
            get { return n_Select; }
            set { n_Select = value; }
        }

        public string GroupBy
        {
            get { return n_GroupBy; }
            set { n_GroupBy = value; }
        }

        public string Join
        {
            get { return n_Join; }
            set { n_Join = value; }
        }

        public string From
        {
            get { return n_From; }
            set { n_From = value; }
        }

        public string Where
        {
            get { return n_Where; }
            set { n_Where = value; }
        }


        #region Construire Requete

        /// <summary>
        /// Example: "a.NOM" with suffix "_1" selects "a.NOM as a.NOM_1" and also groups by "a.NOM".
        /// </summary>
        public void AddSelectAliasSuffixe(string p_select, string p_suffixe, bool p_avec_groupby = true)
        {
            AddSelectAlias(p_select, p_select + p_suffixe, p_avec_groupby);
        }

        public void AddSelectAlias(string p_select, string p_alias, bool p_avec_groupby = true)
        {
            p_select = SupprimerMulti(p_select);
            p_alias = SupprimerMulti(p_alias);

            if (p_avec_groupby)
            {
                // Group by gets the bare expression, because an alias cannot be used there.
                GroupBy += p_select + ",";
            }
            Select += p_select + " as " + p_alias + ",";
        }

        /// <summary>
        /// Adds a column (with its own alias if any) to the select list only, not to the group by.
        /// </summary>
        public void AddSelect(string p_select)
        {
            Select += SupprimerMulti(p_select) + ",";
        }

        public void AddJoin(string p_sql)
        {
            // The spaces on both sides keep successive joins from running together.
            Join += " " + SupprimerMulti(p_sql) + " ";
        }

        public void AddFrom(string p_from)
        {
            p_from = SupprimerMulti(p_from);
            From += p_from + ",";
        }

        public void AddWhere(string p_sql)
        {
            CalreVo.Kernel.SqlTools.addAnd(ref n_Where, SupprimerMulti(p_sql));
        }

        public void AddGroupBy(string p_sql)
        {
            GroupBy += SupprimerMulti(p_sql) + ",";
        }


        /// <summary>
        /// Clauses come in this order: select, from, joins, where and group by, and where and group
        /// by are left out when they are blank. The stored Select, From and GroupBy are replaced by
        /// their trimmed forms. Command is rebuilt from scratch on each call.
        /// </summary>
        public void Construire_Requete()
        {
            n_Command = "";
            n_Select = SupprimerMulti(n_Select);
            n_From = SupprimerMulti(n_From);
            n_GroupBy = SupprimerMulti(n_GroupBy);
            n_Command += "Select " + n_Select + " from " + n_From + " " + n_Join;
            if (!string.IsNullOrWhiteSpace(n_Where))
            {
              n_Command += " where " + n_Where;
            }
            if (!string.IsNullOrWhiteSpace(n_GroupBy))
            {
                n_Command += " Group by " + n_GroupBy;
            }

        }

        #endregion

        #region Liste parametree

        /// <summary>
        /// A column whose name ends with the suffix is read from the base column and given the
        /// suffixed name as its alias. Example: "NOM_2" with suffix "_2" gives "a.NOM as NOM_2".
        /// With an empty suffix, every column gives "a.X as X".
        /// </summary>
        public void ListeParam_Ajouter_Champs_Simples_Suffixe(dsListeConfig.dtListeChampDataTable p_dt_Champs, DataTable p_dt_donnees, List<string> p_lis_tabou, string p_alias, string p_suffixe)
        {
            int Longueur_Suffixe = p_suffixe.Length;
            foreach (DataColumn Colonne in p_dt_donnees.Columns)
            {
                if (!p_dt_Champs.FieldChecked(Colonne.ColumnName)) continue;
                if (p_lis_tabou.Contains(Colonne.ColumnName)) continue;

                if (Colonne.ColumnName.EndsWith(p_suffixe))
                {
                    AddSelect(p_alias + "." + Colonne.ColumnName.Remove(Colonne.ColumnName.Length - Longueur_Suffixe) + " as " + Colonne.ColumnName);
                }
                else
                {
                    AddSelect(p_alias + "." + Colonne.ColumnName);
                }
            }
        }

        public void ListeParam_Ajouter_Champs_Simples(dsListeConfig.dtListeChampDataTable p_dt_Champs, DataTable p_dt_donnees, List<string> p_lis_tabou, string p_alias)
        {
            foreach (DataColumn Colonne in p_dt_donnees.Columns)
            {
                if (!p_dt_Champs.FieldChecked(Colonne.ColumnName)) continue;
                if (p_lis_tabou.Contains(Colonne.ColumnName)) continue;

                AddSelect(p_alias + "." + Colonne.ColumnName);
            }
        }

        /// <summary>
        /// FROM always uses the schema table's name and alias instead of the From fragments. The
        /// count mode ignores Select and GroupBy and keeps only joins and where. In the normal
        /// mode, Group by is added according to p_Avec_GroupBy alone.
        /// </summary>
        public void ListeParam_Construire_Requete(eDemandeRequeteSQL p_Demande_Requete, bool p_Avec_GroupBy, claSchemaTable p_SchemaTable)
        {
            n_Command = "";
            n_Select = SupprimerMulti(n_Select);
            n_GroupBy = SupprimerMulti(n_GroupBy);

            if (p_Demande_Requete == eDemandeRequeteSQL.ComptageOuTest)
            {
                n_Command = "Select count(*) from " + p_SchemaTable.Nom_Table + " " + p_SchemaTable.Alias_Table + " ";
                n_Command += n_Join;
                if (!string.IsNullOrWhiteSpace(n_Where))
                {
                    n_Command += " where " + n_Where;
                }
                return;
            }

            n_Command = "Select " + n_Select + " from " + p_SchemaTable.Nom_Table + " " + p_SchemaTable.Alias_Table + " ";
            n_Command += n_Join;
            if (!string.IsNullOrWhiteSpace(n_Where))
            {
                n_Command += " where " + n_Where;
            }
            if (p_Avec_GroupBy)
            {
                n_Command += " Group by " + n_GroupBy;
            }
        }

        #endregion

        #region fonctions auxiliaires
        //retire les espaces et virgules en fin de saisie
        private string SupprimerMulti(string p_saisie)
        {
            // Example: "a.X, b.Y, ," becomes "a.X, b.Y".
            return p_saisie.TrimEnd(new char[] { ' ', ',' });
        }
        #endregion

    }
}
