/*
 * Loads a schema in the constructor, indexes each table description by its eSchemaTable key, and
 * answers lookups by enum, numeric id or table name. Numeric and string inputs are first turned
 * into an eSchemaTable with Enum.TryParse and then checked against the Tables dictionary. Most
 * misses throw an Exception saying "eSchemaTable not found". Two overloads differ: Find_Schema by
 * name returns null when the name cannot be resolved, and Get_NomTable returns a string starting
 * with "#" instead of throwing. Tables has a public setter, so replacing it changes every later
 * lookup.
 */
using System;
using System.Collections.Generic;

namespace ReflexClient.Common
{
    /// <summary>
    /// Description résumée de claSchemaBase
    /// </summary>
    public partial class claSchemaBase
    {
        public claSchemaBase()
        {
            // Charger_Schema has to run first, because the loop below reads xmlSchema.Tables.
            Charger_Schema();
            Tables = new Dictionary<eSchemaTable, claSchemaTable>();
            for (int i = 0; i < xmlSchema.Tables.Count; i++)
            {
                // Dictionary.Add throws if two tables share an Id_Table, so a duplicate id stops
                // construction. The cast does not check that the id is a defined enum member.
                Tables.Add((eSchemaTable)xmlSchema.Tables[i].Id_Table, xmlSchema.Tables[i]);
            }
        }

        private XMLSchemaBase xmlSchema;
        private Dictionary<eSchemaTable, claSchemaTable> p_Tables;
        public Dictionary<eSchemaTable, claSchemaTable> Tables { get => p_Tables; set => p_Tables = value; }

        public claSchemaTable Find_Schema(eSchemaTable p_eSchemaTable)
        {
            if (Tables.ContainsKey(p_eSchemaTable))
            {
                return Tables[p_eSchemaTable];
            }
            else
            {
                throw new Exception("eSchemaTable not found : " + p_eSchemaTable.ToString());
            }
        }
        public claSchemaTable Find_Schema(Int16 p_Id_Table)
        {
            eSchemaTable t;
            // A numeric string parses even when no member has that value. An id missing from the
            // schema therefore usually gets through this check and throws inside
            // Find_Schema(eSchemaTable).
            if (Enum.TryParse(p_Id_Table.ToString(), out t))
            {
                return Find_Schema(t);
            }
            else
            {
                throw new Exception("eSchemaTable not found : " + p_Id_Table.ToString());
            }
        }
        public claSchemaTable Find_Schema(String p_nom_table)
        {
            eSchemaTable t = eSchemaTable.general;
            try
            {
                t = Get_eSchemaTable(p_nom_table);
            }
            catch
            {
                // Only a failure to resolve the name gives null. A resolved key that is absent
                // from Tables still throws on the next call.
                return null;
            }
            return Find_Schema(t);
        }
        public eSchemaTable Get_eSchemaTable(String p_nom_table)
        {
            eSchemaTable t;
            // Member names are matched case-sensitively, and numeric text also parses, so "12"
            // becomes value 12 without the name scan below. The scan compares Nom_Table with an
            // exact, case-sensitive string equality.
            if (Enum.TryParse(p_nom_table, out t))
            {
                return t;
            }
            else
            {
                bool trouve = false;
                foreach (claSchemaTable sch in Tables.Values)
                {
                    if (sch.Nom_Table == p_nom_table)
                    {
                        if (Enum.TryParse(sch.Id_Table.ToString(), out t))
                        {
                            trouve = true;
                        }
                        // The scan stops at the first table with a matching name even if its
                        // Id_Table fails to parse. In that case trouve stays false and the method
                        // throws.
                        break;
                    }
                }
                if (trouve == false)
                {
                    throw new Exception("eSchemaTable not found : " + p_nom_table);
                }
                else
                {
                    return t;
                }
            }
        }

