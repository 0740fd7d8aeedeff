/*
 * Most creators delegate to TypedDataTableTools: Nouvel_Enregistrement takes a record id and an
 * environment byte, with -1 passed where no id is given, and Nouvelle_Ligne gives a row that the
 * method either adds to Rows itself or returns unadded (the InitNewRow ones). Searches loop over
 * Rows, skipping rows in the Deleted state because reading their current values throws, or use
 * DataTable.Select, whose default leaves deleted rows out. Numbers put in filter texts are written
 * in the invariant culture so the filter parses whatever the user's locale.
 */
using System;
using System.Text.RegularExpressions;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

// Members the typed datasets offer beyond their generated code: new rows with their defaults,
// searches on other columns than the key, and the values of the synchronisation columns.
namespace ReflexClient.Common
{
    #region CRM records

    public partial class dsAbsence0
    {
        public partial class crmd_absenceDataTable
        {
            /// <summary>
            /// The absence, announcement, task and appointment tables share this pair: a new record
            /// from its id and environment, and the shared set-up of the synchronisation columns.
            /// </summary>
            public crmd_absenceRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
            public void Initialiser_Colonnes_Synchro_agenda() => TypedDataTableTools.Initialiser_Colonnes_Synchro(this);
        }
    }

    public partial class dsAnnonce0
    {
        public partial class crmd_annonceDataTable
        {
            public crmd_annonceRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
            public void Initialiser_Colonnes_Synchro_agenda() => TypedDataTableTools.Initialiser_Colonnes_Synchro(this);
        }
    }

    public partial class dsContact0
    {
        public partial class crmd_contactRow
        {
            /// <summary>
            /// Gives outside code the typed table the row belongs to.
            /// </summary>
            public crmd_contactDataTable crmd_contactTable => this.tablecrmd_contact;
        }

        public partial class crmd_contactDataTable
        {
            public crmd_contactRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
            public void Initialiser_Colonnes_Synchro_contact() => TypedDataTableTools.Initialiser_Colonnes_Synchro(this);
        }
    }

    public partial class dsEtablissement0
    {
        public partial class crmd_etablissementDataTable
        {
            public crmd_etablissementRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
        }
    }

    public partial class dsGroupe0
    {
        public partial class crmd_groupeRow
        {
            public crmd_groupeDataTable crmd_groupeTable => this.tablecrmd_groupe;
        }

        public partial class crmd_groupeDataTable
        {
            public crmd_groupeRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
        }
    }

    public partial class dsOpport0
    {
        public partial class crmd_opport_infoDataTable
        {
            public crmd_opport_infoRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
        }
    }

    public partial class dsTache0
    {
        public partial class crmd_tacheDataTable
        {
            public crmd_tacheRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
            public void Initialiser_Colonnes_Synchro_agenda() => TypedDataTableTools.Initialiser_Colonnes_Synchro(this);
        }

        public partial class complementDataTable
        {
            /// <summary>
            /// Nouvelle_Ligne gives a detached row; it is added here, so the caller gets a row
            /// already in the table.
            /// </summary>
            public complementRow AddNewRow()
            {
                complementRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                this.Rows.Add(l_Row);
                return l_Row;
            }
        }
    }

    public partial class dsRdv0
    {
        public partial class crmd_rdvDataTable
        {
            public crmd_rdvRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
            public void Initialiser_Colonnes_Synchro_agenda() => TypedDataTableTools.Initialiser_Colonnes_Synchro(this);

            /// <summary>The appointment of the organiser among the copies of one appointment (not an invitation).</summary>
            public crmd_rdvRow Find_Rdv_Organisateur()
            {
                foreach (crmd_rdvRow l_Row in this.Rows)
                {
                    // The first row still present whose invitation is false; rows with a null
                    // invitation are passed over, and null comes back when every copy is an
                    // invitation.
                    if (l_Row.RowState != DataRowState.Deleted && !l_Row.IsNull("invitation") && !l_Row.invitation) return l_Row;
                }
                return null;
            }
        }

        public partial class crmd_rdv_participDataTable
        {
            /// <summary>
            /// A participation has no id of its own here, so -1 (the value Constantes names
            /// ctNonInitialise) goes in its place.
            /// </summary>
            public crmd_rdv_participRow AddNewRow(byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, -1, p_Id_env);

