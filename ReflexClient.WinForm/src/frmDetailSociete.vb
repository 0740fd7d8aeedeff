#Region "Imports"
Option Explicit On

Imports System.Collections.Generic

Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Imports CalreVo.Controls
Imports CalreVo.Kernel

Imports Microsoft.VisualBasic.Logging

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pop_ts_SupprimerTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_FiltreTache_Abandonne As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_TacheTypeTache As VSComboBox
    Friend WithEvents chk_FiltreTache_Mes As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_TacheProprietaire As VSComboBox
    Friend WithEvents btn_ts_Outils_Tache_Nouveau_Rapide As System.Windows.Forms.ToolStripButton
    Friend WithEvents pan_ListesCubes As System.Windows.Forms.Panel
    ''' <summary>
    ''' The same sibling rule applies to the three cube radio buttons, which stay mutually exclusive
    ''' only inside one parent.
    ''' </summary>
    Friend WithEvents rad_CubesReference As System.Windows.Forms.RadioButton
    Friend WithEvents rad_CubesPerso As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_ListeCubes As System.Windows.Forms.Label
    Friend WithEvents rad_CubesPartage As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Shared field, so it holds one value for the whole application, not one per form. While it
    ''' references a form, that form stays reachable for the garbage collector until the field is
    ''' cleared.
    ''' </summary>
    Private Shared s_DefInstance As frmDetailSociete

    ' *************************************************************
    '                        Attributs
    ' *************************************************************

#Region "Attributs"

#Region "Dataset et table"

    ''' <summary>
    ''' Public field, so any code holding the form can read it or put another dataset in its place.
    ''' </summary>
    Public ds_ListeSociete As ReflexClient.Common.dsSociete1

    ' modif du 03/09/2014
    Public ds_ListeContact As ReflexClient.Common.dsContact1


    ' pour forcer l'id compte du groupe dans la création de compte (default groupe courant)

    ''' <summary>
    ''' Dim at class level declares a Private field.
    ''' </summary>
    Dim _oBag As claBag

    ' dataset contenenat la liste des sociétés en cours de visu ou modif
    Private ds_DetailSociete As ReflexClient.Common.dsSociete0

    ' dataset  : Liste des communes
    Private ds_ListeCommune As ReflexClient.Common.dsCommuneFr1

    ' dataset  : Liste des sect de l'activité (cbo_Sect_activite_2 et cbo_Sect_activite_3) 
    Private ds_SectActivite_2 As ReflexClient.Common.dsSectActivite0
    ''' <summary>
    ''' Each sector combo has its own dataset. Two controls bound to the same list in one binding
    ''' context share its current position, so one shared source would make a choice in one combo
    ''' move the other.
    ''' </summary>
    Private ds_SectActivite_3 As ReflexClient.Common.dsSectActivite0

    ' dataset utilisateur des combos commerciaux
    Private ds_Commercial_2 As ReflexClient.Common.dsCommercial0
    ''' <summary>
    ''' Same separation as the sector combos. Each commercial combo binds its own dataset, so the
    ''' two selections stay independent.
    ''' </summary>
    Private ds_Commercial_3 As ReflexClient.Common.dsCommercial0

    ' dataset  : Etablissements de la société 
    Private ds_ListeEtablis As ReflexClient.Common.dsEtablissement1

    ' dataset  : Filiales de la société 
    Private ds_ListeFiliale As ReflexClient.Common.dsFiliale1

    ' dataset   : Opportunites de la société
    Private ds_ListeOpport_Soc As ReflexClient.Common.dsOpport1

    ' dataset   : Partenaires
    Private ds_ListePart As ReflexClient.Common.dsSociete1

    ' dataset   : Concurrents
    Private ds_ListeConc As ReflexClient.Common.dsSociete1

    ' dataset   : rdv  
    Private ds_ListeRdv As System.Data.DataSet

    ' dataset   : taches  
    Private ds_ListeTache As System.Data.DataSet

    Private ds_Cubes As ReflexClient.Common.dsListeDoc
    Private ds_Listes_Cubes As ReflexClient.Common.dsListeDoc

    ' Table en memoire : dt_TypeRelation
    Private dt_TypeRelation As System.Data.DataTable

    ' Table en memoire : dt_Telephone
    Private dt_Telephone As System.Data.DataTable

#End Region

#Region "Dataviews"

    ' DataView : ListeContact
    Private dv_ListeContact As System.Data.DataView

    ' DataView : ListeEtablis
    Private dv_ListeEtablis As System.Data.DataView

    ' DataView : ListeCommune
    Private dv_ListeCommune As System.Data.DataView

    ' DataView : ListeSocietes de Groupe
    Private dv_ListeSocietesGroupe As System.Data.DataView

    ' DataView : ListeOpportunites de la société
    Private dv_ListeOpport As System.Data.DataView

    ' DataView : Liste Partenaires de la société
    Private dv_ListePart As System.Data.DataView

    ' DataView : Liste Concurrent de la société
    Private dv_ListeConc As System.Data.DataView

    ' DataView : Liste Rendez_vous de la société
    Private dv_ListeRdv As System.Data.DataView

    ' DataView : Liste Taches de la société
    Private dv_ListeTache As System.Data.DataView

    ' DataView : ListeDoublons
    Private dv_ListeDoublon As System.Data.DataView

    Private dv_Cubes As System.Data.DataView
    Private dv_Listes_Cubes As System.Data.DataView

