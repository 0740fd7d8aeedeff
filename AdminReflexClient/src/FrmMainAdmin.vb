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

#Region "Démarrage"

    ''' <summary>
    ''' The main window of the running program (claWin2Layer and claWin2Print use it).
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmMainAdmin
        Get
            Return s_DefInstance
        End Get
    End Property

    ''' <summary>
    ''' Created by the start once the licence is accepted, with the session bag it made.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        InitializeComponent()
        _oBag = p_oBag
        s_DefInstance = Me
    End Sub

    ''' <summary>
    ''' Shows this machine's SQL Server as client and server host, lists the licensed cubes on the
    ''' server tab (item i stands for Liste_Cube_Licence(i)), then fills both lists of bases. With
    ''' /basedemo on the command line, the demonstration base is built at once.
    ''' </summary>
    Private Sub frmMainAdmin_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        txt_CliHost.BoxText = My.Computer.Name & g_AppLayer.SQLServer_Instance
        txt_Serveur_Host.BoxText = txt_CliHost.BoxText
        For Each oTypeCube As eTypeCube In ReflexCube.claAppCubeProvider.Liste_Cube_Licence
            chklis_Serveur_Cubes.Items.Add("cube " & ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(oTypeCube).NomCube, False)
        Next
        ActualiserListeBases(eConnexion.eAdministrateur)
        _FormulaireCharge = True
        If g_WinLayer.Argument_Creer_BaseDemo Then CreerDataBase_Demo()
    End Sub

    Private Sub SetWaitCursor()
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Private Sub SetDefaultCursor()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reloads both lists of bases, then selects the base just created in the list that holds it,
    ''' which shows its panel and its next step; a list without it shows no base. The lists are read
    ''' the same way whatever connection the caller worked with.
    ''' </summary>
    Private Sub ActualiserListeBases(ByVal p_Connexion As eConnexion)
        f_Remplir_Listes_Bases()
        If _BaseJustCreated <> "" AndAlso lst_BasesLocales.Items.Contains(_BaseJustCreated) Then lst_BasesLocales.SelectedItem = _BaseJustCreated Else AfficherInfoBase()
        If _BaseJustCreated <> "" AndAlso lst_Serveur_BasesLocales.Items.Contains(_BaseJustCreated) Then lst_Serveur_BasesLocales.SelectedItem = _BaseJustCreated Else AfficherInfoBase_Serveur()
    End Sub

    ''' <summary>
    ''' Reloads both lists and selects the new client base without showing it: the declaration
    ''' that follows shows it.
    ''' </summary>
    Private Sub ActualiserListeBases_Demo(ByVal p_NomBase As String)
        f_Remplir_Listes_Bases()
        _ChargementListeEnCours = True
        lst_BasesLocales.SelectedItem = p_NomBase
        _ChargementListeEnCours = False
    End Sub

    ''' <summary>
    ''' The client and server bases of this machine's SQL Server, read through the administrator
    ''' connection on master. Ends the list loading (_ChargementListeEnCours) that a deletion starts.
    ''' </summary>
    Private Sub f_Remplir_Listes_Bases()
        _ChargementListeEnCours = True
        lst_BasesLocales.Items.Clear()
        lst_Serveur_BasesLocales.Items.Clear()
        If g_AppLayer.Connexion_Admin_User_ReflexClient("master") AndAlso g_AppLayer.Fill_Liste_SQLServer_Bases() Then
            lst_BasesLocales.Items.AddRange(g_AppLayer.ListeBasesClient.ToArray())
            lst_Serveur_BasesLocales.Items.AddRange(g_AppLayer.ListeBasesServeur.ToArray())
        Else
            MsgBox(g_Local.GetText(IdRes, "_#0036", "La mise à jour de la liste des bases a échouée.") & " : " & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, "ReflexClient-Administration")
        End If
        _ChargementListeEnCours = False
    End Sub

    ''' <summary>
    ''' The cubes of the selected client base, as its server declares them: display only.
    ''' </summary>
    Private Sub Cubes_Charger_Checklist_Client()
        chklis_Client_Cubes.Items.Clear()
        chklis_Client_Cubes.Sorted = False
        For Each oTypeCube As eTypeCube In g_AppLayer.Liste_Cube_Serveur
            chklis_Client_Cubes.Items.Add("cube " & ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(oTypeCube).NomCube, True)
        Next
    End Sub

    ''' <summary>
    ''' Starts the client program, installed beside this one, on the base the demonstration made
    ''' its last base.
    ''' </summary>
    Private Sub Formulaire_Lancer_ReflexClient()
        Try
            Process.Start(IO.Path.Combine(Application.StartupPath, "ReflexClient.exe"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ReflexClient-Administration")
        End Try
    End Sub

    ''' <summary>
    ''' Progress of the client base's loading; only automatic mode opens a progress window.
    ''' </summary>
    Private Sub RafraichirFenetreSynchro()
        If _frmSynchro Is Nothing OrElse _frmSynchro.IsDisposed Then Exit Sub
        _frmSynchro.ModifieEtatProgression2(CShort(_AppSynchro.PourcentageProgression), _AppSynchro.EtatProgression)
    End Sub

    Private Sub f_Rafraichir_Fenetre_Progression_AppLayer()
        _frmSynchro.ModifieEtatProgression2(CShort(g_AppLayer.PourcentageProgression), g_AppLayer.EtatProgression)
    End Sub

    Private Sub f_Rafraichir_Fenetre_Progression_AppCube()
        _frmSynchro.ModifieEtatProgression2(CShort(_App_Cube.PourcentageProgression), _App_Cube.EtatProgression)
    End Sub

#End Region

End Class
