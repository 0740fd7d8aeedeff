using System;
using System.Data;

namespace ReflexClient.Common
{
    /// <summary>Names used to describe the tables and columns whose changes are recorded.</summary>
    public static class DmColonne
    {
        /// <summary>Extended property of a DataColumn holding its id (1 for the first column...).</summary>
        public const string I_PROP_IDCOLONNE = "IdColonne";
        public const string I_FLD_ID_TABLE = "id_table";
        public const string S_FLD_LIB_TABLE = "lib_table";
        public const string I_FLD_ID_COLONNE = "id_colonne";
        public const string S_FLD_LIB_COLONNE = "lib_colonne";
    }

    /// <summary>Members every typed table and row of the datasets shares.</summary>
    public static class TypedDataTableTools
    {
        /// <summary>The first row, or null when the table is empty.</summary>
        public static TRow FirstRow<TRow>(this TypedTableBase<TRow> p_Table) where TRow : DataRow
        {
            return p_Table.Rows.Count > 0 ? (TRow)p_Table.Rows[0] : null;
        }

        /// <summary>Gives each column its id (its position, from 1) for the change history.</summary>
        public static void IdentifyColumns(this DataTable p_Table)
        {
            for (int i = 0; i < p_Table.Columns.Count; i++)
            {
                p_Table.Columns[i].ExtendedProperties[DmColonne.I_PROP_IDCOLONNE] = i + 1;
            }
        }

        /// <summary>Makes a read row new again, so that saving it inserts a copy.</summary>
        public static void Change_status_to_Added(this DataRow p_Row)
        {
            if (p_Row.RowState == DataRowState.Modified) p_Row.AcceptChanges();
            if (p_Row.RowState == DataRowState.Unchanged) p_Row.SetAdded();
        }

        /// <summary>
        /// A new row whose columns hold the empty value of their type (dates stay null), added to
        /// its table.
        /// </summary>
        internal static TRow Nouvelle_Ligne<TRow>(TypedTableBase<TRow> p_Table) where TRow : DataRow
        {
            TRow l_Row = (TRow)p_Table.NewRow();
            foreach (DataColumn l_Col in p_Table.Columns)
            {
                if (l_Col.AutoIncrement) continue;
                if (l_Col.DataType == typeof(string)) l_Row[l_Col] = "";
                else if (l_Col.DataType == typeof(bool)) l_Row[l_Col] = false;
                else if (l_Col.DataType.IsPrimitive || l_Col.DataType == typeof(decimal))
                    l_Row[l_Col] = Convert.ChangeType(0, l_Col.DataType);
            }
            return l_Row;
        }

        /// <summary>
        /// A new record of a CRM table: its id column and id_env set. The id column is the table's key, else
        /// id_ and the table's name without crmd_ (crmd_tache: id_tache), else id_ and that name's first word
        /// (crmd_doc_header: id_doc).
        /// </summary>
        internal static TRow Nouvel_Enregistrement<TRow>(TypedTableBase<TRow> p_Table, int p_Id, byte p_Id_env) where TRow : DataRow
        {
            TRow l_Row = Nouvelle_Ligne(p_Table);
            string l_Nom = p_Table.TableName.StartsWith("crmd_") ? p_Table.TableName.Substring(5) : p_Table.TableName;
            DataColumn l_Cle = p_Table.PrimaryKey.Length > 0 ? p_Table.PrimaryKey[0]
                : p_Table.Columns["id_" + l_Nom] ?? p_Table.Columns["id_" + l_Nom.Split('_')[0]];
            if (l_Cle != null) l_Row[l_Cle] = Convert.ChangeType(p_Id, l_Cle.DataType);
            if (p_Table.Columns.Contains("id_env")) l_Row["id_env"] = p_Id_env;
            p_Table.Rows.Add(l_Row);
            return l_Row;
        }

        /// <summary>
        /// Rows read from another base lose their link with the external agenda or address book:
        /// the external ids and the synchronised copies are cleared so that they are sent again.
        /// </summary>
        internal static void Initialiser_Colonnes_Synchro(DataTable p_Table)
        {
            foreach (DataRow l_Row in p_Table.Rows)
            {
                foreach (DataColumn l_Col in p_Table.Columns)
                {
                    string l_Nom = l_Col.ColumnName;
                    if (l_Nom == "agenda_a_synchroniser") l_Row[l_Col] = true;
                    else if (l_Nom.StartsWith("sync_") || l_Nom.EndsWith("_uid") || l_Nom.StartsWith("agenda_uid"))
                        l_Row[l_Col] = l_Col.DataType == typeof(bool) ? (object)false : DBNull.Value;
                }
            }
        }
    }
}