            /// <summary>The participation of the user, or null.</summary>
            public crmd_rdv_participRow FindBy_Id_User(short p_Id_User)
            {
                foreach (crmd_rdv_participRow l_Row in this.Rows)
                {
                    // The column value is read through Convert.ToInt32 and compared with the short
                    // id; rows with a null id_user never match.
                    if (l_Row.RowState != DataRowState.Deleted && !l_Row.IsNull(this.id_userColumn) && Convert.ToInt32(l_Row[this.id_userColumn]) == p_Id_User) return l_Row;
                }
                return null;
            }
        }

        public partial class complementDataTable
        {
            public complementRow AddNewRow()
            {
                complementRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                this.Rows.Add(l_Row);
                return l_Row;
            }
        }
    }

    public partial class dsDocHeader0
    {
        public partial class crmd_doc_headerDataTable
        {
            public crmd_doc_headerRow AddNewRow(byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, -1, p_Id_env);
        }
    }

    public partial class dsDocBody0
    {
        public partial class crmd_doc_bodyDataTable
        {
            /// <summary>A new row with its defaults, not yet added to the table.</summary>
            public crmd_doc_bodyRow InitNewRow() => TypedDataTableTools.Nouvelle_Ligne(this);
        }
    }

    public partial class dsProjet0
    {
        public partial class crmd_projetDataTable
        {
            /// <summary>A new project of the environment, not yet added to the table.</summary>
            public crmd_projetRow InitNewRow(byte p_Id_env)
            {
                crmd_projetRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                // The project gets -1 as its id until one is given.
                l_Row.id_projet = -1;
                // The environment is only written when the table has that column, so the same
                // method serves tables built without it.
                if (this.Columns.Contains("id_env")) l_Row["id_env"] = p_Id_env;
                return l_Row;
            }
        }
    }

    public partial class dsModif0
    {
        public partial class crms_modifDataTable
        {
            /// <summary>Deletes the changes of this id.</summary>
            public void DeleteByid_modif(int p_id_modif)
            {
                // Builds a filter such as "id_modif = 12"; Select returns an array, so calling
                // Delete inside the loop does not disturb it. Rows that were only added are
                // removed at once, the others are marked Deleted.
                foreach (DataRow l_Row in this.Select(this.id_modifColumn.ColumnName + " = " + p_id_modif.ToString(CultureInfo.InvariantCulture)))
                {
                    l_Row.Delete();
                }
            }
        }
    }

    #endregion

    #region Documents and lists

    public partial class dsXmldoc0
    {
        public partial class crmd_xmldocDataTable
        {
            public crmd_xmldocRow AddNewRow(byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, -1, p_Id_env);
        }

        public partial class crmd_xmldoc_partDataTable
        {
            public crmd_xmldoc_partRow AddNewRow(byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, -1, p_Id_env);

            /// <summary>The share of the document with this table and record (user or group), or null.</summary>
            public crmd_xmldoc_partRow FindByTableAndRow(int p_id_table, int p_id_enreg)
            {
                foreach (crmd_xmldoc_partRow l_Row in this.Rows)
                {
                    // Matches on table and record only, whatever the document id, and returns the
                    // first such share.
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_table == p_id_table && l_Row.id_enreg == p_id_enreg) return l_Row;
                }
                return null;
            }

            public crmd_xmldoc_partRow FindByXmldocTableAndRow(int p_id_xmldoc, int p_id_table, int p_id_enreg)
            {
                foreach (crmd_xmldoc_partRow l_Row in this.Rows)
                {
                    // The same search restricted to one document.
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_xmldoc == p_id_xmldoc && l_Row.id_table == p_id_table && l_Row.id_enreg == p_id_enreg) return l_Row;
                }
                return null;
            }

            /// <summary>The document's shares still in force: (table, record) of each user or group.</summary>
            public System.Collections.Generic.List<System.Tuple<short, int>> ToList_active_users()
            {
                // Deleted and cancelled shares are left out; a user or group shared twice appears
                // twice, in row order.
                return System.Linq.Enumerable.ToList(this.Where(r => r.RowState != DataRowState.Deleted && !r.annule).Select(r => System.Tuple.Create(r.id_table, r.id_enreg)));
            }

