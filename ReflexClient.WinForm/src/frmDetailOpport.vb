' Holds the state of a Windows Forms detail form. The fields cover the controls for the
' appointment (Rdv) and task (Tache) lists, typed datasets with DataViews and typed rows,
' application-layer service objects, XML list-display parameters and user, profile, cache and
' navigation objects. Option Explicit On means every variable must be declared. Option Strict On
' turns implicit narrowing conversions and late binding into compile errors, so dataset values and
' control properties need explicit casts.
Option Explicit On
Option Strict On

Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

    ''' <summary>
    ''' IContainer can hold components so that they are disposed together when the container is
    ''' disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each control field is declared WithEvents, so methods can bind to its events with Handles
    ''' clauses; assigning a new control to the field moves those bindings to the new instance.
    ''' </summary>
    Friend WithEvents chk_FiltreRdv_Passe As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreRdv_Mes As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_RdvOrganisateur As CalreVo.Controls.VSComboBox
    Friend WithEvents gri_ListeTache As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Tache As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Tache_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Tache_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Tache_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Tache_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pan_Tache As System.Windows.Forms.Panel
    ''' <summary>
    ''' The task filter area has five checkboxes and two VSComboBox lists, while the appointment
    ''' filter has two checkboxes and one combo.
    ''' </summary>
    Friend WithEvents chk_FiltreTache_Abandonne As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_TacheTypeTache As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_FiltreTache_Mes As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_TacheProprietaire As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_FiltreTache_Termine As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreTache_Attente As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreTache_EnCours As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreTache_NonCommence As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Appointment and task commands appear as main menu items, as toolbar buttons and as context
    ''' menu items.
    ''' </summary>
    Friend WithEvents mnut_Rdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Taches As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ts_Outils_Rdv_Nouveau_Rapide As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Tache_Nouveau_Rapide As System.Windows.Forms.ToolStripButton
    Friend WithEvents popr_ts_ListeRdv As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeTache As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerTache As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These PictureBox fields keep numbered names, so their role can only be told from how they
    ''' are laid out.
    ''' </summary>
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Shared, so one reference is stored for the whole class rather than one per form; Private, so
    ''' only this class reads or sets it.
    ''' </summary>
    Private Shared s_DefInstance As frmDetailOpport

#Region "Variables modules"
    ''' <summary>
    ''' Public, so any code holding the form can read or replace these datasets.
    ''' </summary>
    Public ds_ListeSociete As dsSociete1
    Public ds_ListeContact As dsContact1

    '* Varible sur le code de la société sur lequel pointer par defaut

    '* Varible sur le code de l'etablissement sur lequel pointer par defaut

    '* Variable sur le code du contact sur lequel pointer par defaut
#End Region

#Region "Declaration variables private"
    Private _oBag As claBag
    ''' <summary>
    ''' Both this field and ds_Cloture are dsOpport0, so each can hold a separate copy of the same
    ''' table layout.
    ''' </summary>
    Private ds_DetailOpport As dsOpport0
    Private ds_Cloture As dsOpport0
    Private ds_MetaCloture As dsMetaData0
    ''' <summary>
    ''' ds_EtapeCourante and ds_ListeOpportEtape share the dsOpportEtape1 type.
    ''' </summary>
    Private ds_EtapeCourante As dsOpportEtape1
    Private ds_ListeOpportProd As dsOpportProd1
    Private ds_ListeOpportEtape As dsOpportEtape1
    Private ds_ListeOpportPart As dsOpportPart1
    Private ds_ListeOpportConc As dsOpportConc1
    ''' <summary>
    ''' Unlike the typed datasets above, these are plain DataSet objects, so columns are reached by
    ''' name or index and mistakes show only at run time.
    ''' </summary>
    Private ds_ListeRdv As DataSet
    Private ds_ListeTache As DataSet
    Private ds_ListeUser As dsUser1
#End Region

#Region "DataView"
    ''' <summary>
    ''' A DataView shows rows of an underlying DataTable through its RowFilter and Sort settings
    ''' without copying them, so changing those settings changes what a bound grid displays.
    ''' </summary>
    Private dv_ListeOpportProd As DataView
    Private dv_ListeOpportEtape As DataView
    Private dv_ListeOpportPart As DataView
    Private dv_ListeOpportConc As DataView
    Private dv_ListeContact As DataView
    Private dv_ListeProjet As DataView
    Private dv_ListeRdv As DataView
    Private dv_ListeTache As DataView
#End Region

#Region "Declaration des DOR"
    ''' <summary>
    ''' These typed rows belong to the crmd_opport_info table of dsOpport0, the same type as
    ''' ds_DetailOpport and ds_Cloture.
    ''' </summary>
    Private row_DetailOpport As dsOpport0.crmd_opport_infoRow
    Private row_Cloture As dsOpport0.crmd_opport_infoRow
    ''' <summary>
    ''' Row type of the crmd_opport_etape table in dsOpportEtape1, matching ds_EtapeCourante.
    ''' </summary>
    Private row_EtapeCourante As dsOpportEtape1.crmd_opport_etapeRow
