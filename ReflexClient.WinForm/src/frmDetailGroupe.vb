' Declares the state of a Windows Forms form class whose other parts are in further partial
' declarations: its controls, its typed datasets and the DataViews over them, application-layer
' and UI-service objects, and the settings behind two "Tous"/"Mes" choices. No methods appear
' here, so any call order or data flow lives in the other parts.
Imports CalreVo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods declared with Handles on these controls receive their events, and
    ''' assigning a new control to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents ts_btn_ListeContact As ToolStripButton
    Friend WithEvents ts_btn_ListeSocietes As ToolStripButton
    Friend WithEvents ts_btn_ListeOpportunites As ToolStripButton
    Friend WithEvents ts_btn_ListeActions As ToolStripButton
    Friend WithEvents ts_btn_ListePartenaires As ToolStripButton
    Friend WithEvents ts_btn_ListeConcurrents As ToolStripButton
    Friend WithEvents lbl_ts_Annule As ToolStripLabel
    Friend WithEvents chk_FiltreAction_Famille1 As CheckBox
    Friend WithEvents lvw_PJ As ListView
    Friend WithEvents cbo_UserCreationMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents btn_ts_Outils_GeoLoc As ToolStripSplitButton
    Friend WithEvents btn_ts_Outils_GeoLoc_Soc As ToolStripMenuItem
    Friend WithEvents btn_ts_Outils_GeoLoc_SocEtab As ToolStripMenuItem
    Friend WithEvents txt_VisuMemo As CalreVo.Controls.VSRichTextBox
    Friend WithEvents ts_Outils_Sep4 As ToolStripSeparator
    ''' <summary>
    ''' Being Shared, this single field is common to every instance of the form rather than held per
    ''' instance.
    ''' </summary>
    Private Shared s_DefInstance As frmDetailGroupe

#Region "Déclaration des variables"
    Public ds_ListeSociete As Common.dsSociete1
    Public ds_ListeContact As Common.dsContact1
    Public ds_ListeOpport As Common.dsOpport1
    Private _oBag As Common.claBag
    Private ds_DetailGroupe As Common.dsGroupe0
    Private ds_ListePart As Common.dsSociete1
    Private ds_ListeConc As Common.dsSociete1
    Private dv_ListeContact As DataView
    Private dv_ListeSociete As DataView
    Private dv_ListeOpport As DataView
    Private dv_ListePart As DataView
    Private dv_ListeConc As DataView
    Private row_DetailGroupe As Common.dsGroupe0.crmd_groupeRow
    Private _App_Groupe As AppLayer.claAppGroupe
    Private _App_Societe As AppLayer.claAppSociete
    Private _App_Opport As AppLayer.claAppOpport
    Private _ModeSaisie As Global.eModeSaisie
    Private _AfficherBarreOutlook As Boolean
    Private _AfficherBarreOutils As Boolean
    Private _AfficherBarreStatut As Boolean
    Private _WinPrint As claWinPrint
    Private _WinMemo As claWinMemo
    Private _WinBox As claWinBox
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    Private _oBaseCliente As AppLayer.ClaAppLayer
    Public _oUser As claWinUser
    Public _oProfil As AppLayer.claAppProfil
    Public _oCache As AppLayer.claAppCache
    Public _oNavigation As CalreVo.Kernel.claNavigation
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Index 0 is the "Tous" choice and index 1 is "Mes". _NbVoirOpport equals the highest index,
    ''' 1, not the count of two choices, so a VB array sized with it as upper bound has two slots.
    ''' </summary>
    Private Const _iVoirOpport_Tous As Short = 0
    Private Const _iVoirOpport_Mes As Short = 1
    Private Const _NbVoirOpport As Short = 1
    Private _LibelleVoirOpport() As String
    Private _dt_VoirOpport As DataTable
    Private _MtOpport_Total As Integer
    Private _MtOpport_Selection As Integer
    Private _MtOpport_Pondere_Total As Integer
    Private _MtOpport_Pondere_Selection As Integer
    ''' <summary>
    ''' The action choices repeat the opportunity pattern: indexes 0 and 1, with _NbVoirAction
    ''' holding the upper bound 1.
    ''' </summary>
    Private Const _iVoirAction_Tous As Short = 0
    Private Const _iVoirAction_Mes As Short = 1
    Private Const _NbVoirAction As Short = 1
    Private _LibelleVoirAction() As String
    Private _dt_VoirAction As DataTable
    Private _Nb_Actions_Retard As Int32
    Private _EtatCheckBoxesAction() As sEtatCheckBoxesAction
    ''' <summary>
    ''' Unlike the other fields, which stay Nothing until assigned, this ToolTip is created together
    ''' with each form instance.
    ''' </summary>
    Private _ToolTip As New ToolTip
#End Region

End Class
