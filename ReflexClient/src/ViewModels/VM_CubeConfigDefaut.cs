/*
 * Sets up a cube viewer for one cube type and opens stored cube documents into it. The constructor
 * asks the cube provider for reference tables of groups, categories, measures and time axes.
 * Action_Ouvrir_Cube then resets the working construction, reads the stored document, replays its
 * saved settings against those reference tables, and loads the data to build the cube. The
 * reference tables are shared state that the reset and the check steps copy from or test against,
 * so they must be filled before any document is opened. Failures are shown in message boxes and
 * reported as false returns, not as exceptions.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Windows;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Controles.Cube;
using ReflexClient.Fenetres;
using ReflexClient.Models;


using ReflexCube;
#endregion

namespace ReflexClient.ViewModels
{

  /// <summary>
  /// VM pour les cubes (options spécifiques aux chaque type de cube)
  /// </summary>
  public partial class VM_Cube : ViewModelBase
  {
    #region Constructeurs

    /// <summary>
    /// Constructeur
    /// </summary>
    /// <param name="p_oBag">Contexte de l'application</param>
    /// <param name="p_oBaseCliente">Contexte Base courante (pour la couche application)</param>
    /// <param name="p_TypeCube">Type de l'objet à instancier (Mensuel, XLS, ...)</param>
    public VM_Cube(claBag             p_oBag, 
                    ClaAppLayer        p_oBaseCliente, 
                    eTypeCube          p_TypeCube) : base(p_oBag,  p_oBaseCliente)
    {
      _TypeCube    = p_TypeCube;
      _oCube       = new vswCube();
      // The document layer is bound to the cube domain, and the cube type, cast to a byte, selects
      // the document subtype.
      _App_Doc     = new claAppXmldoc(_oBag, eDomaineDoc.Cube, (Byte)_TypeCube);
      // The provider may return no cube. In that case the constructor stops here, and the same
      // happens below when the user's environment is not defined; the reference tables then stay
      // null and every later step that reads them cannot work.
      _App_Cube    = ReflexCube.claAppCubeProvider.NewCube(_oBag, _TypeCube, false, _isDevelopper);
      if (_App_Cube == null) return;
      // onglet config
      if (!_oBag.UserInfo.Environnement_Defini) return;
      //
      if (_oBaseCliente.Type_Base_Consolidation != eTypeBaseConsolidation.AUCUNE)            
        _App_Cube.Initialiser_Contexte_Consolidation();
      //
      _dt_CatGroupe   = _App_Cube.Get_table_Groupe();
      // These reference tables come from the provider once, per view model. Construction_RAZ and
      // the configuration checks always read these instances and never fetch them again.
      _dt_CatRef      = _App_Cube.Get_table_Categorie();
      _dt_MesureRef   = _App_Cube.Get_table_Mesure(true);
      _dt_AxeTemporel = _App_Cube.Get_table_AxeTemporel();
      _tab_CatEnfant  = (dsCubeConfig.dtCubeCategorieRow[])_dt_CatRef.Select("");
      setBackParameters();
    }

    #endregion


    #region Attributs

    //
    public  System.Data.DataSet                           ds_Cube = new System.Data.DataSet();
    //
    public  dsCubeSchema.dtCubeGroupeDataTable            _dt_CatGroupe;
    public  dsCubeConfig.dtCubeCategorieDataTable         _dt_CatRef   ;
    /// <summary>
    /// This is the working list of available categories. Construction_RAZ rebuilds it from
    /// _dt_CatRef on every reset.
    /// </summary>
    public  dsCubeConfig.dtCubeCategorieDataTable         _dt_CatDispo ;
    public  dsCubeConfig.dtCubeCategorieRow[]             _tab_CatEnfant;
    public  dsCubeConfig.dtCubeMesureDataTable            _dt_MesureRef  ;
    public  dsCubeConfig.dtCubeMesureSelectDataTable      _dt_MesureSelect;
    /// <summary>
    /// Construction_RAZ sets this to null.
    /// </summary>
    public  dsCubeConfig.dtCubeMesureSelectDataTable      _dt_MesureSelectFull;
    public  dsCubeConfig.dtCubeAxeTemporelDataTable       _dt_AxeTemporel;
    public  dsCubeConfig.dtCubeZoomDataTable              _dt_Zoom;
    public  DataView                                      _dv_Zoom;
    //
    private Boolean                               _isLoaded_Cube = false;
    /// <summary>
    /// This is the cube control. Construction_RAZ clears it and the Cube property exposes it.
    /// </summary>
    private vswCube                               _oCube;
    private eTypeCube                             _TypeCube;
    private Boolean                               _isDevelopper = false;
    /// <summary>
    /// This is the provider-specific cube logic. It holds the cube title, the default measure and
    /// time-axis names, and the fiscal start month used for category labels.
    /// </summary>
    private claAppCubeAbstract                    _App_Cube;
    private DateTimeFormatInfo                    _oDateFormat;
    private Boolean                               _flag_Interne_1;
    private Boolean                               _flag_Interne_2;
    private Boolean                               _flag_Interne_3;
    //
    private Dictionary<eCubeStyleMesure, VSCubeFormat> _dic_StyleMesure;

    /// <summary>
    /// These flags are public so that other parts of the view model can read them. Here they start
    /// as false.
    /// </summary>
    public Boolean                                _flag_Calcul_Existe_Categorie_Mesures = false;
    private Boolean                               _flag_Travail_Affecter_Axes_Derniers = false;
    public Boolean                                _flag_Calcul_Forcer_Sum_R0 = false;
    public Boolean                                _flag_Calcul_Forcer_Sum_R1 = false;
    public Boolean                                _flag_Calcul_Forcer_Sum_R_Report = false;
    // Niveau des mesures calculées de la colonne de total du rapport (-1 : aucun)
    private int                                   _LevelIndex_MesuresCalculees_Report = -1;
    // Une mesure sélectionnée vient d'un magasin externe
    private Boolean                               _flag_Calcul_Existe_Mesure_Externe = false;
    // Les mesures externes sont fusionnées au cube
    private Boolean                               _flag_Calcul_Fusionner_Magasin_Externe = false;
    // Détail des filtres du cube, affiché dans la barre d'état
    private string                                _Texte_Statut = "";
    // Séparateurs des nombres (milliers, décimales) et format numérique des cellules exportées
    private string                                _Export_SepMilliers = "";
    private string                                _Export_PointDecimal = "";
    private string                                _Export_FormatNombre = "";
    // Libellé de la mesure affichée, message de la dernière lecture en échec, dernière requête construite
    private string                                mstrTableauMesureEnCours = "";
    private string                                _lastLoadError = "";
    private string                                _lastExtractorRequest = "";

    //
    protected claAppXmldoc                        _App_Doc         ;
    protected claAppListeParamRoot                _App_ListeParam  ;
    protected IAppListeParam                      _iAppListeParam  ;
    protected dsXmldoc0                           _ds_DetailDoc    ;
    protected dsXmldoc0.crmd_xmldocRow            row_DetailDoc    ;
    protected modelCube                           _Model           ;

    /// <summary>
    /// Stocke les classes de certaines méthodes
    /// </summary>
    private dicTypeExportFichier                                   _dic_TypeExportFichier;

    private const int _mgc_CMD_DEPLIE               = 0x4;
    private const string _mgc_STR_DOC               = "DOCUMENT";
    private const string _mgc_STR_TABLEAU           = "TABLEAU";
    private const string _mgc_STR_SELECTION         = "SELECTION";
    private const string _mgc_STR_GRAPHIQUE         = "GRAPHIQUE";
    private const string _mgc_STR_CONFIGURATION     = "CONFIGURATION";
    private const string _mgc_STR_CATEGORIES        = "CATEGORIES";
    private const string _mgc_STR_MESURES           = "MESURES";
    private const string _mgc_STR_MESURESSELECT     = "MESURESSELECT";
    private const string _mgc_STR_TABLEAU_IMP       = "TABLEAU_IMP";
    private const string _mgc_STR_GRAPHIQUE_IMP     = "GRAPHIQUE_IMP";
    private const int    _mgc_NB_MAX                = 9;



    private string _txt_Id_Doc_SOA = "";
    private string _txt_Serial_Doc_SOA = "";
    private string _txt_Nom_Doc_SOA = "";
    private string _txt_Nom_Fichier_Serveur = "";

    /// <summary>
    /// This maps a tab name to a flag. It starts empty.
    /// </summary>
    private Dictionary<String, Boolean>                _dic_onglet_defaut = new Dictionary<String, Boolean>();
    private int                                      _current_tab_index = -1 ;        
    private string                                   _current_document_printing_xls_oxml = "" ;
    private string                                   _current_document_printing_printer = "" ;
    private string                                   _current_document_printing_pdf = "" ;
    private string                                   _current_document_printing_png = "" ;

    /// <summary>
    /// This starts at 1, while _current_tab_index starts at -1.
    /// </summary>
    private int                                      _current_tab_id_cmd_depliee = 1 ;

    #endregion

    #region Initialiser les données
    /// <summary>
    /// Instancier les données à afficher
    /// </summary>
    public void Charger_vue()
    {
     

    }

    /// <summary>
    /// Each call replaces _ds_DetailDoc with a new, empty document dataset. The open path fills
    /// that dataset, so it has to exist before Action_Ouvrir_Cube runs.
    /// </summary>
    public void Initialiser()
    {
      _ds_DetailDoc = new dsXmldoc0();

      _ds_DetailDoc.crmd_xmldoc.IdentifyColumns();
      _ds_DetailDoc.crmd_xmldoc_part.IdentifyColumns();

    }
    #endregion

    #region IDataBinding Implementation

    public vswCube Cube
    {
      get
      {
        return _oCube;
      }
      // This is a plain assignment with no change notification, unlike Model.
      set
      {
        _oCube = value;
      }
    }
    /// <summary>
    /// Propriété Model du ViewModel
    /// </summary>
    public modelCube Model
    {
      get
      {
        return _Model;
      }
      set
      {
        // This goes through the base class SetProperty helper rather than a direct field write.
        SetProperty(ref _Model, value);
      }
    }

    #endregion

    #region Action (réponse à un événement de la vue)

    /// <summary>
    /// Ouvrir un fichier CUBE
    /// </summary>
    /// <param name="p_id_Xmldoc">Pk du fichier à ouvrir</param>
    /// <returns>True si le fichier est ouvert</returns>
    public Boolean Action_Ouvrir_Cube(Int32 p_id_Xmldoc)
    {
      // initialisation des propriétés
      Model = new modelCube(_TypeCube) ;
      // The reset writes into Model.Doc, so it must come after the new model is created. It also
      // runs before the file is read, so the document's settings are applied to an empty
      // construction.
      Construction_RAZ();
      // Lecture du fichier Xml
      if (!F_Action_Ouvrir_Fichier_Edition(p_id_Xmldoc))
        return false;
      
      // Charger des données dans le cube
      if( !Requete_SQL_Et_Fichier())
        return false;
      return true;
    }

    /// <summary>
    /// Clears every period filter of the table view. Year, quarter, month, week and day bounds
    /// become empty strings. Both date bounds and the reference date fall back to
    /// Constantes.ctDATE_MIN. The period count returns to 1 with its selector at -1, and the forced
    /// reference year is switched off and set back to 0.
    /// </summary>
    private void Action_RAZ_FiltreTableau()
    {
      // RAZ filtre tableau
      Model.Doc.Tableau.txt_FiltreAnneeDeb       = "";
      Model.Doc.Tableau.txt_FiltreAnneeFin       = "";
      Model.Doc.Tableau.txt_FiltreTrimestreDeb   = "";
      Model.Doc.Tableau.txt_FiltreTrimestreFin   = "";
      Model.Doc.Tableau.txt_FiltreMoisDeb        = "";
      Model.Doc.Tableau.txt_FiltreMoisFin        = "";
      Model.Doc.Tableau.txt_FiltreSemDeb         = "";
      Model.Doc.Tableau.txt_FiltreSemFin         = "";
      Model.Doc.Tableau.txt_FiltreJourDeb        = "";
      Model.Doc.Tableau.txt_FiltreJourFin        = "";
      Model.Doc.Tableau.dat_FiltreDateDu         = Constantes.ctDATE_MIN;
      Model.Doc.Tableau.dat_FiltreDateAu         = Constantes.ctDATE_MIN;
      Model.Doc.Tableau.chk_FiltreNbPeriodes     = false;
      Model.Doc.Tableau.upd_FiltreNbPeriodes     = 1;
      Model.Doc.Tableau.cbo_FiltreNbPeriodes     = -1;
      Model.Doc.Tableau.chk_FiltrePeriodeEnCours = false;

      // config année de référence
      Model.Doc.ConfigTableau.AnneeRef_Forcee    = false;
      Model.Doc.ConfigTableau.AnneeRef           = 0;

      // config année en cours
      Model.Doc.Tableau.chk_AnneeACeJour         = false;
      Model.Doc.Tableau.chk_AnneeACeJourAuto     = false;
      Model.Doc.Tableau.dat_AnneeACeJour         = Constantes.ctDATE_MIN;
    }


    #endregion

    #region Méthodes Locales

    /// <summary>
    /// Remettre à vide la construction : cube vidé, catégories toutes disponibles, aucune mesure sélectionnée,
    /// totaux du rapport et limites de lignes retirés, première mesure par défaut
    /// </summary>
    private void Construction_RAZ()
    {
      // The cube control is emptied first, so no data from a previous document remains displayed.
      _oCube.Clear();
      _dt_CatDispo = new dsCubeConfig.dtCubeCategorieDataTable();
      _dt_CatDispo.TableName = "_dt_CatDispo";
      // ImportRow copies each reference row into the new table, so later edits to available
      // categories leave _dt_CatRef untouched.
      foreach (DataRow row in _dt_CatRef.Rows)
        _dt_CatDispo.ImportRow(row);
      _dt_MesureSelect = new dsCubeConfig.dtCubeMesureSelectDataTable();
      // The full selection is set to null rather than to an empty table.
      _dt_MesureSelectFull = null;

      Model.Doc.Tableau.chk_Sum_C_Report = false;
      Model.Doc.Tableau.chk_Cum_C_Report = false;
      Model.Doc.Tableau.chk_Sum_R_Report = false;

      Model.Doc.ConfigTableau.Classement = false;
      Model.Doc.ConfigTableau.LimiterLignes = false;
      // Each of the three row-limit levels is switched off and gets a default of 50 rows.
      Model.Doc.ConfigTableau.Limite_NbLignes = 50;
      Model.Doc.ConfigTableau.DecomposerAutres = false;
      Model.Doc.ConfigTableau.LimiterLignes_1 = false;
      Model.Doc.ConfigTableau.Limite_NbLignes_1 = 50;
      Model.Doc.ConfigTableau.DecomposerAutres_1 = false;
      Model.Doc.ConfigTableau.LimiterLignes_2 = false;
      Model.Doc.ConfigTableau.Limite_NbLignes_2 = 50;
      // This reads row 0 of the reference measures, so at least one reference measure must exist.
      // For example, if that row's field name is "M1", then "M1" becomes the default measure until
      // a document overrides it.
      Model.Doc.ConfigTableau.DefaultMeasure = _dt_MesureRef[0].FieldName;
    }

    /// <summary>
    /// Ouvrir le fichier sélectionné
    /// </summary>
    /// <param name="p_id_Xmldoc">IdFichier</param>
    /// <returns>True si le fichier est ouvert</returns>
    private Boolean F_Action_Ouvrir_Fichier_Edition(Int32 p_id_Xmldoc)
    {
      eModeSaisie eModeSaisie = eModeSaisie.LectureSeule;
      // The document is put in read-only entry mode before anything is read.
      Changer_ModeSaisie(eModeSaisie);
      // If the fill fails, the document layer's own error text is shown. A fill that succeeds but
      // returns no row gets a separate, localized message.
      Boolean isRempli = _App_Doc.Fill_Detail_Document(_ds_DetailDoc, p_id_Xmldoc);
      if (!isRempli)
      {
        Model_est_Charge = false;
        MessageBox_Show(_App_Doc.ErrorMsg, _App_Cube.Info.TitreCube, MessageBoxImage.Stop);
        return false;
      }

      if (_ds_DetailDoc.crmd_xmldoc.Rows.Count == 0)
      {
        Model_est_Charge = false;
        MessageBox_Show(Language.Cube_UI_ErreurOuvertureDoc, _App_Cube.Info.TitreCube, MessageBoxImage.Stop);
        return false;
      }

      // Only the first document row is used.
      row_DetailDoc = _ds_DetailDoc.crmd_xmldoc[0];
      // contrôle si le cube est configuré
      if (!ControlLayoutAndOrChargerMoCube())
      {
        Model_est_Charge = false;
        return false;
      }
      Model.Doc.Id_Doc = row_DetailDoc.id_xmldoc;
      Model.Doc.Nom_Doc = row_DetailDoc.lib_xmldoc;
      Model.Doc.Version_Fichier = row_DetailDoc.version;
      Model.Doc.Serial_Data = row_DetailDoc.serial_data;
      Model.Doc.Version_data = row_DetailDoc.version_data;
      // The typed accessor cannot return a DBNull value, so the column is first tested through its
      // name. A null update date becomes DateTime.MinValue.
      if (Convert.IsDBNull(row_DetailDoc[_ds_DetailDoc.crmd_xmldoc.date_maj_dataColumn.ColumnName]))
      {
        Model.Doc.Date_maj_data = DateTime.MinValue;
      }
      else
      {
        Model.Doc.Date_maj_data = row_DetailDoc.date_maj_data;
      }
      // A serialized document that cannot be read shows a localized text followed by the exception
      // message, and stops the open before any tab configuration is applied.
      try
      {
        Model.Doc.XmlManager.Deserialiser(row_DetailDoc.serial);
      }
      catch (Exception ex)
      {
        {
          var withBlock = _oLocal;
          string msg = withBlock.GetText(Asy.IdRes, "Impossible de désérialiser le fichier.", "UIvm_Cube", Array.Empty<string>()) + Environment.NewLine + ex.Message;
          MessageBox_Show(msg, _App_Cube.Info.TitreCube, MessageBoxImage.Error);
        }
        return false;
      }
      // The XML is first turned into document settings, and only then checked against the cube's
      // reference tables.
      Model.Doc.Fichier_XML_Lire();
      // This runs only after full deserialization, because every check step compares the
      // document's settings with the reference tables.
      Onglets_Config();
      return true;
    }

    

    /// <summary>
    /// Affecter les config des onglets
    /// </summary>
    private void Onglets_Config()
    {
      // le cube est désérialisé avec les catégories dans l'ordre. 
      // Reprendre le nb de niveau de titre
      Categorie_Existe_Reprendre_Config();
      // 
      Pfl_RenseignerCategoriesCalculees();
      //
      Mesures_Controler_Config();
      // 
      Pfl_CorrigerGraphiqueMesureActuelle();

      // Mesure_Calcul
      Mesure_Remplacer_MotsCles_Tables();
    }

    /// <summary>
    /// Mettre à jour les libellés des catégories selon le mois de début d'exercice
    /// </summary>
    public void Cube_Basculer_Noms_Annee_Exercice()
    {
      // Nothing happens when the document's fiscal start month equals the one the cube already
      // uses. Otherwise the cube takes the new month before the labels are rebuilt, so
      // Get_Libelle_Categorie works from the new month.
      if (_App_Cube.Exercice_Mois == Model.Doc.ConfigTableau.Exercice_Mois) return;
      _App_Cube.Exercice_Mois = Model.Doc.ConfigTableau.Exercice_Mois;
      //
      foreach (dsCubeConfig.dtCubeCategorieRow rowCat in _dt_CatRef.Rows)
      {
        if (rowCat.FieldName.StartsWith(""))
          rowCat.LongName = _App_Cube.Get_Libelle_Categorie(rowCat.FieldName);
      }
      //
      foreach (dsCubeConfig.dtCubeCategorieRow rowCat in _dt_CatDispo.Rows)
      {
        if (rowCat.FieldName.StartsWith(""))
          rowCat.LongName = _App_Cube.Get_Libelle_Categorie(rowCat.FieldName);
      }
      // Measure keyword replacement runs again after the labels change, the same way it ends
      // Onglets_Config.
      Mesure_Remplacer_MotsCles_Tables();
    }

    /// <summary>
    /// Contrôler les mesures et l'axe temporel du fichier CUBE déserialisé
    /// </summary>
    private void Mesures_Controler_Config()
    {
      // mesure de scoring
      if (!_dt_MesureSelect.Exists_CubeName(Model.Doc.ConfigTableau.ScoreMeasure))
        Model.Doc.ConfigTableau.ScoreMeasure = "";
      // mesure par défaut
      if (!_dt_MesureRef.Rows.Contains(Model.Doc.ConfigTableau.DefaultMeasure))
      {
        String titre        = _oLocal.GetText(Asy.IdRes, "", "", Array.Empty<string>());
        String mesureDoc    = Model.Doc.ConfigTableau.DefaultMeasure;
        String mesureDefaut = _App_Cube.Get_Libelle_Mesure(_App_Cube.Info.Def_Measure_FieldName);
        String msg          = _oLocal.GetText(Asy.IdRes, "", "", new string[] { mesureDoc, mesureDefaut });
        MessageBox_Show(msg, titre, MessageBoxImage.Exclamation);
        Model.Doc.ConfigTableau.DefaultMeasure = _App_Cube.Info.Def_Measure_FieldName;
      }
      // axe temporel
      if (!_dt_AxeTemporel.Rows.Contains(Model.Doc.ConfigTableau.AxeTemporelName))
        Model.Doc.ConfigTableau.AxeTemporelName = _App_Cube.Info.Def_Time_FieldName;
    }

    /// <summary>
    /// Charger les données et construire le cube
    /// </summary>
    /// <returns>True si le cube est construit</returns>
    private Boolean Requete_SQL_Et_Fichier()
    {
      // The measure list is prepared before the standard SQL request runs, because the load uses
      // it.
      Mesure_Preparer_Liste();
      if (!Cube_Charger_Dataset_Donnees(eDemandeRequeteSQL.Standard))
      {
        // A load failure shows the text kept in _lastLoadError under the cube title. A build
        // failure returns false without showing a message here.
        MessageBox_Show(_lastLoadError, _App_Cube.Info.TitreCube, MessageBoxImage.Error);
        return false;
      }
      if (!Cube_Build())
        return false;
      return true;
    }

    /// <summary>
    /// Reprendre les configs de la categories du fichier CUBE déserialisé
    /// </summary>
    private void Categorie_Existe_Reprendre_Config()
    {
      var rowCat         = default(dsCubeConfig.dtCubeCategorieRow);
      // The document's category dictionary maps a category name to its saved title-display level,
      // stored as text.
      var dicCategories  = Model.Doc.tab_cat;
      //
      foreach (KeyValuePair<String, String> kvt in dicCategories)
      {
        // The lookup uses the primary key of the reference category table. Names that no longer
        // exist in the cube are skipped silently.
        rowCat = (dsCubeConfig.dtCubeCategorieRow)_dt_CatRef.Rows.Find(kvt.Key);
        if (rowCat != null)
        {
          // le nom de la categorie existe dans le cube
          byte b = 0;
          // Values that are not numbers, or that fall outside 0 to 255, become 0. For example, "2"
          // gives 2, while "300" and "abc" both give 0.
          if (!Byte.TryParse(kvt.Value, out b)) b = 0;
          rowCat.TitleDisplay = b;
        }
      }
    }

    #endregion
  }

}
