' Declares the state held by one part of a designer-generated partial form class: toolstrip
' buttons and other controls held WithEvents, typed datasets with their data views and rows,
' business-layer and window-helper objects, and constants for the opportunity view choices, the
' action view choices and the commune list. No methods appear here. Reference fields start as
' Nothing, numeric fields at zero and Boolean fields at False until other members of the class
' assign them.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ClosedXML.Excel
Imports System.Windows.Forms.DataVisualization.Charting

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailEtablis
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of the class bind to these controls' events through Handles clauses;
    ''' assigning a new object to such a field moves those handlers to it, and assigning Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents btn_ts_Outils_Action_Nouveau_Rapide As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Action As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Action_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Action_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Action_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Action_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Memo_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Memo_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Memo_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Opport As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Opport_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Opport_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Opport_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Opport_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ts_Contacts As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Contact_Favoris_Retirer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Contact_Favoris_Ajouter As System.Windows.Forms.ToolStripButton
    Friend WithEvents sep_ts_Contact_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Contact_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Contact_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Contact_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Contact_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Pan_bar_Outlook As System.Windows.Forms.Panel
    Friend WithEvents ts_bar_Outlook As CalreVo.Controls.VSTabControl
    Friend WithEvents ts_cat_Donnees As System.Windows.Forms.TabPage
    Friend WithEvents ts_Donnees As System.Windows.Forms.ToolStrip
    Friend WithEvents ts_btn_General As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListeContact As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListeOpportunites As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListeActions As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Annule As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lnk_google_maps_entreprise As System.Windows.Forms.LinkLabel
    Friend WithEvents lnk_google_maps_adresse As System.Windows.Forms.LinkLabel
    Friend WithEvents chk_FiltreAction_Famille1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These combo boxes and text boxes are CalreVo.Controls types rather than the standard
    ''' WinForms ones, so the members available on them come from that library.
    ''' </summary>
    Friend WithEvents cbo_Echeance As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Mode_Reglement As CalreVo.Controls.VSComboBox
    Friend WithEvents lvw_PJ As System.Windows.Forms.ListView
    Friend WithEvents cbo_UserCreationMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_statut_geocod As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_ts_Outils_GeoLoc As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_VisuMemo As CalreVo.Controls.VSRichTextBox
    Friend WithEvents ts_Outils_Sep_Action As ToolStripSeparator

#Region "DECLARATION VARIABLES"


#Region "Instance Form"
    '----------------------------------------------------------------------------------
    ' DECLARATION INSTANCE DE LA FORM
    '----------------------------------------------------------------------------------
    Private Shared s_DefInstance As frmDetailEtablis
#End Region

#Region "DataSet"
    '----------------------------------------------------------------------------------
    ' DECLARATION DES DATASET et DATAROW
    '----------------------------------------------------------------------------------
    Public ds_ListeEtablis As dsEtablissement1
    ''' <summary>
    ''' Being Public, these datasets and the parent id can be read or replaced by code outside the
    ''' form without going through a property.
    ''' </summary>
    Public ds_ListeContact As dsContact1
    Public ds_ListeSociete As dsSociete1
    Public ds_ListeOpport_Soc As dsOpport1
    ''' <summary>
    ''' As an Integer it reads 0 until something assigns it.
    ''' </summary>
    Public _Id_Societe_Parente As Integer
    Private _oBag As claBag
    Private ds_DetailEtablis As dsEtablissement0
    Private ds_ListeCommune As dsCommuneFr1
    Private dt_Telephone As DataTable

    ''' <summary>
    ''' A DataView filters and sorts the rows of its underlying DataTable without copying them, so
    ''' edits to those rows show through the view.
    ''' </summary>
    Private dv_ListeContact As DataView
    Private dv_ListeCommune As DataView

    Private dv_ListeOpport As DataView


    ''' <summary>
    ''' Typed rows from dsEtablissement0; they are Nothing until assigned, so reading their columns
    ''' before then raises a NullReferenceException.
    ''' </summary>
    Private row_DetailEtablis As dsEtablissement0.crmd_etablissementRow
    Private row_ComplementEtablis As dsEtablissement0.complementRow
