/*
 * Builds one DataSet per code table, each holding a single table whose first column is a short id
 * serving as primary key and whose second is a string label. Every subclass passes its table and
 * column names to the shared base constructor and re-exposes that one table under a property named
 * after the table. Only the title set adds a further column, id_service.
 */
using System.Data;

// The environment's code tables the screens list (one table each, its id and label columns; the
// other columns come with the rows read from the base). 004's claAppCache reads and keeps them.
namespace ReflexClient.Common
{
    public abstract class dsTableCode0 : DataSet
    {
        /// <summary>
        /// Sets up the schema for a subclass. The id column is typed short, so values read into it
        /// must fit in -32768..32767.
        /// </summary>
        protected dsTableCode0(string p_Table, string p_Id, string p_Lib)
        {
            // GetType() returns the runtime subclass, so a dsService0 gets DataSetName
            // "dsService0" rather than the abstract base name.
            this.DataSetName = this.GetType().Name;
            DataTable l_Table = this.Tables.Add(p_Table);
            l_Table.Columns.Add(p_Id, typeof(short));
            l_Table.Columns.Add(p_Lib, typeof(string));
            // Keying on the id lets callers look a label up with Rows.Find(id). Adding a second
            // row with an id already present throws a ConstraintException. Per DataTable rules,
            // the key column also stops accepting null.
            l_Table.PrimaryKey = new[] { l_Table.Columns[p_Id] };
        }

        /// <summary>
        /// Index 0 is the table the constructor added first. Any later table added to the set must
        /// come after it, or this property would return the wrong table.
        /// </summary>
        protected DataTable Table => this.Tables[0];
    }

    public class dsCivilite0 : dsTableCode0 { public dsCivilite0() : base("crmp_civilite", "id_civilite", "lib_civilite") { } public DataTable crmp_civilite => Table; }

    /// <summary>A title belongs to a service (id_service).</summary>
    public class dsTitre0 : dsTableCode0
    {
        /// <summary>
        /// The base constructor runs before this body, so Table already exists when id_service is
        /// appended as the third column, typed short like the ids.
        /// </summary>
        public dsTitre0() : base("crmp_titre", "id_titre", "lib_titre") { Table.Columns.Add("id_service", typeof(short)); }
        public DataTable crmp_titre => Table;
    }

    public class dsService0 : dsTableCode0 { public dsService0() : base("crmp_service", "id_service", "lib_service") { } public DataTable crmp_service => Table; }
    public class dsNationalite0 : dsTableCode0 { public dsNationalite0() : base("crmp_nationalite", "id_nationalite", "lib_nationalite") { } public DataTable crmp_nationalite => Table; }
    public class dsTypeEtablis0 : dsTableCode0 { public dsTypeEtablis0() : base("crmp_type_etablis", "id_type_etablis", "lib_type_etablis") { } public DataTable crmp_type_etablis => Table; }
    public class dsAmbiance0 : dsTableCode0 { public dsAmbiance0() : base("crmp_ambiance", "id_ambiance", "lib_ambiance") { } public DataTable crmp_ambiance => Table; }
    public class dsModeReglem0 : dsTableCode0 { public dsModeReglem0() : base("crmp_mode_reglem", "id_mode_reglem", "lib_mode_reglem") { } public DataTable crmp_mode_reglem => Table; }
    public class dsEcheance0 : dsTableCode0 { public dsEcheance0() : base("crmp_echeance", "id_echeance", "lib_echeance") { } public DataTable crmp_echeance => Table; }
    public class dsValidite0 : dsTableCode0 { public dsValidite0() : base("crmp_validite", "id_validite", "lib_validite") { } public DataTable crmp_validite => Table; }
    /// <summary>
    /// The id and label columns here are named scenario_vente, not scenario_vent like the table, so
    /// rows must use these exact names.
    /// </summary>
    public class dsScenarioVent0 : dsTableCode0 { public dsScenarioVent0() : base("crmp_scenario_vent", "id_scenario_vente", "lib_scenario_vente") { } public DataTable crmp_scenario_vent => Table; }
    public class dsOrigine0 : dsTableCode0 { public dsOrigine0() : base("crmp_origine", "id_origine", "lib_origine") { } public DataTable crmp_origine => Table; }
    public class dsFamOpport0 : dsTableCode0 { public dsFamOpport0() : base("crmp_fam_opport", "id_fam_opport", "lib_fam_opport") { } public DataTable crmp_fam_opport => Table; }
    public class dsMotifCloture0 : dsTableCode0 { public dsMotifCloture0() : base("crmp_motif_cloture", "id_motif_cloture", "lib_motif_cloture") { } public DataTable crmp_motif_cloture => Table; }
    public class dsCategorie0 : dsTableCode0 { public dsCategorie0() : base("crmp_categorie", "id_categorie", "lib_categorie") { } public DataTable crmp_categorie => Table; }
    public class dsDernEtat0 : dsTableCode0 { public dsDernEtat0() : base("crmp_dern_etat", "id_dern_etat", "lib_dern_etat") { } public DataTable crmp_dern_etat => Table; }
    /// <summary>
    /// The id column is id_forme_juridique, while the table and label use forme_juridi.
    /// </summary>
    public class dsFormeJuridi0 : dsTableCode0 { public dsFormeJuridi0() : base("crmp_forme_juridi", "id_forme_juridique", "lib_forme_juridi") { } public DataTable crmp_forme_juridi => Table; }
    public class dsScore0 : dsTableCode0 { public dsScore0() : base("crmp_score", "id_score", "lib_score") { } public DataTable crmp_score => Table; }
    public class dsSuiviAffaire0 : dsTableCode0 { public dsSuiviAffaire0() : base("crmp_suivi_affaire", "id_suivi_affaire", "lib_suivi_affaire") { } public DataTable crmp_suivi_affaire => Table; }
    public class dsNivConcur0 : dsTableCode0 { public dsNivConcur0() : base("crmp_niv_concur", "id_niv_concur", "lib_niv_concur") { } public DataTable crmp_niv_concur => Table; }
    public class dsProduitServ0 : dsTableCode0 { public dsProduitServ0() : base("crmp_produit_serv", "id_produit_serv", "lib_produit_serv") { } public DataTable crmp_produit_serv => Table; }
    public class dsNivInteret0 : dsTableCode0 { public dsNivInteret0() : base("crmp_niv_interet", "id_niv_interet", "lib_niv_interet") { } public DataTable crmp_niv_interet => Table; }
}
