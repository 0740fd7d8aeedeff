Imports System.Data.OleDb
Imports ReflexClient_ccl
Imports ReflexClient.Common
Imports ReflexClient.BusinessLayer
Imports ReflexClient.AppLayer
Imports CalreVo.Engines.Common
Imports CalreVo.Controls
Imports CalreVo.Engines.Lic
Imports VSKernel10
Imports System.Data.SqlClient.SqlException
Imports Microsoft.VisualBasic.ApplicationServices
Imports ReflexClient.Lic
Imports CalreVo.Engines.Common.claBosses
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports CalreVo.CubeExpress

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMainAdmin
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's Dispose always runs, even if disposing the
        ' designer components throws.
        Try
            ' The components are disposed only on an explicit Dispose call; on the finalizer path
            ' (disposing False) other managed objects may already be gone and must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer


    Friend WithEvents btn_Serveur_UserPrincipal As Button
    Friend WithEvents txt_CliBaseDescription As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_CliHost As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_BaseERP As CheckBox
    Friend WithEvents chklis_Client_Cubes As CheckedListBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents chklis_Serveur_Cubes As CheckedListBox
    Friend WithEvents btn_CompacterClient As Button
    Friend WithEvents btn_CompacterServeur As Button
    Friend WithEvents btn_Serveur_RestauBase As Button
    Friend WithEvents btn_SupprimerBase As Button
    Friend WithEvents btn_Serveur_SupprimerBase As Button
    Friend WithEvents lbl_BaseClientSup As Label
    Friend WithEvents lbl_Serveur_BaseSup As Label
    Friend WithEvents chk_SyncERP As CheckBox
    Friend WithEvents chk_Serveur_OptionConsolidation As CheckBox
    Friend WithEvents pan_Client_OptionConsolidation As Panel
    Friend WithEvents rad_Client_Client_Consolidation As RadioButton
    Friend WithEvents rad_Client_Passerelle_Consolidation As RadioButton
    Friend WithEvents chk_Client_OptionConsolidation As CheckBox
    Friend WithEvents Lbl_InitialiserBaseClient As Label
    Friend WithEvents btn_InitialiserBaseClient As Button
    Friend WithEvents cbo_Env_Unique As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Env_Unique As CalreVo.Controls.VSTextBox

#Region "Attributs"


#Region "Variables Privées"
    ''' <summary>
    ''' A Shared field is one slot for the whole application. While it holds a form, that form
    ''' cannot be garbage-collected, even after it is closed.
    ''' </summary>
    Private Shared s_DefInstance As frmMainAdmin
    Private _oBag As claBag
    Private _AppSynchro As claAppSynchroCRM
    Private _App_Cube As claAppCubeAbstract
    Private _BaseJustCreated As String
    Private _frmSynchro As frmSynchro

    Private _PasswordSA_Saisi As String
    Private _PasswordUser_Saisi As String

    Private _TypeBaseCliente As String

    Private _ChargementListeEnCours As Boolean

    Private _FormulaireCharge As Boolean

    Private _FermetureForcee As Boolean

    Private _ModeleBaseDemo As String
    Private _ModeleBaseDemoParent As String

    Private _flag_cbo_environnement_unique_active As Boolean

    'Costantes propre a la classe
    Private _frmDemarrage As frmDemarrage

    ''' <summary>
    ''' Both folder names begin with a backslash, so they are meant to be appended to a folder path
    ''' that has no trailing separator. For example, "C:\Save" plus this constant gives
    ''' "C:\Save\Listes". Passed to Path.Combine instead, the leading backslash counts as a rooted
    ''' path, and the first part is dropped.
    ''' </summary>
    Private Const ctSousRepertoireSauvegardeListe As String = "\Listes"
    Private Const ctSousRepertoireSauvegardeCube As String = "\Cubes"


#End Region


#End Region

End Class