#End Region

#Region "Declaration des objets de l'application"
    Private _App_Opport As claAppOpport
    Private _App_OpportProd As claAppOpportProd
    Private _App_OpportEtape As claAppOpportEtape
    Private _App_OpportConc As claAppOpportConc
    Private _App_Opportpart As claAppOpportPart
    Private _App_Societe As claAppSociete
    Private _App_Etablis As claAppEtablis
    Private _App_Contact As claAppContact
    Private _App_Projet As claAppProjet
    Private _App_Rdv As claAppRdv
    Private _App_Tache As claAppTache
    Private _App_User As claAppUser
#End Region

#Region "Declaration d'objets spécifiques"
    Private _ElementSociete As claElementSociete
#End Region

#Region "Declaration variables de Mode et de Navigation"
    ''' <summary>
    ''' The Global qualifier makes eModeSaisie resolve from the root namespace, so a nested type
    ''' with the same name cannot be picked instead.
    ''' </summary>
    Private _ModeSaisie As Global.eModeSaisie

    'En les valorise pour forcer la saisie sur le contact defini et empecher la modif de l'identifiant
#End Region

#Region "Declaration variables de gestion specifique à la fiche detail"
#End Region

#Region "Declaration variables Images"
#End Region

#Region "Declaration des objets de librairies de controles"
#End Region

#Region "Declaration des objets Kernel de CalreVo"
#End Region

#Region "Variables modules"

#End Region

#Region "Declaration des objets windows de librairies de controles"
    Private _WinBox As claWinBox
    Private _WinPrint As claWinPrint
    Private _WinMemo As claWinMemo
    Private _WinMeta As claWinMeta
#End Region

#Region "Déclaration des parametres XML d'Affichage des ListeAction"
    ''' <summary>
    ''' The appointment list pairs an XML parameter object, an application object and a typed
    ''' dtListeChampDataTable of field definitions.
    ''' </summary>
    Private _oXmldoc_Rdv As claXMLListeParamRdv
    Private _App_ListeParam_Rdv As claAppListeParamRdv
    Private dt_ChampRef_Rdv As dsListeConfig.dtListeChampDataTable
#End Region

#Region "Déclaration des parametres XML d'Affichage des ListeTache"
    ''' <summary>
    ''' The task list uses the same three-part arrangement as the appointment list, with its own
    ''' types.
    ''' </summary>
    Private _oXmldoc_Tache As claXMLListeParamTaches
    Private _App_ListeParam_Tache As claAppListeParamTaches
    Private dt_ChampRef_Tache As dsListeConfig.dtListeChampDataTable
#End Region

    Private _oLocal As ClaLocalisation

#Region "Objets de declaration hérités par le menu principal"
    Private _oBaseCliente As ClaAppLayer
    ''' <summary>
    ''' These fields are Public, so code outside the form can assign them directly.
    ''' </summary>
    Public _oUser As claWinUser
    Public _oProfil As claAppProfil
    Public _oCache As claAppCache
    Public _oNavigation As claNavigation
#End Region

#End Region

End Class