#End Region

#Region "App_Layer"
    '----------------------------------------------------------------------------------
    'Déclaration des objets Application Business Layer
    '----------------------------------------------------------------------------------
    Private _App_Societe As claAppSociete
    ''' <summary>
    ''' Business-layer objects, one per kind of data the form shows; each is Nothing until another
    ''' member of the class creates it.
    ''' </summary>
    Private _App_Etablis As claAppEtablis
    Private _App_Contact As claAppContact
    Private _App_Geo As claAppGeo
    Private _App_Opport As claAppOpport
#End Region

#Region "ImageList"
    '----------------------------------------------------------------------------------
    'DECLARATION DES IMAGELIST
    '----------------------------------------------------------------------------------


#End Region

#Region "Variables diverses"
    '----------------------------------------------------------------------------------
    'DECLARATIONS DES VARIABLES DIVERSES
    '----------------------------------------------------------------------------------
    ''' <summary>
    ''' An enum field starts at the member whose value is 0, or at 0 if no member has that value,
    ''' until a mode is assigned.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie

    ''' <summary>
    ''' Helper objects for printing, memos, field profiles and message boxes, all Nothing until set.
    ''' </summary>
    Private _WinPrint As claWinPrint
    Private _WinMemo As claWinMemo
    Private _WinProfil As claWinProfilChampEtablissement
    Private _WinBox As claWinBox
    Private _oLocal As ClaLocalisation
    Private _oBaseCliente As ClaAppLayer
    ''' <summary>
    ''' Public like the datasets, so callers outside the form can supply the user, profile, cache
    ''' and navigation objects.
    ''' </summary>
    Public _oUser As claWinUser
    Public _oProfil As claAppProfil
    Public _oCache As claAppCache
    Public _oNavigation As claNavigation
#End Region

#Region "Déclaration Voir Opportunité"
    ''' <summary>
    ''' The two choices use indexes 0 and 1, and _NbVoirOpport is 1, which is the last index rather
    ''' than the count of 2, so a loop From 0 To _NbVoirOpport visits both choices.
    ''' </summary>
    Const _iVoirOpport_Tous As Short = 0
    Const _iVoirOpport_Mes As Short = 1
    Const _NbVoirOpport As Short = 1

    ''' <summary>
    ''' Holds rows for the opportunity view choices and stays Nothing until built.
    ''' </summary>
    Private _dt_VoirOpport As DataTable
#End Region

#Region "Déclaration Voir Actions"
    ''' <summary>
    ''' Same layout as the opportunity constants: indexes 0 and 1, with _NbVoirAction equal to the
    ''' last index, 1, not the count.
    ''' </summary>
    Const _iVoirAction_Tous As Short = 0
    Const _iVoirAction_Mes As Short = 1
    Const _NbVoirAction As Short = 1

    Private _dt_VoirAction As DataTable


#End Region

#Region "Sauvegarde état check Actions effectuées et annulées"
#End Region

#Region "Constante liste communes"
    ''' <summary>
    ''' As a Const, the value 9 is fixed at compile time, so every use of it takes that value unless
    ''' the declaration is changed.
    ''' </summary>
    Const _cListeCommune_NbLignes As Short = 9
#End Region

#Region "Type de relation d'adresse"
    ''' <summary>
    ''' This field is Integer while the previous value is typed eSchemaTypeRelation, so moving a
    ''' value between them needs a conversion under Option Strict On; both read 0 until set.
    ''' </summary>
    Private _Formulaire_Type_Relation As Integer
    Private _Formulaire_Type_Relation_Precedent As eSchemaTypeRelation
    ''' <summary>
    ''' Reads False until something sets it.
    ''' </summary>
    Private _blnChercheTypeRelation As Boolean
#End Region

#End Region

End Class
