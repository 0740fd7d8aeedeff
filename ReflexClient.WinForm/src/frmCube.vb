Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports REFLEX_Tools.Ihm
Imports ReflexClient.ControleUser
Imports ReflexClient.Export
Imports ReflexClient.Languages
Imports CalreVo.Kernel
Imports ReflexCube
Imports System.Threading
Imports ReflexClient.AppLayer.Constantes
Imports REFLEX_Tools
Imports ReflexClient.AppLayer.BaseClient
Imports System.Windows.Forms
Imports CalreVo.Controls
Imports REFLEX_Tools.Ipc
Imports ReflexClient.Parameters
Imports REFLEX_Tools.Wpf
Imports CalreVo

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  Ne la modifiez pas à l'aide de l'éditeur de code.
    Private components As System.ComponentModel.IContainer

    Public WithEvents lbl_Disponible As System.Windows.Forms.Label
    Public WithEvents lbl_Ligne As System.Windows.Forms.Label
    Public WithEvents lbl_Colonne As System.Windows.Forms.Label
    Public WithEvents grp_FiltreDates As System.Windows.Forms.GroupBox
    Public WithEvents grp_FiltreRestriction As System.Windows.Forms.GroupBox
    Public WithEvents grp_RefDates As System.Windows.Forms.GroupBox
    Public WithEvents grp_Commande As System.Windows.Forms.GroupBox
    Public WithEvents grp_Devis As System.Windows.Forms.GroupBox
    Friend WithEvents pnl_AnneeRef As System.Windows.Forms.Panel
    Friend WithEvents grp_Graph_Valeurs As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Graph_IgnorerAutres As System.Windows.Forms.CheckBox
    Friend WithEvents pan_Container_R As System.Windows.Forms.Panel
    Friend WithEvents pan_container_C As System.Windows.Forms.Panel
    Friend WithEvents tvw_Graph As CalreVo.Controls.VSTreeView
    Friend WithEvents txt_Graph_Selection As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents cbo_Graph_Detaille As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Graph_Mesure2 As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Graph_Abscisse As CalreVo.Controls.VSComboBox
    ''' <summary>
    ''' ItemCheck is raised before the item's check state changes, so a handler must read
    ''' e.NewValue, not GetItemChecked, to see the new state.
    ''' </summary>
    Friend WithEvents chklis_Graph_Mesure As System.Windows.Forms.CheckedListBox
    Friend WithEvents lin_Graph_Mesure As CalreVo.Controls.VSLine
    Friend WithEvents lbl_GraphicOptions As System.Windows.Forms.Label
    Friend WithEvents lbl_GraphicValeurs As System.Windows.Forms.Label
    Friend WithEvents pan_Graph_Buttons As System.Windows.Forms.Panel
    Friend WithEvents VsLine2 As CalreVo.Controls.VSLine
    ''' <summary>
    ''' The button part raises ButtonClick, and each entry in the drop-down raises its own Click.
    ''' Handling only one of them leaves the other part inert.
    ''' </summary>
    Friend WithEvents btn_ts_Actions_ExportTableur As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnu_TableauExterneImporter As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This split button has the same behaviour as the export one: ButtonClick for the main part,
    ''' and item Click events for Importer and Ouvrir.
    ''' </summary>
    Friend WithEvents btn_ts_Actions_Externe As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btn_ts_Actions_Externe_Importer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ts_Actions_Externe_Ouvrir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sep_TableauExterne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_TableauExterneOuvrir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_Graph_Groupement As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Graph_Pourcentages As System.Windows.Forms.CheckBox
    Friend WithEvents grp_Affretement As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Aff_Definitif As System.Windows.Forms.CheckBox
    Friend WithEvents bar_Status_Id As System.Windows.Forms.ToolStripStatusLabel

    '==========================
    '= Attributs d'instances  =
    '==========================

    '= VARIABLES DESCRIPTIVES =

    ' Contexte d'utilisation du cube
    Public _Contexte_TypeCube As eTypeCube

    ' Pour savoir si le CUBE (tableaux/graphiques) s'active depuis la fiche societe

    ' Identité societe



    '= APPLICATION/MODULES =

    ' Settings SaaS
    Private _oBag As claBag

    ' Moteur de langues
    Private _oLocal As ClaLocalisation

    ' Accès à la base de données métier (lecture-seule)
    Private _oBaseCliente As ClaAppLayer
    Private _oUser As claWinUser

    ''' <summary>
    ''' Typed as the abstract base, so any derived cube application can be assigned here, and only
    ''' members declared on the base are reachable without a cast.
    ''' </summary>
    Public _App_Cube As claAppCubeAbstract
    Private _WinBox As claWinBox
    Private _WinPrint As claWinPrint

    '= DATASETS =

    ' Dataset Principal [contient 1 dataTable par Axe]

    ' DataTable : Les Catégories affectées au Cube
    Public _dt_CatGroupe As dsCubeSchema.dtCubeGroupeDataTable
    ''' <summary>
    ''' The same typed table as _dt_CatDispo, so both share one column layout.
    ''' </summary>
    Public _dt_CatRef As dsCubeConfig.dtCubeCategorieDataTable
    Public _dt_CatDispo As dsCubeConfig.dtCubeCategorieDataTable

    ' Tableaux des Catégories-enfants affectées au Cube
    Public _tab_CatEnfant() As dsCubeConfig.dtCubeCategorieRow

    ' DataTables des Mesures affectées au Cube
    Public _dt_MesureRef As dsCubeConfig.dtCubeMesureDataTable
    ' DataTable des 2 ou 3 mesures utilisées pour TOTAUX/TAUX MARGE/TAUX AVANCEMENT ...
    Public _dt_MesureSelect As dsCubeConfig.dtCubeMesureSelectDataTable
    ''' <summary>
    ''' This has the same typed layout as _dt_MesureSelect, so rows can be imported from one table
    ''' into the other.
    ''' </summary>
    Public _dt_MesureSelectFull As dsCubeConfig.dtCubeMesureSelectDataTable


    ' DataTable de l'Axe TEMPOREL AFFECTE au CUBE
    Public _dt_AxeTemporel As dsCubeConfig.dtCubeAxeTemporelDataTable
    ' DataTable des Filtres de Période
    Public _dt_Zoom As dsCubeConfig.dtCubeZoomDataTable
    ''' <summary>
    ''' A DataView does not copy rows. Sorting or filtering it leaves the underlying table's order
    ''' intact, while edits made through it change that table.
    ''' </summary>
    Public _dv_Zoom As DataView

    ' Dictionnaire des cubes en cours de décomposition

    ' Utilisé dans le cas d'appels depuis la fiche societe
    Private _frmAttente As frmSynchro

    '= CONTROLS D'IHM =
    'Contrôles Personnalisés
    Private WithEvents _AxeCol As CtlPanelAxeCube
    ''' <summary>
    ''' This has the same control type as _AxeCol. One handler whose Handles clause lists both
    ''' fields serves rows and columns alike and can tell them apart by sender.
    ''' </summary>
    Private WithEvents _AxeRow As CtlPanelAxeCube
    Private WithEvents flp_Graph_Buttons As CtlPanelButtonsStrips

    '= DEBUG =

    '= PARAMETRES du / depuis / vers le CUBE =

    ' Index de Niveau du cube (Début 1) - Soit : _LevelIndex_MesuresCalculees_Report = _dt_AxeTemp.N1 + 1
    ' Utilisé (via GetCellDimension()) pour identifier, lors du Calcul des Mesures, le Niveau où la 1ère cellule de TOTAL GENERAL doit être affichée lorsque l'utilisateur sélectionne le fameux bouton TOTAL.
    ' ##### ATTENTION ! #####
    ' OBLIGATOIREMENT EGAL à ReflexCube.VSCube._LevelIndex_MesuresCalculees_Report

    ' Configuration du format de chacune des dimensions 1 par ligne (24) et 1 par colonne (24)

    'ReflexCube Col, Index de l'élément à utilisé pour le tri des Lignes.
    Public _RowSortValue As ArrayList


    ''' <summary>
    ''' Variable utilisée pour s'assurer que la sélection d'une mesure 1 ou 2 dans la listvox du graphic charge la mesure 2 ou 1 correspondantes
    ''' </summary>
    Private _dic_GraphGroup As dicGraphGroupCube
    Private _dic_Graph As dicGraphCube

    ''' <summary>
    ''' This is kept apart from _ToolTip because delays and active state are set per ToolTip
    ''' instance, so chart tips can be tuned or cleared without touching other controls.
    ''' </summary>
    Private _Graph_ToolTip As ToolTip

    ' TRUE  : Existe au moins une catégorie dans le panel de restitution des objets du cube.
    ' FALSE : Il N'en existe aucun.
    Public _flag_Calcul_Existe_Categorie_Mesures As Boolean

    '_flag_Calcul_Existe_Mesure_Externe : Indicateur informant du fait que la structure de l'objet Cube a été importée depuis un fichier Tableur Externe
    ' TRUE  : Existe au moins une catégorie dans le panel de restitution des objets du cube.
    ' FALSE : Le Cube est basé sur la structure "Classique" des Cubes (ou Tableaux) Reflex, c'est-à-dire il est défini à partir des Catégories, Mesures et Axes Temporels
    Private _flag_Calcul_Existe_Mesure_Externe As Boolean


    ''' <summary>
    ''' There is one flag per total level (R0, R1 and report), matching the three
    ''' _Msg_Sum_..._NOT_Visible strings below.
    ''' </summary>
    Public _flag_Calcul_Forcer_Sum_R0 As Boolean
    Public _flag_Calcul_Forcer_Sum_R1 As Boolean
    Public _flag_Calcul_Forcer_Sum_R_Report As Boolean

    Private _Settings_Section_MenuContextuel As String


    '= FORMULAIRE VERROUILLE ?
    Private _Jeton_GelFormulaire As eJetonGelFormulaire

    '= Gestion du Clic 'OK' sur la liste déroulante lors du cliquer/déposer dans le TVW_DISPONIBLE

    ' Defini le 1er noeud sélectionné lors d'un clic dans le tvw_Graph
    Private _tvw_Graph_DefaultNode As TreeNode

    ' tooltip

    ' Variable servant à conserver les coordonnées du point de dépôt [Mesure2 ou Axe vers Zone Abscisse] de la Souris pour déterminer l'emplacement où va s'enclencher le déroulement de la valeur minimale du champ de Saisie

    ' Message de confirmation de test de syntaxe d'une formule

    Private _iChart As IChartCube
    ''' <summary>
    ''' A Stopwatch counts only between Start and Stop, and Elapsed keeps adding across runs unless
    ''' Reset or Restart is called.
    ''' </summary>
    Private _Chrono As Stopwatch

    Private _DragObjectName As String

    Private _CellClic As VSCubeCell
    Private _HeaderBoxClic As VSCubeHeaderBox
    Private _RowHeaderClic As VSCubeHeader
    Private _ColumnHeaderClic As VSCubeHeader


    '= INDEX DES TVWs =
    Private Const _cIndex_Tvw_Reduit As Int16 = 0 ' A NE PAS CONFONDRE AVEC LE TVW_GRAPH
    ''' <summary>
    ''' These are Int16 constants, which widen to Integer implicitly and can be passed wherever an
    ''' Integer index is expected.
    ''' </summary>
    Private Const _cIndex_Tvw_Deploye As Int16 = 1 ' A NE PAS CONFONDRE AVEC LE TVW_RESULTAT

    ' Nombre max de filtres pour le Cube
    Public Const _ctMaxFiltre As Integer = 9

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so the event can be raised even when
    ''' the form is not opened from a document list.
    ''' </summary>
    Public Event Recharger_Liste_Documents As Recharger_Liste_DocumentsEventHandler

    ''' <summary>
    ''' Being Shared, this holds one value for the whole application rather than one per form. Any
    ''' form it refers to stays reachable until the field is cleared.
    ''' </summary>
    Private Shared s_DefInstance As frmCube


End Class