        public String Get_NomTable(Int32 p_Id_Table)
        {
            eSchemaTable t;
            // Ids above 255 are looked up in the fixed eSchemaTableLibFix list, which throws for
            // unknown values instead of returning the "#" text below. For example, 300 takes this
            // path and 12 does not.
            if (p_Id_Table > byte.MaxValue)
            {
                return eSchemaTableNominationToString(p_Id_Table);
            }
            else
            if (Enum.TryParse(p_Id_Table.ToString(), out t))
            {
                return Get_NomTable(t);
            }
            else
            {
                return "#eSchemaTable not found : " + p_Id_Table.ToString();
            }
        }
        /// <summary>
        /// Retour un eSchemaTable converti en string
        /// </summary>
        public String Get_NomTable(eSchemaTable p_eSchemaTable)
        {
            switch (p_eSchemaTable)
            {
                // Value 0 gives an empty string before Tables is consulted, even if a table with
                // id 0 exists.
                case 0:
                    return string.Empty;


            }
            if (Tables.ContainsKey(p_eSchemaTable))
            {
                return Tables[p_eSchemaTable].Nom_Table;
            }
            else
            {
                return "#eSchemaTable not found : " + p_eSchemaTable.ToString();
            }
        }

        /// <summary>
        /// Retourneun eTypeCle à partir d'un eSchemaTable
        /// </summary>
        public eTypeCle Get_eTypeCleTable(eSchemaTable p_eSchematable)
        {
            if (Tables.ContainsKey(p_eSchematable))
            {
                // TypeCle is cast without checking that it is a defined eTypeCle value.
                return (eTypeCle)Tables[p_eSchematable].TypeCle;
            }
            else
            {
                throw new Exception("eSchemaTable not found : " + p_eSchematable.ToString());
            }
        }

        public String Get_PrimaryKeyTable(String p_nom_table, ref bool p_avec_Id_Env)
        {
            eSchemaTable t = Get_eSchemaTable(p_nom_table);
            return Get_PrimaryKeyTable(t, ref p_avec_Id_Env);
        }
        public String Get_PrimaryKeyTable(Int32 p_id_table, ref bool p_avec_Id_Env)
        {
            eSchemaTable t;
            if (Enum.TryParse(p_id_table.ToString(), out t))
            {
                return Get_PrimaryKeyTable(t, ref p_avec_Id_Env);
            }
            else
            {
                throw new Exception("eSchemaTable not found : " + p_id_table.ToString());
            }
        }
        public string Get_PrimaryKeyTable(eSchemaTable p_eSchematable, ref bool p_avec_Id_Env)
        {            
            if (Tables.ContainsKey(p_eSchematable))
            {
                // The caller's flag is written from Cle_AvecIdEnv together with the key column
                // name. On a miss it is reset to false before the exception.
                p_avec_Id_Env = Tables[p_eSchematable].Cle_AvecIdEnv;
                return Tables[p_eSchematable].Col_Cle;
            }

            else
            {
                p_avec_Id_Env = false;
                throw new Exception("eSchemaTable not found : " + p_eSchematable.ToString());
            }
        }
      
        /// <summary>
        /// Returns the first table whose parent is the given table, in the order the dictionary
        /// enumerates. If none is found the result is general, so the caller cannot tell "no child"
        /// apart from a real general result.
        /// </summary>
        public eSchemaTable Get_Id_Table_Enfant(eSchemaTable p_Id_Table_parent)
        {
            eSchemaTable t = eSchemaTable.general;
            foreach (claSchemaTable s in Tables.Values)
            {
                if (s.Id_Table_Parent == (Int16)p_Id_Table_parent)
                {
                    t = (eSchemaTable)s.Id_Table;
                    break;
                }
            }
            return t;
        }


        //eSchema : valeur > 255 => FIXE , eSchemaLib
        private String eSchemaTableNominationToString(int e)
        {
            // Values without a listed case reach default and throw. Several returned names contain
            // an underscore that the member name lacks, for example etatopport gives
            // "etat_opport".
            eSchemaTableLibFix t;
            if (Enum.TryParse(e.ToString(), out t))
            {
                switch (t)
                {
                    case eSchemaTableLibFix.typerelation:
                        return "typerelation";
                    case eSchemaTableLibFix.etatopport:
                        return "etat_opport";
                    case eSchemaTableLibFix.potentiel:
                        return "potentiel";
                    case eSchemaTableLibFix.priorite:
                        return "priorite";
                    case eSchemaTableLibFix.statutgeocod:
                        return "statut_geocod";
                    case eSchemaTableLibFix.statuttache:
                        return "statut_tache";
                    default:
                        throw new Exception("eSchemaTable not found : " + e.ToString());
                }
            }
            else
            {
                throw new Exception("eSchemaTable not found : " + e.ToString());
            }
        }


    }

}