            /// <summary>Cancels every share of the document.</summary>
            public void Annuler_Tout()
            {
                foreach (crmd_xmldoc_partRow l_Row in this.Rows)
                {
                    // Shares are marked cancelled rather than deleted, so they stay in the table
                    // as changed rows.
                    if (l_Row.RowState != DataRowState.Deleted) l_Row.annule = true;
                }
            }
        }
    }

    public partial class dsListeDoc
    {
        public partial class dtDocDataTable
        {
            /// <summary>
            /// Sets the document id before adding, since the row is added here at once.
            /// </summary>
            public dtDocRow AddNewRow(int p_id_doc)
            {
                dtDocRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                l_Row.id_doc = p_id_doc;
                this.Rows.Add(l_Row);
                return l_Row;
            }

            /// <summary>The title of the document, or an empty text when it is not in the list.</summary>
            public string GetLibelle(int p_id_doc)
            {
                // Rows.Find looks up the primary key, so the table needs one; an absent document
                // or a null title both give an empty text.
                dtDocRow l_Row = (dtDocRow)this.Rows.Find(p_id_doc);
                return l_Row == null || l_Row.IsNull("libelle_doc") ? "" : l_Row.libelle_doc;
            }
        }
    }

    public partial class dsListeConfig
    {
        public partial class dtListeChampDataTable
        {
            /// <summary>A new field of the list, unless the list already has it (then null).</summary>
            public dtListeChampRow AddNewRow(string p_FieldName)
            {
                // Rows.Contains checks the primary key, so a field already in the list gives null
                // and the existing row is left as it is.
                if (this.Rows.Contains(p_FieldName)) return null;
                dtListeChampRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                l_Row.FieldName = p_FieldName;
                // Order stays -1 until SelectField gives the field a place.
                l_Row.Order = -1;
                this.Rows.Add(l_Row);
                return l_Row;
            }

            /// <summary>The field is shown or needed by the list, so its query must read it.</summary>
            public bool FieldChecked(string p_FieldName)
            {
                // Checked or Required must be true; a null in either counts as false, and a field
                // not in the table gives false.
                dtListeChampRow l_Row = this.FindByFieldName(p_FieldName);
                return l_Row != null && ((!l_Row.IsNull("Checked") && l_Row.Checked) || (!l_Row.IsNull("Required") && l_Row.Required));
            }

            /// <summary>The field is read even when it is not shown.</summary>
            public void RequireField(string p_FieldName)
            {
                // A field not in the table is ignored.
                dtListeChampRow l_Row = this.FindByFieldName(p_FieldName);
                if (l_Row != null) l_Row.Required = true;
            }

            /// <summary>Shows the field at the given place.</summary>
            public void SelectField(string p_FieldName, int p_Order)
            {
                // A field not in the table is ignored; otherwise it is shown and moved to p_Order.
                dtListeChampRow l_Row = this.FindByFieldName(p_FieldName);
                if (l_Row == null) return;
                l_Row.Checked = true;
                l_Row.Order = p_Order;
            }

            public void ClearRequired()
            {
                // Every row loses Required; Checked and Order stay as they are.
                foreach (dtListeChampRow l_Row in this.Rows)
                {
                    l_Row.Required = false;
                }
            }

            /// <summary>Hides the field.</summary>
            public void DeselectField(string p_FieldName)
            {
                // Only Checked changes; the field keeps its Order.
                dtListeChampRow l_Row = this.FindByFieldName(p_FieldName);
                if (l_Row != null) l_Row.Checked = false;
            }
        }
    }

    #endregion

    #region Users, profiles, groups

    public partial class dsUser0
    {
        public partial class crmp_user_partDataTable
        {
            /// <summary>
            /// The row is added here with its defaults; the caller sets its keys afterwards.
            /// </summary>
            public crmp_user_partRow AddNewRow()
            {
                crmp_user_partRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                this.Rows.Add(l_Row);
                return l_Row;
            }

            /// <summary>The user already has this part (table, record and module).</summary>
            public bool Exists(short p_id_user, short p_id_table, int p_id_enreg, byte p_id_module)
            {
                // All four of user, table, record and module must match on a row that is still
                // present.
                foreach (crmp_user_partRow l_Row in this.Rows)
                {
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_user == p_id_user && l_Row.id_table == p_id_table
                        && l_Row.id_enreg == p_id_enreg && l_Row.id_module == p_id_module) return true;
                }
                return false;
            }
        }
    }

    public partial class dsProfil1
    {
        public partial class crmp_profil_champDataTable
        {
            /// <summary>Gives every field of the profile its default rights.</summary>
            public void Initialise()
            {
                // Rows marked Deleted are skipped; each other field gets the row-level Initialise
                // below.
                foreach (crmp_profil_champRow l_Row in this.Rows)
                {
                    if (l_Row.RowState != DataRowState.Deleted) l_Row.Initialise();
                }
            }
        }

        public partial class crmp_profil_champRow
        {
            /// <summary>Full rights: the field is visible and can be changed.</summary>
            public void Initialise()
            {
                // The byte value of eAutorisationProfilChamp.modification is stored, and the field
                // is made visible.
                this.habilitation = (byte)eAutorisationProfilChamp.modification;
                this.Invisible = false;
            }
        }

        public partial class crmp_profil_regisDataTable
        {
            /// <summary>The profile already has a register entry with this key.</summary>
            public bool ExistsCle(int p_id_profil, string p_cle)
            {
                // Keys are compared with ==, so case counts: "Cle" and "cle" are different keys.
                foreach (crmp_profil_regisRow l_Row in this.Rows)
                {
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_profil == p_id_profil && l_Row.cle == p_cle) return true;
                }
                return false;
            }
        }
    }

    public partial class dsPersonne
    {
        public partial class dtPersonneDataTable
        {
            /// <summary>The person of this table (users: 42, contacts...) and id, or null.</summary>
            public dtPersonneRow FindByid_tableid_enreg(short p_id_table, int p_id_enreg)
            {
                // A plain scan; the first row still present with both values wins.
                foreach (dtPersonneRow l_Row in this.Rows)
                {
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_table == p_id_table && l_Row.id_enreg == p_id_enreg)
                        return l_Row;
                }
                return null;
            }
        }

        public partial class crmp_groupe_user_detDataTable
        {
            /// <summary>A filter on the persons of dtPersonne keeping the members of the user group.</summary>
            public string Construire_SQL_users_by_groupe(int p_id_groupe_user)
            {
                // Group 3 with members 5 and 8 gives "id_user IN (5,8)"; a group with no member
                // gives "1 = 0", which keeps no row, where an empty IN list would not parse. A
                // member listed twice appears twice.
                List<string> l_Ids = new List<string>();
                foreach (DataRow l_Row in this.Select("id_groupe_user = " + p_id_groupe_user.ToString(CultureInfo.InvariantCulture)))
                {
                    l_Ids.Add(Convert.ToString(l_Row["id_user"], CultureInfo.InvariantCulture));
                }
                return l_Ids.Count == 0 ? "1 = 0" : "id_user IN (" + string.Join(",", l_Ids) + ")";
            }
        }
    }

    #endregion

    #region Agenda

    public partial class dsAgendaEvt1
    {
        public partial class dtEvenementDataTable
        {
            /// <summary>
            /// Among the events of the record, the one shown in that user's agenda, or null.
            /// </summary>
            public dtEvenementRow Find_ByTableEnregUser(byte p_id_table, int p_id_enreg, short p_id_user_agenda)
            {
                foreach (dtEvenementRow l_Row in Find_ByTableEnreg(p_id_table, p_id_enreg))
                {
                    if (l_Row.id_user_agenda == p_id_user_agenda) return l_Row;
                }
                return null;
            }

            /// <summary>The events of one record (one per agenda it is shown in).</summary>
            public dtEvenementRow[] Find_ByTableEnreg(byte p_id_table, int p_id_enreg)
            {
                // The filter reads, for table 3 and record 120, "id_table = 3 AND id_enreg = 120";
                // the array is cast to the typed row array.
                return (dtEvenementRow[])this.Select(string.Format(CultureInfo.InvariantCulture, "id_table = {0} AND id_enreg = {1}", p_id_table, p_id_enreg));
            }
        }
    }

    public partial class dsAgendaEvt3
    {
        public partial class dtEvenementDataTable
        {
            public dtEvenementRow Find_ByTableEnreg(byte p_id_table, int p_id_enreg)
            {
                DataRow[] l_Rows = this.Select(string.Format(CultureInfo.InvariantCulture, "id_table = {0} AND id_enreg = {1}", p_id_table, p_id_enreg));
                // This dataset keeps one event per record, so the first match is returned, or
                // null.
                return l_Rows.Length > 0 ? (dtEvenementRow)l_Rows[0] : null;
            }
        }
    }

    #endregion

    #region Meta data

    public partial class dsMetaData0
    {
        public partial class crmd_meta_dataDataTable
        {
            /// <summary>The block of one hundred fields holding the field numbers of this hundred.</summary>
            public crmd_meta_dataRow FindByNumBloc(int p_Num_Bloc)
            {
                // num_bloc_centaine is the block number that Get_Num_Bloc gives for a field.
                foreach (crmd_meta_dataRow l_Row in this.Rows)
                {
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.num_bloc_centaine == p_Num_Bloc) return l_Row;
                }
                return null;
            }
        }

        public partial class crmd_meta_dataRow
        {
            /// <summary>
            /// Field 205 is read from column val_champ_5 of the row of block 2.
            /// </summary>
            public object Get_Valeur_Champ(int p_Num_Champ) => this[dsMetaChamp0.Nom_Colonne_Champ(p_Num_Champ)];

            public void Set_Valeur_Champ(int p_Num_Champ, object p_Valeur)
            {
                // A null value is stored as DBNull.Value, the DataRow form of an empty value.
                this[dsMetaChamp0.Nom_Colonne_Champ(p_Num_Champ)] = p_Valeur ?? DBNull.Value;
            }
        }
    }

    public partial class dsMetaChamp0
    {
        /// <summary>Field n is column val_champ_(n % 100) of block n / 100 (fields 1 to 100 in block 0).</summary>
        internal static string Nom_Colonne_Champ(int p_Num_Champ) => "val_champ_" + ((p_Num_Champ - 1) % 100 + 1).ToString(CultureInfo.InvariantCulture);

        public partial class crmp_meta_champRow
        {
            /// <summary>
            /// Fields 1 to 100 give block 0, 101 to 200 block 1; with Nom_Colonne_Champ, field 100
            /// is val_champ_100 of block 0 and field 101 is val_champ_1 of block 1.
            /// </summary>
            public int Get_Num_Bloc() => (this.num_champ - 1) / 100;

            public string Get_ColumnName_Champ() => Nom_Colonne_Champ(this.num_champ);
        }
    }

    #endregion

    #region Consolidation

    public partial class dsConsolidation0
    {
        public partial class crmks_consolidationDataTable
        {
            /// <summary>
            /// Counts the rows still present of that table and source environment.
            /// </summary>
            public int CountByTableEnv(int p_id_table, int p_id_env)
            {
                return this.Select(string.Format(CultureInfo.InvariantCulture, "id_table = {0} AND id_env_source = {1}", p_id_table, p_id_env)).Length;
            }

            /// <summary>The consolidation of a source code (under its parent code) of one table and environment.</summary>
            public crmks_consolidationRow FindCode(int p_id_table, int p_id_env, string p_cod_parent, string p_cod_source)
            {
                foreach (crmks_consolidationRow l_Row in this.Rows)
                {
                    // Codes are compared with ==, so case counts and a null code matches only
                    // null.
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_table == p_id_table && l_Row.id_env_source == p_id_env
                        && l_Row.cod_parent_source == p_cod_parent && l_Row.cod_source == p_cod_source) return l_Row;
                }
                return null;
            }
        }
    }

    public partial class dsConsolidation1
    {
        public partial class crmks_consolidationDataTable
        {
            public bool ExistsCode(int p_id_env_source, string p_cod_parent_source, string p_cod_source)
            {
                foreach (crmks_consolidationRow l_Row in this.Rows)
                {
                    // Unlike FindCode on the other consolidation table, no table id is compared:
                    // environment, parent code and code decide.
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_env_source == p_id_env_source
                        && l_Row.cod_parent_source == p_cod_parent_source && l_Row.cod_source == p_cod_source) return true;
                }
                return false;
            }
        }
    }

    #endregion

    #region Cubes

    public partial class dsCubeConfig
    {
        public partial class dtCubeConsolidationDataTable
        {
            public bool ExistsCode(int p_id_Table, string p_CodColumn, string p_CodParentColumn)
            {
                foreach (dtCubeConsolidationRow l_Row in this.Rows)
                {
                    // A cube consolidation is known by its table and the names of its code and
                    // parent code columns, compared with case counting.
                    if (l_Row.RowState != DataRowState.Deleted && l_Row.id_Table == p_id_Table && l_Row.CodColumn == p_CodColumn
                        && l_Row.CodParentColumn == p_CodParentColumn) return true;
                }
                return false;
            }
        }

        public partial class dtCubeMesureDataTable
        {
            /// <summary>The reference measures of a selected measure: its typed and its generic field.</summary>
            public void FindSelectedMeasures(dtCubeMesureSelectRow p_Select, out dtCubeMesureRow p_Typ, out dtCubeMesureRow p_Gen)
            {
                // Each out value is null when the selected row has no such field name, or when
                // FindByFieldName finds none.
                p_Typ = p_Select.IsNull("FieldName_Typ") ? null : this.FindByFieldName(p_Select.FieldName_Typ);
                p_Gen = p_Select.IsNull("FieldName_Gen") ? null : this.FindByFieldName(p_Select.FieldName_Gen);
            }

            public string GetCondensedLongName(dtCubeMesureSelectRow p_Select)
            {
                dtCubeMesureRow l_Typ, l_Gen;
                FindSelectedMeasures(p_Select, out l_Typ, out l_Gen);
                // Only the typed measure is read: its CondensedLongName when set, otherwise the
                // selection's own LongName.
                return l_Typ == null || l_Typ.IsNull("CondensedLongName") ? p_Select.LongName : l_Typ.CondensedLongName;
            }

            public string GetCondensedMeasureName(dtCubeMesureSelectRow p_Select)
            {
                dtCubeMesureRow l_Typ, l_Gen;
                FindSelectedMeasures(p_Select, out l_Typ, out l_Gen);
                // The typed measure's MeasureName when set, falling back on the selection's
                // LongName as above.
                return l_Typ == null || l_Typ.IsNull("MeasureName") ? p_Select.LongName : l_Typ.MeasureName;
            }

            /// <summary>The measure is computed from a cumulated operand.</summary>
            public bool IsUsingCumCalc(dtCubeMesureSelectRow p_Select)
            {
                dtCubeMesureRow l_Typ, l_Gen;
                FindSelectedMeasures(p_Select, out l_Typ, out l_Gen);
                // A missing typed measure or a null OperandCumExists gives false.
                return l_Typ != null && !l_Typ.IsNull("OperandCumExists") && l_Typ.OperandCumExists;
            }

            public bool ExistsFieldName(string p_FieldName) => this.FindByFieldName(p_FieldName) != null;
        }

        public partial class dtCubeMesureRow
        {
            /// <summary>A calculated measure: an operation on its operands.</summary>
            public bool IsCalc => !this.IsNull("Operat") && this.Operat.Length > 0;
        }

        public partial class dtCubeMesureSelectDataTable
        {
            /// <summary>The selected measures, one dictionary of column values per row, for the cube document.</summary>
            public ArrayList Serialiser()
            {
                // Deleted rows are skipped and null columns left out, so a key is present only
                // when its column holds a value; values are written in the invariant culture, so
                // 2.5 stays "2.5" in any locale.
                ArrayList l_Liste = new ArrayList();
                foreach (DataRow l_Row in this.Rows)
                {
                    if (l_Row.RowState == DataRowState.Deleted) continue;
                    Dictionary<string, string> l_Valeurs = new Dictionary<string, string>();
                    foreach (DataColumn l_Col in this.Columns)
                    {
                        if (!l_Row.IsNull(l_Col)) l_Valeurs[l_Col.ColumnName] = Convert.ToString(l_Row[l_Col], CultureInfo.InvariantCulture);
                    }
                    l_Liste.Add(l_Valeurs);
                }
                return l_Liste;
            }

            /// <summary>Replaces the rows with those of Serialiser.</summary>
            public void Deserialiser(ArrayList p_Liste)
            {
                // The table is cleared first, so a null list leaves it empty. Keys naming no
                // column are skipped; a value the column's type cannot parse makes
                // Convert.ChangeType throw, after the earlier rows were already added.
                this.Clear();
                if (p_Liste == null) return;
                foreach (IDictionary<string, string> l_Valeurs in p_Liste)
                {
                    DataRow l_Row = this.NewRow();
                    foreach (KeyValuePair<string, string> l_Valeur in l_Valeurs)
                    {
                        DataColumn l_Col = this.Columns[l_Valeur.Key];
                        if (l_Col != null) l_Row[l_Col] = Convert.ChangeType(l_Valeur.Value, l_Col.DataType, CultureInfo.InvariantCulture);
                    }
                    this.Rows.Add(l_Row);
                }
            }
        }
    }

    public partial class dsCubeSchema
    {
        /// <summary>The position after the last field of the group (1 for a group with no field yet).</summary>
        public int GetNewPosition(string p_GroupName)
        {
            // Group names are compared ignoring case, with a null name taken as empty. Positions 1
            // and 3 in group "A" give 4; rows with a null position are ignored, and starting at 0
            // means negative positions never count.
            int l_Max = 0;
            foreach (dtCubeChampRow l_Row in this.dtCubeChamp.Rows)
            {
                if (l_Row.RowState == DataRowState.Deleted || l_Row.IsNull("Position")) continue;
                if (string.Equals(l_Row.IsNull("GroupName") ? "" : l_Row.GroupName, p_GroupName ?? "", StringComparison.OrdinalIgnoreCase) && l_Row.Position > l_Max) l_Max = l_Row.Position;
            }
            return l_Max + 1;
        }

        public partial class dtCubeChampDataTable
        {
            /// <summary>A new field of the cube, unless the schema already has it (then null).</summary>
            public dtCubeChampRow AddNewRow(string p_FieldName, int p_Position)
            {
                // FieldName is the table's primary key, so a field already in the schema gives
                // null and is not changed.
                if (this.Rows.Contains(p_FieldName)) return null;
                dtCubeChampRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                l_Row.FieldName = p_FieldName;
                l_Row.Position = p_Position;
                this.Rows.Add(l_Row);
                return l_Row;
            }

            /// <summary>The long name of the field used as an operand, or the field name itself.</summary>
            public string GetLongNameByOperand(string p_FieldName)
            {
                dtCubeChampRow l_Row = this.FindByFieldName(p_FieldName);
                // A field not in the schema, or with a null LongName, is named by its field name.
                return l_Row == null || l_Row.IsNull("LongName") ? p_FieldName : l_Row.LongName;
            }

            /// <summary>The category field (Cube_Axis 1) of that name (case ignored), or null.</summary>
            public dtCubeChampRow FindAxis_ByFieldName(string p_FieldName) => f_Categorie("FieldName", p_FieldName);

            /// <summary>The category field (Cube_Axis 1) shown under that name (Cube_DisplayFieldName, case ignored), or null.</summary>
            public dtCubeChampRow FindAxis_ByDisplayFieldName(string p_DisplayFieldName) => f_Categorie("Cube_DisplayFieldName", p_DisplayFieldName);

            /// <summary>
            /// Only category rows (Cube_Axis 1) that are still present and have a value in the
            /// searched column are compared, ignoring case; the first match wins. The searched
            /// column must hold text, as the value is cast to string.
            /// </summary>
            private dtCubeChampRow f_Categorie(string p_Colonne, string p_Valeur)
            {
                foreach (dtCubeChampRow l_Row in this.Rows)
                {
                    if (l_Row.RowState == DataRowState.Deleted || l_Row.IsNull("Cube_Axis") || l_Row.Cube_Axis != 1 || l_Row.IsNull(p_Colonne)) continue;
                    if (string.Equals((string)l_Row[p_Colonne], p_Valeur, StringComparison.OrdinalIgnoreCase)) return l_Row;
                }
                return null;
            }
        }

        public partial class dtCubeGroupeDataTable
        {
            public dtCubeGroupeRow AddNewRow(string p_GroupName)
            {
                // GroupName is the primary key, so a group already there gives null.
                if (this.Rows.Contains(p_GroupName)) return null;
                dtCubeGroupeRow l_Row = TypedDataTableTools.Nouvelle_Ligne(this);
                l_Row.GroupName = p_GroupName;
                this.Rows.Add(l_Row);
                return l_Row;
            }

            /// <summary>
            /// Looks up the primary key, so it follows the table's case rule for keys.
            /// </summary>
            public bool ExistsGroupName(string p_GroupName) => this.Rows.Contains(p_GroupName);
        }

        public partial class dtCubeInfoDataTable
        {
            /// <summary>The name of the cube of this type, or the type's name when the table lacks it.</summary>
            public string GetNomCube(eTypeCube p_TypeCube)
            {
                // The enum is cast to short to look up the key; without a row or a name, the enum
                // member's name is returned.
                dtCubeInfoRow l_Row = this.FindByTypeCube((short)p_TypeCube);
                return l_Row == null || l_Row.IsNull(this.NomCubeColumn) ? p_TypeCube.ToString() : l_Row.NomCube;
            }

            /// <summary>The cube whose table is this one, or null.</summary>
            public dtCubeInfoRow FindByNomTable(string p_NomTable)
            {
                // Table names are compared ignoring case; the first cube still present wins.
                foreach (dtCubeInfoRow l_Row in this.Rows)
                {
                    if (l_Row.RowState != DataRowState.Deleted && !l_Row.IsNull("NomTableCube") && string.Equals(l_Row.NomTableCube, p_NomTable, StringComparison.OrdinalIgnoreCase)) return l_Row;
                }
                return null;
            }
        }
    }

    public partial class dsMesureConfig
    {
        public partial class dtMesureDataTable
        {
            /// <summary>A new measure with its defaults, not yet added to the table.</summary>
            public dtMesureRow InitNewRow() => TypedDataTableTools.Nouvelle_Ligne(this);

            /// <summary>
            /// Rows.Remove takes the row out at once, so no Deleted row remains to be sent in an
            /// update.
            /// </summary>
            public void RemovedtMesureRow(dtMesureRow p_Row) => this.Rows.Remove(p_Row);

            /// <summary>The next index under this register root (highest index of its measures + 1), -1 when none is left.</summary>
            public int GetNewIndex(string p_RacineCle)
            {
                // Roots are matched by prefix, ignoring case, so root "mes" also counts "mesure1".
                // Indexes 3 and 7 give 8; none gives 1; when the highest reaches short.MaxValue
                // (32767), -1 says no index is left.
                int l_Max = 0;
                foreach (dtMesureRow l_Row in this.Rows)
                {
                    if (l_Row.RowState == DataRowState.Deleted || l_Row.IsNull("RacineCle") || l_Row.IsNull("Index")) continue;
                    if (l_Row.RacineCle.StartsWith(p_RacineCle, StringComparison.OrdinalIgnoreCase) && l_Row.Index > l_Max) l_Max = l_Row.Index;
                }
                return l_Max >= short.MaxValue ? -1 : l_Max + 1;
            }

            /// <summary>
            /// Single quotes are doubled for the row filter: O'Neil becomes 'O''Neil'.
            /// </summary>
            public bool ExistsFieldCode(string p_FieldCode) => this.Select("FieldCode = '" + p_FieldCode.Replace("'", "''") + "'").Length > 0;

            public bool ExistsRacineCle(string p_RacineCle) => this.Select("RacineCle = '" + p_RacineCle.Replace("'", "''") + "'").Length > 0;
        }

        public partial class dtMesureRow
        {
            /// <summary>The long name on one line (line breaks and repeated spaces made single spaces).</summary>
            public string CondensedLongName => this.IsNull("LongName") ? "" : Regex.Replace(this.LongName, @"\s+", " ").Trim();

            /// <summary>An ERP measure is named after its number in the ERP.</summary>
            public void SetFieldName_Mesure_ERP() => this.FieldName = "mes_erp_" + this.Index.ToString(CultureInfo.InvariantCulture);

            /// <summary>An aggregated or calculated measure is named after its register key.</summary>
            public void SetFieldName_Mesure_Agregee() => this.FieldName = this.RacineCle;

            /// <summary>
            /// A calculated measure is named after its register key, as an aggregated one is.
            /// </summary>
            public void SetFieldName_Mesure_Calc() => this.FieldName = this.RacineCle;
        }

        public partial class dtGroupeDataTable
        {
            /// <summary>
            /// A new group with its defaults, not yet added to the table.
            /// </summary>
            public dtGroupeRow InitNewRow() => TypedDataTableTools.Nouvelle_Ligne(this);

            public dtGroupeRow FindByGroupName(string p_GroupName)
            {
                foreach (dtGroupeRow l_Row in this.Rows)
                {
                    // Names are compared with ==, so case counts here, unlike GetNewPosition.
                    if (l_Row.RowState != DataRowState.Deleted && !l_Row.IsNull("GroupName") && l_Row.GroupName == p_GroupName) return l_Row;
                }
                return null;
            }

            /// <summary>
            /// Quotes are doubled as in ExistsFieldCode.
            /// </summary>
            public bool ExistsRacineCle(string p_RacineCle) => this.Select("RacineCle = '" + p_RacineCle.Replace("'", "''") + "'").Length > 0;
        }
    }

    #endregion

    public partial class dsSociete0
    {
        public partial class crmd_societeRow
        {
            /// <summary>
            /// Gives outside code the typed table the company row belongs to.
            /// </summary>
            public crmd_societeDataTable crmd_societeTable => this.tablecrmd_societe;
        }

        public partial class crmd_societeDataTable
        {
            /// <summary>
            /// A new company record from its id and environment.
            /// </summary>
            public crmd_societeRow AddNewRow(int p_Id, byte p_Id_env) => TypedDataTableTools.Nouvel_Enregistrement(this, p_Id, p_Id_env);
        }
    }

    public partial class dsEtapeVente0
    {
        public partial class crmp_etape_venteDataTable
        {
            /// <summary>
            /// Looks up the primary key; null when the sales step is not in the table.
            /// </summary>
            public crmp_etape_venteRow FindByid_etape_vente(int p_id_etape_vente) => (crmp_etape_venteRow)this.Rows.Find(p_id_etape_vente);
        }
    }

    public partial class dsSociete
    {
        /// <summary>Kind of base a company code is sent to.</summary>
        public enum typbase
        {
            CRM,
            CSV,
            ODBC
        }
    }
}
