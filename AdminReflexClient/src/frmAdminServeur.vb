' Declares the fields of a designer-generated Windows Forms form; this declaration holds no
' methods. The fields fall into three groups: controls declared WithEvents, DataSet and DataView
' fields paired by list name, and application-layer objects with a few flags and helpers. Every
' field starts as Nothing, zero or False, so any code that reads one before it is set meets that
' default.
Imports System.Windows.Forms
Imports CalreVo.Controls
Imports System.Data
Imports System.Data.OleDb
Imports CalreVo.Kernel
Imports System.io
Imports System.Security.Cryptography
Imports ReflexClient.Common
Imports ReflexClient.Import
Imports ReflexClient.AppLayer
Imports ReflexClient.Datalayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAdminServeur

    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handler methods bind through Handles clauses, and assigning a different
    ''' control to the field moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents grf_ListeSession As CalreVo.Controls.VSDataGridFilterBar
    Friend WithEvents txt_pref_opport_prix_mille_lib As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_pref_opport_indic_marge_lib As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_pref_opport_marge_lib As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Pays_defaut As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_cleAPI_Geocodage As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_cleAPI_Geolocalisation As CalreVo.Controls.VSTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents VsLine_Pref1 As CalreVo.Controls.VSLine
    Friend WithEvents chk_pref_Agenda_Unicite As System.Windows.Forms.CheckBox
    Friend WithEvents chk_pref_Agenda_Invitation As System.Windows.Forms.CheckBox
    Friend WithEvents chk_pref_Agenda_Organisateur As System.Windows.Forms.CheckBox
    Friend WithEvents pic_pref_Agenda_Organisateur As System.Windows.Forms.PictureBox
    Friend WithEvents pic_pref_Agenda_Unicite As System.Windows.Forms.PictureBox
    Friend WithEvents pic_pref_Agenda_Particip As System.Windows.Forms.PictureBox
    Friend WithEvents btn_InitRechercherBase As System.Windows.Forms.Button
    Friend WithEvents btn_Actualiser_Etat As System.Windows.Forms.Button

    Private _oBag As claBag
    ''' <summary>
    ''' Each DataSet here matches a DataView below by suffix. A DataView stays on the table it was
    ''' created from, so replacing a DataSet also needs its matching view rebuilt.
    ''' </summary>
    Private ds_ListeBase As dsBase0
    Private ds_ListeSession As dsSession1
    Private ds_ListeModifHisto As dsModifHisto2
    Private ds_ListeTable As DataSet
    Private ds_ListeFichier As DataSet
    Private ds_ListeTraitement As dsTraitement0
    Private dv_ListeBase As DataView
    Private dv_ListeSession As DataView
    Private dv_ListeModifHisto As DataView
    Private dv_ListeTable As DataView
    Private dv_ListeFichier As DataView
    Private dv_ListeTraitement As DataView
    Private dt_FiltreSessionBase As DataTable
    Private dt_FiltreModifHistoTable As DataTable
    Private dt_FiltreModifHistoColonne As DataTable
    Private dt_ListePays As dsPays0.crmp_paysDataTable
    Private _App_Serveur As claAppBaseServeur
    ''' <summary>
    ''' Of the application-layer fields, only this one is declared WithEvents, so only its events
    ''' can be handled through Handles clauses.
    ''' </summary>
    Private WithEvents _AppSynchro As claAppSynchroCRM
    Private _App_Modif As claAppModif
    Private _App_Lock As claAppLockServeur
    Private _App_Geo As claAppGeo

    Private _frmSynchro As frmSynchro
    Private _frmPopUp As frmPopUp

    ''' <summary>
    ''' Holds 0 until it is assigned.
    ''' </summary>
    Private _ModifHisto_Limit As Integer

    ''' <summary>
    ''' Starts False, as any unassigned Boolean field does.
    ''' </summary>
    Private _Valeur_Autosync_geoloc_avant As Boolean

    Private _oSoundex As claSoundex

    Private _Win_Print As claWin2Print

    ' Suivi du cube dans lequel on se trouve

    'Const pour signifier la colonne de type (Cube ou synchronisé)


End Class
