namespace ReflexClient.Common {
    /// <summary>
    /// Keeps two name lists as 1-based arrays whose slot 0 is left null, plus a separate list; only
    /// the main array is filled by the constructor, the others when their Init method is called.
    /// </summary>
    public class claTables {
        /// <summary>
        /// Valid entries sit at indexes 1 through nbTables; index 0 is never assigned, so loops
        /// over it must start at 1 and run up to NbTables inclusive.
        /// </summary>
        private string[] tables;
        private short nbTables;
        /// <summary>
        /// Marks where the first group of entries ends: indexes 1 through this value are the names
        /// added before FixerNbTablesParametre ran, and later indexes are the names added after it.
        /// </summary>
        private short nbTablesParametre;
        /// <summary>
        /// Stays null until InitTablesSysteme runs, and like tables its slot 0 is never used.
        /// </summary>
        private string[] tablesSysteme;
        private short nbTablesSysteme;
        public short NbTables {
            get {
                return nbTables;
            }
        }
        public short NbTablesParametre {
            get {
                return nbTablesParametre;
            }
        }
        /// <summary>
        /// Returns the field's own array, so a caller that changes an element changes this object's
        /// list.
        /// </summary>
        public string[] Tables {
            get {
                return tables;
            }
        }
        public string[] TablesSysteme {
            get {
                return tablesSysteme;
            }
        }
        public short NbTablesSysteme {
            get {
                return nbTablesSysteme;
            }
        }
        public System.Collections.Generic.List<string> TablesDoc {
            get {
                return tablesDoc;
            }
        }
        /// <summary>
        /// Created at declaration, so TablesDoc is an empty list rather than null until
        /// InitTablesDoc adds to it.
        /// </summary>
        private System.Collections.Generic.List<string> tablesDoc = new System.Collections.Generic.List<string>();
        public claTables() {
            InitTables();
        }
        ~claTables() {
        }
        /// <summary>
        /// Adds 51 names, records 51 as NbTablesParametre, then adds 21 more, leaving NbTables at
        /// 72 and the array at length 73.
        /// </summary>
        private void InitTables() {
            nbTables = 0;
            nbTablesParametre = 0;
            AjouterTable(k.dai("", 61175));
            AjouterTable(k.dai("", 58552));
            AjouterTable(k.dai("", 60907));
            AjouterTable(k.dai("", 59318));
            AjouterTable(k.dai("", 59635));
            AjouterTable(k.dai("", 62946));
            AjouterTable(k.dai("", 63557));
            AjouterTable(k.dai("", 62060));
            AjouterTable(k.dai("", 63434));
            AjouterTable(k.dai("", 59663));
            AjouterTable(k.dai("", 60200));
            AjouterTable(k.dai("", 59901));
            AjouterTable(k.dai("", 60758));
            AjouterTable(k.dai("", 62161));
            AjouterTable(k.dai("", 60795));
            AjouterTable(k.dai("", 57488));
            AjouterTable(k.dai("", 60626));
            AjouterTable(k.dai("", 57671));
            AjouterTable(k.dai("", 60007));
            AjouterTable(k.dai("", 62921));
            AjouterTable(k.dai("", 62107));
            AjouterTable(k.dai("", 63028));
            AjouterTable(k.dai("", 62862));
            AjouterTable(k.dai("", 58180));
            AjouterTable(k.dai("", 62270));
            AjouterTable(k.dai("", 58827));
            AjouterTable(k.dai("", 60195));
            AjouterTable(k.dai("", 59177));
            AjouterTable(k.dai("", 57655));
            AjouterTable(k.dai("", 58838));
            AjouterTable(k.dai("", 61885));
            AjouterTable(k.dai("", 63555));
            AjouterTable(k.dai("", 62419));
            AjouterTable(k.dai("", 63716));
            AjouterTable(k.dai("", 57463));
            AjouterTable(k.dai("", 60845));
            AjouterTable(k.dai("", 61327));
            AjouterTable(k.dai("", 60644));
            AjouterTable(k.dai("", 59540));
            AjouterTable(k.dai("", 60036));
            AjouterTable(k.dai("", 60308));
            AjouterTable(k.dai("", 61173));
            AjouterTable(k.dai("", 58479));
            AjouterTable(k.dai("", 57609));
            AjouterTable(k.dai("", 60417));
            AjouterTable(k.dai("", 63070));
            AjouterTable(k.dai("", 60359));
            AjouterTable(k.dai("", 62339));
            AjouterTable(k.dai("", 57936));
            AjouterTable(k.dai("", 58259));
            AjouterTable(k.dai("", 59248));
            // Must run exactly between the two groups of calls; moving it would change which
            // indexes NbTablesParametre covers.
            FixerNbTablesParametre();
            AjouterTable(k.dai("", 59964));
            AjouterTable(k.dai("", 61376));
            AjouterTable(k.dai("", 60728));
            AjouterTable(k.dai("", 60814));
            AjouterTable(k.dai("", 63733));
            AjouterTable(k.dai("", 62378));
            AjouterTable(k.dai("", 63673));
            AjouterTable(k.dai("", 57665));
            AjouterTable(k.dai("", 60348));
            AjouterTable(k.dai("", 58834));
            AjouterTable(k.dai("", 62931));
            AjouterTable(k.dai("", 58078));
            AjouterTable(k.dai("", 63106));
            AjouterTable(k.dai("", 62687));
            AjouterTable(k.dai("", 62443));
            AjouterTable(k.dai("", 58580));
            AjouterTable(k.dai("", 61787));
            AjouterTable(k.dai("", 60708));
            AjouterTable(k.dai("", 61989));
            AjouterTable(k.dai("", 59854));
            AjouterTable(k.dai("", 62581));
        }
        /// <summary>
        /// Resets the count before adding, so a repeated call rebuilds the same 11 entries in
        /// indexes 1 to 11 instead of appending after the old ones.
        /// </summary>
        public void InitTablesSysteme() {
            nbTablesSysteme = 0;
            AjouterTableSysteme(k.dai("", 58277));
            AjouterTableSysteme(k.dai("", 59469));
            AjouterTableSysteme(k.dai("", 59132));
            AjouterTableSysteme(k.dai("", 61326));
            AjouterTableSysteme(k.dai("", 59726));
            AjouterTableSysteme(k.dai("", 62794));
            AjouterTableSysteme(k.dai("", 59104));
            AjouterTableSysteme(k.dai("", 63291));
            AjouterTableSysteme(k.dai("", 58845));
            AjouterTableSysteme(k.dai("", 62129));
            AjouterTableSysteme(k.dai("", 61417));
        }
        /// <summary>
        /// Has no reset, so each call appends one more entry, and calling it twice leaves the same
        /// name in the list twice.
        /// </summary>
        public void InitTablesDoc() {
            tablesDoc.Add(k.dai("", 58648));
        }
        /// <summary>
        /// The count is raised before the store, which is what keeps slot 0 empty: on the first
        /// call nbTables goes from 0 to 1, the array grows to length 2 and the name lands in
        /// tables[1].
        /// </summary>
        private void AjouterTable(string nomTable) {
            nbTables++;
            // Array.Resize creates a new array when the reference is null and otherwise copies
            // into one of the new length, so every add copies the whole array again.
            System.Array.Resize<string>(ref tables, nbTables + 1);
            tables[nbTables] = nomTable;
        }
        private void FixerNbTablesParametre() {
            nbTablesParametre = nbTables;
        }
        private void AjouterTableSysteme(string nomTable) {
            nbTablesSysteme++;
            // Resizing to the count plus one also shrinks a longer array left by an earlier
            // InitTablesSysteme call, so stale trailing entries do not survive.
            System.Array.Resize<string>(ref tablesSysteme, nbTablesSysteme + 1);
            tablesSysteme[nbTablesSysteme] = nomTable;
        }
    }
}
