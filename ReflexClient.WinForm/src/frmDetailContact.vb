' Declares, without any methods, the controls and state for one part of a designer-generated
' partial Form class. The WithEvents controls make up an Rdv section: a grid, a toolstrip with
' new, modify and delete buttons, a panel with two check boxes and two combo boxes, plus matching
' menu and context-menu items. The other fields hold typed and untyped datasets, data views,
' application-layer objects and window helpers, all Nothing until assigned elsewhere, with a few
' left Public so other code can set them.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Controls
Imports CalreVo.Kernel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailContact
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on these controls attach automatically when a field is
    ''' assigned, and detach from the old control when the field is replaced.
    ''' </summary>
    Friend WithEvents ts_btn_ListeRdv As System.Windows.Forms.ToolStripButton
    Friend WithEvents gri_ListeRdv As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Rdv As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Rdv_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Rdv_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Rdv_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Rdv_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pan_Rdv As System.Windows.Forms.Panel
    Friend WithEvents cbo_RdvFamRdv As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_FiltreRdv_Passe As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreRdv_Mes As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_RdvOrganisateur As CalreVo.Controls.VSComboBox
    Friend WithEvents mnut_Rdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ts_Outils_Rdv_Nouveau_Rapide As System.Windows.Forms.ToolStripButton
    Friend WithEvents popr_ts_ListeRdv As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerRdv As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Shared, so one value is seen by every instance of the form.
    ''' </summary>
    Private Shared s_DefInstance As frmDetailContact

    ''' <summary>
    ''' Public, so code outside the form can read or replace these datasets directly.
    ''' </summary>
    Public ds_ListeContact As dsContact1
    Public ds_ListeSociete As dsSociete1

    Private _oBag As claBag
    Private ds_DetailContact As dsContact0
    Private ds_ListeOpport As dsOpport1
    Private ds_ListeRdv As DataSet
    ''' <summary>
    ''' A DataView sorts and filters the rows of its table without copying them.
    ''' </summary>
    Private dv_ListeOpport As DataView
    Private dv_ListeRdv As DataView
    Private dt_Telephone As DataTable
    Private row_DetailContact As dsContact0.crmd_contactRow
    Private _App_Societe As claAppSociete
    Private _App_Etablis As claAppEtablis
    Private _App_Contact As claAppContact
    Private _App_Opport As claAppOpport
    Private _App_Rdv As claAppRdv

    Private _ElementSociete As claElementSociete
    Private _ModeSaisie As eModeSaisie

    Private _WinPrint As claWinPrint
    Private _WinBox As claWinBox
    Private _WinMemo As claWinMemo
    Private _WinMeta As claWinMeta

    Private _oXmldoc_Rdv As claXMLListeParamRdv
    Private _App_ListeParam_Rdv As claAppListeParamRdv
    Private dt_ChampRef_Rdv As dsListeConfig.dtListeChampDataTable

    Private _oLocal As ClaLocalisation
    Private _oBaseCliente As ClaAppLayer

    Public _oUser As claWinUser

    Public _oProfil As claAppProfil
    Public _oCache As claAppCache
    Public _oNavigation As claNavigation

    ' Moteur de combobox
    Const _iVoirOpport_Tous As Short = 0
    ''' <summary>
    ''' _NbVoirOpport is 1, equal to the highest index _iVoirOpport_Mes, so a loop from 0 to it
    ''' covers both choices, 0 and 1.
    ''' </summary>
    Const _iVoirOpport_Mes As Short = 1
    Const _NbVoirOpport As Short = 1

    Private _dt_VoirOpport As DataTable

End Class
