/*
 * Holds the state of a cube report document and moves it to and from an INI-like XML store through
 * claXmlIniManager. That state covers three column and three row category axes, the table filters,
 * the measure and source selections, ten selection-key slots, the table and graph configuration
 * and two sets of print settings. Every read and write helper addresses the section held in
 * isp_Section, so each Lecture_ or Ecriture_ method sets that section before it touches keys, and
 * the order of those steps matters. Fichier_XML_Sauver binds the manager to the document path and
 * then writes each section. Fichier_XML_Lire reads, in a matching order, from whatever the manager
 * already holds. Values are stored as text and parsed back, with a default for each missing key.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Common
{

    // Class : claCubeDoc

    /// <summary>
    /// This class support a cube document.
    /// It define all properties about report columns, row, filters, selection measures and display options.
    /// </summary>
    public partial class claCubeDoc
    {

        #region Declarations

        #region Instance

        /// <summary>
        /// Shared instance counter.
        /// </summary>
        public static int shared_cpt_Instance = 0;

        #endregion
        
        #region Private

	    /// <summary>
        /// XML Settings INI Manager.
        /// </summary>
        private claXmlIniManager isp_XmlManager;

        /// <summary>
        /// Current Section.
        /// </summary>
        private string isp_Section;

        #endregion

        #region Constants

        /// <summary>
        /// Format version: the constructor assigns it to isp_Version_Fichier, and every save in
        /// Ecriture_XML_Info writes it as Version_Fichier and resets the field to it.
        /// </summary>
        private const int ctVersionBase = 4;
        /// <summary>
        /// Section names are passed as the first argument of every manager call; REGLAGES is also
        /// the section the constructor selects at first.
        /// </summary>
        private const string ctSection_Reglages = "REGLAGES";
        private const string ctSection_Document = "DOCUMENT";
        /// <summary>
        /// TABLEAU receives Onglet_Ouvert from Ecriture_XML_Onglet_Ouvert and the axis and filter
        /// keys from Ecriture_XML_Tableau, so two write methods and two read methods share it.
        /// </summary>
        private const string ctSection_Tableau = "TABLEAU";
        /// <summary>
        /// SELECTION holds the claXMLCubeConfigTableau values; the selection-key slots are stored
        /// in CONFIGURATION instead.
        /// </summary>
        private const string ctSection_Selection = "SELECTION";
        private const string ctSection_Graphique = "GRAPHIQUE";
        /// <summary>
        /// CONFIGURATION mixes the Chk_, Cbo_ and Trk_ keys of the cube type with triplets keyed by
        /// slot numbers 0 to 9, which is why Lecture_XML_Config_Onglets2 skips keys that are not
        /// integers.
        /// </summary>
        private const string ctSection_Configuration = "CONFIGURATION";
        private const string ctSection_Cat = "CATEGORIES";
        /// <summary>
        /// MESURES stores the ClesFiltres dictionary, exposed as tab_cat, as one plain key per
        /// entry.
        /// </summary>
        private const string ctSection_Mesures = "MESURES";
        /// <summary>
        /// MESURESSELECT and SOURCES are stored as whole lists through GetDataInSection and
        /// SetDataInSection rather than key by key.
        /// </summary>
        private const string ctSection_MesuresSelect = "MESURESSELECT";
        private const string ctSection_Sources = "SOURCES";
        /// <summary>
        /// The print settings of the table and of the graph use one key layout and differ only by
        /// these two section names.
        /// </summary>
        private const string ctSection_Tableau_Imp = "TABLEAU_IMP";
        private const string ctSection_Graphique_Imp = "GRAPHIQUE_IMP";
        /// <summary>
        /// Written as the value of both Modele_Tableau and Modele_Graphique on every save.
        /// </summary>
        private const string ctValue_Defaut = "Defaut";
        public const string ctExtension_ExternalDataXML = ".externaldata.xml";

        #endregion

        #region Report Document Data

        /// <summary>
        /// Document id_doc.
        /// </summary>
        private int isp_Id_Doc = -1;

        /// <summary>
        /// Document Name.
        /// </summary>
        private string isp_Nom_Doc = "";

        /// <summary>
        /// Document Full Path.
        /// </summary>
        private string isp_Path_Fichier_Doc;

        /// <summary>
        /// Data Serial.
        /// </summary>
        private string isp_Serial_Data;

        /// <summary>
        /// Data Version/NbChanges.
        /// </summary>
        private int isp_Version_Data;

        /// <summary>
        /// Data Update Date.
        /// </summary>
        private DateTime isp_Date_maj_data;

        /// <summary>
        /// Default date ( ISO format ) used when a date is missing.
        /// </summary>
        private string isp_Date_Defaut_ISO;

        /// <summary>
        /// Document Version ( used for conversion ).
        /// </summary>
        private int isp_Version_Fichier;

        /// <summary>
        /// Type of cube.
        /// </summary>
        private eTypeCube isp_TypeCube;


        /// <summary>
        /// Selection Keys.
        /// </summary>
        private KeyValuePair<string, string>[] isp_tab_txt_filtre = new KeyValuePair<string, string>[10];


        /// <summary>
        /// Measures Selection.
        /// </summary>
        private ArrayList isp_tab_Mesures;

        /// <summary>
        /// Categories Selection.
        /// </summary>
        private Dictionary<string, string> ClesFiltres;

        /// <summary>
        /// Sources Selection.
        /// </summary>
        private ArrayList isp_tab_sources;


        /// <summary>
        /// Report Component.
        /// </summary>
        private claXMLCubeDocTableau isp_Tableau;

        /// <summary>
        /// Report Columns Categories.
        /// </summary>
        private claXMLCubeDocCat[] isp_AxeCol = new claXMLCubeDocCat[3];

        /// <summary>
        /// Report Rows Categories.
        /// </summary>
        private claXMLCubeDocCat[] isp_AxeRow = new claXMLCubeDocCat[3];

        /// <summary>
        /// Report configuration.
        /// </summary>
        private claXMLCubeConfigTableau isp_ConfigTableau;

        /// <summary>
        /// Graph configuration.
        /// </summary>
        private claXMLCubeConfigGraphique isp_ConfigGraphique;

        /// <summary>
        /// Report Printing settings.
        /// </summary>
        private claXMLCubePrintSettings isp_Tableau_PrintSettings;

        /// <summary>
        /// Graphique Printing settings.
        /// </summary>
        private claXMLCubePrintSettings isp_Graph_PrintSettings;

            /// <summary>
            /// Selected Last Tabset Visualization.
            /// </summary>
            private int isp_Onglet_Ouvert;

        #endregion

        #endregion

        #region Init

        /// <summary>
        /// Init cube document.
        /// </summary>
        /// <param name="p_TypeCube">Cube Type.</param>
        public claCubeDoc(eTypeCube p_TypeCube)
        {

            // Init Base
            this.isp_TypeCube = p_TypeCube;
            // With -1 Est_Nouveau_Document is true until an id is assigned, because that property
            // tests Id_Doc <= 0.
            this.isp_Id_Doc = -1;
            this.isp_Nom_Doc = "";
            this.isp_Path_Fichier_Doc = "";
            this.isp_Version_Fichier = ctVersionBase;

            // Init Selection Keys
            for (int i = 0; i <= 9; i++)
            {
                // Each of the ten slots starts with a null key and value;
                // Ecriture_XML_Config_Onglets2 writes only slots whose key is non-empty, so
                // untouched slots never reach the file.
                this.isp_tab_txt_filtre[i] = default(KeyValuePair<string, string>);
            }

            // Init ArrayList
            this.isp_tab_Mesures = new ArrayList();
            // This dictionary is the one exposed as tab_cat and persisted in the MESURES section.
            this.ClesFiltres = new Dictionary<string, string>();
            this.isp_tab_sources = new ArrayList();

            // Init
            for (int i = 0; i <= 2; i++)
            {
                // The three row and three column axes are created up front so the read methods can
                // assign their fields directly; every loop over them in this class uses indexes 0
                // to 2 only.
                isp_AxeRow[i] = new claXMLCubeDocCat();
            }

            for (int i = 0; i <= 2; i++)
            {
                isp_AxeCol[i] = new claXMLCubeDocCat();
            }

            this.isp_Tableau = new claXMLCubeDocTableau();

            // The helpers read and write in isp_Section, so a fresh document starts out pointing
            // at REGLAGES.
            this.isp_Section = ctSection_Reglages;
            // Fallback text for every date key read back with DateTime.Parse, so the string
            // DateTimeToISO produces for 1 January 1900 has to be one DateTime.Parse accepts.
            this.isp_Date_Defaut_ISO = DateTimeTools.DateTimeToISO(new DateTime(1900, 1, 1));

            // The static counter is incremented before Instance copies it, so the first document
            // created gets Instance 1, the second 2, and so on; nothing here ever decrements it.
            shared_cpt_Instance += 1;

            this.isp_ConfigTableau = new claXMLCubeConfigTableau();
            this.isp_Tableau_PrintSettings = new claXMLCubePrintSettings();
            this.isp_ConfigGraphique = new claXMLCubeConfigGraphique();
            this.isp_Graph_PrintSettings = new claXMLCubePrintSettings();
            this.isp_Onglet_Ouvert = 0;
            // Each document gets its own manager. Fichier_XML_Sauver points it at the document
            // path, but Fichier_XML_Lire uses whatever manager is held here or set through
            // XmlManager without binding it to a path first.
            this.isp_XmlManager = new claXmlIniManager();
            Instance = shared_cpt_Instance;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Get/Set XmlManager.
        /// </summary>
        public claXmlIniManager XmlManager
        {
            get
            {
                return isp_XmlManager;
            }
            set
            {
                isp_XmlManager = value;
            }
        }

        /// <summary>
        /// Read only : instance.
        /// </summary>
        public int Instance { get; }

        /// <summary>
        /// Read only : ErrorMsg.
        /// </summary>
        public string ErrorMsg { get; } = "";

        /// <summary>
        /// Id Doc.
        /// </summary>
        public int Id_Doc
        {
            get
            {
                return isp_Id_Doc;
            }
            set
            {
                isp_Id_Doc = value;
            }
        }

        /// <summary>
        /// Document Name.
        /// </summary>
        public string Nom_Doc
        {
            get
            {
                return isp_Nom_Doc;
            }
            set
            {
                isp_Nom_Doc = value;
            }
        }

        /// <summary>
        /// Document File Path.
        /// </summary>
        public string Path_Fichier_Doc
        {
            get
            {
                // The property is read-only. The constructor sets the field to an empty string,
                // and Fichier_XML_Sauver passes it to Init_ThisPath before writing.
                return isp_Path_Fichier_Doc;
            }
        }

        /// <summary>
        /// Data Serial.
        /// </summary>
        public string Serial_Data
        {
            get
            {
                return this.isp_Serial_Data;
            }
            set
            {
                this.isp_Serial_Data = value;
            }
        }

        /// <summary>
        /// Data Update date.
        /// </summary>
        public DateTime Date_maj_data
        {
            get
            {
                return isp_Date_maj_data;
            }
            set
            {
                isp_Date_maj_data = value;
            }
        }

        /// <summary>
        /// Data Version.
        /// </summary>
        public int Version_data
        {
            get
            {
                return this.isp_Version_Data;
            }
            set
            {
                this.isp_Version_Data = value;
            }
        }

        /// <summary>
        /// True if it's a new document.
        /// </summary>
        public bool Est_Nouveau_Document
        {
            get
            {
                // Zero and negative ids both count as new, so the constructor's -1 makes every
                // document new until Id_Doc is set.
                return (this.isp_Id_Doc <= 0);
            }
        }

        /// <summary>
        /// Version of this file.
        /// </summary>
        public int Version_Fichier
        {
            get
            {
                // Every save resets this to ctVersionBase in Ecriture_XML_Info, while
                // Lecture_XML_Info does not read Version_Fichier back, so after a load it keeps
                // the constructor's or the caller's value.
                return this.isp_Version_Fichier;
            }
            set
            {
                this.isp_Version_Fichier = value;
            }
        }

        /// <summary>
        /// Type de cube.
        /// </summary>
        public eTypeCube TypeCube
        {
            get
            {
                return isp_TypeCube;
            }
        }

        /// <summary>
        /// Dernier onglet visualisé ( du document, pas de la fenetre ).
        /// </summary>
        public short Onglet_Ouvert
        {
            get
            {
                // The field is an int but the property is a short; in the default unchecked
                // context a stored value above 32767 wraps, for example 32768 comes back as
                // -32768.
                return (short)this.isp_Onglet_Ouvert;
            }
            set
            {
                this.isp_Onglet_Ouvert = value;
            }
        }

        /// <summary>
        /// Selection Keys.
        /// </summary>
        public KeyValuePair<string, string>[] tab_txt_filtre
        {
            get
            {
                // Returns the array itself, so callers edit the slots in place. The constructor
                // and Lecture_XML_Config_Onglets2 clear slots 0 to 9 by index.
                return isp_tab_txt_filtre;
            }
            set
            {
                isp_tab_txt_filtre = value;
            }
        }

        /// <summary>
        /// Measures.
        /// </summary>
        public ArrayList tab_Mesures
        {
            get
            {
                // Persisted whole in MESURESSELECT. Lecture_XML_MesuresSelect replaces this list
                // with the one the manager returns, so a list obtained before a load is not the
                // one filled by it.
                return isp_tab_Mesures;
            }
            set
            {
                isp_tab_Mesures = value;
            }
        }

        /// <summary>
        /// Categories.
        /// </summary>
        public Dictionary<string, string> tab_cat
        {
            get
            {
                // tab_cat and the MESURES section share this dictionary: Lecture_XML_Mesures
                // replaces it with the manager's result, and Ecriture_XML_Mesures writes each of
                // its entries.
                return ClesFiltres;
            }
            set
            {
                ClesFiltres = value;
            }
        }

        /// <summary>
        /// Sources.
        /// </summary>
        public ArrayList tab_sources
        {
            get
            {
                // Persisted whole in SOURCES; Lecture_XML_Sources replaces this list with the
                // manager's list on every read.
                return isp_tab_sources;
            }
            set
            {
                isp_tab_sources = value;
            }
        }

        /// <summary>
        /// Documents Tableau component.
        /// </summary>
        public claXMLCubeDocTableau Tableau
        {
            get
            {
                // Holds both the TABLEAU filter values and the per-type check boxes stored in
                // CONFIGURATION.
                return isp_Tableau;
            }
            set
            {
                isp_Tableau = value;
            }
        }

        /// <summary>
        /// Columns Axis.
        /// </summary>
        public claXMLCubeDocCat[] AxeCol
        {
            get
            {
                // Loops in this class index 0 to 2 and dereference each entry, so an array
                // assigned here needs at least three non-null entries.
                return isp_AxeCol;
            }
            set
            {
                isp_AxeCol = value;
            }
        }

        /// <summary>
        /// Rows Axis.
        /// </summary>
        public claXMLCubeDocCat[] AxeRow
        {
            get
            {
                // Same rule as AxeCol: the read, write and date-check loops need entries 0 to 2 to
                // exist and be non-null.
                return isp_AxeRow;
            }
            set
            {
                isp_AxeRow = value;
            }
        }

        /// <summary>
        /// Report configurations settings.
        /// </summary>
        public claXMLCubeConfigTableau ConfigTableau
        {
            get
            {
                return isp_ConfigTableau;
            }
            set
            {
                isp_ConfigTableau = value;
            }
        }

        /// <summary>
        /// Graphique configurations settings.
        /// </summary>
        public claXMLCubeConfigGraphique ConfigGraphique
        {
            get
            {
                return isp_ConfigGraphique;
            }
            set
            {
                isp_ConfigGraphique = value;
            }
        }

        /// <summary>
        /// Report Printing Settings.
        /// </summary>
        public claXMLCubePrintSettings Tableau_PrintSettings
        {
            get
            {
                return isp_Tableau_PrintSettings;
            }
            set
            {
                isp_Tableau_PrintSettings = value;
            }
        }

        /// <summary>
        /// Graph Printing Settings.
        /// </summary>
        public claXMLCubePrintSettings Graph_PrintSettings
        {
            get
            {
                return isp_Graph_PrintSettings;
            }
            set
            {
                isp_Graph_PrintSettings = value;
            }
        }

        #endregion

        #region Methodes XML

        /// <summary>
        /// Read XML document.
        /// </summary>
        public void Fichier_XML_Lire()
        {
            // Only selects REGLAGES; none of the keys Ecriture_XML_Info writes is read back.
            Lecture_XML_Info();
            // Reads Onglet_Ouvert, the one TABLEAU value that Lecture_XML_Tableau_Categories does
            // not handle.
            Lecture_XML_Tableau();
            Lecture_XML_Tableau_Categories();
            // Uses the overload that takes a section name, so it neither depends on nor changes
            // isp_Section.
            Lecture_XML_Mesures();
            Lecture_XML_MesuresSelect();
            Lecture_XML_Config_Onglets();
            // The selection-key triplets live in CONFIGURATION next to the check boxes read by the
            // previous step.
            Lecture_XML_Config_Onglets2();
            Lecture_XML_Config_Tableau();
            Lecture_XML_Sources();
            Lecture_XML_Graphique();
            // One method fills each settings object from its own section, so the object and
            // section pairs must match those used by Fichier_XML_Sauver, or table and graph
            // settings would swap.
            Lecture_XML_Print_Settings_Tableau(isp_Tableau_PrintSettings, ctSection_Tableau_Imp);
            Lecture_XML_Print_Settings_Tableau(isp_Graph_PrintSettings, ctSection_Graphique_Imp);
        }

        /// <summary>
        /// Write XML document.
        /// </summary>
        public void Fichier_XML_Sauver()
        {
            // Binds the manager to the document path before any SetValue, so every following write
            // is addressed to that path.
            isp_XmlManager.Init_ThisPath(isp_Path_Fichier_Doc);

            // Besides the REGLAGES keys, this also resets isp_Version_Fichier to ctVersionBase.
            Ecriture_XML_Info();
            // Onglet_Ouvert and the axis keys both go to TABLEAU; this call and the next each set
            // that section themselves.
            Ecriture_XML_Onglet_Ouvert();
            Ecriture_XML_Tableau();
            Ecriture_XML_Mesures();
            Ecriture_XML_MesuresSelect();
            Ecriture_XML_Config_Onglets();
            Ecriture_XML_Config_Onglets2();
            Ecriture_XML_Config_Tableau();
            Ecriture_XML_Sources();
            Ecriture_XML_Graphique();
            Ecriture_XML_Print_Settings_Tableau(isp_Tableau_PrintSettings, ctSection_Tableau_Imp);
            Ecriture_XML_Print_Settings_Tableau(isp_Graph_PrintSettings, ctSection_Graphique_Imp);
        }

        /// <summary>
        /// True si un filtre est positionné.
        /// </summary>
        /// <returns>True si il existe un filtre sur l'axe tempotel.</returns>
        public bool Existe_Categorie_Date()
        {
            // Scans the column and row axis at each index together. The first FieldName that
            // begins with dat_date after lower-casing, so DAT_DATE_X also matches, returns true,
            // and false comes only after all six axes fail.
            for (int i = 0; i <= 2; i++)
            {
                if (isp_AxeCol[i].FieldName.ToLower().StartsWith("dat_date"))
                {
                    return true;
                }
                if (isp_AxeRow[i].FieldName.ToLower().StartsWith("dat_date"))
                {
                    return true;
                }   
            }

            return false;
        }

        /// <summary>
        /// Ecriture_XML_Info.
        /// </summary>
        private void Ecriture_XML_Info()
        {
            // After saving, the in-memory version equals ctVersionBase whatever it held before.
            this.isp_Version_Fichier = ctVersionBase;
            isp_Section = ctSection_Reglages;

            ReecrireXML_Tab("Version_Fichier", ctVersionBase.ToString());
            // Type_Document is always Cube and both model keys always Defaut; none of these four
            // REGLAGES keys is read back in Lecture_XML_Info.
            string typeDocument = "Cube";
            ReecrireXML_Tab("Type_Document", typeDocument);
            ReecrireXML_Tab("Modele_Tableau", ctValue_Defaut);
            ReecrireXML_Tab("Modele_Graphique", ctValue_Defaut);
        }
    
        /// <summary>
        /// Lecture_XML_Info.
        /// </summary>
        private void Lecture_XML_Info()
        {
            // Reading REGLAGES stops at selecting the section, so Version_Fichier, Type_Document
            // and the model keys stay unread.
            isp_Section = ctSection_Reglages;
        }

        /// <summary>
        /// Ecriture_XML_Onglet_Ouvert.
        /// </summary>
        private void Ecriture_XML_Onglet_Ouvert()
        {
            // Written apart from Ecriture_XML_Tableau and read apart in Lecture_XML_Tableau, but
            // the key is in the same TABLEAU section.
            isp_Section = ctSection_Tableau;
            ReecrireXML_Tab("Onglet_Ouvert", isp_Onglet_Ouvert.ToString());
        }

        /// <summary>
        /// Lecture_XML_Tableau.
        /// </summary>
        private void Lecture_XML_Tableau()
        {
            isp_Section = ctSection_Tableau;

            string cle = "Onglet_Ouvert";
            // A missing key gives "0", the first tab. int.Parse throws FormatException or
            // OverflowException on stored text that is not a 32-bit integer.
            isp_Onglet_Ouvert = int.Parse(Lecture_XML(ref cle, "0"));
        }

        /// <summary>
        /// Lecture_XML_Tableau_Categories.
        /// </summary>
        private void Lecture_XML_Tableau_Categories()
        {
            #region Tableau_Cat_Axe_Base

            string cle = "";

            isp_Section = ctSection_Tableau;

            // Key names are built per axis index and must match the ones Ecriture_XML_Tableau
            // builds. For i = 1 the column keys are Axe_1, Axe_1_Sum, Axe_1_SortOrder and
            // Axe_1_Gap. The row keys are Axe_Row_1, Axe_Row_1_Sum, Axe_Row_1_Score,
            // Axe_Row_1_Highlight, Axe_Row_1_SortName and Axe_Row_1_SortOrder.
            for (int i = 0; i <= 2; i++)
            {
                cle = "Axe_" + i;
                isp_AxeCol[i].FieldName = Lecture_XML(ref cle, "");

                cle = "Axe_Row_" + i;
                isp_AxeRow[i].FieldName = Lecture_XML(ref cle, "");

                cle = "Axe_" + i + "_Sum";
                // bool.Parse accepts True or False in any case, which is what bool.ToString wrote;
                // any other stored text throws FormatException.
                isp_AxeCol[i].chk_Sum = bool.Parse(Lecture_XML(ref cle, "false"));

                cle = "Axe_Row_" + i + "_Sum";
                isp_AxeRow[i].chk_Sum = bool.Parse(Lecture_XML(ref cle, "false"));

                cle = "Axe_Row_" + i + "_Score";
                // Score, Highlight and SortName exist only for row axes, and Gap only for column
                // axes.
                isp_AxeRow[i].chk_Score = bool.Parse(Lecture_XML(ref cle, "false"));

                cle = "Axe_Row_" + i + "_Highlight";
                isp_AxeRow[i].chk_Highlight = bool.Parse(Lecture_XML(ref cle, "false"));

                cle = "Axe_Row_" + i + "_SortName";
                isp_AxeRow[i].cbo_SortName = Lecture_XML(ref cle, "");

                cle = "Axe_" + i + "_SortOrder";
                isp_AxeCol[i].cbo_SortOrder = int.Parse(Lecture_XML(ref cle, "0"));

                cle = "Axe_Row_" + i + "_SortOrder";
                isp_AxeRow[i].cbo_SortOrder = int.Parse(Lecture_XML(ref cle, "0"));

                cle = "Axe_" + i + "_Gap";
                // A missing gap defaults to -1, unlike the 0 used for sort orders, and the
                // NumericHelper.Val result is narrowed to short.
                isp_AxeCol[i].Gap = (short)NumericHelper.Val(Lecture_XML(ref cle, "-1"));
            }
            #endregion

            #region Tableau Filtre Et Selection
            {
                // The check boxes of the column and row report totals each default to false when
                // absent.
                cle = "Chk_Sum_C_Report";
                isp_Tableau.chk_Sum_C_Report = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Chk_Repartition_C_Report";
                isp_Tableau.chk_Repartition_C_Report = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Chk_Cum_C_Report";
                isp_Tableau.chk_Cum_C_Report = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Chk_RepartitionCum_C_Report";
                isp_Tableau.chk_RepartitionCum_C_Report = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Chk_Sum_R_Report";
                isp_Tableau.chk_Sum_R_Report = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Chk_Score_R_Report";
                isp_Tableau.chk_Score_R_Report = bool.Parse(Lecture_XML(ref cle, "false"));

                // Period bounds stay raw text, one start/end pair for each of year, quarter,
                // month, week and day, and default to empty.
                cle = "Txt_FiltreAnneeDeb";
                isp_Tableau.txt_FiltreAnneeDeb = Lecture_XML(ref cle, "");
                cle = "Txt_FiltreAnneeFin";
                isp_Tableau.txt_FiltreAnneeFin = Lecture_XML(ref cle, "");

                cle = "Txt_FiltreTrimestreDeb";
                isp_Tableau.txt_FiltreTrimestreDeb = Lecture_XML(ref cle, "");
                cle = "Txt_FiltreTrimestreFin";
                isp_Tableau.txt_FiltreTrimestreFin = Lecture_XML(ref cle, "");

                cle = "Txt_FiltreMoisDeb";
                isp_Tableau.txt_FiltreMoisDeb = Lecture_XML(ref cle, "");
                cle = "Txt_FiltreMoisFin";
                isp_Tableau.txt_FiltreMoisFin = Lecture_XML(ref cle, "");

                cle = "Txt_FiltreSemDeb";
                isp_Tableau.txt_FiltreSemDeb = Lecture_XML(ref cle, "");
                cle = "Txt_FiltreSemFin";
                isp_Tableau.txt_FiltreSemFin = Lecture_XML(ref cle, "");

                cle = "Txt_FiltreJourDeb";
                isp_Tableau.txt_FiltreJourDeb = Lecture_XML(ref cle, "");
                cle = "Txt_FiltreJourFin";
                isp_Tableau.txt_FiltreJourFin = Lecture_XML(ref cle, "");

                cle = "Dat_FiltreDateDu";
                // A missing date falls back to isp_Date_Defaut_ISO, 1 January 1900. DateTime.Parse
                // uses the current culture and throws on text it cannot read.
                isp_Tableau.dat_FiltreDateDu = DateTime.Parse(Lecture_XML(ref cle, isp_Date_Defaut_ISO));
                cle = "Dat_FiltreDateAu";
                isp_Tableau.dat_FiltreDateAu = DateTime.Parse(Lecture_XML(ref cle, isp_Date_Defaut_ISO));

                cle = "Chk_FiltreNbPeriodes";
                isp_Tableau.chk_FiltreNbPeriodes = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Upd_FiltreNbPeriodes";
                // The period count is kept as decimal and the period unit as int, both converted
                // through NumericHelper.Val with a default of "0".
                isp_Tableau.upd_FiltreNbPeriodes = (decimal)NumericHelper.Val(Lecture_XML(ref cle, "0"));
                cle = "Cbo_FiltreNbPeriodes";
                isp_Tableau.cbo_FiltreNbPeriodes = (int)NumericHelper.Val(Lecture_XML(ref cle, "0"));

                cle = "Chk_FiltrePeriodeEnCours";
                isp_Tableau.chk_FiltrePeriodeEnCours = bool.Parse(Lecture_XML(ref cle, "false"));

                cle = "Chk_AnneeACeJour";
                isp_Tableau.chk_AnneeACeJour = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Chk_AnneeACeJourAuto";
                isp_Tableau.chk_AnneeACeJourAuto = bool.Parse(Lecture_XML(ref cle, "false"));
                cle = "Dat_AnneeACeJour";
                // Same date rule as Dat_FiltreDateDu: missing means 1 January 1900.
                isp_Tableau.dat_AnneeACeJour = DateTime.Parse(Lecture_XML(ref cle, isp_Date_Defaut_ISO));
            }
            #endregion
        }

        /// <summary>
        /// Ecriture_XML_Tableau_Categories.
        /// </summary>
        private void Ecriture_XML_Tableau()
        {
            #region Tableau_Cat_Axe_Base

            // Counterpart of Lecture_XML_Tableau_Categories with the same keys in the same order;
            // Onglet_Ouvert, in the same section, is written separately.
            isp_Section = ctSection_Tableau;

            for (int i = 0; i <= 2; i++)
            {
                ReecrireXML_Tab("Axe_" + i, isp_AxeCol[i].FieldName);
                ReecrireXML_Tab("Axe_Row_" + i, isp_AxeRow[i].FieldName);
                // "Axe_" + i + "_" + "Sum" yields the same text as the reader's "Axe_" + i +
                // "_Sum", for example Axe_2_Sum for i = 2.
                ReecrireXML_Tab("Axe_" + i + "_" + "Sum", isp_AxeCol[i].chk_Sum.ToString());
                ReecrireXML_Tab("Axe_Row_" + i + "_" + "Sum", isp_AxeRow[i].chk_Sum.ToString());
                ReecrireXML_Tab("Axe_Row_" + i + "_" + "Score", isp_AxeRow[i].chk_Score.ToString());
                ReecrireXML_Tab("Axe_Row_" + i + "_" + "Highlight", isp_AxeRow[i].chk_Highlight.ToString());
                ReecrireXML_Tab("Axe_Row_" + i + "_" + "SortName", isp_AxeRow[i].cbo_SortName);
                ReecrireXML_Tab("Axe_" + i + "_" + "SortOrder", isp_AxeCol[i].cbo_SortOrder.ToString());
                ReecrireXML_Tab("Axe_Row_" + i + "_" + "SortOrder", isp_AxeRow[i].cbo_SortOrder.ToString());
                // Only column axes carry a gap, which the reader defaults to -1.
                ReecrireXML_Tab("Axe_" + i + "_" + "Gap", isp_AxeCol[i].Gap.ToString());
            }
            #endregion

            #region Tableau Filtre Et Selection
            {
                ReecrireXML_Tab("Chk_Sum_C_Report", isp_Tableau.chk_Sum_C_Report.ToString());
                ReecrireXML_Tab("Chk_Repartition_C_Report", isp_Tableau.chk_Repartition_C_Report.ToString());
                ReecrireXML_Tab("Chk_Cum_C_Report", isp_Tableau.chk_Cum_C_Report.ToString());
                ReecrireXML_Tab("Chk_RepartitionCum_C_Report", isp_Tableau.chk_RepartitionCum_C_Report.ToString());
                ReecrireXML_Tab("Chk_Sum_R_Report", isp_Tableau.chk_Sum_R_Report.ToString());
                ReecrireXML_Tab("Chk_Score_R_Report", isp_Tableau.chk_Score_R_Report.ToString());

                ReecrireXML_Tab("Txt_FiltreAnneeDeb", isp_Tableau.txt_FiltreAnneeDeb);
                ReecrireXML_Tab("Txt_FiltreAnneeFin", isp_Tableau.txt_FiltreAnneeFin);

                ReecrireXML_Tab("Txt_FiltreTrimestreDeb", isp_Tableau.txt_FiltreTrimestreDeb);
                ReecrireXML_Tab("Txt_FiltreTrimestreFin", isp_Tableau.txt_FiltreTrimestreFin);

                ReecrireXML_Tab("Txt_FiltreMoisDeb", isp_Tableau.txt_FiltreMoisDeb);
                ReecrireXML_Tab("Txt_FiltreMoisFin", isp_Tableau.txt_FiltreMoisFin);

                ReecrireXML_Tab("Txt_FiltreSemDeb", isp_Tableau.txt_FiltreSemDeb);
                ReecrireXML_Tab("Txt_FiltreSemFin", isp_Tableau.txt_FiltreSemFin);

                ReecrireXML_Tab("Txt_FiltreJourDeb", isp_Tableau.txt_FiltreJourDeb);
                ReecrireXML_Tab("Txt_FiltreJourFin", isp_Tableau.txt_FiltreJourFin);

                // Dates go through DateTimeTools.DateTimeToISO, while numbers and booleans use
                // ToString, which for booleans gives True or False.
                ReecrireXML_Tab("Dat_FiltreDateDu", DateTimeTools.DateTimeToISO(isp_Tableau.dat_FiltreDateDu));
                ReecrireXML_Tab("Dat_FiltreDateAu", DateTimeTools.DateTimeToISO(isp_Tableau.dat_FiltreDateAu));

                ReecrireXML_Tab("Chk_FiltreNbPeriodes", isp_Tableau.chk_FiltreNbPeriodes.ToString());
                // decimal.ToString follows the current culture, so the decimal separator written
                // depends on the machine that saves.
                ReecrireXML_Tab("Upd_FiltreNbPeriodes", isp_Tableau.upd_FiltreNbPeriodes.ToString());
                ReecrireXML_Tab("Cbo_FiltreNbPeriodes", isp_Tableau.cbo_FiltreNbPeriodes.ToString());

                ReecrireXML_Tab("Chk_FiltrePeriodeEnCours", isp_Tableau.chk_FiltrePeriodeEnCours.ToString());

                ReecrireXML_Tab("Chk_AnneeACeJour", isp_Tableau.chk_AnneeACeJour.ToString());
                ReecrireXML_Tab("Chk_AnneeACeJourAuto", isp_Tableau.chk_AnneeACeJourAuto.ToString());
                ReecrireXML_Tab("Dat_AnneeACeJour", DateTimeTools.DateTimeToISO(isp_Tableau.dat_AnneeACeJour));
            }
            #endregion
        }

        /// <summary>
        /// Lecture_XML_Graphique.
        /// </summary>
        private void Lecture_XML_Graphique()
        {
            string cle = "";
            // The GRAPHIQUE section stores only the Code of the two axis objects, so Axe_Abscisse
            // and Axe_Detaille must already exist on isp_ConfigGraphique.
            isp_Section = ctSection_Graphique;

            cle = "Id_Type";
            // The file key Id_Type maps to Id_Graphique in memory, with 0 when absent.
            isp_ConfigGraphique.Id_Graphique = (int) NumericHelper.Val(Lecture_XML(ref cle, "0"));
            cle = "Axe_Abscisse";
            isp_ConfigGraphique.Axe_Abscisse.Code = Lecture_XML(ref cle, "");
            cle = "Axe_Detaille";
            isp_ConfigGraphique.Axe_Detaille.Code = Lecture_XML(ref cle, "");
            cle = "Mesure1";
            isp_ConfigGraphique.Mesure1 = Lecture_XML(ref cle, "");
            cle = "Mesure2";
            isp_ConfigGraphique.Mesure2 = Lecture_XML(ref cle, "");

            cle = "IgnorerAutres";
            // Every chart option defaults to false when absent and throws on stored text other
            // than True or False.
            isp_ConfigGraphique.IgnorerAutres = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "chk_Graph_Interpol";
            isp_ConfigGraphique.chk_Graph_Interpol = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "chk_Graph_Etiquettes";
            isp_ConfigGraphique.chk_Graph_Etiquettes = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "chk_Graph_EtiquettesDetail";
            isp_ConfigGraphique.chk_Graph_EtiquettesDetail = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "chk_Graph_Total";
            isp_ConfigGraphique.chk_Graph_Total = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "chk_Graph_Groupement";
            isp_ConfigGraphique.chk_Graph_Groupement = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "chk_Graph_Pourcentages";
            isp_ConfigGraphique.chk_Graph_Pourcentages = bool.Parse(Lecture_XML(ref cle, "false"));
        }

        /// <summary>
        /// Ecriture_XML_Graphique.
        /// </summary>
        private void Ecriture_XML_Graphique()
        {
            isp_Section = ctSection_Graphique;

            // Same keys and order as Lecture_XML_Graphique, including the Id_Type to Id_Graphique
            // mapping.
            ReecrireXML_Tab("Id_Type", isp_ConfigGraphique.Id_Graphique.ToString());
            ReecrireXML_Tab("Axe_Abscisse", isp_ConfigGraphique.Axe_Abscisse.Code);
            ReecrireXML_Tab("Axe_Detaille", isp_ConfigGraphique.Axe_Detaille.Code);
            ReecrireXML_Tab("Mesure1", isp_ConfigGraphique.Mesure1);
            ReecrireXML_Tab("Mesure2", isp_ConfigGraphique.Mesure2);

            ReecrireXML_Tab("IgnorerAutres", isp_ConfigGraphique.IgnorerAutres.ToString());
            ReecrireXML_Tab("chk_Graph_Interpol", isp_ConfigGraphique.chk_Graph_Interpol.ToString());
            ReecrireXML_Tab("chk_Graph_Etiquettes", isp_ConfigGraphique.chk_Graph_Etiquettes.ToString());
            ReecrireXML_Tab("chk_Graph_EtiquettesDetail", isp_ConfigGraphique.chk_Graph_EtiquettesDetail.ToString());
            ReecrireXML_Tab("chk_Graph_Total", isp_ConfigGraphique.chk_Graph_Total.ToString());
            ReecrireXML_Tab("chk_Graph_Groupement", isp_ConfigGraphique.chk_Graph_Groupement.ToString());
            ReecrireXML_Tab("chk_Graph_Pourcentages", isp_ConfigGraphique.chk_Graph_Pourcentages.ToString());
        }

        /// <summary>
        /// Ecriture_XML_Print_Settings_Tableau.
        /// </summary>
        /// <param name="p_PrintSettings">Print Settings.</param>
        /// <param name="prm_Section">Section Ini.</param>
        private void Ecriture_XML_Print_Settings_Tableau(claXMLCubePrintSettings p_PrintSettings, string prm_Section)
        {
            string cle = "";
            // The caller chooses the section, so the same keys serve TABLEAU_IMP and
            // GRAPHIQUE_IMP.
            isp_Section = prm_Section;

            cle = "Landscape";
            ReecrireXML_Tab(cle, p_PrintSettings.Landscape.ToString());

            cle = "MarginTop";
            ReecrireXML_Tab(cle, p_PrintSettings.MarginTop.ToString());

            cle = "MarginBottom";
            ReecrireXML_Tab(cle, p_PrintSettings.MarginBottom.ToString());

            cle = "MarginLeft";
            ReecrireXML_Tab(cle, p_PrintSettings.MarginLeft.ToString());

            cle = "MarginRight";
            ReecrireXML_Tab(cle, p_PrintSettings.MarginRight.ToString());

            cle = "Adjustment";
            // The enum is written as its integer value. The reader's Enum.TryParse also accepts
            // numeric text, so a value stored as 2 comes back as the enum value 2.
            ReecrireXML_Tab(cle, ((int) p_PrintSettings.Adjustment).ToString());
        }

        /// <summary>
        /// Lecture_XML_Print_Settings_Tableau.
        /// </summary>
        /// <param name="p_PrintSettings">Print Settings.</param>
        /// <param name="prm_Section">Section Ini.</param>
        private void Lecture_XML_Print_Settings_Tableau(claXMLCubePrintSettings p_PrintSettings, string prm_Section)
        {
            string cle = "";
            isp_Section = prm_Section;

            cle = "Landscape";
            p_PrintSettings.Landscape = bool.Parse(Lecture_XML(ref cle, "false"));
            cle = "MarginTop";
            // Each margin defaults to 100 when absent, and orientation defaults to portrait
            // through Landscape false.
            p_PrintSettings.MarginTop = (int)NumericHelper.Val(Lecture_XML(ref cle, "100"));
            cle = "MarginBottom";
            p_PrintSettings.MarginBottom = (int)NumericHelper.Val(Lecture_XML(ref cle, "100"));
            cle = "MarginLeft";
            p_PrintSettings.MarginLeft = (int)NumericHelper.Val(Lecture_XML(ref cle, "100"));
            cle = "MarginRight";
            p_PrintSettings.MarginRight = (int)NumericHelper.Val(Lecture_XML(ref cle, "100"));

            cle = "Adjustment";
            CalreVo.Kernel.ePrintAdjustment adjustment;
            // The fallback passed is the default member's text. If the stored text is neither a
            // member name nor a number, TryParse fails and the default member is used, so this
            // step never throws.
            if (!Enum.TryParse<CalreVo.Kernel.ePrintAdjustment>(Lecture_XML(ref cle, default(CalreVo.Kernel.ePrintAdjustment).ToString()), out adjustment))
            {
                adjustment = default(CalreVo.Kernel.ePrintAdjustment);
            }
            p_PrintSettings.Adjustment = adjustment;
        }

        /// <summary>
        /// Write a value in the current section.
        /// </summary>
        private void ReecrireXML_Tab(string prm_Cle, string prm_Valeur)
        {
            // Every write goes to isp_Section, so callers set the section first; without that,
            // keys would land in whatever section the previous method left.
            isp_XmlManager.SetValue(isp_Section, prm_Cle, prm_Valeur);
        }

        /// <summary>
        /// Write a list in the current section.
        /// </summary>
        /// <param name="p_List">List of string to treat.</param>
        private void ReecrireXML_Section(ArrayList p_List)
        {
            // Writes a whole list into the current section, used for MESURESSELECT and SOURCES.
            isp_XmlManager.SetDataInSection(isp_Section, p_List);
        }

        /// <summary>
        /// Write a triplet in the current section.
        /// </summary>
        /// <param name="prm_NomCategorie">Key.</param>
        /// <param name="prm_Sous">First value.</param>
        /// <param name="prm_Valeur">Second value.</param>
        private void ReecrireXML_Cat(string prm_NomCategorie, string prm_Sous, string prm_Valeur)
        {
            // Stores two values under one key; Ecriture_XML_Config_Onglets2 uses the slot number
            // as that key.
            isp_XmlManager.SetTriplet(isp_Section, prm_NomCategorie, prm_Sous, prm_Valeur);
        }

            /// <summary>
            /// Read a value in the current section.
            /// </summary>
            /// <param name="prm_Cle">Key value.</param>
            /// <param name="prm_Valeur_Si_Inexistant">Returned value if the key value doesn t exist or is nothing.</param>
            /// <returns>value</returns>
            private string Lecture_XML(ref string prm_Cle, string prm_Valeur_Si_Inexistant = "")
        {
            // The ref key is only passed on, never changed here; every caller passes a local cle
            // variable for it.
            return isp_XmlManager.GetValue(isp_Section, prm_Cle, prm_Valeur_Si_Inexistant);
        }

        /// <summary>
        /// Read all items of a section.
        /// </summary>
        /// <param name="prm_NomCategorie">Section name.</param>
        /// <returns>Items of the section.</returns>
        private Dictionary<string, string> Lecture_XML(string prm_NomCategorie)
        {
            // Unlike the other readers, this overload takes the section explicitly and leaves
            // isp_Section as it is.
            return isp_XmlManager.GetDictionaryOfItemsInSection(prm_NomCategorie);
        }

            /// <summary>
            /// Read the keys of the current section.
            /// </summary>
            /// <returns>Keys of the section.</returns>
            private ArrayList Lecture_XML()
        {
            // Returns the key names of the current section, which Lecture_XML_Config_Onglets2
            // iterates as strings.
            return isp_XmlManager.GetKeysInSection(isp_Section);
        }

        /// <summary>
        /// Read the data of the current section.
        /// </summary>
        /// <returns>Data of the section.</returns>
        private ArrayList Lecture_XML_Section()
        {
            // Returns the whole list stored in the current section; callers assign it over their
            // own list.
            return isp_XmlManager.GetDataInSection(isp_Section);
        }

        /// <summary>
        /// Read a triplet in the current section.
        /// </summary>
        /// <param name="prm_Cle">Key Value.</param>
        /// <returns>List of parameters ( asserted with 3 items )</returns>
        private string[] Lecture_XML_Triplet(ref string prm_Cle)
        {
            // Lecture_XML_Config_Onglets2 uses elements 0 and 1 of the returned array.
            return isp_XmlManager.GetTriplet(isp_Section, prm_Cle);
        }

        #region Methodes XML Instances

        /// <summary>
        /// Lecture_XML_Mesures.
        /// </summary>
        private void Lecture_XML_Mesures()
        {
            // The dictionary returned replaces ClesFiltres, so afterwards tab_cat reflects the
            // MESURES section.
            ClesFiltres = Lecture_XML(ctSection_Mesures);
        }

        /// <summary>
        /// Ecriture_XML_Mesures.
        /// </summary>
        private void Ecriture_XML_Mesures()
        {
            isp_Section = ctSection_Mesures;
            // Writes each entry as a plain key and value in MESURES, the section
            // Lecture_XML_Mesures reads back as a dictionary; an empty dictionary writes nothing.
            foreach (KeyValuePair<string, string> EltDic in ClesFiltres) ReecrireXML_Tab(EltDic.Key, EltDic.Value);
        }

        /// <summary>
        /// Lecture_XML_MesuresSelect.
        /// </summary>
        private void Lecture_XML_MesuresSelect()
        {
            isp_Section = ctSection_MesuresSelect;
            // The list read replaces isp_tab_Mesures, so tab_Mesures then returns the manager's
            // list.
            isp_tab_Mesures = Lecture_XML_Section();
        }

        /// <summary>
        /// Ecriture_XML_MesuresSelect.
        /// </summary>
        private void Ecriture_XML_MesuresSelect()
        {
            isp_Section = ctSection_MesuresSelect;
            // Writes isp_tab_Mesures as one list into MESURESSELECT, the section
            // Lecture_XML_MesuresSelect reads.
            ReecrireXML_Section(isp_tab_Mesures);
        }

        /// <summary>
        /// Lecture_XML_Sources.
        /// </summary>
        private void Lecture_XML_Sources()
        {
            isp_Section = ctSection_Sources;
            // Same pattern as the measures: the SOURCES list read replaces isp_tab_sources.
            isp_tab_sources = Lecture_XML_Section();
        }

        /// <summary>
        /// Ecriture_XML_Sources.
        /// </summary>
        private void Ecriture_XML_Sources()
        {
            isp_Section = ctSection_Sources;
            // Writes isp_tab_sources as one list into SOURCES.
            ReecrireXML_Section(isp_tab_sources);
        }

        #endregion

        #region Methodes XML Instances 2

        /// <summary>
        /// Lecture_XML_Config_Onglets.
        /// </summary>
        private void Lecture_XML_Config_Onglets()
        {
            string cle = "";
            isp_Section = ctSection_Configuration;

            // Only the keys of the document's own cube type are read. For any other eTypeCube
            // value nothing is read and those isp_Tableau fields keep their values.
            switch (isp_TypeCube)
            {
                case eTypeCube.devis:
                    cle = "Chk_Devis_accepte";
                    isp_Tableau.chk_Devis_accepte = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Devis_renouvellement";
                    isp_Tableau.chk_Devis_renouvellement = bool.Parse(Lecture_XML(ref cle, "false"));
                    break;

                case eTypeCube.order:
                    cle = "Chk_Cde_commerciale";
                    isp_Tableau.chk_Cde_commerciale = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Cde_production";
                    isp_Tableau.chk_Cde_production = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Cde_Autre";
                    isp_Tableau.chk_Cde_Autre = bool.Parse(Lecture_XML(ref cle, "false"));
                    break;

                // releve reads the same three Chk_Cde keys as order, plus the two dossier keys.
                case eTypeCube.releve:
                    cle = "Chk_Cde_commerciale";
                    isp_Tableau.chk_Cde_commerciale = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Cde_production";
                    isp_Tableau.chk_Cde_production = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Cde_Autre";
                    isp_Tableau.chk_Cde_Autre = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Cde_dossier_histo";
                    isp_Tableau.chk_Cde_dossier_histo = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Cde_dossier_clos";
                    isp_Tableau.chk_Cde_dossier_clos = bool.Parse(Lecture_XML(ref cle, "false"));
                    break;

                case eTypeCube.opportunite:
                    cle = "Chk_Opport_Ouvert";
                    isp_Tableau.chk_Opport_Ouvert = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Opport_Gagne";
                    isp_Tableau.chk_Opport_Gagne = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Opport_Perdu";
                    isp_Tableau.chk_Opport_Perdu = bool.Parse(Lecture_XML(ref cle, "false"));
                    cle = "Chk_Opport_Abandon";
                    isp_Tableau.chk_Opport_Abandon = bool.Parse(Lecture_XML(ref cle, "false"));

                    cle = "Cbo_Opport_Etape";
                    isp_Tableau.cbo_Opport_Etape = Lecture_XML(ref cle, "");
                    cle = "Trk_Opport_Probabilite";
                    // The probability is stored as a number through NumericHelper.Val, with 0 when
                    // absent.
                    isp_Tableau.trk_Opport_Probabilite = (int)NumericHelper.Val(Lecture_XML(ref cle, "0"));
                    break;

                case eTypeCube.affretement:
                    cle = "Chk_Aff_Definitif";
                    isp_Tableau.chk_Aff_Definitif = bool.Parse(Lecture_XML(ref cle, "false"));
                    break;
            }
        }

        /// <summary>
        /// Ecriture_XML_Config_Onglets.
        /// </summary>
        private void Ecriture_XML_Config_Onglets()
        {
            isp_Section = ctSection_Configuration;

            // Mirrors the switch in Lecture_XML_Config_Onglets case by case, so a key added on one
            // side needs the same key on the other.
            switch (isp_TypeCube)
            {
                case eTypeCube.devis:
                    ReecrireXML_Tab("Chk_Devis_accepte", isp_Tableau.chk_Devis_accepte.ToString());
                    ReecrireXML_Tab("Chk_Devis_renouvellement", isp_Tableau.chk_Devis_renouvellement.ToString());
                    break;

                case eTypeCube.order:
                    ReecrireXML_Tab("Chk_Cde_commerciale", isp_Tableau.chk_Cde_commerciale.ToString());
                    ReecrireXML_Tab("Chk_Cde_production", isp_Tableau.chk_Cde_production.ToString());
                    ReecrireXML_Tab("Chk_Cde_Autre", isp_Tableau.chk_Cde_Autre.ToString());
                    break;

                case eTypeCube.releve:
                    ReecrireXML_Tab("Chk_Cde_commerciale", isp_Tableau.chk_Cde_commerciale.ToString());
                    ReecrireXML_Tab("Chk_Cde_production", isp_Tableau.chk_Cde_production.ToString());
                    ReecrireXML_Tab("Chk_Cde_Autre", isp_Tableau.chk_Cde_Autre.ToString());
                    ReecrireXML_Tab("Chk_Cde_dossier_histo", isp_Tableau.chk_Cde_dossier_histo.ToString());
                    ReecrireXML_Tab("Chk_Cde_dossier_clos", isp_Tableau.chk_Cde_dossier_clos.ToString());
                    break;

                case eTypeCube.opportunite:
                    ReecrireXML_Tab("Chk_Opport_Ouvert", isp_Tableau.chk_Opport_Ouvert.ToString());
                    ReecrireXML_Tab("Chk_Opport_Gagne", isp_Tableau.chk_Opport_Gagne.ToString());
                    ReecrireXML_Tab("Chk_Opport_Perdu", isp_Tableau.chk_Opport_Perdu.ToString());
                    ReecrireXML_Tab("Chk_Opport_Abandon", isp_Tableau.chk_Opport_Abandon.ToString());

                    ReecrireXML_Tab("Cbo_Opport_Etape", isp_Tableau.cbo_Opport_Etape);
                    ReecrireXML_Tab("Trk_Opport_Probabilite", isp_Tableau.trk_Opport_Probabilite.ToString());
                    break;

                case eTypeCube.affretement:
                    ReecrireXML_Tab("Chk_Aff_Definitif", isp_Tableau.chk_Aff_Definitif.ToString());
                    break;
            }
        }

        /// <summary>
        /// Lecture_XML_Config_Onglets2 : selection keys.
        /// </summary>
        private void Lecture_XML_Config_Onglets2()
        {
            // All ten slots are cleared first, so a slot whose number is absent from the file ends
            // with a null key instead of a value left from before.
            for (int i = 0; i <= 9; i++)
            {
                isp_tab_txt_filtre[i] = default(KeyValuePair<string, string>);
            }

            isp_Section = ctSection_Configuration;

            int Index;
            string Valeurs;
            // Lst_Items holds the key names of CONFIGURATION, both the numbered slot keys and the
            // per-type check-box keys.
            var Lst_Items = Lecture_XML();
            foreach (string Item in Lst_Items)
            {
                // The section also holds the Chk_ keys of Ecriture_XML_Config_Onglets: only numbered keys are filters.
                if (!int.TryParse(Item, out Index)) continue;
                Valeurs = Item;
                // Valeurs copies the key because a foreach iteration variable cannot be passed by
                // ref.
                var tabval = Lecture_XML_Triplet(ref Valeurs);
                // Negative numbers and numbers above the array's upper bound, 9 for the
                // constructor's array, are ignored: a key 12 is skipped, while a key 3 fills slot
                // 3.
                if (Index >= 0)
                {
                    if (Index <= tab_txt_filtre.GetUpperBound(0))
                    {
                        // The first two entries of the triplet array become the slot's key and
                        // value.
                        isp_tab_txt_filtre[Index] = new KeyValuePair<string, string>(tabval[0], tabval[1]);
                    }
                }
            }
        }

        /// <summary>
        /// Ecriture_XML_Config_Onglets2 : selection keys.
        /// </summary>
        private void Ecriture_XML_Config_Onglets2()
        {
            isp_Section = ctSection_Configuration;

            // For example, slot 3 holding the pair (k, v) is written as a triplet under key "3"
            // with k and v, and the reader parses "3" back to slot index 3.
            for (int i = 0; i <= tab_txt_filtre.GetUpperBound(0); i++)
            {
                // Slots with a null or empty key are skipped, so cleared slots produce no entry.
                if (!string.IsNullOrEmpty(tab_txt_filtre[i].Key))
                {
                    ReecrireXML_Cat(i.ToString(), tab_txt_filtre[i].Key, tab_txt_filtre[i].Value);
                }
            }
        }

        /// <summary>
        /// Lecture_XML_Config_Tableau : the keys written by Ecriture_XML_Config_Tableau; a missing key keeps the
        /// value the configuration already has.
        /// </summary>
        private void Lecture_XML_Config_Tableau()
        {
            string cle = "";
            isp_Section = ctSection_Selection;

            cle = "AxeTemporelName";
            // Each default is the current value, so a document without a key keeps what
            // isp_ConfigTableau already held; for example a CellWidth of 80 stays 80 when
            // CellWidth is absent.
            isp_ConfigTableau.AxeTemporelName = Lecture_XML(ref cle, isp_ConfigTableau.AxeTemporelName);
            cle = "Numerotation_Jours";
            isp_ConfigTableau.Numerotation_Jours = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Numerotation_Jours.ToString()));
            cle = "Exercice_Mois";
            isp_ConfigTableau.Exercice_Mois = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Exercice_Mois.ToString()));
            cle = "CellWidth";
            isp_ConfigTableau.CellWidth = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.CellWidth.ToString()));
            cle = "TitleFontSize";
            isp_ConfigTableau.TitleFontSize = (short)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.TitleFontSize.ToString()));
            cle = "ColumnAxisFontSize";
            isp_ConfigTableau.ColumnAxisFontSize = (short)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.ColumnAxisFontSize.ToString()));
            cle = "CellFontSize";
            isp_ConfigTableau.CellFontSize = (short)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.CellFontSize.ToString()));
            cle = "DefaultMeasure";
            isp_ConfigTableau.DefaultMeasure = Lecture_XML(ref cle, isp_ConfigTableau.DefaultMeasure);
            cle = "ScoreMeasure";
            isp_ConfigTableau.ScoreMeasure = Lecture_XML(ref cle, isp_ConfigTableau.ScoreMeasure);
            cle = "Classement";
            // The default comes from bool.ToString and always parses, but stored text other than
            // True or False makes bool.Parse throw.
            isp_ConfigTableau.Classement = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.Classement.ToString()));
            cle = "LimiterLignes";
            isp_ConfigTableau.LimiterLignes = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.LimiterLignes.ToString()));
            cle = "Limite_NbLignes";
            isp_ConfigTableau.Limite_NbLignes = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Limite_NbLignes.ToString()));
            cle = "DecomposerAutres";
            isp_ConfigTableau.DecomposerAutres = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.DecomposerAutres.ToString()));
            cle = "LimiterLignes_1";
            isp_ConfigTableau.LimiterLignes_1 = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.LimiterLignes_1.ToString()));
            cle = "Limite_NbLignes_1";
            isp_ConfigTableau.Limite_NbLignes_1 = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Limite_NbLignes_1.ToString()));
            cle = "DecomposerAutres_1";
            isp_ConfigTableau.DecomposerAutres_1 = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.DecomposerAutres_1.ToString()));
            cle = "LimiterLignes_2";
            isp_ConfigTableau.LimiterLignes_2 = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.LimiterLignes_2.ToString()));
            cle = "Limite_NbLignes_2";
            isp_ConfigTableau.Limite_NbLignes_2 = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Limite_NbLignes_2.ToString()));
            cle = "CacherDevises";
            isp_ConfigTableau.CacherDevises = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.CacherDevises.ToString()));
            cle = "CacherUnites";
            isp_ConfigTableau.CacherUnites = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.CacherUnites.ToString()));
            cle = "ColorisationBarres";
            isp_ConfigTableau.ColorisationBarres = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.ColorisationBarres.ToString()));
            cle = "AnneeRef_Forcee";
            isp_ConfigTableau.AnneeRef_Forcee = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.AnneeRef_Forcee.ToString()));
            cle = "AnneeRef";
            isp_ConfigTableau.AnneeRef = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.AnneeRef.ToString()));
            cle = "DateRef_Choix";
            isp_ConfigTableau.DateRef_Choix = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.DateRef_Choix.ToString()));
            cle = "DateRef_Nombre";
            isp_ConfigTableau.DateRef_Nombre = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.DateRef_Nombre.ToString()));
            cle = "DateRef_Date";
            // The current date is turned to text with DateTimeToISO as the default and parsed
            // back, so that text must be accepted by DateTime.Parse in the current culture.
            isp_ConfigTableau.DateRef_Date = DateTime.Parse(Lecture_XML(ref cle, DateTimeTools.DateTimeToISO(isp_ConfigTableau.DateRef_Date)));
            cle = "Score_CompAnnee";
            isp_ConfigTableau.Score_CompAnnee = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.Score_CompAnnee.ToString()));
            cle = "Score_Progression2";
            isp_ConfigTableau.Score_Progression2 = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Score_Progression2.ToString()));
            cle = "Score_Progression3";
            isp_ConfigTableau.Score_Progression3 = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Score_Progression3.ToString()));
            cle = "Score_Progression4";
            isp_ConfigTableau.Score_Progression4 = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Score_Progression4.ToString()));
            cle = "Score_Progression5";
            isp_ConfigTableau.Score_Progression5 = (int)NumericHelper.Val(Lecture_XML(ref cle, isp_ConfigTableau.Score_Progression5.ToString()));
            cle = "Activer_ComplementSQL";
            isp_ConfigTableau.Activer_ComplementSQL = bool.Parse(Lecture_XML(ref cle, isp_ConfigTableau.Activer_ComplementSQL.ToString()));
            cle = "Filtre_ComplementSQL";
            // Unlike the other keys, the default here is empty rather than the current value. The
            // two characters backslash and n are turned back into Environment.NewLine, so a
            // literal backslash-n in the saved text also becomes a line break.
            isp_ConfigTableau.Filtre_ComplementSQL = Lecture_XML(ref cle, "").Replace("\\n", Environment.NewLine);
        }

        /// <summary>
        /// Ecriture_XML_Config_Tableau.
        /// </summary>
        private void Ecriture_XML_Config_Tableau()
        {
            isp_Section = ctSection_Selection;

            // Key names and order match Lecture_XML_Config_Tableau one for one.
            ReecrireXML_Tab("AxeTemporelName", isp_ConfigTableau.AxeTemporelName);
            ReecrireXML_Tab("Numerotation_Jours", isp_ConfigTableau.Numerotation_Jours.ToString());
            ReecrireXML_Tab("Exercice_Mois", isp_ConfigTableau.Exercice_Mois.ToString());
            ReecrireXML_Tab("CellWidth", isp_ConfigTableau.CellWidth.ToString());
            ReecrireXML_Tab("TitleFontSize", isp_ConfigTableau.TitleFontSize.ToString());
            ReecrireXML_Tab("ColumnAxisFontSize", isp_ConfigTableau.ColumnAxisFontSize.ToString());
            ReecrireXML_Tab("CellFontSize", isp_ConfigTableau.CellFontSize.ToString());
            ReecrireXML_Tab("DefaultMeasure", isp_ConfigTableau.DefaultMeasure);
            ReecrireXML_Tab("ScoreMeasure", isp_ConfigTableau.ScoreMeasure);
            ReecrireXML_Tab("Classement", isp_ConfigTableau.Classement.ToString());
            ReecrireXML_Tab("LimiterLignes", isp_ConfigTableau.LimiterLignes.ToString());
            ReecrireXML_Tab("Limite_NbLignes", isp_ConfigTableau.Limite_NbLignes.ToString());
            ReecrireXML_Tab("DecomposerAutres", isp_ConfigTableau.DecomposerAutres.ToString());
            ReecrireXML_Tab("LimiterLignes_1", isp_ConfigTableau.LimiterLignes_1.ToString());
            ReecrireXML_Tab("Limite_NbLignes_1", isp_ConfigTableau.Limite_NbLignes_1.ToString());
            ReecrireXML_Tab("DecomposerAutres_1", isp_ConfigTableau.DecomposerAutres_1.ToString());
            ReecrireXML_Tab("LimiterLignes_2", isp_ConfigTableau.LimiterLignes_2.ToString());
            ReecrireXML_Tab("Limite_NbLignes_2", isp_ConfigTableau.Limite_NbLignes_2.ToString());
            ReecrireXML_Tab("CacherDevises", isp_ConfigTableau.CacherDevises.ToString());
            ReecrireXML_Tab("CacherUnites", isp_ConfigTableau.CacherUnites.ToString());
            ReecrireXML_Tab("ColorisationBarres", isp_ConfigTableau.ColorisationBarres.ToString());
            ReecrireXML_Tab("AnneeRef_Forcee", isp_ConfigTableau.AnneeRef_Forcee.ToString());
            ReecrireXML_Tab("AnneeRef", isp_ConfigTableau.AnneeRef.ToString());
            ReecrireXML_Tab("DateRef_Choix", isp_ConfigTableau.DateRef_Choix.ToString());
            ReecrireXML_Tab("DateRef_Nombre", isp_ConfigTableau.DateRef_Nombre.ToString());
            ReecrireXML_Tab("DateRef_Date", DateTimeTools.DateTimeToISO(isp_ConfigTableau.DateRef_Date));
            ReecrireXML_Tab("Score_CompAnnee", isp_ConfigTableau.Score_CompAnnee.ToString());
            ReecrireXML_Tab("Score_Progression2", isp_ConfigTableau.Score_Progression2.ToString());
            ReecrireXML_Tab("Score_Progression3", isp_ConfigTableau.Score_Progression3.ToString());
            ReecrireXML_Tab("Score_Progression4", isp_ConfigTableau.Score_Progression4.ToString());
            ReecrireXML_Tab("Score_Progression5", isp_ConfigTableau.Score_Progression5.ToString());
            ReecrireXML_Tab("Activer_ComplementSQL", isp_ConfigTableau.Activer_ComplementSQL.ToString());
            // Line breaks are encoded as backslash and n so the filter fits in one value. On
            // Windows the text A, CR LF, B is stored as A\nB, with a literal backslash; a lone CR
            // or LF that is not Environment.NewLine is left as it is.
            ReecrireXML_Tab("Filtre_ComplementSQL", isp_ConfigTableau.Filtre_ComplementSQL.Replace(Environment.NewLine, "\\n"));
        }

        #endregion

        #endregion

    }
}
