/*
 * Holds the settings of one cube document and saves or loads them as named sections through a
 * claXmlIniManager. The settings are the column and row axes, table filters, selection flags that
 * depend on the cube type, configuration, chart settings and print settings. Fichier_XML_Ecrire
 * and Fichier_XML_Lire call paired private writers and readers in a fixed order. Each writer or
 * reader first stores a section name in the shared _Section field, and the Fichier_XML_Sys_*
 * helpers pass that field to the manager with every key. Readers give GetValue a default text for
 * each key, then convert it with bool.Parse, int.Parse, DateTime.Parse or NumericHelper.Val. The
 * Existe_* queries combine the answers of the column and row axes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Common
{
    public partial class claCubeDoc_v4
    {
        /// <summary>
        /// Manager that every read and write goes through. It can be replaced through XmlManager,
        /// and Fichier_XML_Ecrire re-targets it with Init_ThisPath before writing.
        /// </summary>
        private claXmlIniManager _iniFile;
        /// <summary>
        /// Section the next Fichier_XML_Sys_* call works on. Each section writer or reader sets it
        /// before its first helper call; a helper called without that step would use whichever
        /// section was set last.
        /// </summary>
        private string _Section;

        private eTypeCube _Cube_TypeCube;
        private int _VersionFichier;
        private string _PathFileXml;
        private int _Onglet_Ouvert;
        /// <summary>
        /// Ten filter slots, saved as triplets keyed by their index text "0" to "9". A slot whose
        /// Key is null or empty counts as unused and is not written.
        /// </summary>
        private KeyValuePair<string, string>[] _tab_kvp_txt_filtre = new KeyValuePair<string, string>[10];
        /// <summary>
        /// Category code/value pairs, written one key per entry in the CATEGORIES section. Reading
        /// replaces the whole dictionary with the one the manager returns.
        /// </summary>
        private Dictionary<string, string> _tab_cat;
        /// <summary>
        /// Measure list handed to the manager in one piece for the MESURES section and replaced by
        /// the manager's list on read.
        /// </summary>
        private ArrayList _tab_Mesures;
        private string _serialVersion;
        private int _idVersion;
        private DateTime _dtLastModif;
        private ArrayList _tab_sources;
        /// <summary>
        /// ISO text of 1 January 1900, used as the default when a date key of the TABLEAU section
        /// is absent.
        /// </summary>
        private string _DateVideISO;

        private claXMLCubeDocTableau _Tableau;
        private claCubeDocAxe _AxeCol;
        private claCubeDocAxe _AxeRow;
        private claXMLCubeConfigTableau _ConfigTableau;
        private claXMLCubeConfigGraphique _ConfigGraphique;
        private claXMLCubePrintSettings _Tableau_PrintSettings;
        private claXMLCubePrintSettings _Graph_PrintSettings;

        /// <summary>
        /// -1 marks a document with no identifier yet; Est_Nouveau_Document treats any value of
        /// zero or less as new.
        /// </summary>
        private int _Cube_DocID = -1;
        private string _Cube_DocNom = "";
        private string _ErrorMsg;
        public static int shared_cpt_Instance; // utile pour débugger le nombre d'instance de classe créée
        /// <summary>
        /// Value of shared_cpt_Instance just after this instance's constructor incremented it, so
        /// the first instance created gets 1, the second 2, and so on.
        /// </summary>
        private int _Instance;

        /// <summary>
        /// Format version written to the REGLAGES section; every write also copies it back into
        /// _VersionFichier.
        /// </summary>
        private const int cteVersionDocument = 4;

        /// <summary>
        /// Section names used by the writers and readers. The filter slots share the TABLEAU
        /// section with the table keys, and the print sections are named by the literals
        /// PRINTTABLEAU and PRINTGRAPH that Fichier_XML_Lire and Fichier_XML_Ecrire pass in.
        /// </summary>
        private const string ctCstSectionReglage = "REGLAGES";
        private const string ctCstSectionDoc = "DOCUMENT";
        private const string ctCstSectionTableau = "TABLEAU";
        private const string ctCstSectionParamSelection = "SELECTION";
        private const string ctCstSectionGraph = "GRAPHIQUE";
        private const string ctCstSectionConfig = "CONFIGURATION";
        private const string ctCstSectionListeCategories = "CATEGORIES";
        private const string ctCstSectionListeMesures = "MESURES";
        private const string ctCstSectionMesuresSelectionnees = "MESURESSELECT";
        private const string ctCstSectionSources = "SOURCES";
        private const string ctCstSectionImprTableau = "TABLEAU_IMP";
        private const string ctCstSectionImprGraph = "GRAPHIQUE_IMP";
        /// <summary>
        /// Section name held in _Section before any writer or reader has run.
        /// </summary>
        private const string ctCstCubeDefaut = "Defaut";
        public const string ctExtension_ExternalDataXML = ".externaldata.xml";

        /// <summary>
        /// Gives every field a starting value and creates fresh axes, table, configuration and
        /// print-settings objects, so the readers can assign into these sub-objects right away.
        /// </summary>
        public claCubeDoc_v4(eTypeCube p_TypeCube)
        {
            this._Cube_TypeCube = p_TypeCube;

            this._Cube_DocID = -1;
            this._Cube_DocNom = "";
            this._PathFileXml = "";
            this._VersionFichier = cteVersionDocument;
            this._Section = ctCstCubeDefaut;
            this._Onglet_Ouvert = 0;
            this._ErrorMsg = "";
            // Each of the ten filter slots is reset to default, which has a null Key and is
            // therefore skipped by the filter writer.
            for (short i = 0; i <= 9; i++)
            {
                this._tab_kvp_txt_filtre[i] = default;
            }

            this._tab_Mesures = new ArrayList();

            this._tab_cat = new Dictionary<string, string>();

            this._tab_sources = new ArrayList();

            this._iniFile = new claXmlIniManager();

            this._AxeCol = new claCubeDocAxe();
            this._AxeRow = new claCubeDocAxe();

            this._Tableau = new claXMLCubeDocTableau();

            this._ConfigTableau = new claXMLCubeConfigTableau();
            this._ConfigGraphique = new claXMLCubeConfigGraphique();

            this._Tableau_PrintSettings = new claXMLCubePrintSettings();
            this._Graph_PrintSettings = new claXMLCubePrintSettings();

            // Computed once per instance and reused as the default text for the table's date keys.
            this._DateVideISO = DateTimeTools.DateTimeToISO(new DateTime(1900, 1, 1));

            // The static counter is raised before the instance copies it, which makes the copied
            // value 1-based.
            shared_cpt_Instance++;
            this._Instance = claCubeDoc_v4.shared_cpt_Instance;
        }

        /// <summary>
        /// Replacing the manager changes what Fichier_XML_Lire reads and what Fichier_XML_Ecrire
        /// writes into, since every helper uses _iniFile.
        /// </summary>
        public claXmlIniManager XmlManager
        {
            get => _iniFile;
            set => _iniFile = value;
        }
        public int Instance // utile pour débugger le nombre d'instance de claCubeDoc_v4 créée
        {
            get => _Instance;
        }
        public string ErrorMsg
        {
            get => _ErrorMsg;
        }
        public int Id_Doc
        {
            get => _Cube_DocID;
            set => _Cube_DocID = value;
        }
        public string Nom_Doc
        {
            get => _Cube_DocNom;
            set => _Cube_DocNom = value;
        }
        /// <summary>
        /// Read-only here; Fichier_XML_Ecrire passes this path to Init_ThisPath before writing any
        /// section.
        /// </summary>
        public string Path_Fichier_Doc
        {
            get => _PathFileXml;
        }
        /// <summary>
        /// Serial, version and modification date of the data are held in memory only; none of them
        /// is among the keys Fichier_XML_Ecrire saves.
        /// </summary>
        public string Serial_Data
        {
            get => _serialVersion;
            set => _serialVersion = value;
        }
        public DateTime Date_maj_data
        {
            get => _dtLastModif;
            set => _dtLastModif = value;
        }
        public int Version_data
        {
            get => _idVersion;
            set => _idVersion = value;
        }
        /// <summary>
        /// A document is new while its id is zero or negative, which includes the -1 set by the
        /// constructor.
        /// </summary>
        public bool Est_Nouveau_Document
        {
            get => _Cube_DocID <= 0;
        }
        /// <summary>
        /// Overwritten with the current format version by every Fichier_XML_Ecrire call;
        /// Fichier_XML_Lire does not restore it from the file.
        /// </summary>
        public int Version_Fichier
        {
            get => _VersionFichier;
            set => _VersionFichier = value;
        }
        public eTypeCube TypeCube
        {
            get => _Cube_TypeCube;
        }
        /// <summary>
        /// Stored as int but exposed as short, so a value read from the file outside the short
        /// range would wrap in the cast.
        /// </summary>
        public short Onglet_Ouvert
        {
            get => (short)_Onglet_Ouvert;
            set => _Onglet_Ouvert = value;
        }
        /// <summary>
        /// The setter replaces the whole array. The filter reader and writer loop up to its actual
        /// upper bound, so an array of another length is walked in full; it must not be null when
        /// the file is read or written.
        /// </summary>
        public KeyValuePair<string, string>[] tab_txt_filtre
        {
            get => _tab_kvp_txt_filtre;
            set => _tab_kvp_txt_filtre = value;
        }
        public ArrayList tab_Mesures
        {
            get => _tab_Mesures;
            set => _tab_Mesures = value;
        }
        public Dictionary<string, string> tab_cat
        {
            get => _tab_cat;
            set => _tab_cat = value;
        }
        public ArrayList tab_sources
        {
            get => _tab_sources;
            set => _tab_sources = value;
        }
        public claXMLCubeDocTableau Tableau
        {
            get => _Tableau;
            set => _Tableau = value;
        }
        public claCubeDocAxe AxeCol
        {
            get => _AxeCol;
            set => _AxeCol = value;
        }
        public claCubeDocAxe AxeRow
        {
            get => _AxeRow;
            set => _AxeRow = value;
        }
        public claXMLCubeConfigTableau ConfigTableau
        {
            get => _ConfigTableau;
            set => _ConfigTableau = value;
        }
        public claXMLCubeConfigGraphique ConfigGraphique
        {
            get => _ConfigGraphique;
            set => _ConfigGraphique = value;
        }
        public claXMLCubePrintSettings Tableau_PrintSettings
        {
            get => _Tableau_PrintSettings;
            set => _Tableau_PrintSettings = value;
        }
        public claXMLCubePrintSettings Graph_PrintSettings
        {
            get => _Graph_PrintSettings;
            set => _Graph_PrintSettings = value;
        }

        /// <summary>
        /// Reads every section in the order shown into the fields and sub-objects. It does not call
        /// Init_ThisPath, so it reads whatever content _iniFile currently holds. A parse exception
        /// in one section propagates out and leaves the sections before it already applied.
        /// </summary>
        public void Fichier_XML_Lire()
        {
            Fichier_XML_Lire_Reglages();
            Fichier_XML_Lire_Document();
            Fichier_XML_Lire_Tableau();
            Fichier_XML_Lire_Categories();
            Fichier_XML_Lire_Mesures();
            Fichier_XML_Lire_Opportunites();
            Fichier_XML_Lire_Filtres();
            Fichier_XML_Lire_Config();
            Fichier_XML_Lire_Sources();
            Fichier_XML_Lire_Graphique();
            // The print-settings fields are passed by ref, but the reader only changes their
            // properties, so each field keeps the same object.
            Fichier_XML_Lire_PrintSettings(ref _Tableau_PrintSettings, "PRINTTABLEAU");
            Fichier_XML_Lire_PrintSettings(ref _Graph_PrintSettings, "PRINTGRAPH");
        }
        /// <summary>
        /// Points the manager at _PathFileXml, then writes each section in the same order the
        /// reader uses. REGLAGES goes first and also resets _VersionFichier to the current format
        /// version.
        /// </summary>
        public void Fichier_XML_Ecrire()
        {
            _iniFile.Init_ThisPath(_PathFileXml);
            Fichier_XML_Ecrire_Reglages();
            Fichier_XML_Ecrire_Document();
            Fichier_XML_Ecrire_Tableau();
            Fichier_XML_Ecrire_Categories();
            Fichier_XML_Ecrire_Mesures();
            Fichier_XML_Ecrire_Opportunites();
            Fichier_XML_Ecrire_Filtres();
            Fichier_XML_Ecrire_Config();
            Fichier_XML_Ecrire_Sources();
            Fichier_XML_Ecrire_Graphique();
            Fichier_XML_Ecrire_PrintSettings(_Tableau_PrintSettings, "PRINTTABLEAU");
            Fichier_XML_Ecrire_PrintSettings(_Graph_PrintSettings, "PRINTGRAPH");
        }
        /// <summary>
        /// True when the code is present on either axis; the row axis is asked only when the column
        /// axis answers false.
        /// </summary>
        public bool Existe_Categorie(string p_code)
        {
            return AxeCol.Existe_Categorie(p_code) || AxeRow.Existe_Categorie(p_code);
        }
        /// <summary>
        /// True when either axis holds a measure category; the column axis is checked first.
        /// </summary>
        public bool Existe_Categorie_Mesure()
        {
            return AxeCol.Existe_Categorie_Mesure() || AxeRow.Existe_Categorie_Mesure();
        }
        /// <summary>
        /// True when either axis holds a date category, checked column axis first.
        /// </summary>
        public bool Existe_Categorie_Date()
        {
            return AxeCol.Existe_Categorie_Date() || AxeRow.Existe_Categorie_Date();
        }
        /// <summary>
        /// Combines each axis's Cube_Existe_Categories_Semaine_Jour answer with a short-circuit OR,
        /// column axis first.
        /// </summary>
        public bool Existe_Categories_Semaine_Jour()
        {
            return AxeCol.Cube_Existe_Categories_Semaine_Jour() || AxeRow.Cube_Existe_Categories_Semaine_Jour();
        }

        // Onglet REGLAGES
        private void Fichier_XML_Ecrire_Reglages()
        {
            // Writes the format header: version 4, format name CubeDoc, and Compression and
            // Cryptage always "False". It also sets _VersionFichier so the in-memory value matches
            // what was written.
            string format;
            _VersionFichier = cteVersionDocument;
            _Section = ctCstSectionReglage;
            Fichier_XML_Sys_SetValue("Version", cteVersionDocument.ToString());
            format = "CubeDoc";
            Fichier_XML_Sys_SetValue("Format", format);
            Fichier_XML_Sys_SetValue("Compression", "False");
            Fichier_XML_Sys_SetValue("Cryptage", "False");
        }

        private void Fichier_XML_Lire_Reglages()
        {
            // Only selects the REGLAGES section; none of its keys are read back.
            _Section = ctCstSectionReglage;
        }

        // Onglet Document
        private void Fichier_XML_Ecrire_Document()
        {
            _Section = ctCstSectionDoc;
            // Saves the index of the open tab as integer text.
            Fichier_XML_Sys_SetValue("Onglet", _Onglet_Ouvert.ToString());
        }

        private void Fichier_XML_Lire_Document()
        {
            _Section = ctCstSectionDoc;
            // The "0" default makes a file without the key open the first tab; NumericHelper.Val's
            // result is cast to int.
            _Onglet_Ouvert = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("Onglet", "0"));
        }

        // Onglet Tableau
        private void Fichier_XML_Ecrire_Tableau()
        {
            // Writes three category slots per axis, so Cat must hold at least indexes 0 to 2 on
            // both axes. Keys are the name plus the index, e.g. ColField0 or RowSortOrder2. Both
            // axes carry field, sum and sort-order keys, only row slots carry score, highlight and
            // sort-name keys, and only column slots carry a gap key.
            _Section = ctCstSectionTableau;
            for (int i = 0; i <= 2; i++)
            {
                Fichier_XML_Sys_SetValue("ColField" + i.ToString(), _AxeCol.Cat[i].FieldName);
                Fichier_XML_Sys_SetValue("RowField" + i.ToString(), _AxeRow.Cat[i].FieldName);
                Fichier_XML_Sys_SetValue("ColSum" + i.ToString(), _AxeCol.Cat[i].chk_Sum.ToString());
                Fichier_XML_Sys_SetValue("RowSum" + i.ToString(), _AxeRow.Cat[i].chk_Sum.ToString());
                Fichier_XML_Sys_SetValue("RowScore" + i.ToString(), _AxeRow.Cat[i].chk_Score.ToString());
                Fichier_XML_Sys_SetValue("RowHighlight" + i.ToString(), _AxeRow.Cat[i].chk_Highlight.ToString());
                Fichier_XML_Sys_SetValue("RowSortName" + i.ToString(), _AxeRow.Cat[i].cbo_SortName);
                Fichier_XML_Sys_SetValue("ColSortOrder" + i.ToString(), _AxeCol.Cat[i].cbo_SortOrder.ToString());
                Fichier_XML_Sys_SetValue("RowSortOrder" + i.ToString(), _AxeRow.Cat[i].cbo_SortOrder.ToString());
                Fichier_XML_Sys_SetValue("ColGap" + i.ToString(), _AxeCol.Cat[i].Gap.ToString());
            }

            // Table-wide report flags, then the start and end bounds of each period filter, stored
            // as the text the table holds.
            Fichier_XML_Sys_SetValue("SumReportColumns", _Tableau.chk_Sum_C_Report.ToString());
            Fichier_XML_Sys_SetValue("RepartitionReportColumns", _Tableau.chk_Repartition_C_Report.ToString());
            Fichier_XML_Sys_SetValue("CumulativeReportColumns", _Tableau.chk_Cum_C_Report.ToString());
            Fichier_XML_Sys_SetValue("RepartitionCumulativeReportColumns", _Tableau.chk_RepartitionCum_C_Report.ToString());
            Fichier_XML_Sys_SetValue("SumReportRows", _Tableau.chk_Sum_R_Report.ToString());
            Fichier_XML_Sys_SetValue("ScoringReportRows", _Tableau.chk_Score_R_Report.ToString());
            Fichier_XML_Sys_SetValue("YearStart", _Tableau.txt_FiltreAnneeDeb);
            Fichier_XML_Sys_SetValue("YearEnd", _Tableau.txt_FiltreAnneeFin);
            Fichier_XML_Sys_SetValue("QuarterStart", _Tableau.txt_FiltreTrimestreDeb);
            Fichier_XML_Sys_SetValue("QuarterEnd", _Tableau.txt_FiltreTrimestreFin);
            Fichier_XML_Sys_SetValue("MonthStart", _Tableau.txt_FiltreMoisDeb);
            Fichier_XML_Sys_SetValue("MonthEnd", _Tableau.txt_FiltreMoisFin);
            Fichier_XML_Sys_SetValue("WeekStart", _Tableau.txt_FiltreSemDeb);
            Fichier_XML_Sys_SetValue("WeekEnd", _Tableau.txt_FiltreSemFin);
            Fichier_XML_Sys_SetValue("DayStart", _Tableau.txt_FiltreJourDeb);
            Fichier_XML_Sys_SetValue("DayEnd", _Tableau.txt_FiltreJourFin);
            // Dates go out as ISO text and are read back with DateTime.Parse.
            Fichier_XML_Sys_SetValue("DateFrom", DateTimeTools.DateTimeToISO(_Tableau.dat_FiltreDateDu));
            Fichier_XML_Sys_SetValue("DateTo", DateTimeTools.DateTimeToISO(_Tableau.dat_FiltreDateAu));
            Fichier_XML_Sys_SetValue("ActivatePreviousFilter", _Tableau.chk_FiltreNbPeriodes.ToString());
            Fichier_XML_Sys_SetValue("PreviousFilterValue", _Tableau.upd_FiltreNbPeriodes.ToString());
            Fichier_XML_Sys_SetValue("PreviousFilterType", _Tableau.cbo_FiltreNbPeriodes.ToString());
            Fichier_XML_Sys_SetValue("FilterCurrentPeriod", _Tableau.chk_FiltrePeriodeEnCours.ToString());
            Fichier_XML_Sys_SetValue("YearDate", _Tableau.chk_AnneeACeJour.ToString());
            Fichier_XML_Sys_SetValue("YearDateAuto", _Tableau.chk_AnneeACeJourAuto.ToString());
            Fichier_XML_Sys_SetValue("YearDateValue", DateTimeTools.DateTimeToISO(_Tableau.dat_AnneeACeJour));
        }

        private void Fichier_XML_Lire_Tableau()
        {
            /*Onglet Tableau*/
            _Section = ctCstSectionTableau;
            // Mirror of the writer with the same keys. Boolean keys default to "False" and sort
            // orders to "0". bool.Parse and int.Parse throw FormatException on text they cannot
            // parse, so a value such as "yes" stops the whole read at this key.
            for (int i = 0; i <= 2; i++)
            {
                _AxeCol.Cat[i].FieldName = Fichier_XML_Sys_GetValue("ColField" + i.ToString(), "");
                _AxeRow.Cat[i].FieldName = Fichier_XML_Sys_GetValue("RowField" + i.ToString(), "");
                _AxeCol.Cat[i].chk_Sum = bool.Parse(Fichier_XML_Sys_GetValue("ColSum" + i.ToString(), "False"));
                _AxeRow.Cat[i].chk_Sum = bool.Parse(Fichier_XML_Sys_GetValue("RowSum" + i.ToString(), "False"));
                _AxeRow.Cat[i].chk_Score = bool.Parse(Fichier_XML_Sys_GetValue("RowScore" + i.ToString(), "False"));
                _AxeRow.Cat[i].chk_Highlight = bool.Parse(Fichier_XML_Sys_GetValue("RowHighlight" + i.ToString(), "False"));
                _AxeRow.Cat[i].cbo_SortName = Fichier_XML_Sys_GetValue("RowSortName" + i.ToString(), "");
                _AxeCol.Cat[i].cbo_SortOrder = int.Parse(Fichier_XML_Sys_GetValue("ColSortOrder" + i.ToString(), 0.ToString()));
                _AxeRow.Cat[i].cbo_SortOrder = int.Parse(Fichier_XML_Sys_GetValue("RowSortOrder" + i.ToString(), 0.ToString()));
                _AxeCol.Cat[i].Gap = (short)NumericHelper.Val(Fichier_XML_Sys_GetValue("ColGap" + i.ToString(), "0"));
            }

            _Tableau.chk_Sum_C_Report = bool.Parse(Fichier_XML_Sys_GetValue("SumReportColumns", "False"));
            _Tableau.chk_Repartition_C_Report = bool.Parse(Fichier_XML_Sys_GetValue("RepartitionReportColumns", "False"));
            _Tableau.chk_Cum_C_Report = bool.Parse(Fichier_XML_Sys_GetValue("CumulativeReportColumns", "False"));
            _Tableau.chk_RepartitionCum_C_Report = bool.Parse(Fichier_XML_Sys_GetValue("RepartitionCumulativeReportColumns", "False"));
            _Tableau.chk_Sum_R_Report = bool.Parse(Fichier_XML_Sys_GetValue("SumReportRows", "False"));
            _Tableau.chk_Score_R_Report = bool.Parse(Fichier_XML_Sys_GetValue("ScoringReportRows", "False"));
            _Tableau.txt_FiltreAnneeDeb = Fichier_XML_Sys_GetValue("YearStart", "");
            _Tableau.txt_FiltreAnneeFin = Fichier_XML_Sys_GetValue("YearEnd", "");
            _Tableau.txt_FiltreTrimestreDeb = Fichier_XML_Sys_GetValue("QuarterStart", "");
            _Tableau.txt_FiltreTrimestreFin = Fichier_XML_Sys_GetValue("QuarterEnd", "");
            _Tableau.txt_FiltreMoisDeb = Fichier_XML_Sys_GetValue("MonthStart", "");
            _Tableau.txt_FiltreMoisFin = Fichier_XML_Sys_GetValue("MonthEnd", "");
            _Tableau.txt_FiltreSemDeb = Fichier_XML_Sys_GetValue("WeekStart", "");
            _Tableau.txt_FiltreSemFin = Fichier_XML_Sys_GetValue("WeekEnd", "");
            _Tableau.txt_FiltreJourDeb = Fichier_XML_Sys_GetValue("DayStart", "");
            _Tableau.txt_FiltreJourFin = Fichier_XML_Sys_GetValue("DayEnd", "");
            // A missing date falls back to 1 January 1900 through _DateVideISO. DateTime.Parse
            // uses the current culture, which also accepts ISO-formatted text.
            _Tableau.dat_FiltreDateDu = DateTime.Parse(Fichier_XML_Sys_GetValue("DateFrom", _DateVideISO));
            _Tableau.dat_FiltreDateAu = DateTime.Parse(Fichier_XML_Sys_GetValue("DateTo", _DateVideISO));
            _Tableau.chk_FiltreNbPeriodes = bool.Parse(Fichier_XML_Sys_GetValue("ActivatePreviousFilter", "False"));
            // The number of previous periods is kept as a decimal, cast from NumericHelper.Val's
            // result.
            _Tableau.upd_FiltreNbPeriodes = (decimal)NumericHelper.Val(Fichier_XML_Sys_GetValue("PreviousFilterValue", "0"));
            _Tableau.cbo_FiltreNbPeriodes = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("PreviousFilterType", "0"));
            _Tableau.chk_FiltrePeriodeEnCours = bool.Parse(Fichier_XML_Sys_GetValue("FilterCurrentPeriod", "False"));
            _Tableau.chk_AnneeACeJour = bool.Parse(Fichier_XML_Sys_GetValue("YearDate", "False"));
            _Tableau.chk_AnneeACeJourAuto = bool.Parse(Fichier_XML_Sys_GetValue("YearDateAuto", "False"));
            // The year-to-date reference date falls back to 1 January 1900 when its key is absent.
            _Tableau.dat_AnneeACeJour = DateTime.Parse(Fichier_XML_Sys_GetValue("YearDateValue", _DateVideISO));
        }

        // Catégories
        private void Fichier_XML_Ecrire_Categories()
        {
            // One key per dictionary entry, with its key and value as stored; an empty dictionary
            // writes nothing.
            _Section = ctCstSectionListeCategories;
            foreach (KeyValuePair<string, string> item in _tab_cat)
            {
                Fichier_XML_Sys_SetValue(item.Key, item.Value);
            }
        }

        private void Fichier_XML_Lire_Categories()
        {
            // Passes the section name explicitly and leaves _Section untouched. The returned
            // dictionary replaces the field, so other holders of the old dictionary no longer see
            // the document's categories.
            _tab_cat = Fichier_XML_Sys_GetDictionaryOfItemsInSection(ctCstSectionListeCategories);
        }

        // Mesures
        private void Fichier_XML_Ecrire_Mesures()
        {
            // Hands the whole measure list to the manager in one call for the MESURES section.
            _Section = ctCstSectionListeMesures;
            Fichier_XML_Sys_SetDataInSection(_tab_Mesures);
        }

        private void Fichier_XML_Lire_Mesures()
        {
            _Section = ctCstSectionListeMesures;
            // The field is replaced by the list the manager returns, not merged with the old one.
            _tab_Mesures = Fichier_XML_Sys_GetDataInSection();
        }

        // Sélection selon le type de cube
        private void Fichier_XML_Ecrire_Opportunites()
        {
            // Only the flags that belong to the cube type are written. Production and commande
            // share the three Ord_ keys, and commande adds the history and closed flags. A type
            // not listed writes nothing in this section.
            _Section = ctCstSectionParamSelection;
            switch (_Cube_TypeCube)
            {
                case eTypeCube.devis:
                    Fichier_XML_Sys_SetValue("Est_Acc", _Tableau.chk_Devis_accepte.ToString());
                    Fichier_XML_Sys_SetValue("Est_Renew", _Tableau.chk_Devis_renouvellement.ToString());
                    break;
                case eTypeCube.production:
                    Fichier_XML_Sys_SetValue("Ord_Commercial", _Tableau.chk_Cde_commerciale.ToString());
                    Fichier_XML_Sys_SetValue("Ord_Production", _Tableau.chk_Cde_production.ToString());
                    Fichier_XML_Sys_SetValue("Ord_Other", _Tableau.chk_Cde_Autre.ToString());
                    break;
                case eTypeCube.commande:
                    Fichier_XML_Sys_SetValue("Ord_Commercial", _Tableau.chk_Cde_commerciale.ToString());
                    Fichier_XML_Sys_SetValue("Ord_Production", _Tableau.chk_Cde_production.ToString());
                    Fichier_XML_Sys_SetValue("Ord_Other", _Tableau.chk_Cde_Autre.ToString());
                    Fichier_XML_Sys_SetValue("Ord_History", _Tableau.chk_Cde_dossier_histo.ToString());
                    Fichier_XML_Sys_SetValue("Ord_Closed", _Tableau.chk_Cde_dossier_clos.ToString());
                    break;
                case eTypeCube.opportunite:
                    Fichier_XML_Sys_SetValue("Opp_Open", _Tableau.chk_Opport_Ouvert.ToString());
                    Fichier_XML_Sys_SetValue("Opp_Won", _Tableau.chk_Opport_Gagne.ToString());
                    Fichier_XML_Sys_SetValue("Opp_Lost", _Tableau.chk_Opport_Perdu.ToString());
                    Fichier_XML_Sys_SetValue("Opp_Abd", _Tableau.chk_Opport_Abandon.ToString());
                    Fichier_XML_Sys_SetValue("Opp_StageSelect", _Tableau.cbo_Opport_Etape);
                    // The probability value is written as integer text; the reader's default for
                    // it is 100.
                    Fichier_XML_Sys_SetValue("Opp_ProbaValue", _Tableau.trk_Opport_Probabilite.ToString());
                    break;
                case eTypeCube.affretement:
                    Fichier_XML_Sys_SetValue("Ror_Definitive", _Tableau.chk_Aff_Definitif.ToString());
                    break;
            }
        }

        private void Fichier_XML_Lire_Opportunites()
        {
            // Each key has its own default. For a commande file lacking Ord_History,
            // chk_Cde_dossier_histo becomes true, while a missing Ord_Closed gives false. A type
            // not listed leaves the table's selection flags as they were.
            _Section = ctCstSectionParamSelection;
            switch (_Cube_TypeCube)
            {
                case eTypeCube.devis:
                    _Tableau.chk_Devis_accepte = bool.Parse(Fichier_XML_Sys_GetValue("Est_Acc", "False"));
                    _Tableau.chk_Devis_renouvellement = bool.Parse(Fichier_XML_Sys_GetValue("Est_Renew", "False"));
                    break;
                case eTypeCube.production:
                    _Tableau.chk_Cde_commerciale = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Commercial", "True"));
                    _Tableau.chk_Cde_production = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Production", "False"));
                    _Tableau.chk_Cde_Autre = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Other", "False"));
                    break;
                case eTypeCube.commande:
                    _Tableau.chk_Cde_commerciale = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Commercial", "True"));
                    _Tableau.chk_Cde_production = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Production", "False"));
                    _Tableau.chk_Cde_Autre = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Other", "False"));
                    _Tableau.chk_Cde_dossier_histo = bool.Parse(Fichier_XML_Sys_GetValue("Ord_History", "True"));
                    _Tableau.chk_Cde_dossier_clos = bool.Parse(Fichier_XML_Sys_GetValue("Ord_Closed", "False"));
                    break;
                case eTypeCube.opportunite:
                    _Tableau.chk_Opport_Ouvert = bool.Parse(Fichier_XML_Sys_GetValue("Opp_Open", "True"));
                    _Tableau.chk_Opport_Gagne = bool.Parse(Fichier_XML_Sys_GetValue("Opp_Won", "True"));
                    _Tableau.chk_Opport_Perdu = bool.Parse(Fichier_XML_Sys_GetValue("Opp_Lost", "False"));
                    _Tableau.chk_Opport_Abandon = bool.Parse(Fichier_XML_Sys_GetValue("Opp_Abd", "False"));
                    _Tableau.cbo_Opport_Etape = Fichier_XML_Sys_GetValue("Opp_StageSelect", "");
                    // A file without the probability key yields 100, so no opportunity is filtered
                    // out on that value by default.
                    _Tableau.trk_Opport_Probabilite = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("Opp_ProbaValue", "100"));
                    break;
                case eTypeCube.affretement:
                    // A charter cube whose file has no Ror_Definitive key reads the flag as true.
                    _Tableau.chk_Aff_Definitif = bool.Parse(Fichier_XML_Sys_GetValue("Ror_Definitive", "True"));
                    break;
            }
        }

        // Filtres
        private void Fichier_XML_Ecrire_Filtres()
        {
            // Each slot in use is written as a triplet under its index text in the TABLEAU
            // section. For example, slot 3 holding key "X" and value "Y" is stored under "3" with
            // "X" and "Y". Slots with a null or empty key write nothing.
            _Section = ctCstSectionTableau;
            for (int i = 0; i <= _tab_kvp_txt_filtre.GetUpperBound(0); i++)
            {
                if (!string.IsNullOrEmpty(_tab_kvp_txt_filtre[i].Key))
                {
                    Fichier_XML_Sys_SetTriplet(i.ToString(), _tab_kvp_txt_filtre[i].Key, _tab_kvp_txt_filtre[i].Value);
                }
            }
        }

        private void Fichier_XML_Lire_Filtres()
        {
            _Section = ctCstSectionTableau;
            // Each slot is read back by its index. GetTriplet's result must have at least two
            // entries, the first holding the key and the second the value. A null or empty first
            // entry gives a default slot with a null Key.
            for (int i = 0; i <= _tab_kvp_txt_filtre.GetUpperBound(0); i++)
            {
                string[] l_Valeurs = Fichier_XML_Sys_GetTriplet(i.ToString());
                _tab_kvp_txt_filtre[i] = string.IsNullOrEmpty(l_Valeurs[0])
                    ? default(KeyValuePair<string, string>)
                    : new KeyValuePair<string, string>(l_Valeurs[0], l_Valeurs[1]);
            }
        }

        // Onglet Configuration
        private void Fichier_XML_Ecrire_Config()
        {
            // Several key names differ from the property they hold: FinancialYearDay holds
            // Exercice_Mois, XAxisTextFontSize holds ColumnAxisFontSize, and MeasuresScore holds
            // Classement. A renamed key must be changed in the reader too.
            _Section = ctCstSectionConfig;
            Fichier_XML_Sys_SetValue("TimeAxisName", _ConfigTableau.AxeTemporelName);
            Fichier_XML_Sys_SetValue("DayNumbering", _ConfigTableau.Numerotation_Jours.ToString());
            Fichier_XML_Sys_SetValue("FinancialYearDay", _ConfigTableau.Exercice_Mois.ToString());
            Fichier_XML_Sys_SetValue("CellWidth", _ConfigTableau.CellWidth.ToString());
            Fichier_XML_Sys_SetValue("TitleFontSize", _ConfigTableau.TitleFontSize.ToString());
            Fichier_XML_Sys_SetValue("XAxisTextFontSize", _ConfigTableau.ColumnAxisFontSize.ToString());
            Fichier_XML_Sys_SetValue("CellFontSize", _ConfigTableau.CellFontSize.ToString());
            Fichier_XML_Sys_SetValue("DefaultMeasure", _ConfigTableau.DefaultMeasure);
            Fichier_XML_Sys_SetValue("ScoreMeasure", _ConfigTableau.ScoreMeasure);
            Fichier_XML_Sys_SetValue("MeasuresScore", _ConfigTableau.Classement.ToString());
            Fichier_XML_Sys_SetValue("LineLimit", _ConfigTableau.LimiterLignes.ToString());
            Fichier_XML_Sys_SetValue("LineLimitValue", _ConfigTableau.Limite_NbLignes.ToString());
            Fichier_XML_Sys_SetValue("GroupColumnsByAttributes", _ConfigTableau.DecomposerAutres.ToString());
            Fichier_XML_Sys_SetValue("ReportLineLimit", _ConfigTableau.LimiterLignes_1.ToString());
            Fichier_XML_Sys_SetValue("ReportLineLimitValue", _ConfigTableau.Limite_NbLignes_1.ToString());
            Fichier_XML_Sys_SetValue("GroupReportColumnsByAttributes", _ConfigTableau.DecomposerAutres_1.ToString());
            Fichier_XML_Sys_SetValue("GraphLineLimit", _ConfigTableau.LimiterLignes_2.ToString());
            Fichier_XML_Sys_SetValue("GraphLineLimitValue", _ConfigTableau.Limite_NbLignes_2.ToString());
            Fichier_XML_Sys_SetValue("HideMeasureCurrency", _ConfigTableau.CacherDevises.ToString());
            Fichier_XML_Sys_SetValue("HideMeasureUnits", _ConfigTableau.CacherUnites.ToString());
            Fichier_XML_Sys_SetValue("BackGroundColLine", _ConfigTableau.ColorisationBarres.ToString());
            Fichier_XML_Sys_SetValue("SetRefYear", _ConfigTableau.AnneeRef_Forcee.ToString());
            Fichier_XML_Sys_SetValue("RefYear", _ConfigTableau.AnneeRef.ToString());
            Fichier_XML_Sys_SetValue("RefDateDefault", _ConfigTableau.DateRef_Choix.ToString());
            Fichier_XML_Sys_SetValue("RefDateFrom", _ConfigTableau.DateRef_Nombre.ToString());
            Fichier_XML_Sys_SetValue("RefDate", DateTimeTools.DateTimeToISO(_ConfigTableau.DateRef_Date));
            Fichier_XML_Sys_SetValue("YearLinkScore", _ConfigTableau.Score_CompAnnee.ToString());
            Fichier_XML_Sys_SetValue("TrendScore2", _ConfigTableau.Score_Progression2.ToString());
            Fichier_XML_Sys_SetValue("TrendScore3", _ConfigTableau.Score_Progression3.ToString());
            Fichier_XML_Sys_SetValue("TrendScore4", _ConfigTableau.Score_Progression4.ToString());
            Fichier_XML_Sys_SetValue("TrendScore5", _ConfigTableau.Score_Progression5.ToString());
            Fichier_XML_Sys_SetValue("AdditionalCriteria", _ConfigTableau.Activer_ComplementSQL.ToString());
            // Line breaks are replaced by the marker |CRLF| so the criteria text fits in one
            // value. For example, "A", a newline, then "B" is stored as "A|CRLF|B".
            // Filtre_ComplementSQL must be non-null here.
            Fichier_XML_Sys_SetValue("AdditionalCriteriaText", _ConfigTableau.Filtre_ComplementSQL.Replace(Environment.NewLine, "|CRLF|"));
        }

        private void Fichier_XML_Lire_Config()
        {
            /*Onglet Configuration*/
            _Section = ctCstSectionConfig;
            // Defaults when keys are absent are cell width 80, the three font sizes 8,
            // financial-year value 1, and 0 or false for most other keys.
            _ConfigTableau.AxeTemporelName = Fichier_XML_Sys_GetValue("TimeAxisName", "");
            _ConfigTableau.Numerotation_Jours = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("DayNumbering", "0"));
            _ConfigTableau.Exercice_Mois = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("FinancialYearDay", 1.ToString()));
            _ConfigTableau.CellWidth = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("CellWidth", "80"));
            _ConfigTableau.TitleFontSize = (short)NumericHelper.Val(Fichier_XML_Sys_GetValue("TitleFontSize", 8.ToString()));
            _ConfigTableau.ColumnAxisFontSize = (short)NumericHelper.Val(Fichier_XML_Sys_GetValue("XAxisTextFontSize", 8.ToString()));
            _ConfigTableau.CellFontSize = (short)NumericHelper.Val(Fichier_XML_Sys_GetValue("CellFontSize", 8.ToString()));
            _ConfigTableau.DefaultMeasure = Fichier_XML_Sys_GetValue("DefaultMeasure", "");
            _ConfigTableau.ScoreMeasure = Fichier_XML_Sys_GetValue("ScoreMeasure", "");
            _ConfigTableau.Classement = bool.Parse(Fichier_XML_Sys_GetValue("MeasuresScore", "False"));
            _ConfigTableau.LimiterLignes = bool.Parse(Fichier_XML_Sys_GetValue("LineLimit", "False"));
            _ConfigTableau.Limite_NbLignes = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("LineLimitValue", "0"));
            // The lowercase "true" default parses because bool.Parse ignores case, so missing
            // grouping keys yield true.
            _ConfigTableau.DecomposerAutres = bool.Parse(Fichier_XML_Sys_GetValue("GroupColumnsByAttributes", "true"));
            _ConfigTableau.LimiterLignes_1 = bool.Parse(Fichier_XML_Sys_GetValue("ReportLineLimit", "False"));
            _ConfigTableau.Limite_NbLignes_1 = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("ReportLineLimitValue", "0"));
            _ConfigTableau.DecomposerAutres_1 = bool.Parse(Fichier_XML_Sys_GetValue("GroupReportColumnsByAttributes", "False"));
            _ConfigTableau.LimiterLignes_2 = bool.Parse(Fichier_XML_Sys_GetValue("GraphLineLimit", "False"));
            _ConfigTableau.Limite_NbLignes_2 = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("GraphLineLimitValue", "0"));
            // HideMeasureUnits is read first because the currency flag's default is the units
            // flag's value. If a file has HideMeasureUnits False and no currency key, both become
            // false; if it has neither key, both become true.
            _ConfigTableau.CacherUnites = bool.Parse(Fichier_XML_Sys_GetValue("HideMeasureUnits", "true"));
            _ConfigTableau.CacherDevises = bool.Parse(Fichier_XML_Sys_GetValue("HideMeasureCurrency", _ConfigTableau.CacherUnites.ToString()));
            _ConfigTableau.ColorisationBarres = bool.Parse(Fichier_XML_Sys_GetValue("BackGroundColLine", "False"));
            // A missing SetRefYear key makes the reference year forced by default.
            _ConfigTableau.AnneeRef_Forcee = bool.Parse(Fichier_XML_Sys_GetValue("SetRefYear", "true"));
            _ConfigTableau.AnneeRef = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("RefYear", "0"));
            _ConfigTableau.DateRef_Choix = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("RefDateDefault", "0"));
            _ConfigTableau.DateRef_Nombre = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("RefDateFrom", "0"));
            // Uses a literal ISO date as default rather than _DateVideISO; both stand for 1
            // January 1900.
            _ConfigTableau.DateRef_Date = DateTime.Parse(Fichier_XML_Sys_GetValue("RefDate", "1900-01-01"));
            _ConfigTableau.Score_CompAnnee = bool.Parse(Fichier_XML_Sys_GetValue("YearLinkScore", "False"));
            _ConfigTableau.Score_Progression2 = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("TrendScore2", "0"));
            _ConfigTableau.Score_Progression3 = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("TrendScore3", "0"));
            _ConfigTableau.Score_Progression4 = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("TrendScore4", "0"));
            _ConfigTableau.Score_Progression5 = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("TrendScore5", "0"));
            _ConfigTableau.Activer_ComplementSQL = bool.Parse(Fichier_XML_Sys_GetValue("AdditionalCriteria", "False"));
            _ConfigTableau.Filtre_ComplementSQL = Fichier_XML_Sys_GetValue("AdditionalCriteriaText", "");
            // Reverses the writer's marker. Any literal "|CRLF|" typed in the criteria also comes
            // back as a line break.
            _ConfigTableau.Filtre_ComplementSQL = _ConfigTableau.Filtre_ComplementSQL.Replace("|CRLF|", Environment.NewLine);
        }

        // Sources
        private void Fichier_XML_Ecrire_Sources()
        {
            _Section = ctCstSectionSources;
            // Hands the whole source list to the manager for the SOURCES section.
            Fichier_XML_Sys_SetDataInSection(_tab_sources);
        }

        private void Fichier_XML_Lire_Sources()
        {
            _Section = ctCstSectionSources;
            // Replaces the source list with the manager's list.
            _tab_sources = Fichier_XML_Sys_GetDataInSection();
        }

        // Onglet Graphique
        private void Fichier_XML_Ecrire_Graphique()
        {
            // Chart axes are stored by their Code only, so Axe_Abscisse and Axe_Detaille must
            // exist when writing and reading.
            _Section = ctCstSectionGraph;
            Fichier_XML_Sys_SetValue("IdGraphique", _ConfigGraphique.Id_Graphique.ToString());
            Fichier_XML_Sys_SetValue("AxeAbscisse", _ConfigGraphique.Axe_Abscisse.Code);
            Fichier_XML_Sys_SetValue("AxeDetaille", _ConfigGraphique.Axe_Detaille.Code);
            Fichier_XML_Sys_SetValue("Mesure1", _ConfigGraphique.Mesure1);
            Fichier_XML_Sys_SetValue("Mesure2", _ConfigGraphique.Mesure2);
            Fichier_XML_Sys_SetValue("IgnorerAutres", _ConfigGraphique.IgnorerAutres.ToString());
            Fichier_XML_Sys_SetValue("Interpolation", _ConfigGraphique.chk_Graph_Interpol.ToString());
            Fichier_XML_Sys_SetValue("Etiquettes", _ConfigGraphique.chk_Graph_Etiquettes.ToString());
            Fichier_XML_Sys_SetValue("EtiquettesDetail", _ConfigGraphique.chk_Graph_EtiquettesDetail.ToString());
            Fichier_XML_Sys_SetValue("Total", _ConfigGraphique.chk_Graph_Total.ToString());
            Fichier_XML_Sys_SetValue("Groupement", _ConfigGraphique.chk_Graph_Groupement.ToString());
            Fichier_XML_Sys_SetValue("Pourcentages", _ConfigGraphique.chk_Graph_Pourcentages.ToString());
        }

        private void Fichier_XML_Lire_Graphique()
        {
            _Section = ctCstSectionGraph;
            // Missing keys give interpolation, labels and percentages true, and the other chart
            // flags false.
            _ConfigGraphique.Id_Graphique = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("IdGraphique", "0"));
            _ConfigGraphique.Axe_Abscisse.Code = Fichier_XML_Sys_GetValue("AxeAbscisse", "");
            _ConfigGraphique.Axe_Detaille.Code = Fichier_XML_Sys_GetValue("AxeDetaille", "");
            _ConfigGraphique.Mesure1 = Fichier_XML_Sys_GetValue("Mesure1", "");
            _ConfigGraphique.Mesure2 = Fichier_XML_Sys_GetValue("Mesure2", "");
            _ConfigGraphique.IgnorerAutres = bool.Parse(Fichier_XML_Sys_GetValue("IgnorerAutres", "False"));
            _ConfigGraphique.chk_Graph_Interpol = bool.Parse(Fichier_XML_Sys_GetValue("Interpolation", "True"));
            _ConfigGraphique.chk_Graph_Etiquettes = bool.Parse(Fichier_XML_Sys_GetValue("Etiquettes", "True"));
            _ConfigGraphique.chk_Graph_EtiquettesDetail = bool.Parse(Fichier_XML_Sys_GetValue("EtiquettesDetail", "False"));
            _ConfigGraphique.chk_Graph_Total = bool.Parse(Fichier_XML_Sys_GetValue("Total", "False"));
            _ConfigGraphique.chk_Graph_Groupement = bool.Parse(Fichier_XML_Sys_GetValue("Groupement", "False"));
            _ConfigGraphique.chk_Graph_Pourcentages = bool.Parse(Fichier_XML_Sys_GetValue("Pourcentages", "True"));
        }

        // Impression
        private void Fichier_XML_Ecrire_PrintSettings(
            claXMLCubePrintSettings p_PrintSettings,
            string p_secName
        )
        {
            // The section name comes from the caller, which lets the table and the chart share
            // this writer. Zoom is stored as the numeric value of the enum.
            _Section = p_secName;
            Fichier_XML_Sys_SetValue("Paysage", p_PrintSettings.Landscape.ToString());
            Fichier_XML_Sys_SetValue("PageTopMargin", p_PrintSettings.MarginTop.ToString());
            Fichier_XML_Sys_SetValue("PageBottomMargin", p_PrintSettings.MarginBottom.ToString());
            Fichier_XML_Sys_SetValue("PageLeftMargin", p_PrintSettings.MarginLeft.ToString());
            Fichier_XML_Sys_SetValue("PageRightMargin", p_PrintSettings.MarginRight.ToString());
            Fichier_XML_Sys_SetValue("Zoom", ((int)p_PrintSettings.Adjustment).ToString());
        }

        /// <summary>
        /// Reads into the properties of the object passed in; margins default to 0 and orientation
        /// to portrait.
        /// </summary>
        private void Fichier_XML_Lire_PrintSettings(
            ref claXMLCubePrintSettings p_PrintSettings,
            string p_secName
        )
        {
            ePrintAdjustment adjustment;
            _Section = p_secName;
            p_PrintSettings.Landscape = bool.Parse(Fichier_XML_Sys_GetValue("Paysage", "False"));
            p_PrintSettings.MarginTop = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("PageTopMargin", "0"));
            p_PrintSettings.MarginBottom = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("PageBottomMargin", "0"));
            p_PrintSettings.MarginLeft = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("PageLeftMargin", "0"));
            p_PrintSettings.MarginRight = (int)NumericHelper.Val(Fichier_XML_Sys_GetValue("PageRightMargin", "0"));

            // Enum.TryParse accepts both the numeric text the writer stores and member names, and
            // a number matching no declared member still parses. Text that is neither falls back
            // to default(ePrintAdjustment), the value 0.
            if (!Enum.TryParse<ePrintAdjustment>(Fichier_XML_Sys_GetValue("Zoom", "0"),
                out adjustment))
            {
                adjustment = default(ePrintAdjustment);
            }
            p_PrintSettings.Adjustment = adjustment;
        }
        /*--- CSF1 SYS ---*/
        // CSF1.1
        private void Fichier_XML_Sys_SetValue(string p_variable, string p_value)
        {
            // Writes one key in the current _Section.
            _iniFile.SetValue(_Section, p_variable, p_value);
        }

        // CSF1.3
        private void Fichier_XML_Sys_SetDataInSection(ArrayList p_data)
        {
            // Hands a whole list to the manager for the current _Section.
            _iniFile.SetDataInSection(_Section, p_data);
        }

        // CSF1.4
        private void Fichier_XML_Sys_SetTriplet(
            string p_variable,
            string p_value1,
            string p_value2
        )
        {
            // Stores two values under one key of the current _Section; the filter slots use it
            // with their index as key.
            _iniFile.SetTriplet(_Section, p_variable, p_value1, p_value2);
        }

        // CSF1.5
        private string Fichier_XML_Sys_GetValue(
           string p_variable,
           string p_defaultValue = ""
        )
        {
            // Reads one key of the current _Section, passing the default text on to the manager.
            return _iniFile.GetValue(_Section, p_variable, p_defaultValue);
        }
        // CSF1.9
        private Dictionary<string, string> Fichier_XML_Sys_GetDictionaryOfItemsInSection(string p_Section)
        {
            // Takes the section as a parameter instead of using _Section, so calling it does not
            // depend on or change the current section.
            return _iniFile.GetDictionaryOfItemsInSection(p_Section);
        }
        // CSF1.10
        private ArrayList Fichier_XML_Sys_GetKeysInSection()
        {
            // Returns the keys of the current _Section as the manager lists them.
            return _iniFile.GetKeysInSection(_Section);
        }
        // CSF1.11
        private ArrayList Fichier_XML_Sys_GetDataInSection()
        {
            // Returns the list the manager holds for the current _Section.
            return _iniFile.GetDataInSection(_Section);
        }
        // CSF1.12
        private string[] Fichier_XML_Sys_GetTriplet(string p_variable)
        {
            // Returns the manager's pair of values for a key of the current _Section; the filter
            // reader expects at least two entries.
            return _iniFile.GetTriplet(_Section, p_variable);
        }
    }
}