#End Region

#Region "Datarows"

    ''' <summary>
    ''' Typed row of the dsSociete0 schema, the same type as ds_DetailSociete. A DataRow stays tied
    ''' to the table it came from. When ds_DetailSociete is replaced by a new dataset, this row must
    ''' be taken again, or reads and edits keep going to the old table.
    ''' </summary>
    Private Row_DetailSociete As ReflexClient.Common.dsSociete0.crmd_societeRow
    ''' <summary>
    ''' This reference is separate from Row_DetailSociete. Reassigning one leaves the other pointing
    ''' where it was, so the two must be refreshed together.
    ''' </summary>
    Private Row_ComplementSociete As ReflexClient.Common.dsSociete0.complementRow

#End Region

#Region "Classes Apps"

    Private _App_Societe As ReflexClient.AppLayer.claAppSociete
    Private _App_Groupe As ReflexClient.AppLayer.claAppGroupe
    Private _App_Contact As ReflexClient.AppLayer.claAppContact
    Private _App_Geo As ReflexClient.AppLayer.claAppGeo
    Private _App_Etablis As ReflexClient.AppLayer.claAppEtablis
    Private _App_Filiale As ReflexClient.AppLayer.claAppFiliale
    Private _App_Opport As ReflexClient.AppLayer.claAppOpport

    Private _App_Rdv As ReflexClient.AppLayer.claAppRdv
    Private _App_Tache As ReflexClient.AppLayer.claAppTache
    Private _App_Doc_Cubes As ReflexClient.AppLayer.claAppXmldoc
    Private _App_Doc_Listes_Cubes As ReflexClient.AppLayer.claAppXmldoc

#End Region

    ''' <summary>
    ''' An enum field starts at its value 0 until it is assigned.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie

    ' Variables de gestion du formulaire
    ''' <summary>
    ''' Both relation-type fields start at the enum value 0 until they are first assigned.
    ''' </summary>
    Private _Formulaire_Type_Relation As eSchemaTypeRelation
    Private _Formulaire_Type_Relation_Precedent As eSchemaTypeRelation      ' memorisation de l'ancien type en cours de modif


    ' id du type relation lors qu'elle pointe sur groupe
    Private _Id_relation_groupe As Integer

#Region "Image Lists"

#End Region

    ' mémorisation de l'etat a fermeture de la fiche

    Private _Contexte_TypeCube As eTypeCube
    Private _Contexte_TableListe As eSchemaTable

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until an array is assigned or ReDim runs. Indexing
    ''' it before then throws NullReferenceException. As a Friend field, any code in the assembly
    ''' can replace it.
    ''' </summary>
    Friend ts_btn_Cube() As System.Windows.Forms.ToolStripButton

#Region "Habilitations"

    ' Tableau des habilitations nommmées

#End Region

    ' WinBox
    Private _WinBox As claWinBox
    Private _WinPrint As claWinPrint
    Private _WinMemo As claWinMemo
    Private _WinMeta As claWinMeta

    ' WinProfil
    Private _WinProfil As claWinProfilChampSociete

    ' Objet Locaisation
    Private _oLocal As ClaLocalisation

    ' Base cliente 
    Private _oBaseCliente As ClaAppLayer

    ' User en cours
    Private _oUser As claWinUser

    ' hashtable de cache
    Private _oCache As claAppCache

    ' gestion de la navigation
    Public _oNavigation As claNavigation

#Region "ToolTips"

#End Region

#Region "Combos Opportunites"

    Private Const _iVoirOpport_Tous As Int16 = 0
    Private Const _iVoirOpport_Mes As Int16 = 1
    ''' <summary>
    ''' Highest index of the view choices, not their count. With _iVoirOpport_Tous = 0 and
    ''' _iVoirOpport_Mes = 1 there are two choices, and a VB array declared with bound
    ''' (_NbVoirOpport) gets slots 0 and 1. A new choice needs its own constant, and this value must
    ''' be raised to match it.
    ''' </summary>
    Private Const _NbVoirOpport As Int16 = 1

    Private _dt_VoirOpport As System.Data.DataTable

#End Region

#Region "Rdv"

    Private _oXmldoc_Rdv As claXMLListeParamRdv
    Private _App_ListeParam_Rdv As claAppListeParamRdv
    Private dt_ChampRef_Rdv As dsListeConfig.dtListeChampDataTable

#End Region

#Region "Taches"

    Private _oXmldoc_Tache As claXMLListeParamTaches
    Private _App_ListeParam_Tache As claAppListeParamTaches
    Private dt_ChampRef_Tache As dsListeConfig.dtListeChampDataTable

#End Region

#End Region

#Region "Constantes"

    Private Const _cListeCommune_NbLignes As Int16 = 9

#Region "Pseudos ID pour la liste des types de relation"

    ''' <summary>
    ''' Pseudo id for the group entry in the relation-type list. A real relation type whose id is
    ''' also -9 would be read as the group entry.
    ''' </summary>
    Private Const _cId_link_groupe As Int32 = -9
    ''' <summary>
    ''' Image index 9 is the tenth image, so the image list it points into must hold at least ten
    ''' entries.
    ''' </summary>
    Private Const _cIdx_image_groupe As Int32 = 9

#End Region

#End Region

End Class
