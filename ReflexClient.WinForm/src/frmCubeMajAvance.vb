' Dialog that edits a cube's advanced configuration: ERP measures, typed, external and generic
' aggregated measures, typed and generic calculated measures, five configurable simple measures
' and up to ten configurable axes. Formulaire_Configurer must be called after construction and
' before the dialog is shown. It localises the texts, builds every registry key root from the cube
' abbreviation and the environment number, chooses the tabs and loads each grid. Each grid button
' leads to an Action method that opens an editing dialog, saves or deletes the row through the
' cube object, calls the matching Refresh_* method on it, and then reloads the grids through
' Formulaire_Saisie_Raffraichir. Measure tables are read through the cube's registry and schema
' loaders, while axes and simple measures are read and written key by key in the environment
' registry. An ERP refresh connects to either the ERP database or the gateway, imports the
' measures it returns and rewrites every saved ERP measure key.
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Localizer

Imports ReflexClient.Common
Imports ReflexClient.Common.dsCubeSchema
Imports ReflexClient.Common.dsMesureConfig
Imports ReflexClient.AppLayer

Public Class frmCubeMajAvance

#Region "declaration des variables"

    ''' <summary>
    ''' Context object passed to every editing dialog and to the ERP or gateway base objects. Its
    ''' UserInfo.Id_Env supplies the environment number that prefixes every measure key root.
    ''' </summary>
    Private _oBag As claBag

    ''' <summary>
    ''' Cube that owns the configuration being edited. It does the environment registry reads,
    ''' writes and deletes, saves and deletes measure rows, allocates positions inside groups, and
    ''' runs the Refresh_* calls that update its own lists after each change.
    ''' </summary>
    Private _App_cube As claAppCubeAbstract
    ''' <summary>
    ''' Database object created anew by Creer_Objet_Base_Source on every connection made during an
    ''' ERP refresh. Deconnexion_Base_ERP terminates it, and that method tolerates Nothing.
    ''' </summary>
    Private _oBaseERP As claAppBaseCube

    Private _TypeCube As eTypeCube

    ''' <summary>
    ''' Source type read in Formulaire_Configurer. "passerelle" sends ERP refreshes to the gateway,
    ''' makes a refresh replace rows that already exist, and shows the warning about local changes.
    ''' "fichier" keeps the ERP refresh button hidden.
    ''' </summary>
    Private _Type_Client_Source As String = ""


    ''' <summary>
    ''' Set to True only as the last step of Formulaire_Configurer. The resize and filter handlers
    ''' test it so that they do nothing while the grids are still unbound.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set to True by every path that saves, replaces or deletes configuration, whether that is a
    ''' measure, an axe or an ERP refresh.
    ''' </summary>
    Private _FormulaireModifie As Boolean = False

    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    ''' <summary>
    ''' Gateway connection target. If a caller sets the database name, ERP refreshes go through the
    ''' gateway whatever the source type. If the name stays blank, Connexion_Base_Passerelle fills
    ''' all three fields from the registry and from the current user.
    ''' </summary>
    Private _Passerelle_Datasourcename As String = String.Empty
    Private _Passerelle_Databasename As String = String.Empty
    Private _Passerelle_Id_Env As Integer = 0

    Private _tab_txt_Mesure(4) As VSTextBox

    ''' <summary>
    ''' Underscore followed by the cube abbreviation, for example "_VT". It ends every per-cube key
    ''' root. _ColonneConfigCubeHeritage is the same kind of suffix for the cube whose axes and
    ''' simple measures show here as unavailable, and it is empty when there is no such cube.
    ''' </summary>
    Private _ColonneConfigCube As String
    Private _ColonneConfigCubeHeritage As String

    ''' <summary>
    ''' Axe key roots carry no environment prefix. For example, "axe_conf_VT" followed by 3 and
    ''' "nom" gives the name key of axe 3.
    ''' </summary>
    Private _RacineAxeConf As String
    Private _RacineAxeConfHeritage As String

    ''' <summary>
    ''' Measure key roots. The index of each measure is appended to its root to form its RacineCle,
    ''' for example "env_3_mesure_typ_spe_VT" followed by 4.
    ''' </summary>
    Private _RacineMesuConf As String
    Private _RacineMesu_Generique As String
    Private _RacineMesu_Typee As String
    Private _RacineMesu_Externe As String
    Private _RacineMesuCalc_Generique As String
    Private _RacineMesuCalc_Typee As String
    Private _RacineMesuERP As String

    ''' <summary>
    ''' Length of "mesure_gen_std_", which is 15. MesuAgre_Action_Dupliquer cuts this many
    ''' characters from a standard measure's FieldName to get the code for the copy.
    ''' </summary>
    Private _Lg_Racine_FieldName_MesuAgreStandard As Integer

    Private _LibAxe As String
    Private _LibMesure As String
    Private _LibMesureERP As String

    ''' <summary>
    ''' Group table, reloaded from the cube at the start of every load and every refresh.
    ''' </summary>
    Private dt_Groupe As dtCubeGroupeDataTable

    ''' <summary>
    ''' Axe table bound to gri_AxeConf through dv_AxeConf. AxeConf_Charger_Dataset replaces the
    ''' object itself, so a reference taken earlier, such as the one handed to the axe dialog, still
    ''' points at the old table.
    ''' </summary>
    Public dt_AxeConf As New DataTable
    Public dv_AxeConf As DataView

    ''' <summary>
    ''' Six instances of the same grid control, one per measure tab. They are created in code, not
    ''' in the designer, and each has its own dt_Mesure, dv_Mesure and toolbar.
    ''' </summary>
    Private gri_MesuERP As CtlGrilleConfigMesures
    Private gri_MesuTyp As CtlGrilleConfigMesures
    Private gri_MesuExt As CtlGrilleConfigMesures
    Private gri_MesuGen As CtlGrilleConfigMesures
    Private gri_MesuCalcTyp As CtlGrilleConfigMesures
    Private gri_MesuCalcGen As CtlGrilleConfigMesures


#End Region

    Public ReadOnly Property Formulaire_Charge() As Boolean
        Get
            Return _FormulaireCharge
        End Get
    End Property

    Public Property Passerelle_Datasourcename As String
        Get
            Return _Passerelle_Datasourcename
        End Get
        Set(value As String)
            _Passerelle_Datasourcename = value
        End Set
    End Property

    Public Property Passerelle_Databasename As String
        Get
            Return _Passerelle_Databasename
        End Get
        Set(value As String)
            _Passerelle_Databasename = value
        End Set
    End Property

    Public Property Passerelle_Id_Env As Integer
        Get
            Return _Passerelle_Id_Env
        End Get
        Set(value As Integer)
            _Passerelle_Id_Env = value
        End Set
    End Property

#Region "Gestion des evenements"

    ''' <summary>
    ''' Builds the six measure grids and wires their buttons. Everything that depends on the cube
    ''' waits for Formulaire_Configurer, so the form is not usable until that method has run.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' Gère la déconnexion des objets et la libération de la mémoire à la fermeture du 
    ''' formulaire.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Formulaire_Deconnecter_Evenements()

    End Sub

    ''' <summary>
    ''' Docks each grid in its tab page and connects its toolbar events to handlers in this form.
    ''' The ERP grid is the only one that also gets an Actualiser handler, which starts the
    ''' automatic refresh from the ERP. Formulaire_Deconnecter_Evenements must remove exactly this
    ''' set of handlers.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        ' Controles de saisie
        gri_MesuERP = New CtlGrilleConfigMesures
        gri_MesuTyp = New CtlGrilleConfigMesures
        gri_MesuExt = New CtlGrilleConfigMesures
        gri_MesuGen = New CtlGrilleConfigMesures
        gri_MesuCalcTyp = New CtlGrilleConfigMesures
        gri_MesuCalcGen = New CtlGrilleConfigMesures

        ong_MesuERP.Controls.Add(gri_MesuERP)
        ong_MesuTyp.Controls.Add(gri_MesuTyp)
        ong_MesuExt.Controls.Add(gri_MesuExt)
        ong_MesuGen.Controls.Add(gri_MesuGen)
        ong_MesuCalcTyp.Controls.Add(gri_MesuCalcTyp)
        ong_MesuCalcGen.Controls.Add(gri_MesuCalcGen)

        gri_MesuERP.Dock = DockStyle.Fill
        gri_MesuTyp.Dock = DockStyle.Fill
        gri_MesuExt.Dock = DockStyle.Fill
        gri_MesuGen.Dock = DockStyle.Fill
        gri_MesuCalcTyp.Dock = DockStyle.Fill
        gri_MesuCalcGen.Dock = DockStyle.Fill

        ' Events Mesures ERP
        AddHandler gri_MesuERP.btn_Actualiser_Click, AddressOf gri_mesuerp_btn_Actualiser_Click
        AddHandler gri_MesuERP.btn_Nouveau_Click, AddressOf gri_mesuerp_btn_Nouveau_Click
        AddHandler gri_MesuERP.btn_Dupliquer_Click, AddressOf gri_mesuerp_btn_Dupliquer_Click
        AddHandler gri_MesuERP.btn_Modifier_Click, AddressOf gri_mesuerp_btn_Modifier_Click
        AddHandler gri_MesuERP.btn_Supprimer_Click, AddressOf gri_mesuerp_btn_Supprimer_Click

        ' Events Mesures agregees
        AddHandler gri_MesuTyp.btn_Nouveau_Click, AddressOf gri_mesutyp_btn_Nouveau_Click
        AddHandler gri_MesuTyp.btn_Dupliquer_Click, AddressOf gri_mesutyp_btn_Dupliquer_Click
        AddHandler gri_MesuTyp.btn_Modifier_Click, AddressOf gri_mesutyp_btn_Modifier_Click
        AddHandler gri_MesuTyp.btn_Supprimer_Click, AddressOf gri_mesutyp_btn_Supprimer_Click

        AddHandler gri_MesuExt.btn_Nouveau_Click, AddressOf gri_mesuExt_btn_Nouveau_Click
        AddHandler gri_MesuExt.btn_Dupliquer_Click, AddressOf gri_mesuExt_btn_Dupliquer_Click
        AddHandler gri_MesuExt.btn_Modifier_Click, AddressOf gri_mesuExt_btn_Modifier_Click
        AddHandler gri_MesuExt.btn_Supprimer_Click, AddressOf gri_mesuExt_btn_Supprimer_Click

        AddHandler gri_MesuGen.btn_Nouveau_Click, AddressOf gri_MesuGen_btn_Nouveau_Click
        AddHandler gri_MesuGen.btn_Dupliquer_Click, AddressOf gri_MesuGen_btn_Dupliquer_Click
        AddHandler gri_MesuGen.btn_Modifier_Click, AddressOf gri_MesuGen_btn_Modifier_Click
        AddHandler gri_MesuGen.btn_Supprimer_Click, AddressOf gri_MesuGen_btn_Supprimer_Click

        AddHandler gri_MesuCalcTyp.btn_Nouveau_Click, AddressOf gri_mesucalctyp_btn_Nouveau_Click
        AddHandler gri_MesuCalcTyp.btn_Dupliquer_Click, AddressOf gri_mesucalctyp_btn_Dupliquer_Click
        AddHandler gri_MesuCalcTyp.btn_Modifier_Click, AddressOf gri_mesucalctyp_btn_Modifier_Click
        AddHandler gri_MesuCalcTyp.btn_Supprimer_Click, AddressOf gri_mesucalctyp_btn_Supprimer_Click

        AddHandler gri_MesuCalcGen.btn_Nouveau_Click, AddressOf gri_mesucalcGen_btn_Nouveau_Click
        AddHandler gri_MesuCalcGen.btn_Dupliquer_Click, AddressOf gri_mesucalcGen_btn_Dupliquer_Click
        AddHandler gri_MesuCalcGen.btn_Modifier_Click, AddressOf gri_mesucalcGen_btn_Modifier_Click
        AddHandler gri_MesuCalcGen.btn_Supprimer_Click, AddressOf gri_mesucalcGen_btn_Supprimer_Click

        ' Every grid receives this form as frmParent. Only the two generic grids, plain and
        ' calculated, are also given Set_Configuration_Specifique.
        gri_MesuERP.frmParent = Me
        gri_MesuTyp.frmParent = Me
        gri_MesuExt.frmParent = Me
        gri_MesuGen.frmParent = Me
        gri_MesuGen.Set_Configuration_Specifique()

        gri_MesuCalcTyp.frmParent = Me
        gri_MesuCalcGen.frmParent = Me
        gri_MesuCalcGen.Set_Configuration_Specifique()

        ' Must run after InitializeComponent, because the five txt_Mesure boxes it puts into the
        ' array are created by the designer code.
        Formulaire_Grouper_Controles()

    End Sub

    ''' <summary>
    ''' Removes the same delegates that Formulaire_Initialiser added, grid by grid. Any exception is
    ''' swallowed so that closing the form goes ahead anyway.
    ''' </summary>
    Private Sub Formulaire_Deconnecter_Evenements()

        Try
            ' Events Mesures ERP
            RemoveHandler gri_MesuERP.btn_Actualiser_Click, AddressOf gri_mesuerp_btn_Actualiser_Click
            RemoveHandler gri_MesuERP.btn_Nouveau_Click, AddressOf gri_mesuerp_btn_Nouveau_Click
            RemoveHandler gri_MesuERP.btn_Dupliquer_Click, AddressOf gri_mesuerp_btn_Dupliquer_Click
            RemoveHandler gri_MesuERP.btn_Modifier_Click, AddressOf gri_mesuerp_btn_Modifier_Click
            RemoveHandler gri_MesuERP.btn_Supprimer_Click, AddressOf gri_mesuerp_btn_Supprimer_Click

            ' Events Mesures agregees
            RemoveHandler gri_MesuTyp.btn_Nouveau_Click, AddressOf gri_mesutyp_btn_Nouveau_Click
            RemoveHandler gri_MesuTyp.btn_Dupliquer_Click, AddressOf gri_mesutyp_btn_Dupliquer_Click
            RemoveHandler gri_MesuTyp.btn_Modifier_Click, AddressOf gri_mesutyp_btn_Modifier_Click
            RemoveHandler gri_MesuTyp.btn_Supprimer_Click, AddressOf gri_mesutyp_btn_Supprimer_Click

            RemoveHandler gri_MesuExt.btn_Nouveau_Click, AddressOf gri_mesuExt_btn_Nouveau_Click
            RemoveHandler gri_MesuExt.btn_Dupliquer_Click, AddressOf gri_mesuExt_btn_Dupliquer_Click
            RemoveHandler gri_MesuExt.btn_Modifier_Click, AddressOf gri_mesuExt_btn_Modifier_Click
            RemoveHandler gri_MesuExt.btn_Supprimer_Click, AddressOf gri_mesuExt_btn_Supprimer_Click

            RemoveHandler gri_MesuGen.btn_Nouveau_Click, AddressOf gri_MesuGen_btn_Nouveau_Click
            RemoveHandler gri_MesuGen.btn_Dupliquer_Click, AddressOf gri_MesuGen_btn_Dupliquer_Click
            RemoveHandler gri_MesuGen.btn_Modifier_Click, AddressOf gri_MesuGen_btn_Modifier_Click
            RemoveHandler gri_MesuGen.btn_Supprimer_Click, AddressOf gri_MesuGen_btn_Supprimer_Click

            RemoveHandler gri_MesuCalcTyp.btn_Nouveau_Click, AddressOf gri_mesucalctyp_btn_Nouveau_Click
            RemoveHandler gri_MesuCalcTyp.btn_Dupliquer_Click, AddressOf gri_mesucalctyp_btn_Dupliquer_Click
            RemoveHandler gri_MesuCalcTyp.btn_Modifier_Click, AddressOf gri_mesucalctyp_btn_Modifier_Click
            RemoveHandler gri_MesuCalcTyp.btn_Supprimer_Click, AddressOf gri_mesucalctyp_btn_Supprimer_Click

            RemoveHandler gri_MesuCalcGen.btn_Nouveau_Click, AddressOf gri_mesucalcGen_btn_Nouveau_Click
            RemoveHandler gri_MesuCalcGen.btn_Dupliquer_Click, AddressOf gri_mesucalcGen_btn_Dupliquer_Click
            RemoveHandler gri_MesuCalcGen.btn_Modifier_Click, AddressOf gri_mesucalcGen_btn_Modifier_Click
            RemoveHandler gri_MesuCalcGen.btn_Supprimer_Click, AddressOf gri_mesucalcGen_btn_Supprimer_Click

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Traite les touches spéciales (escape, retour, tab, ...) de chaque control que
    ''' l'objet form aurait laissé passer, c'est à dire que la donnée a pu être validée
    ''' ou qu'aucun traitement de validation n'a été fait sur la donnée (TabControl,
    ''' Radio Button,...)
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Escape closes the form and records that it was closed this way. Every other key falls
        ' through with no handling.
        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_clic = True
                Me.Close()
        End Select

    End Sub

#End Region

#Region "Gestion de l'ihm"

    ''' <summary>
    ''' Autosizes the columns of all seven grids. The flag check keeps this from running during
    ''' construction and configuration, before the grids have a table style and data.
    ''' </summary>
    Private Sub frmCubeMajAvance_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        If _FormulaireCharge Then
            gri_MesuERP.gri_Mesure.CalcAutosize()
            gri_MesuTyp.gri_Mesure.CalcAutosize()
            gri_MesuExt.gri_Mesure.CalcAutosize()
            gri_MesuGen.gri_Mesure.CalcAutosize()
            gri_MesuCalcTyp.gri_Mesure.CalcAutosize()
            gri_MesuCalcGen.gri_Mesure.CalcAutosize()
            gri_AxeConf.CalcAutosize()
        End If

    End Sub

    ''' <summary>
    ''' Recomputes column widths only for the grid that has just become visible. A grid in a hidden
    ''' tab can be sized wrongly, because a resize of the form only autosizes the grids in their
    ''' current state.
    ''' </summary>
    Private Sub ongr_principal_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ongr_principal.SelectedIndexChanged

        If ongr_principal.SelectedTab Is ong_MesuERP Then
            gri_MesuERP.gri_Mesure.CalcAutosize()
        ElseIf ongr_principal.SelectedTab Is ong_MesuTyp Then
            gri_MesuTyp.gri_Mesure.CalcAutosize()
        ElseIf ongr_principal.SelectedTab Is ong_MesuExt Then
            gri_MesuExt.gri_Mesure.CalcAutosize()
        ElseIf ongr_principal.SelectedTab Is ong_MesuGen Then
            gri_MesuGen.gri_Mesure.CalcAutosize()
        ElseIf ongr_principal.SelectedTab Is ong_MesuCalcTyp Then
            gri_MesuCalcTyp.gri_Mesure.CalcAutosize()
        ElseIf ongr_principal.SelectedTab Is ong_MesuCalcGen Then
            gri_MesuCalcGen.gri_Mesure.CalcAutosize()
        ElseIf ongr_principal.SelectedTab Is ong_Axes Then
            gri_AxeConf.CalcAutosize()
        End If

    End Sub

    ''' <summary>
    ''' Called from Formulaire_Configurer, not from the constructor. Besides setting texts, it fills
    ''' _LibAxe, _LibMesure and _LibMesureERP, which are later passed as column labels to the
    ''' measure dialogs. Those labels stay empty until configuration has run.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        ong_MesuERP.Text = g_Local.GetText(Asy.IdRes, "_#0754", "Mesures simples ERP")
        ong_MesuTyp.Text = g_Local.GetText(Asy.IdRes, "_#1244", "Mesures pour ce cube")
        ong_MesuExt.Text = g_Local.GetText(Asy.IdRes, "_#1955", "Mesures externes")
        ong_MesuGen.Text = g_Local.GetText(Asy.IdRes, "_#0401", "Mesures génériques")
        ong_MesuCalcTyp.Text = g_Local.GetText(Asy.IdRes, "_#0893", "Mesures calculées pour ce cube")
        ong_MesuCalcGen.Text = g_Local.GetText(Asy.IdRes, "_#1524", "Mesures calculées génériques")
        ong_Mesures.Text = g_Local.GetText(Asy.IdRes, "_#0892", "Mesures simples configurables")
        ong_Axes.Text = g_Local.GetText(Asy.IdRes, "_#0891", "Axes configurables")

        _LibAxe = g_Local.GetText(Asy.IdRes, "_#0894", "Axe")
        _LibMesure = g_Local.GetText(Asy.IdRes, "_#0757", "Mesure")
        _LibMesureERP = g_Local.GetText(Asy.IdRes, "_#0983", "Mesure ERP")

        btn_MAJ_Axe.Text = g_Local.GetText(Asy.IdRes, "_#0896", "Mettre à jour la base")
        btn_MAJ_Mesure.Text = g_Local.GetText(Asy.IdRes, "_#0896", "Mettre à jour la base")
        btn_AgencerGroupes.Text = g_Local.GetText(Asy.IdRes, "_#1251", "Agencer les groupes et mesures")
        btn_Fermer.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")

        gri_MesuERP.btn_ts_Actualiser.Text = g_Local.GetText(Asy.IdRes, "_#0984", "Actualisation Auto.")
        gri_MesuERP.btn_ts_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        gri_MesuERP.btn_ts_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        gri_MesuERP.btn_ts_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        gri_MesuERP.btn_ts_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        gri_MesuTyp.btn_ts_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        gri_MesuTyp.btn_ts_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        gri_MesuTyp.btn_ts_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        gri_MesuTyp.btn_ts_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        gri_MesuExt.btn_ts_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        gri_MesuExt.btn_ts_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        gri_MesuExt.btn_ts_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        gri_MesuExt.btn_ts_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        gri_MesuGen.lbl_Filtre.Text = g_Local.GetText(Asy.IdRes, "_#1245", "Voir") & " :"
        gri_MesuGen.chk_Filtre_Specifique.Text = g_Local.GetText(Asy.IdRes, "_#1247", "Les mesures génériques spécifiques")
        gri_MesuGen.chk_Filtre_Standard.Text = g_Local.GetText(Asy.IdRes, "_#1248", "Les mesures génériques standard")

        gri_MesuGen.btn_ts_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        gri_MesuGen.btn_ts_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        gri_MesuGen.btn_ts_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        gri_MesuGen.btn_ts_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        gri_MesuCalcTyp.btn_ts_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        gri_MesuCalcTyp.btn_ts_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        gri_MesuCalcTyp.btn_ts_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        gri_MesuCalcTyp.btn_ts_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        gri_MesuCalcGen.lbl_Filtre.Text = g_Local.GetText(Asy.IdRes, "_#1245", "Voir") & " :"
        gri_MesuCalcGen.chk_Filtre_Specifique.Text = g_Local.GetText(Asy.IdRes, "_#1249", "Les mesures calculées génériques spécifiques")
        gri_MesuCalcGen.chk_Filtre_Standard.Text = g_Local.GetText(Asy.IdRes, "_#1250", "Les mesures calculées génériques standard")
        gri_MesuCalcGen.btn_ts_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#0905", "Nouvelle")
        gri_MesuCalcGen.btn_ts_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        gri_MesuCalcGen.btn_ts_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        gri_MesuCalcGen.btn_ts_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

        ' The axe toolbar title is cleared rather than localised. The grids' filter labels get a
        ' localised text followed by " :".
        lbl_ts_AxeConf_Titre.Text = ""
        btn_ts_AxeConf_Nouveau.Text = g_Local.GetText(Asy.IdRes, "_#1831", "Nouvel")
        btn_ts_AxeConf_Modifier.Text = g_Local.GetText(Asy.IdRes, "_#0605", "Modifier")
        btn_ts_AxeConf_Dupliquer.Text = g_Local.GetText(Asy.IdRes, "_#0906", "Dupliquer")
        btn_ts_AxeConf_Supprimer.Text = g_Local.GetText(Asy.IdRes, "_#0948", "Supprimer")

    End Sub

    ''' <summary>
    ''' Maps array positions 0 to 4 to the designer boxes, so that MesuConf_Saisie_Charger,
    ''' Formulaire_Agencer_Cube_Heritage and Formulaire_Saisie_Agencer can loop over them.
    ''' </summary>
    Private Sub Formulaire_Grouper_Controles()

        _tab_txt_Mesure(0) = txt_Mesure0
        _tab_txt_Mesure(1) = txt_Mesure1
        _tab_txt_Mesure(2) = txt_Mesure2
        _tab_txt_Mesure(3) = txt_Mesure3
        _tab_txt_Mesure(4) = txt_Mesure4

    End Sub


#End Region

    ''' <summary>
    ''' Entry point that must be called once before ShowDialog. The steps run in this order: texts,
    ''' key roots, the ERP source type, the tab set, the grid layouts, then data loading, the
    ''' warning, and the appearance of the boxes for the parent cube. The loaded flag is set only
    ''' when all of these are done. p_AppCube is ByRef but is only read.
    ''' </summary>
    Public Sub Formulaire_Configurer(p_oBag As claBag, ByRef p_AppCube As claAppCubeAbstract)

        _oBag = p_oBag

        _App_cube = p_AppCube

        _TypeCube = p_AppCube.Info.TypeCube

        Formulaire_Localiser()

        ' %1 in the localised title is replaced by the cube name.
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0897", "Configuration avancée du cube %1", _App_cube.Info.NomCube)

        ' For example, abbreviation "VT" gives "_VT". This suffix ends every per-cube key root
        ' built below.
        _ColonneConfigCube = "_" & _App_cube.Info.Abreviation

        ' Chooses the parent cube's suffix. A cube whose table abbreviation differs from its own
        ' abbreviation uses "_" plus the table abbreviation, for example "_VE". Otherwise it uses
        ' the ERP measure suffix the cube keeps in the registry, if there is one, and otherwise an
        ' empty suffix, which means no parent cube.
        If _App_cube.Info.AbreviationTableCube <> _App_cube.Info.Abreviation Then
            _ColonneConfigCubeHeritage = "_" & _App_cube.Info.AbreviationTableCube
        ElseIf _App_cube.SuffixeMesureERP_DansRegistre.Length > 0 Then
            _ColonneConfigCubeHeritage = "_" & _App_cube.SuffixeMesureERP_DansRegistre
        Else
            _ColonneConfigCubeHeritage = ""
        End If

        ' Every measure root built below carries the environment number. Example: Id_Env 3 and
        ' abbreviation "VT" give "env_3_mesure_conf_VT". Axe roots carry none, like the keys the
        ' axe dialog writes. Generic measure roots have no cube suffix
        ' because they are shared by all cubes of the environment.
        Dim PrefixeRacineRegistre = "env_" & _oBag.UserInfo.Id_Env & "_"

        ' The parent axe root exists only when there is a parent suffix. AxeConf_Get_New_Dataset
        ' checks the same condition before reading it.
        _RacineAxeConf = "axe_conf" & _ColonneConfigCube
        If Not String.IsNullOrWhiteSpace(_ColonneConfigCubeHeritage) Then
            _RacineAxeConfHeritage = "axe_conf" & _ColonneConfigCubeHeritage
        Else
            _RacineAxeConfHeritage = String.Empty
        End If

        _RacineMesuConf = PrefixeRacineRegistre & "mesure_conf" & _ColonneConfigCube
        _RacineMesuERP = PrefixeRacineRegistre & "mesure_erp" & _ColonneConfigCube
        _RacineMesu_Generique = PrefixeRacineRegistre & "mesure_gen_spe"
        _RacineMesuCalc_Generique = PrefixeRacineRegistre & "mesure_calc_gen_spe"

        _RacineMesu_Typee = PrefixeRacineRegistre & "mesure_typ_spe" & _ColonneConfigCube
        _RacineMesu_Externe = PrefixeRacineRegistre & "mesure_ext_spe" & _ColonneConfigCube
        _RacineMesuCalc_Typee = PrefixeRacineRegistre & "mesure_calc" & _ColonneConfigCube

        ' 15 characters. MesuAgre_Action_Dupliquer uses this count as a Substring offset.
        _Lg_Racine_FieldName_MesuAgreStandard = "mesure_gen_std_".Length

        ' Read once per configuration. Every later test of the source type in this form uses this
        ' value.
        _Type_Client_Source = _App_cube.Registre_ReadKey_Env("ERP", "prileza", False)

        ' Parametres de generation des onglets
        With ongr_principal
            .SuspendLayout()

            ' Tabs are rebuilt from scratch. The CRM layout has only the four typed and generic
            ' tabs. The ERP layout adds the ERP tab when the cube has ERP measures, and always
            ' adds the external and axes tabs. The source "fichier" leaves the ERP refresh button
            ' hidden.
            .TabPages.Clear()
            If _App_cube.Config_DepuisTablesCRM Then
                .TabPages.Add(ong_MesuTyp)
                .TabPages.Add(ong_MesuGen)
                .TabPages.Add(ong_MesuCalcTyp)
                .TabPages.Add(ong_MesuCalcGen)
            Else
                If _App_cube.Config_MesuresERP Then
                    .TabPages.Add(ong_MesuERP)
                    If _Type_Client_Source <> "fichier" Then
                        gri_MesuERP.btn_ts_Actualiser.Visible = True
                    End If
                End If
                .TabPages.Add(ong_MesuTyp)
                .TabPages.Add(ong_MesuExt)
                .TabPages.Add(ong_MesuGen)
                .TabPages.Add(ong_MesuCalcTyp)
                .TabPages.Add(ong_MesuCalcGen)

                ' The simple-measures tab with its five boxes exists only for these six cube
                ' types. For other cubes the boxes are still loaded but are never shown.
                If _App_cube.TypeCube = eTypeCube.GAO1 _
                    OrElse _App_cube.TypeCube = eTypeCube.Stock1 _
                    OrElse _App_cube.TypeCube = eTypeCube.Factures_A2 _
                    OrElse _App_cube.TypeCube = eTypeCube.RH1 _
                    OrElse _App_cube.TypeCube = eTypeCube.Budget_CDG1 _
                    OrElse _App_cube.TypeCube = eTypeCube.Disponibilites_GAO2 Then

                    .TabPages.Add(ong_Mesures)

                End If

                .TabPages.Add(ong_Axes)
            End If


            ' ong_MesuTyp is added in both branches, so this selection always points at a tab that
            ' is present.
            .SelectedTab = ong_MesuTyp

            .ResumeLayout()
        End With

        ' Chargement de la configuration des grilles
        gri_MesuERP.chk_Filtre_Specifique.Checked = True
        gri_MesuERP.chk_Filtre_Standard.Checked = False

        gri_MesuTyp.chk_Filtre_Specifique.Checked = True
        gri_MesuTyp.chk_Filtre_Standard.Checked = False

        gri_MesuExt.chk_Filtre_Specifique.Checked = True
        gri_MesuExt.chk_Filtre_Standard.Checked = False

        gri_MesuGen.chk_Filtre_Specifique.Checked = True
        gri_MesuGen.chk_Filtre_Standard.Checked = False

        gri_MesuCalcTyp.chk_Filtre_Specifique.Checked = True
        gri_MesuCalcTyp.chk_Filtre_Standard.Checked = False

        gri_MesuCalcGen.chk_Filtre_Specifique.Checked = True
        gri_MesuCalcGen.chk_Filtre_Standard.Checked = False

        ' Grid layouts have to exist before Formulaire_Saisie_Charger binds tables to them.
        gri_MesuERP.InitGrille()
        gri_MesuTyp.InitGrille()
        gri_MesuExt.InitGrille()
        gri_MesuGen.InitGrille()
        gri_MesuCalcTyp.InitGrille()
        gri_MesuCalcGen.InitGrille()

        AxeConf_InitGrille()

        ' Chargement de la configuration du cube
        Formulaire_Saisie_Charger()

        ' With the gateway source, local edits are allowed for testing, but the three-line warning
        ' says they will be lost at the next synchronisation.
        If _Type_Client_Source = "passerelle" Then
            lbl_Msg_Warning.Text = g_Local.GetText(Asy.IdRes, "_#2022", "Attention, les modifications doivent être réalisées uniquement sur la passerelle !") & Chr(13) & Chr(10)
            lbl_Msg_Warning.Text += g_Local.GetText(Asy.IdRes, "_#2023", "Vos modifications locales sont réservées à des tests de validation.") & Chr(13) & Chr(10)
            lbl_Msg_Warning.Text += g_Local.GetText(Asy.IdRes, "_#2024", "Elles seront perdues lors d'une prochaine synchronisation avec la passerelle.")
        Else
            lbl_Msg_Warning.Text = String.Empty
        End If

        ' Must run after Formulaire_Saisie_Charger has filled the boxes. It marks only the empty
        ' ones, and Formulaire_Saisie_Agencer then chooses each button image from the final text.
        If _ColonneConfigCubeHeritage.Length > 0 Then
            Formulaire_Agencer_Cube_Heritage()
        End If
        Formulaire_Saisie_Agencer()


        ' Only from here on do the resize and filter-change handlers take effect.
        _FormulaireCharge = True

    End Sub

    ''' <summary>
    ''' Full reload. Each measure grid gets a new table from the registry, and schema data is added
    ''' for the generic tabs, followed by the five simple-measure boxes, the axe table and the axe
    ''' buttons. Used at configuration time and after the groups dialog closes with OK.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()

        dt_Groupe = _App_cube.Get_table_Groupe()

        ' Mesures ERP
        If _App_cube.Config_MesuresERP Then
            MesuERP_Charger_Dataset()
            gri_MesuERP.Charger_Grille()
        End If

        ' Mesures specifiques agrégées
        MesuTyp_Charger_Dataset()
        gri_MesuTyp.Charger_Grille()

        MesuExt_Charger_Dataset()
        gri_MesuExt.Charger_Grille()

        MesuGen_Charger_Dataset()
        gri_MesuGen.Charger_Grille()

        MesuCalcTyp_Charger_Dataset()
        gri_MesuCalcTyp.Charger_Grille()

        MesuCalcGen_Charger_Dataset()
        gri_MesuCalcGen.Charger_Grille()

        ' Mesures simples specifiques
        MesuConf_Saisie_Charger()

        ' Axes configurables
        AxeConf_Charger_Dataset()
        AxeConf_Charger_Grille()
        AxeConf_Agencer()


    End Sub

    ''' <summary>
    ''' Reload after an edit. The visible tab's table is merged in place, so its binding and scroll
    ''' state survive, while every other tab gets a new table and a rebound grid. Merge adds and
    ''' updates rows by key but leaves in place rows that are missing from the new data, which is
    ''' why the delete paths remove rows from the table themselves.
    ''' </summary>
    Private Sub Formulaire_Saisie_Raffraichir()

        dt_Groupe = _App_cube.Get_table_Groupe()

        ' Mesures ERP
        If _App_cube.Config_MesuresERP Then
            If ongr_principal.SelectedTab Is ong_MesuERP Then
                MesuERP_Raffraichir_Dataset()
            Else
                MesuERP_Charger_Dataset()
                gri_MesuERP.Charger_Grille()
            End If
        End If

        ' Mesures specifiques agrégées
        If ongr_principal.SelectedTab Is ong_MesuTyp Then
            MesuTyp_Raffraichir_Dataset()
        Else
            MesuTyp_Charger_Dataset()
            gri_MesuTyp.Charger_Grille()
        End If

        If ongr_principal.SelectedTab Is ong_MesuExt Then
            MesuExt_Raffraichir_Dataset()
        Else
            MesuExt_Charger_Dataset()
            gri_MesuExt.Charger_Grille()
        End If

        If ongr_principal.SelectedTab Is ong_MesuGen Then
            MesuGen_Raffraichir_Dataset()
        Else
            MesuGen_Charger_Dataset()
            gri_MesuGen.Charger_Grille()
        End If

        If ongr_principal.SelectedTab Is ong_MesuCalcTyp Then
            MesuCalcTyp_Raffraichir_Dataset()
        Else
            MesuCalcTyp_Charger_Dataset()
            gri_MesuCalcTyp.Charger_Grille()
        End If

        If ongr_principal.SelectedTab Is ong_MesuCalcGen Then
            MesuCalcGen_Raffraichir_Dataset()
        Else
            MesuCalcGen_Charger_Dataset()
            gri_MesuCalcGen.Charger_Grille()
        End If

        If ongr_principal.SelectedTab Is ong_Axes Then
            AxeConf_Raffraichir_Dataset()
        Else
            AxeConf_Charger_Dataset()
            AxeConf_Charger_Grille()
        End If
        AxeConf_Agencer()

    End Sub


#Region "Saisie cube detaillé"

    ''' <summary>
    ''' For each empty simple-measure box, looks for a name saved for the same measure number under
    ''' the parent suffix, for example "mesure_conf_VE1nom" for box 0. If one exists, the box is
    ''' shown as unavailable, so this cube does not define a measure that the parent already uses.
    ''' </summary>
    Private Sub Formulaire_Agencer_Cube_Heritage()

        Dim I As Integer
        Dim l_RegKey As String
        Dim l_Value As String
        I = 0
        For I = 0 To 4
            If _tab_txt_Mesure(I).BoxText.Length = 0 Then
                l_RegKey = "mesure_conf" & _ColonneConfigCubeHeritage & CStr(I + 1) & "nom"
                l_Value = _App_cube.Registre_ReadKey_Env(l_RegKey, "", False)
                If l_Value.Length > 0 Then
                    Formulaire_Desactiver_TextBox(_tab_txt_Mesure(I))
                End If
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Shows the unavailable label, colours the box and hides its button. The width shrinks by 19
    ''' px, the space of the hidden button, only when the button was still visible.
    ''' </summary>
    Private Sub Formulaire_Desactiver_TextBox(ByVal p_TextBox As VSTextBox)

        With p_TextBox
            .BoxText = "< " + g_Local.GetText(Asy.IdRes, "_#0985", "Indisponible") + " >"
            .BoxBackColor = Color.LemonChiffon
            .BoxRoBackColor = Color.LemonChiffon
            With p_TextBox
                If .RbtnVisible Then
                    .Width = .Width - 19
                End If
            End With
            .RbtnVisible = False

        End With

    End Sub

    ''' <summary>
    ''' Image 0 marks an empty box and image 1 a filled one. Boxes marked unavailable contain text,
    ''' so they get image 1, but their button is already hidden.
    ''' </summary>
    Private Sub Formulaire_Saisie_Agencer()

        Dim I As Integer
        For I = 0 To 4
            If String.IsNullOrEmpty(_tab_txt_Mesure(I).BoxText) Then
                _tab_txt_Mesure(I).RbtnImage = iml_TextBox.Images(0)
            Else
                _tab_txt_Mesure(I).RbtnImage = iml_TextBox.Images(1)
            End If
        Next I

    End Sub

    ''' <summary>
    ''' The groups dialog gets the bag and the cube with both flags False. OK triggers a full
    ''' reload, because moving groups can change positions in every measure tab.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Fenetre_Groupes()

        Dim frm As frmCubeMajAvanceGroupe
        frm = New frmCubeMajAvanceGroupe

        frm.Formulaire_Configurer(_oBag, _App_cube, False, False)
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Formulaire_Saisie_Charger()
        End If

        frm.Dispose()

    End Sub


    ''' <summary>
    ''' Creates an ERP measure. It builds a row with default values, lets frmCubeMajAvanceColonne
    ''' edit it, and keeps it only if the dialog returns OK with a long name. The row is added to
    ''' the grid's table and saved, the cube's ERP list is refreshed, and the new FieldName becomes
    ''' the grid's current row.
    ''' </summary>
    Private Sub MesuERP_Action_Creer()

        ' At 100 or more rows, creation stops without a message. MesuERP_Get_New_Index searches
        ' only indexes up to 100.
        If gri_MesuERP.dt_Mesure.Rows.Count >= 100 Then
            Exit Sub
        End If

        Dim frm As New frmCubeMajAvanceColonne
        Dim rowMesure As dtMesureRow
        Dim NewIndex As Integer

        NewIndex = MesuERP_Get_New_Index()

        If NewIndex <> -1 Then
            ' Remembers the selected FieldName, so that a cancel lets Select_FieldName_Courant
            ' return to the same row after the refresh.
            gri_MesuERP.Memoriser_FieldName_Courant()

            rowMesure = CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).InitNewRow
            With rowMesure
                .Index = CShort(NewIndex)
                .Position = 0

                .FieldCode = ""
                .SetFieldName_Mesure_ERP()
                .LongName = ""
                .ShortName = ""
                .GroupName = "mes_div"

                .Confidentiel = False
                .External = False
                .id_Style = 1

                .Operat = ""
                .OperandA = ""
                .OperandB = ""
                .Expression = ""

                .Cube_Field = True
                .List_Field = True

                .Cube_DecimalDigits = -1
                .Colorization = 1
                .List_SumVisible = True
                .List_Width = 75
                .List_DecimalDigits = 0

                ' The root is the ERP measure root followed by the new index, for example
                ' "env_3_mesure_erp_VT" followed by 12.
                rowMesure.RacineCle = _RacineMesuERP & NewIndex
            End With

            frm.RowMesure = rowMesure
            frm.dt_MesuERP = gri_MesuERP.dt_Mesure
            frm.LibCol = _LibMesureERP
            frm.IndexCol = rowMesure.Index
            ' TypeSaisie 2 is the value this form passes for ERP measures. The simple measures use
            ' 1, and the other prefixes use 0.
            frm.TypeSaisie = 2
            frm.RacineMesuERP = _RacineMesuERP
            frm.Formulaire_Configurer(_oBag, _App_cube)

            ' OK alone is not enough: a row with an empty long name is treated as cancelled and
            ' never added.
            Dim ActionOK As Boolean = ((frm.ShowDialog() = DialogResult.OK) AndAlso Not String.IsNullOrEmpty(rowMesure.LongName))

            frm.Dispose()

            If ActionOK Then
                ' The position is requested only after OK, because the dialog may have changed the
                ' group.
                rowMesure.Position = _App_cube.Mesure_Config_GetNewPosition(rowMesure.GroupName)
                gri_MesuERP.dt_Mesure.Rows.Add(rowMesure)
                _App_cube.MesureRow_Enregistrer(rowMesure)
                _App_cube.Refresh_Mesures_ERP()
                gri_MesuERP.FieldName_Courant = rowMesure.FieldName
                _FormulaireModifie = True
            End If

            ' Runs even after a cancel. Since the ERP tab is the visible one, its table is merged,
            ' not replaced, and the remembered row is selected again.
            Formulaire_Saisie_Raffraichir()
            gri_MesuERP.Select_FieldName_Courant()

        End If

    End Sub

    ''' <summary>
    ''' Copies the selected ERP row column by column into a new row. It then gives the copy a new
    ''' index and root and clears its long and short names, so the user has to name the copy before
    ''' it is kept.
    ''' </summary>
    Private Sub MesuERP_Action_Dupliquer()

        If gri_MesuERP.gri_Mesure.CurrentRowIndex <> -1 Then

            If gri_MesuERP.dt_Mesure.Rows.Count >= 100 Then
                Exit Sub
            End If

            Dim frm As New frmCubeMajAvanceColonne

            Dim rowMesure As dtMesureRow
            Dim newRowMesure As dtMesureRow
            Dim NewIndex As Integer
            Dim Col As DataColumn

            NewIndex = MesuERP_Get_New_Index()

            ' The index is computed before the selection is read, and the selection is remembered
            ' for reselection after the refresh.
            gri_MesuERP.Memoriser_FieldName_Courant()

            rowMesure = gri_MesuERP.dv_Mesure(gri_MesuERP.gri_Mesure.CurrentRowIndex).Row

            If NewIndex <> -1 Then

                newRowMesure = CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).NewdtMesureRow()
                For Each Col In gri_MesuERP.dt_Mesure.Columns
                    newRowMesure(Col) = rowMesure(Col)
                Next
                With newRowMesure
                    .Index = CShort(NewIndex)
                    .Position = 0
                    .SetFieldName_Mesure_ERP()
                    .LongName = ""
                    .ShortName = ""

                    .RacineCle = _RacineMesuERP & NewIndex
                End With

                frm.RowMesure = newRowMesure
                frm.dt_MesuERP = gri_MesuERP.dt_Mesure
                frm.LibCol = _LibMesureERP
                frm.IndexCol = newRowMesure.Index
                frm.TypeSaisie = 2
                frm.Formulaire_Configurer(_oBag, _App_cube)

                Dim ActionOK As Boolean = ((frm.ShowDialog() = DialogResult.OK) AndAlso Not String.IsNullOrEmpty(newRowMesure.LongName))

                frm.Dispose()

                If ActionOK Then
                    newRowMesure.Position = _App_cube.Mesure_Config_GetNewPosition(newRowMesure.GroupName)
                    gri_MesuERP.dt_Mesure.Rows.Add(newRowMesure)
                    _App_cube.MesureRow_Enregistrer(newRowMesure)
                    _App_cube.Refresh_Mesures_ERP()
                    gri_MesuERP.FieldName_Courant = newRowMesure.FieldName
                    _FormulaireModifie = True
                End If

                Formulaire_Saisie_Raffraichir()
                gri_MesuERP.Select_FieldName_Courant()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Edits the selected ERP row in place. Standard rows are never written back. For other rows,
    ''' the saved entry is deleted first and then written again, or left deleted if the long name
    ''' was cleared, in which case the row also leaves the table.
    ''' </summary>
    Private Sub MesuERP_Action_Modifier()

        If gri_MesuERP.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim frm As New frmCubeMajAvanceColonne
            Dim rowMesure As dtMesureRow
            Dim ActionOK As Boolean = False

            rowMesure = gri_MesuERP.dv_Mesure(gri_MesuERP.gri_Mesure.CurrentRowIndex).Row

            frm.RowMesure = rowMesure
            frm.dt_MesuERP = gri_MesuERP.dt_Mesure
            frm.LibCol = _LibMesureERP
            frm.IndexCol = rowMesure.Index
            frm.TypeSaisie = 2

            frm.Formulaire_Configurer(_oBag, _App_cube)

            ActionOK = (frm.ShowDialog = DialogResult.OK)

            frm.Dispose()

            If ActionOK Then
                If Not rowMesure.Standard Then
                    _App_cube.MesureRow_Supprimer(rowMesure)
                    If String.IsNullOrEmpty(rowMesure.LongName) Then
                        CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure)
                    Else
                        _App_cube.MesureRow_Enregistrer(rowMesure)
                    End If
                    _App_cube.Refresh_Mesures_ERP()
                    _FormulaireModifie = True
                End If
            End If

            ' Only a merge: the row has been edited or removed in the table itself, and the other
            ' tabs do not depend on ERP measure changes.
            MesuERP_Raffraichir_Dataset()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected ERP measure after two checks. A measure that a calculated measure uses
    ''' as an operand cannot be deleted, and the user must confirm. No standard check is made here,
    ''' unlike the aggregated and calculated deletes.
    ''' </summary>
    Private Sub MesuERP_Action_Supprimer()

        If gri_MesuERP.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#0987", "Suppression d'une mesure ERP")
            Dim MsgOper As String = ""
            Dim rowMesure As dtMesureRow

            ' Remembers the row above the deleted one, so that Select_FieldName_Courant has a
            ' neighbour to land on after the reload.
            gri_MesuERP.Memoriser_FieldName_Precedent()
            rowMesure = gri_MesuERP.dv_Mesure(gri_MesuERP.gri_Mesure.CurrentRowIndex).Row

            ' Mesure_Chercher_Operande returns the name of a calculated measure that uses this
            ' FieldName, or Nothing when no measure does.
            MsgOper = _App_cube.Mesure_Chercher_Operande(rowMesure.FieldName)
            If Not (MsgOper Is Nothing) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1255", "Cette mesure est utilisée comme opérande de la mesure calculée '%1'.", MsgOper) & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée."),
                       MsgBoxStyle.Critical, Titre)
                Exit Sub
            End If

            If MsgBox(g_Local.GetText(Asy.IdRes, "_#0986", "La mesure '%1' va être supprimée.", rowMesure.FieldName) & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"),
                       MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Titre) = MsgBoxResult.No Then
                Exit Sub
            End If

            _App_cube.MesureRow_Supprimer(rowMesure)

            CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure)

            _App_cube.Refresh_Mesures_ERP()

            gri_MesuERP.Charger_Grille()
            gri_MesuERP.Select_FieldName_Courant()

            _FormulaireModifie = True

        End If

    End Sub

    ''' <summary>
    ''' Returns a free ERP index from 1 to 100, or -1 after an error message. An empty table gives
    ''' 1. Otherwise it counts upward from the largest index until it finds a root that no row uses.
    ''' For example, a largest index of 7 tries 8 first.
    ''' </summary>
    Private Function MesuERP_Get_New_Index() As Integer

        Dim CurrentMaxIndex As Integer
        Dim NewFieldName As String
        Dim NewColName As String

        If gri_MesuERP.dt_Mesure.Rows.Count = 0 Then
            Return 1
        Else
            ' MAX(index) over the table's rows. The Do loop increments before testing, so the
            ' first candidate is one above the largest index.
            CurrentMaxIndex = CType(gri_MesuERP.dt_Mesure.Compute("MAX(index)", ""), Integer)

            Do
                CurrentMaxIndex += 1
                NewFieldName = _RacineMesuERP & CurrentMaxIndex
            Loop Until (CurrentMaxIndex >= 101) OrElse Not CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).ExistsRacineCle(NewFieldName)

            ' Reaching 101 means the upward search ran out, for example with a largest index of
            ' 100. The search then restarts at 1 and takes the first index whose root is unused
            ' and whose three-digit name, such as "mesure_erp_005", is not a key in the table.
            If CurrentMaxIndex = 101 Then
                CurrentMaxIndex = 0
                Do
                    CurrentMaxIndex += 1
                    NewFieldName = _RacineMesuERP & CurrentMaxIndex
                    NewColName = "mesure_erp_" & CurrentMaxIndex.ToString("000")
                Loop Until (CurrentMaxIndex >= 101) OrElse
                    Not (CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).ExistsRacineCle(NewFieldName) OrElse
                    gri_MesuERP.dt_Mesure.Rows.Contains(NewColName))

            End If

            ' 101 after both passes means no index could be found. The caller treats -1 as "do
            ' nothing".
            If CurrentMaxIndex = 101 Then
                MsgBox("Internal Error - MesuERP_Get_New_Index/Next Index = " & CurrentMaxIndex, MsgBoxStyle.Critical, "")
                Return -1
            Else
                Return CurrentMaxIndex
            End If
        End If

    End Function

    ''' <summary>
    ''' Imports the measure list from the ERP or from the gateway into the ERP grid. New measures
    ''' are added, existing ones are replaced when the source is the gateway, and the user is asked
    ''' about each configured measure that is missing from the source. Then every saved ERP measure
    ''' key is deleted and written again, and the number of added rows is reported.
    ''' </summary>
    Private Sub MesuERP_Action_MiseAJourAuto()

        Dim tableMesuERP As New dtMesureDataTable
        Dim rowMesure As dtMesureRow
        Dim rowMesureRef As dtMesureRow
        Dim listeMesureRef As New ArrayList
        Dim listeMesureMAJ As New ArrayList
        Dim MsgTitre As String
        Dim MsgQuestion As String
        Dim CountNbMesuAdd As Short = 0
        Dim Dic_GroupNextPosinition As New Dictionary(Of String, Long)

        Cursor.Current = Cursors.WaitCursor

        ' Row count before the import. After the add loop, the difference gives the number of new
        ' rows.
        CountNbMesuAdd = CType(gri_MesuERP.dt_Mesure.Rows.Count, Short)

        ' The gateway is used when the source is "passerelle" or when a caller has set a gateway
        ' database name. Both connection functions show their own error and disconnect on failure,
        ' so here only the cursor is reset.
        If _Type_Client_Source = "passerelle" Or Not String.IsNullOrWhiteSpace(_Passerelle_Databasename) Then
            If Not Connexion_Base_Passerelle() Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Else
            If Not Connexion_Base_ERP() Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If


        ' The ERP fills tableMesuERP using the cube's table abbreviation and its own abbreviation.
        ' A read failure shows an error, disconnects and leaves the configuration unchanged.
        If Not _oBaseERP.Fill_Liste_Mesures_ERP(tableMesuERP,
                                                _App_cube.Info.AbreviationTableCube,
                                                _App_cube.Info.Abreviation) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0814", "Une anomalie a été rencontrée lors de la lecture de la table '%1' depuis PrileZa ", "par02note"), MsgBoxStyle.Critical, "")
            Deconnexion_Base_ERP()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' Ajout des mesures
        For Each rowMesure In tableMesuERP.Rows

            ' Every FieldName returned by the source is recorded first, even one that is skipped
            ' below, so that the later removal pass only offers to delete measures the source no
            ' longer returns.
            listeMesureMAJ.Add(rowMesure.FieldName)

            ' A measure that already exists is kept as it is, unless the source is the gateway, in
            ' which case the stored row is replaced by the imported one.
            If gri_MesuERP.dt_Mesure.Rows.Contains(rowMesure.FieldName) Then
                If _Type_Client_Source = "passerelle" Then
                    gri_MesuERP.dt_Mesure.Rows.Remove(gri_MesuERP.dt_Mesure.Rows.Find(rowMesure.FieldName))
                    gri_MesuERP.dt_Mesure.ImportRow(rowMesure)
                    _FormulaireModifie = True
                End If
                Continue For
            End If

            ' Outside the gateway case, an imported row gets this cube's ERP root and the default
            ' group "mes_div". Gateway rows keep the root and group they came with.
            If _Type_Client_Source <> "passerelle" Then
                rowMesure.RacineCle = _RacineMesuERP & rowMesure.Index
                rowMesure.GroupName = "mes_div"
            End If
            ' Gives new rows of the same group consecutive positions, starting from the first free
            ' position the cube returns. For example, if "mes_div" first returns 12, three new
            ' rows get 12, 13 and 14.
            If Dic_GroupNextPosinition.ContainsKey(rowMesure.GroupName) Then
                Dic_GroupNextPosinition(rowMesure.GroupName) += 1
            Else
                Dic_GroupNextPosinition.Add(rowMesure.GroupName, _App_cube.Mesure_Config_GetNewPosition(rowMesure.GroupName))
            End If
            rowMesure.Position = CInt(Dic_GroupNextPosinition(rowMesure.GroupName))

            gri_MesuERP.dt_Mesure.ImportRow(rowMesure)
            _FormulaireModifie = True

        Next

        ' Counted before the removal pass, so measures deleted afterwards do not reduce the
        ' reported number of added measures.
        CountNbMesuAdd = CType(gri_MesuERP.dt_Mesure.Rows.Count - CountNbMesuAdd, Short)


        gri_MesuERP.Charger_Grille()

        ' Suppression des mesures existant en configuration mais non retrouvée dans l'ERP
        For Each rowMesure In gri_MesuERP.dt_Mesure.Rows
            listeMesureRef.Add(rowMesure.FieldName)
        Next
        ' Works on a snapshot of the FieldNames, because rows are removed from the table inside
        ' the loop. Each configured measure missing from the source asks its own yes or no
        ' question.
        For Each _MesureRefDansConfig As String In listeMesureRef
            If Not listeMesureMAJ.Contains(_MesureRefDansConfig) Then
                rowMesureRef = CType(gri_MesuERP.dt_Mesure, dtMesureDataTable).FindByFieldName(_MesureRefDansConfig)
                MsgQuestion = g_Local.GetText(Asy.IdRes, "_#0988", "La mesure '%1' n'existe pas dans l'ERP", rowMesureRef.FieldName) & vbNewLine _
                            & g_Local.GetText(Asy.IdRes, "_#0989", "Voulez vous la supprimer ?")
                MsgTitre = g_Local.GetText(Asy.IdRes, "_#0987", "Suppression d'une mesure ERP")
                If MsgBox(MsgQuestion, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, MsgTitre) = MsgBoxResult.Yes Then
                    gri_MesuERP.dt_Mesure.Rows.Remove(rowMesureRef)
                    _FormulaireModifie = True
                End If
            End If
        Next

        ' Effacement de mesures dans le registre
        g_AppLayer.Registre_DeleteKeysLike(_RacineMesuERP)

        ' Enregistrement hors registre
        MesuERP_Enregistrer_Dataset()

        ' Enregistrement applicatif.
        _App_cube.Refresh_Mesures_ERP()

        ' Rechargement pour avoir les bons ordres de position
        MesuERP_Charger_Dataset()
        ' All keys under the ERP root have just been deleted and every remaining row written
        ' again, so this reload reads back the rows and positions exactly as saved.
        gri_MesuERP.Charger_Grille()

        Deconnexion_Base_ERP()

        Cursor.Current = Cursors.Default

        MsgTitre = g_Local.GetText(Asy.IdRes, "_#0990", "Actualisation automatique depuis l'ERP")

        MsgQuestion = g_Local.GetText(Asy.IdRes, "_#0991", "Actualisation terminée avec succès.")
        ' The message says none, one, or the number of measures added.
        If CountNbMesuAdd <= 0 Then
            MsgQuestion += vbNewLine & g_Local.GetText(Asy.IdRes, "_#0992", "Aucune mesure n'a été ajoutée.")
        ElseIf CountNbMesuAdd = 1 Then
            MsgQuestion += vbNewLine & g_Local.GetText(Asy.IdRes, "_#0993", "1 mesure a été ajoutée.")
        Else
            MsgQuestion += vbNewLine & g_Local.GetText(Asy.IdRes, "_#0994", "%1 mesures ont été ajoutées.", CStr(CountNbMesuAdd))
        End If

        MsgBox(MsgQuestion, MsgBoxStyle.Information, MsgTitre)

    End Sub

    ''' <summary>
    ''' Recomputes each row's root as the ERP root followed by its Index. If any row differs, every
    ''' key under the ERP root is deleted and all rows are written again. It runs on every ERP load,
    ''' so the saved roots always follow the current environment and abbreviation.
    ''' </summary>
    Private Sub MesuERP_Action_Correction_Bug_Racine_295()

        Dim rowMesure As dtMesureRow
        Dim rowMesure_NewRacine As String
        Dim FlagAppliqueCorrectionRacine As Boolean = False

        For Each rowMesure In gri_MesuERP.dt_Mesure.Rows
            rowMesure_NewRacine = _RacineMesuERP & rowMesure.Index
            If rowMesure_NewRacine <> rowMesure.RacineCle Then
                rowMesure.RacineCle = rowMesure_NewRacine
                FlagAppliqueCorrectionRacine = True
            End If
        Next

        If FlagAppliqueCorrectionRacine Then
            ' Effacement de mesures dans le registre
            g_AppLayer.Registre_DeleteKeysLike(_RacineMesuERP)

            ' Enregistrement hors registre
            MesuERP_Enregistrer_Dataset()

            _FormulaireModifie = True
        End If

    End Sub

    ''' <summary>
    ''' Creates a typed, external or generic aggregated measure. The new row is never added to a
    ''' table here: it is saved and then appears through the refresh. The dialog may switch the kind
    ''' between generic and typed, so the index, the root and the tab are all decided from the row's
    ''' values after OK.
    ''' </summary>
    Private Sub MesuAgre_Action_Creer(ByVal p_Grille As CtlGrilleConfigMesures,
                                 p_Generique As Boolean,
                                 p_Externe As Boolean)

        Dim frm As New frmCubeMajAvanceMesuAgre
        Dim rowMesure As dtMesureRow
        Dim ActionOK As Boolean = False

        p_Grille.Memoriser_FieldName_Courant()

        rowMesure = CType(p_Grille.dt_Mesure, dtMesureDataTable).InitNewRow
        With rowMesure
            .Index = 0
            .Position = 0

            .Standard = False
            .Generic = p_Generique
            .External = p_Externe
            .FieldCode = ""
            .FieldName = ""
            .LongName = ""
            .ShortName = ""
            ' Generic measures start in group "mesgen_div" and the others in "mes_div". Position 0
            ' is provisional until MesuAgre_SetNewIndex runs.
            .GroupName = CStr(IIf(p_Generique, "mesgen_div", "mes_div"))

            .Confidentiel = False

            .id_Style = 1

            .Cube_Field = True
            ' Aggregated measures start hidden in the list and visible in the cube.
            .List_Field = False

            .Cube_DecimalDigits = -1
            .Colorization = 1
            .List_SumVisible = True
            .List_Width = 75
            .List_DecimalDigits = 0
        End With


        frm.RowMesure = rowMesure
        frm.dt_MesuAgre = p_Grille.dt_Mesure
        frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Creation)

        ' Creation is kept only if the dialog returns OK and a code was entered.
        ActionOK = ((frm.ShowDialog() = DialogResult.OK) AndAlso Not String.IsNullOrEmpty(rowMesure.FieldCode))

        frm.Dispose()

        If ActionOK Then

            ' Stops without saving when no free index exists. The grid is then not refreshed
            ' either.
            If Not MesuAgre_SetNewIndex(rowMesure) Then
                Exit Sub
            End If

            _App_cube.MesureRow_Enregistrer(rowMesure)
            _App_cube.Refresh_Mesures_Agregees_Specifiques()

            ' If the dialog changed the generic flag of a non-external measure, the tab that will
            ' list it is selected, so the refresh merges into that tab.
            If Not rowMesure.External AndAlso rowMesure.Generic <> p_Generique Then
                If rowMesure.Generic Then
                    ongr_principal.SelectedTab = ong_MesuGen
                Else
                    ongr_principal.SelectedTab = ong_MesuTyp
                End If
            End If

            ' The saved row becomes the current row only when it stays in the grid it was created
            ' from. Otherwise the grid returns to the row remembered before the dialog.
            If rowMesure.Generic = p_Generique AndAlso rowMesure.External = p_Externe Then
                p_Grille.FieldName_Courant = rowMesure.FieldName
            End If
            _FormulaireModifie = True

        End If

        Formulaire_Saisie_Raffraichir()
        p_Grille.Select_FieldName_Courant()

    End Sub

    ''' <summary>
    ''' Duplicates the selected aggregated measure through the same dialog. The copy loses its
    ''' index, position, standard flag and FieldName, which MesuAgre_SetNewIndex sets again after
    ''' OK. The dialog can also ask for the source to be deleted, which turns the duplicate into a
    ''' move.
    ''' </summary>
    Private Sub MesuAgre_Action_Dupliquer(ByVal p_Grille As CtlGrilleConfigMesures)

        If p_Grille.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim frm As New frmCubeMajAvanceMesuAgre
            Dim rowMesure_Src As dtMesureRow
            Dim rowMesure_Dst As dtMesureRow
            Dim ActionOK As Boolean = False
            Dim FlagSuppressionSrc As Boolean = False

            p_Grille.Memoriser_FieldName_Courant()
            rowMesure_Src = p_Grille.dv_Mesure(p_Grille.gri_Mesure.CurrentRowIndex).Row

            rowMesure_Dst = CType(p_Grille.dt_Mesure, dtMesureDataTable).NewdtMesureRow()
            DatasetTools.CopyRow(rowMesure_Src, rowMesure_Dst)

            With rowMesure_Dst
                .Index = 0
                .Position = 0

                .Standard = False
                .FieldName = ""
                ' A standard source keeps its code for the copy. For example, "mesure_gen_std_CA"
                ' loses its first 15 characters and gives the code "CA".
                If rowMesure_Src.Standard Then
                    .FieldCode = rowMesure_Src.FieldName.Substring(_Lg_Racine_FieldName_MesuAgreStandard)
                End If
            End With

            frm.RowMesure = rowMesure_Dst
            frm.RowMesure_Source = rowMesure_Src
            frm.dt_MesuAgre = p_Grille.dt_Mesure

            frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Duplication)

            ActionOK = ((frm.ShowDialog() = DialogResult.OK) AndAlso Not String.IsNullOrEmpty(rowMesure_Dst.LongName))
            ' Read before Dispose, while the dialog's check box still exists.
            FlagSuppressionSrc = frm.chk_Suprimer_Source.Checked

            frm.Dispose()

            If ActionOK Then

                If Not MesuAgre_SetNewIndex(rowMesure_Dst) Then
                    Exit Sub
                End If

                _App_cube.MesureRow_Enregistrer(rowMesure_Dst)
                _App_cube.Refresh_Mesures_Agregees_Specifiques()

                If Not rowMesure_Dst.External AndAlso rowMesure_Dst.Generic <> rowMesure_Src.Generic Then
                    If rowMesure_Dst.Generic Then
                        ongr_principal.SelectedTab = ong_MesuGen
                    Else
                        ongr_principal.SelectedTab = ong_MesuTyp
                    End If
                End If

                ' When the source is deleted and the copy changed kind, the source grid focuses
                ' the row above the source. Otherwise it focuses the copy. Deleting the source
                ' follows the same order as a plain delete: configuration, then table, then
                ' refresh, then reload.
                If FlagSuppressionSrc Then
                    If rowMesure_Dst.Generic = rowMesure_Src.Generic Then
                        p_Grille.FieldName_Courant = rowMesure_Dst.FieldName
                    Else
                        p_Grille.Memoriser_FieldName_Precedent()
                    End If
                    _App_cube.MesureRow_Supprimer(rowMesure_Src)
                    CType(p_Grille.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure_Src)
                    _App_cube.Refresh_Mesures_Agregees_Specifiques()
                    p_Grille.Charger_Grille()
                ElseIf rowMesure_Dst.Generic = rowMesure_Src.Generic Then
                    p_Grille.FieldName_Courant = rowMesure_Dst.FieldName
                End If
                _FormulaireModifie = True

            End If

            Formulaire_Saisie_Raffraichir()
            p_Grille.Select_FieldName_Courant()

        End If

    End Sub

    ''' <summary>
    ''' Standard measures open read-only and OK changes nothing. For other measures, the saved entry
    ''' is deleted and written again, or left deleted if the long name was cleared, in which case
    ''' the row also leaves the table.
    ''' </summary>
    Private Sub MesuAgre_Action_Modifier(ByVal p_Grille As CtlGrilleConfigMesures)

        If p_Grille.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim frm As New frmCubeMajAvanceMesuAgre
            Dim rowMesure As dtMesureRow
            Dim ActionOK As Boolean = False

            rowMesure = p_Grille.dv_Mesure(p_Grille.gri_Mesure.CurrentRowIndex).Row
            frm.RowMesure = rowMesure
            frm.dt_MesuAgre = p_Grille.dt_Mesure
            If rowMesure.Standard Then
                frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Lecture)
            Else
                frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Modification)
            End If

            ActionOK = (frm.ShowDialog = DialogResult.OK)

            frm.Dispose()

            If ActionOK Then

                If Not rowMesure.Standard Then

                    _App_cube.MesureRow_Supprimer(rowMesure)

                    If String.IsNullOrEmpty(rowMesure.LongName) Then
                        CType(p_Grille.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure)
                    Else
                        _App_cube.MesureRow_Enregistrer(rowMesure)
                    End If
                    _App_cube.Refresh_Mesures_Agregees_Specifiques()
                    _FormulaireModifie = True

                End If

            End If

            Formulaire_Saisie_Raffraichir()

        End If

    End Sub

    ''' <summary>
    ''' Deletes an aggregated measure. Standard measures and measures used as an operand of a
    ''' calculated measure are refused, and the user must confirm. The entry is removed from the
    ''' configuration and the table, the cube's list is refreshed and the grid reloaded, with the
    ''' row above selected.
    ''' </summary>
    Private Sub MesuAgre_Action_Supprimer(ByVal p_Grille As CtlGrilleConfigMesures)

        If p_Grille.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#1252", "Suppression d'une mesure")
            Dim MsgOper As String = ""
            Dim rowMesure As dtMesureRow

            p_Grille.Memoriser_FieldName_Precedent()
            rowMesure = p_Grille.dv_Mesure(p_Grille.gri_Mesure.CurrentRowIndex).Row

            If rowMesure.Standard Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1253", "Cette mesure est une mesure standard.") & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée."),
                       MsgBoxStyle.Critical, Titre)
                Exit Sub
            End If

            MsgOper = _App_cube.Mesure_Chercher_Operande(rowMesure.FieldName)
            If Not (MsgOper Is Nothing) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1255", "Cette mesure est utilisée comme opérande de la mesure calculée '%1'.", MsgOper) & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée."),
                       MsgBoxStyle.Critical, Titre)
                Exit Sub
            End If

            If MsgBox(g_Local.GetText(Asy.IdRes, "_#0986", "La mesure '%1' va être supprimée.", rowMesure.FieldName) & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"),
                       MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Titre) = MsgBoxResult.No Then
                Exit Sub
            End If

            _App_cube.MesureRow_Supprimer(rowMesure)

            CType(p_Grille.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure)

            _App_cube.Refresh_Mesures_Agregees_Specifiques()

            p_Grille.Charger_Grille()
            p_Grille.Select_FieldName_Courant()

            _FormulaireModifie = True

        End If

    End Sub

    ''' <summary>
    ''' Allocates an index and sets the position, root and FieldName for an aggregated row,
    ''' according to its final kind. The generic flag is tested first, so a row that is both generic
    ''' and external gets a generic index and root. Returns False when GetNewIndex gives -1.
    ''' </summary>
    Private Function MesuAgre_SetNewIndex(ByRef p_rowMesure As dtMesureRow) As Boolean

        Dim newIndex As Integer

        If p_rowMesure.Generic Then
            newIndex = CType(gri_MesuGen.dt_Mesure, dtMesureDataTable).GetNewIndex(_RacineMesu_Generique)
        ElseIf p_rowMesure.External Then
            newIndex = CType(gri_MesuExt.dt_Mesure, dtMesureDataTable).GetNewIndex(_RacineMesu_Externe)
        Else
            newIndex = CType(gri_MesuTyp.dt_Mesure, dtMesureDataTable).GetNewIndex(_RacineMesu_Typee)
        End If

        If newIndex = -1 Then
            Return False
        End If

        With p_rowMesure
            .Index = CShort(newIndex)
            ' The position is taken in the group chosen in the dialog, after OK, so the measure
            ' goes to the end of that group.
            .Position = _App_cube.Mesure_Config_GetNewPosition(.GroupName)

            If .Generic Then
                .RacineCle = _RacineMesu_Generique & newIndex
            ElseIf .External Then
                .RacineCle = _RacineMesu_Externe & newIndex
            Else
                .RacineCle = _RacineMesu_Typee & newIndex
            End If

            .SetFieldName_Mesure_Agregee()

        End With

        Return True

    End Function

    ''' <summary>
    ''' Creates a typed or generic calculated measure. It has the same structure as
    ''' MesuAgre_Action_Creer, except that the dialog's Formulaire_Configurer can refuse to open, in
    ''' which case nothing is shown or refreshed.
    ''' </summary>
    Private Sub MesuCalc_Action_Creer(ByVal p_Grille As CtlGrilleConfigMesures, ByVal p_Generic As Boolean)

        Dim frm As New frmCubeMajAvanceMesucalc
        Dim rowMesure As dtMesureRow
        Dim NewIndex As Integer

        Dim ActionOK As Boolean = False

        p_Grille.Memoriser_FieldName_Courant()

        rowMesure = CType(p_Grille.dt_Mesure, dtMesureDataTable).InitNewRow
        With rowMesure
            .Index = 0
            .Position = 0

            .FieldCode = ""
            .FieldName = ""
            .LongName = ""
            .ShortName = ""
            .GroupName = CStr(IIf(p_Generic, "mesgen_div", "mes_div"))

            .Generic = p_Generic

            .Standard = False
            .Confidentiel = False
            .External = False
            .id_Style = 1

            .Cube_Field = True
            .Cube_DecimalDigits = -1
            .Colorization = 1

            ' A new calculated measure starts with operator "A" and empty operands and expression.
            .Operat = "A"
            .OperandA = ""
            .OperandB = ""
            .Expression = ""
            .List_Field = False

            .List_DecimalDigits = 0
            .List_SumVisible = False
            .List_Width = 75

        End With

        ' NewIndex is never assigned here, so the dialog sees a root ending in 0.
        ' MesuCalc_SetNewIndex sets the real index and root after OK.
        If rowMesure.Generic Then
            rowMesure.RacineCle = _RacineMesuCalc_Generique & NewIndex
        Else
            rowMesure.RacineCle = _RacineMesuCalc_Typee & NewIndex
        End If


        frm.RowMesure = rowMesure
        frm.IndexCol = rowMesure.Index

        ' When this returns False the dialog is neither shown nor disposed, and the grid is not
        ' refreshed.
        If frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Creation) Then

            ActionOK = ((frm.ShowDialog() = DialogResult.OK) AndAlso Not String.IsNullOrEmpty(rowMesure.LongName))

            frm.Dispose()

            If ActionOK Then

                If Not MesuCalc_SetNewIndex(rowMesure) Then
                    Exit Sub
                End If

                _App_cube.MesureRow_Enregistrer(rowMesure)
                _App_cube.Refresh_Mesures_Calculees_Specifiques()

                ' The tab follows the kind the dialog chose. The grid's current row is moved to
                ' the new measure only when it stays in this grid.
                If rowMesure.Generic <> p_Generic Then
                    If rowMesure.Generic Then
                        ongr_principal.SelectedTab = ong_MesuCalcGen
                    Else
                        ongr_principal.SelectedTab = ong_MesuCalcTyp
                    End If
                End If

                If rowMesure.Generic = p_Generic Then
                    p_Grille.FieldName_Courant = rowMesure.FieldName
                End If

                _FormulaireModifie = True

            End If

            Formulaire_Saisie_Raffraichir()
            p_Grille.Select_FieldName_Courant()

        End If

    End Sub

    ''' <summary>
    ''' Duplicates a calculated measure, with an optional deletion of the source. The root set
    ''' before the dialog ends in 0 and is replaced by MesuCalc_SetNewIndex after OK.
    ''' </summary>
    Private Sub MesuCalc_Action_Dupliquer(ByVal p_Grille As CtlGrilleConfigMesures)

        If p_Grille.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim frm As New frmCubeMajAvanceMesucalc
            Dim rowMesure_Src As dtMesureRow
            Dim rowMesure_Dst As dtMesureRow
            Dim NewIndex As Integer = 0
            Dim ActionOK As Boolean = False
            Dim FlagSuppressionSrc As Boolean = False

            p_Grille.Memoriser_FieldName_Courant()
            rowMesure_Src = p_Grille.dv_Mesure(p_Grille.gri_Mesure.CurrentRowIndex).Row

            rowMesure_Dst = CType(p_Grille.dt_Mesure, dtMesureDataTable).NewdtMesureRow()
            DatasetTools.CopyRow(rowMesure_Src, rowMesure_Dst)

            With rowMesure_Dst
                .Index = 0
                .Position = 0

                .Standard = False
                .FieldName = ""
            End With

            If rowMesure_Dst.Generic Then
                rowMesure_Dst.RacineCle = _RacineMesuCalc_Generique & NewIndex
            Else
                rowMesure_Dst.RacineCle = _RacineMesuCalc_Typee & NewIndex
            End If

            frm.RowMesure = rowMesure_Dst
            frm.RowMesure_Source = rowMesure_Src
            frm.IndexCol = rowMesure_Dst.Index

            If frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Duplication) Then

                ActionOK = ((frm.ShowDialog() = DialogResult.OK) AndAlso Not String.IsNullOrEmpty(rowMesure_Dst.LongName))
                FlagSuppressionSrc = frm.chk_Suprimer_Source.Checked

                frm.Dispose()

                If ActionOK Then

                    If Not MesuCalc_SetNewIndex(rowMesure_Dst) Then
                        Exit Sub
                    End If

                    _App_cube.MesureRow_Enregistrer(rowMesure_Dst)
                    _App_cube.Refresh_Mesures_Calculees_Specifiques()

                    If rowMesure_Dst.Generic <> rowMesure_Src.Generic Then
                        If rowMesure_Dst.Generic Then
                            ongr_principal.SelectedTab = ong_MesuCalcGen
                        Else
                            ongr_principal.SelectedTab = ong_MesuCalcTyp
                        End If
                    End If

                    ' When the source is deleted and the copy changed kind, the grid focuses the
                    ' row above the source. Otherwise it focuses the copy.
                    If FlagSuppressionSrc Then
                        If rowMesure_Dst.Generic = rowMesure_Src.Generic Then
                            p_Grille.FieldName_Courant = rowMesure_Dst.FieldName
                        Else
                            p_Grille.Memoriser_FieldName_Precedent()
                        End If
                        _App_cube.MesureRow_Supprimer(rowMesure_Src)
                        CType(p_Grille.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure_Src)
                        _App_cube.Refresh_Mesures_Calculees_Specifiques()
                        p_Grille.Charger_Grille()
                    Else
                        If rowMesure_Dst.Generic = rowMesure_Src.Generic Then
                            p_Grille.FieldName_Courant = rowMesure_Dst.FieldName
                        End If
                    End If
                    _FormulaireModifie = True

                End If

                Formulaire_Saisie_Raffraichir()
                p_Grille.Select_FieldName_Courant()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Standard calculated measures open read-only. For other measures, OK deletes the saved entry
    ''' and writes it again, or drops the row if the long name was cleared. If the dialog refuses to
    ''' configure, the method returns without a refresh.
    ''' </summary>
    Private Sub MesuCalc_Action_Modifier(ByVal p_Grille As CtlGrilleConfigMesures)

        If p_Grille.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim frm As New frmCubeMajAvanceMesucalc
            Dim rowMesure As dtMesureRow
            Dim ActionOK As Boolean = False

            rowMesure = p_Grille.dv_Mesure(p_Grille.gri_Mesure.CurrentRowIndex).Row
            frm.RowMesure = rowMesure
            frm.IndexCol = rowMesure.Index

            If rowMesure.Standard Then
                If Not frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Lecture) Then
                    Exit Sub
                End If
            Else
                If Not frm.Formulaire_Configurer(_oBag, _App_cube, eModeSaisie.Modification) Then
                    Exit Sub
                End If
            End If

            ActionOK = (frm.ShowDialog = DialogResult.OK)

            frm.Dispose()

            If ActionOK Then

                If Not rowMesure.Standard Then
                    _App_cube.MesureRow_Supprimer(rowMesure)
                    If String.IsNullOrEmpty(rowMesure.LongName) Then
                        CType(p_Grille.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure)
                    Else
                        _App_cube.MesureRow_Enregistrer(rowMesure)
                    End If
                    _App_cube.Refresh_Mesures_Calculees_Specifiques()
                    _FormulaireModifie = True
                End If

            End If

            Formulaire_Saisie_Raffraichir()

        End If

    End Sub

    ''' <summary>
    ''' Deletes a calculated measure with the same checks as the aggregated delete. The confirmation
    ''' message names the measure by its long name rather than its FieldName.
    ''' </summary>
    Private Sub MesuCalc_Action_Supprimer(ByVal p_Grille As CtlGrilleConfigMesures)

        If p_Grille.gri_Mesure.CurrentRowIndex <> -1 Then

            Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#0899", "Suppression d'une mesure calculée")
            Dim MsgOper As String
            Dim rowMesure As dtMesureRow

            p_Grille.Memoriser_FieldName_Precedent()
            rowMesure = p_Grille.dv_Mesure(p_Grille.gri_Mesure.CurrentRowIndex).Row

            If rowMesure.Standard Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1253", "Cette mesure est une mesure standard.") & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée."),
                       MsgBoxStyle.Critical, Titre)
                Exit Sub
            End If

            MsgOper = _App_cube.Mesure_Chercher_Operande(rowMesure.FieldName)
            If Not (MsgOper Is Nothing) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1255", "Cette mesure est utilisée comme opérande de la mesure calculée '%1'.", MsgOper) & vbNewLine _
                     & g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée."),
                       MsgBoxStyle.Critical, Titre)
                Exit Sub
            End If

            If MsgBox(g_Local.GetText(Asy.IdRes, "_#0898", "La mesure calculée '%1' va être supprimée.", rowMesure.LongName) & vbNewLine _
                         & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"),
                       MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Titre) = MsgBoxResult.No Then
                Exit Sub
            End If

            _App_cube.MesureRow_Supprimer(rowMesure)

            CType(p_Grille.dt_Mesure, dtMesureDataTable).RemovedtMesureRow(rowMesure)

            _App_cube.Refresh_Mesures_Calculees_Specifiques()

            p_Grille.Charger_Grille()
            p_Grille.Select_FieldName_Courant()

            _FormulaireModifie = True

        End If

    End Sub

    ''' <summary>
    ''' Allocates an index from the generic or typed calculated table, according to the row's final
    ''' generic flag. It then sets the position, the root and the FieldName derived by
    ''' SetFieldName_Mesure_Calc. Returns False when GetNewIndex gives -1.
    ''' </summary>
    Private Function MesuCalc_SetNewIndex(ByRef p_rowMesure As dtMesureRow) As Boolean

        Dim newIndex As Integer

        If p_rowMesure.Generic Then
            newIndex = CType(gri_MesuCalcGen.dt_Mesure, dtMesureDataTable).GetNewIndex(_RacineMesuCalc_Generique)
        Else
            newIndex = CType(gri_MesuCalcTyp.dt_Mesure, dtMesureDataTable).GetNewIndex(_RacineMesuCalc_Typee)
        End If

        If newIndex = -1 Then
            Return False
        End If

        With p_rowMesure
            .Index = CShort(newIndex)
            .Position = _App_cube.Mesure_Config_GetNewPosition(.GroupName)

            If .Generic Then
                .RacineCle = _RacineMesuCalc_Generique & newIndex
            Else
                .RacineCle = _RacineMesuCalc_Typee & newIndex
            End If

            .SetFieldName_Mesure_Calc()

        End With

        Return True

    End Function


    ''' <summary>
    ''' Opens the axe dialog on the first free number, reading from and writing to that same number.
    ''' When all ten numbers are taken, a message is shown instead.
    ''' </summary>
    Private Sub AxeConf_Action_Creer()

        Dim p_NewNumCol As Integer

        p_NewNumCol = AxeConf_GetNewIndex()
        If p_NewNumCol = -1 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1832", "Le nombre maximum d'axes configurables est atteint."), MsgBoxStyle.Critical, "")
        Else
            AxeConf_Ouvrir_Fenetre_Colonne(p_NewNumCol, p_NewNumCol, eModeSaisie.Creation)
        End If

    End Sub

    ''' <summary>
    ''' Copies a configurable axe: the dialog reads the selected axe's keys and writes under the
    ''' first free number. Rows with Enabled False are axes of the parent cube and cannot be copied.
    ''' </summary>
    Private Sub AxeConf_Action_Dupliquer()

        If gri_AxeConf.CurrentRowIndex <> -1 Then
            Dim p_NewNumCol As Integer
            Dim row As DataRow

            p_NewNumCol = AxeConf_GetNewIndex()
            If p_NewNumCol = -1 Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1832", "Le nombre maximum d'axes configurables est atteint."), MsgBoxStyle.Critical, "")
            Else
                row = dv_AxeConf(gri_AxeConf.CurrentRowIndex).Row
                If row("Enabled") = False Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#1842", "L'axe configurable '%1' est utilisé par un autre cube.", CStr(row("FieldName"))), MsgBoxStyle.Critical, "")
                Else
                    AxeConf_Ouvrir_Fenetre_Colonne(CInt(row("NumAxe")), p_NewNumCol, eModeSaisie.Duplication)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Edits the selected axe in place, reading and writing under its own number. Axes of the
    ''' parent cube, which have Enabled False, are refused with a message.
    ''' </summary>
    Private Sub AxeConf_Action_Modifier()

        If gri_AxeConf.CurrentRowIndex <> -1 Then
            Dim row As DataRow

            row = dv_AxeConf(gri_AxeConf.CurrentRowIndex).Row
            If row("Enabled") = False Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1842", "L'axe configurable '%1' est utilisé par un autre cube.", CStr(row("FieldName"))), MsgBoxStyle.Critical, "")
            Else
                AxeConf_Ouvrir_Fenetre_Colonne(CInt(row("NumAxe")), CInt(row("NumAxe")), eModeSaisie.Modification)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Deletes a configurable axe. Parent axes are refused and the user must confirm. All keys of
    ''' the axe are deleted, and its row is removed from the table, which is then rebound with the
    ''' row above focused.
    ''' </summary>
    Private Sub AxeConf_Action_Supprimer()

        Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#2002", "Suppression d'un axe configurable")

        If gri_AxeConf.CurrentRowIndex <> -1 Then

            Dim ColRacine As String
            Dim FocusFieldName As String
            Dim row As DataRow

            ' Read before the row is removed, while the grid still shows it.
            FocusFieldName = AxeConf_Grille_Memoriser_FieldName_Precedent()
            row = dv_AxeConf(gri_AxeConf.CurrentRowIndex).Row

            If row("Enabled") = False Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1842", "L'axe configurable '%1' est utilisé par un autre cube.", CStr(row("FieldName"))), MsgBoxStyle.Critical, "")
                Exit Sub
            End If

            If MsgBox(g_Local.GetText(Asy.IdRes, "_#2003", "L'axe configurable '%1' va être supprimé.", CStr(row("FieldName"))) & vbNewLine _
                      & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"),
                      MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Titre) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' The key root is the axe root followed by the axe number, for example "axe_conf_VT"
            ' followed by 3.
            ColRacine = _RacineAxeConf & row("NumAxe").ToString()
            AxeConf_RAZ_Colonne(ColRacine)
            dt_AxeConf.Rows.Remove(row)
            dt_AxeConf.AcceptChanges()

            AxeConf_Charger_Grille()
            AxeConf_Agencer()

            AxeConf_Grille_Select_FieldName_Courant(FocusFieldName)

            _FormulaireModifie = True

        End If

    End Sub


    ''' <summary>
    ''' Both "Mettre à jour la base" buttons lead here. The cube recomputes its configurable
    ''' columns, and a failure shows the cube's ErrorMsg.
    ''' </summary>
    Private Sub AxeConf_Action_Calculer_Donnees_Base()

        Cursor.Current = Cursors.WaitCursor

        If _App_cube.Update_Colonnes_Configurables(Nothing) Then
            Cursor.Current = Cursors.Default
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0582", "Mise à jour du cube terminée avec succès."), MsgBoxStyle.Information, "")
        Else
            Cursor.Current = Cursors.Default
            MsgBox(_App_cube.ErrorMsg, MsgBoxStyle.Critical, "")
        End If

    End Sub

    ''' <summary>
    ''' Returns the lowest axe number from 1 to 10 not present in dt_AxeConf, or -1 when all ten are
    ''' present. For example, rows 1, 2 and 4 give 3. Parent axe rows count as taken.
    ''' </summary>
    Private Function AxeConf_GetNewIndex() As Integer

        Dim index As Integer = -1
        Dim Trouve As Boolean
        Dim I As Integer

        For I = 1 To 10

            Trouve = False

            For Each row As DataRow In dt_AxeConf.Rows
                If row("NumAxe") = I Then
                    Trouve = True
                    Exit For
                End If
            Next

            If Not Trouve Then
                index = I
                Exit For
            End If

        Next

        Return index

    End Function

    ''' <summary>
    ''' Opens the axe dialog on the keys of p_NumeroCol_Lecture and saves to the number held by the
    ''' dialog when it closes, which starts as p_NumeroCol_Saisie. Reading one number and saving to
    ''' another makes duplication work. After OK, the target keys are cleared and written again.
    ''' </summary>
    Private Sub AxeConf_Ouvrir_Fenetre_Colonne(ByVal p_NumeroCol_Lecture As Integer, ByVal p_NumeroCol_Saisie As Integer, ByVal p_ModeSaisie As eModeSaisie)

        Dim frm As New frmCubeMajAvanceAxeConf
        Dim RegKey As String
        Dim RacineCol As String
        Dim I As Integer
        Dim row As DataRow
        Dim dt_VI As DataTable
        Dim valeur As String
        Dim FlagExistVal As Boolean = True

        RacineCol = "axe_conf" & _ColonneConfigCube & p_NumeroCol_Lecture.ToString()

        dt_VI = New DataTable

        ' Définition des tables 
        dt_VI.Columns.Add("num_ordre", Type.GetType("System.Int32"))
        dt_VI.Columns.Add("val", Type.GetType("System.String"))
        dt_VI.Columns.Add("cond", Type.GetType("System.String"))
        dt_VI.Columns.Add("l1_val", Type.GetType("System.String"))
        dt_VI.Columns.Add("l1_cond", Type.GetType("System.String"))
        ' Values and conditions are numbered from 1. Reading stops at the first number whose value
        ' key is missing or empty, so val1, val2 and val4 load only val1 and val2.
        I = 0
        Do
            I += 1
            RegKey = RacineCol & "val" & I

            valeur = _App_cube.Registre_ReadKey_Env(RegKey, "", False)
            FlagExistVal = Not String.IsNullOrEmpty(valeur)

            If FlagExistVal Then
                row = dt_VI.NewRow
                row("num_ordre") = I

                row("val") = valeur

                RegKey = RacineCol & "cond" & I
                row("cond") = _App_cube.Registre_ReadKey_Env(RegKey, "", False)

                row("l1_val") = StringTools.Get_1stLine(CType(row("val"), String), True)

                row("l1_cond") = StringTools.Get_1stLine(CType(row("cond"), String), True)
                dt_VI.Rows.Add(row)
            End If
        Loop While FlagExistVal

        ' The dialog shows the target number and FieldName, for example "axe_conf_4" when
        ' duplicating into 4.
        frm.NumAxe = p_NumeroCol_Saisie
        frm.FieldName = "axe_conf_" & p_NumeroCol_Saisie

        RegKey = RacineCol & "nom"
        frm.LongName = _App_cube.Registre_ReadKey_Env(RegKey, "", False)
        RegKey = RacineCol & "nomc"
        frm.ShortName = _App_cube.Registre_ReadKey_Env(RegKey, "", False)
        RegKey = RacineCol & "cfd"
        ' A missing confidentiality key is read as "False". CBool then converts the stored "True"
        ' or "False" text.
        frm.Confidentiel = CBool(_App_cube.Registre_ReadKey_Env(RegKey, "False", False))

        frm.dt_Req = dt_VI
        frm.dt_AxeConf = dt_AxeConf
        frm.Formulaire_Configurer(_oBag, _App_cube, p_ModeSaisie)

        ' Suppression de la colonne
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The dialog's NumAxe is read again after OK, so the save goes to whatever number it
            ' holds then. All keys under that root are cleared before writing.
            RacineCol = "axe_conf" & _ColonneConfigCube & frm.NumAxe.ToString()
            AxeConf_RAZ_Colonne(RacineCol)

            ' Nom de la colonne
            _App_cube.Registre_WriteKey_Env(RacineCol & "nom", frm.LongName, False)
            _App_cube.Registre_WriteKey_Env(RacineCol & "nomc", frm.ShortName, False)
            _App_cube.Registre_WriteKey_Env(RacineCol & "cfd", CStr(frm.Confidentiel), False)

            ' Sauvegarde des valeurs et conditions
            Dim dr() As DataRow
            Dim I_Val As Integer = 0
            Dim J As Integer

            ' The rows are sorted by num_ordre and rows with an empty value are skipped, so the
            ' saved values are renumbered without gaps. For example, rows 1, 2 and 3 with row 2
            ' empty are written as val1 and val2.
            dr = dt_VI.Select("", "num_ordre")
            J = 0
            While J < dr.Length
                row = dr(J)

                If Not String.IsNullOrEmpty(CType(row("val"), String)) Then

                    I_Val += 1

                    RegKey = RacineCol & "val" & I_Val
                    _App_cube.Registre_WriteKey_Env(RegKey, CType(row("val"), String), False)

                    RegKey = RacineCol & "cond" & I_Val
                    _App_cube.Registre_WriteKey_Env(RegKey, CType(row("cond"), String), False)

                End If

                J = J + 1
            End While

        End If

        ' The configuration date is stamped and the cube's configurable categories refreshed even
        ' when the dialog was cancelled.
        _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

        _App_cube.Refresh_Categories_Configurables()
        Formulaire_Saisie_Raffraichir()

        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Deletes an axe's name, short name, confidentiality and group keys, then each valN/condN pair
    ''' counting up from 1. The loop stops at the first missing value, so pairs after a gap stay in
    ''' the registry. Stamps the configuration date.
    ''' </summary>
    Public Sub AxeConf_RAZ_Colonne(ByVal p_RacineCol As String)

        Dim RegKey As String
        Dim I As Integer
        Dim ExisteVal As Boolean

        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "nom")
        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "nomc")
        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "cfd")
        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "grp")

        I = 0
        Do
            I += 1
            RegKey = p_RacineCol & "val" & I

            ExisteVal = Not String.IsNullOrEmpty(_App_cube.Registre_ReadKey_Env(RegKey, "", False))

            If ExisteVal Then
                _App_cube.Registre_DeleteKey_Env(RegKey)

                RegKey = p_RacineCol & "cond" & I
                _App_cube.Registre_DeleteKey_Env(RegKey)
            End If

        Loop Until Not ExisteVal

        _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

    End Sub


    ''' <summary>
    ''' Fills the five boxes from the name key of simple measures 1 to 5 of this cube, for example
    ''' "mesure_conf_VT1nom" for box 0. A missing key gives an empty box.
    ''' </summary>
    Private Sub MesuConf_Saisie_Charger()

        Dim RegKey As String
        Dim I As Integer

        For I = 0 To 4
            RegKey = "mesure_conf" & _ColonneConfigCube & CStr(I + 1) & "nom"
            _tab_txt_Mesure(I).BoxText = _App_cube.Registre_ReadKey_Env(RegKey, "", False)
        Next I

    End Sub

    ''' <summary>
    ''' Edits one configurable column through frmCubeMajAvanceColonne. The row is built from the
    ''' column's registry keys, the values and conditions are loaded, and after OK all keys are
    ''' cleared and written again. The keys are rewritten only if a long name remains, so clearing
    ''' the name deletes the column.
    ''' </summary>
    Private Sub MesuConf_Ouvrir_Fenetre_Colonne(ByVal p_PrefixeCol As String, ByVal p_LibCol As String, ByVal p_IndexCol As Integer)

        Dim frm As New frmCubeMajAvanceColonne
        Dim rowMesure As dtMesureRow
        Dim tableMesure As New dtMesureDataTable

        Dim dt_VI As DataTable
        Dim RegKey As String
        Dim I As Integer
        Dim row As DataRow
        Dim RacineCol As String
        Dim TypeSaisie As Byte
        Dim valeur As String
        Dim FlagExistVal As Boolean = True

        rowMesure = tableMesure.InitNewRow

        ' Key root made of the prefix, the cube suffix and the column number, for example
        ' "mesure_conf_VT3". TypeSaisie is 1 for "mesure_conf" and 0 for any other prefix.
        RacineCol = p_PrefixeCol & _ColonneConfigCube & p_IndexCol.ToString()
        TypeSaisie = CByte(IIf(p_PrefixeCol = "mesure_conf", 1, 0))

        With rowMesure
            .FieldName = p_PrefixeCol & "_" & p_IndexCol
            .LongName = _App_cube.Registre_ReadKey_Env(RacineCol & "nom", "", False)
            .ShortName = _App_cube.Registre_ReadKey_Env(RacineCol & "nomc", "", False)
            If TypeSaisie = 1 Then
                ' Simple measures without a saved group fall back to "mes_div". Other prefixes
                ' fall back to an empty group.
                .GroupName = _App_cube.Registre_ReadKey_Env(RacineCol & "grp", "mes_div", False)
            Else
                .GroupName = _App_cube.Registre_ReadKey_Env(RacineCol & "grp", "", False)
            End If

            .Index = CShort(p_IndexCol)

            .Confidentiel = CBool(_App_cube.Registre_ReadKey_Env(RacineCol & "cfd", "False", False))
            .External = CBool(_App_cube.Registre_ReadKey_Env(RacineCol & "ext", "False", False))

            ' The display settings exist only for "mesure_conf". Each missing key falls back to
            ' the default given here, for example 75 for the list width.
            If p_PrefixeCol = "mesure_conf" Then

                .id_Style = CShort(Val(_App_cube.Registre_ReadKey_Env(RacineCol & "style", "1", False)))

                .Cube_Field = CBool(_App_cube.Registre_ReadKey_Env(RacineCol & "vcube", "True", False))
                .Cube_DecimalDigits = CShort(Val(_App_cube.Registre_ReadKey_Env(RacineCol & "deccube", "-1", False)))
                .Colorization = CInt(Val(_App_cube.Registre_ReadKey_Env(RacineCol & "color", "1", False)))

                .List_Field = CBool(_App_cube.Registre_ReadKey_Env(RacineCol & "vlist", "True", False))
                .List_DecimalDigits = CShort(Val(_App_cube.Registre_ReadKey_Env(RacineCol & "dec", "0", False)))
                .List_SumVisible = CBool(_App_cube.Registre_ReadKey_Env(RacineCol & "total", "True", False))
                .List_Width = CShort(Val(_App_cube.Registre_ReadKey_Env(RacineCol & "larg", "75", False)))

            End If
        End With

        ' The row sits in a throwaway table, so the dialog can work with a row that belongs to a
        ' table.
        tableMesure.Rows.Add(rowMesure)

        ' Définition des tables 
        dt_VI = New DataTable
        dt_VI.Columns.Add("num_ordre", Type.GetType("System.Int32"))
        dt_VI.Columns.Add("val", Type.GetType("System.String"))
        dt_VI.Columns.Add("cond", Type.GetType("System.String"))
        dt_VI.Columns.Add("l1_val", Type.GetType("System.String"))
        dt_VI.Columns.Add("l1_cond", Type.GetType("System.String"))
        I = 0
        Do
            I += 1
            RegKey = RacineCol & "val" & I

            valeur = _App_cube.Registre_ReadKey_Env(RegKey, "", False)
            FlagExistVal = Not String.IsNullOrEmpty(valeur)

            If FlagExistVal Then
                row = dt_VI.NewRow
                row("num_ordre") = I

                row("val") = valeur

                RegKey = RacineCol & "cond" & I
                row("cond") = _App_cube.Registre_ReadKey_Env(RegKey, "", False)

                row("l1_val") = StringTools.Get_1stLine(CType(row("val"), String), True)

                row("l1_cond") = StringTools.Get_1stLine(CType(row("cond"), String), True)
                dt_VI.Rows.Add(row)
            End If
        Loop While FlagExistVal



        ' Chargement de l'ihm
        frm.RowMesure = rowMesure
        frm.dt_Req = dt_VI
        frm.LibCol = p_LibCol
        frm.NomCol = p_PrefixeCol & "_" & p_IndexCol.ToString()
        frm.IndexCol = p_IndexCol
        frm.TypeSaisie = TypeSaisie

        frm.Formulaire_Configurer(_oBag, _App_cube)

        Dim ActionOK As Boolean = (frm.ShowDialog() = Windows.Forms.DialogResult.OK)

        frm.Dispose()

        ' Suppression de la colonne
        If ActionOK Then

            ' Clearing first means that settings and values the dialog removed do not remain under
            ' the root. Type 1 clears both the display settings and the values.
            MesuConf_RAZ_Colonne(RacineCol, TypeSaisie)

            ' Nom de la colonne
            If Not String.IsNullOrEmpty(rowMesure.LongName) Then
                With rowMesure
                    _App_cube.Registre_WriteKey_Env(RacineCol & "nom", .LongName, False)
                    _App_cube.Registre_WriteKey_Env(RacineCol & "nomc", .ShortName, False)
                    _App_cube.Registre_WriteKey_Env(RacineCol & "grp", .GroupName, False)
                    _App_cube.Registre_WriteKey_Env(RacineCol & "cfd", CStr(.Confidentiel), False)

                    If TypeSaisie = 1 Then
                        _App_cube.Registre_WriteKey_Env(RacineCol & "style", .id_Style.ToString(), False)

                        _App_cube.Registre_WriteKey_Env(RacineCol & "vcube", .Cube_Field.ToString(), False)
                        _App_cube.Registre_WriteKey_Env(RacineCol & "vlist", .List_Field.ToString(), False)

                        _App_cube.Registre_WriteKey_Env(RacineCol & "deccube", .Cube_DecimalDigits.ToString(), False)
                        _App_cube.Registre_WriteKey_Env(RacineCol & "color", .Colorization.ToString(), False)
                        _App_cube.Registre_WriteKey_Env(RacineCol & "dec", .List_DecimalDigits.ToString(), False)
                        _App_cube.Registre_WriteKey_Env(RacineCol & "total", .List_SumVisible.ToString(), False)
                        _App_cube.Registre_WriteKey_Env(RacineCol & "larg", .List_Width.ToString(), False)
                    End If

                End With

                ' Sauvegarde des valeurs et conditions
                Dim dr() As DataRow
                Dim I_Val As Integer = 0
                Dim J As Integer

                ' Values are renumbered without gaps, in num_ordre order, exactly as for the axes.
                dr = dt_VI.Select("", "num_ordre")
                J = 0
                While J < dr.Length
                    row = dr(J)

                    If Not String.IsNullOrEmpty(CType(row("val"), String)) Then
                        I_Val += 1

                        RegKey = RacineCol & "val" & I_Val
                        _App_cube.Registre_WriteKey_Env(RegKey, CType(row("val"), String), False)

                        RegKey = RacineCol & "cond" & I_Val
                        _App_cube.Registre_WriteKey_Env(RegKey, CType(row("cond"), String), False)
                    End If

                    J = J + 1
                End While

            End If

            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

            ' Only the cube list that matches the prefix is refreshed. Afterwards the boxes are
            ' reloaded, the parent check is applied again and the button images are set again, in
            ' the same order as in Formulaire_Configurer.
            Select Case p_PrefixeCol
                Case "axe_conf"
                    _App_cube.Refresh_Categories_Configurables()
                Case "mesure_conf"
                    _App_cube.Refresh_Mesures_Simples_Specifiques()
            End Select
            ' Recharger la saisie
            Formulaire_Saisie_Charger()
            If _ColonneConfigCubeHeritage.Length > 0 Then
                Formulaire_Agencer_Cube_Heritage()
            End If
            Formulaire_Saisie_Agencer()

        End If

    End Sub

    ''' <summary>
    ''' Clears a column's keys by type. Every type loses its name, short name, group and
    ''' confidentiality keys. Types 1 and 2 also lose the display keys, and types 0 and 1 also lose
    ''' the valN/condN pairs up to the first gap. So type 1 clears everything, type 2 only the
    ''' display keys and type 0 only the values. Stamps the configuration date.
    ''' </summary>
    Public Sub MesuConf_RAZ_Colonne(ByVal p_RacineCol As String,
                                    ByVal p_TypeSaisie As Byte)

        Dim RegKey As String
        Dim I As Integer
        Dim ExisteVal As Boolean

        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "nom")
        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "nomc")
        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "grp")
        _App_cube.Registre_DeleteKey_Env(p_RacineCol & "cfd")

        If p_TypeSaisie = 1 OrElse p_TypeSaisie = 2 Then

            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "style")
            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "vcube")
            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "deccube")
            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "vlist")

            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "color")
            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "total")
            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "dec")
            _App_cube.Registre_DeleteKey_Env(p_RacineCol & "larg")

        End If

        If p_TypeSaisie = 0 OrElse p_TypeSaisie = 1 Then

            I = 0

            Do
                I += 1
                RegKey = p_RacineCol & "val" & I

                ExisteVal = Not String.IsNullOrEmpty(_App_cube.Registre_ReadKey_Env(RegKey, "", False))

                If ExisteVal Then
                    _App_cube.Registre_DeleteKey_Env(RegKey)

                    RegKey = p_RacineCol & "cond" & I
                    _App_cube.Registre_DeleteKey_Env(RegKey)
                End If
            Loop Until Not ExisteVal

        End If

        _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

    End Sub

#End Region

#Region "Saisie mesure ERP"

    ''' <summary>
    ''' Replaces the ERP table and then aligns every saved root with the current ERP root, which
    ''' rewrites the keys when any root differs.
    ''' </summary>
    Private Sub MesuERP_Charger_Dataset()

        gri_MesuERP.dt_Mesure = MesuERP_Get_New_Dataset()

        MesuERP_Action_Correction_Bug_Racine_295()

    End Sub

    ''' <summary>
    ''' Merge keeps the grid's table object and its binding, updating and adding rows by key. Rows
    ''' missing from the new data are not removed.
    ''' </summary>
    Private Sub MesuERP_Raffraichir_Dataset()

        gri_MesuERP.dt_Mesure.Merge(MesuERP_Get_New_Dataset())

    End Sub

    ''' <summary>
    ''' Reads the ERP measures saved under _RacineMesuERP into a new table, passing the "mesure_erp"
    ''' prefix to the cube's loader.
    ''' </summary>
    Private Function MesuERP_Get_New_Dataset() As dtMesureDataTable
        Dim dt As New dtMesureDataTable

        _App_cube.Mesure_Config_Charger_Depuis_Registre(dt, _RacineMesuERP, "mesure_erp")

        Return dt
    End Function

    ''' <summary>
    ''' Saves each row of the ERP table through the cube. ERP refreshes and
    ''' MesuERP_Action_Correction_Bug_Racine_295 call it after deleting every key under the ERP
    ''' root.
    ''' </summary>
    Private Sub MesuERP_Enregistrer_Dataset()

        Dim rowMesure As dtMesureRow
        For Each rowMesure In gri_MesuERP.dt_Mesure.Rows
            _App_cube.MesureRow_Enregistrer(rowMesure)
        Next

    End Sub

#End Region

#Region "Saisie mesures agregees m2m"

    Private Sub MesuTyp_Charger_Dataset()

        gri_MesuTyp.dt_Mesure = MesuTyp_Get_New_Dataset()

    End Sub

    Private Sub MesuTyp_Raffraichir_Dataset()

        gri_MesuTyp.dt_Mesure.Merge(MesuTyp_Get_New_Dataset())

    End Sub

    ''' <summary>
    ''' Typed and external measures come only from the registry, under their per-cube roots. Each
    ''' Charger replaces the grid's table, and each Raffraichir merges into it.
    ''' </summary>
    Private Function MesuTyp_Get_New_Dataset() As dtMesureDataTable
        Dim dt As New dtMesureDataTable

        _App_cube.Mesure_Config_Charger_Depuis_Registre(dt, _RacineMesu_Typee, "mesure_typ")

        Return dt
    End Function

#End Region

#Region "Saisie mesures externes"

    Private Sub MesuExt_Charger_Dataset()

        gri_MesuExt.dt_Mesure = MesuExt_Get_New_Dataset()

    End Sub

    Private Sub MesuExt_Raffraichir_Dataset()

        gri_MesuExt.dt_Mesure.Merge(MesuExt_Get_New_Dataset())

    End Sub

    Private Function MesuExt_Get_New_Dataset() As dtMesureDataTable
        Dim dt As New dtMesureDataTable

        _App_cube.Mesure_Config_Charger_Depuis_Registre(dt, _RacineMesu_Externe, "mesure_ext")

        Return dt
    End Function

#End Region

#Region "Saisie mesures generiques"

    Private Sub MesuGen_Charger_Dataset()

        gri_MesuGen.dt_Mesure = MesuGen_Get_New_Dataset()

    End Sub

    Private Sub MesuGen_Raffraichir_Dataset()

        gri_MesuGen.dt_Mesure.Merge(MesuGen_Get_New_Dataset())

    End Sub

    ''' <summary>
    ''' Generic measures combine the standard ones from the cube schema, loaded first, with the
    ''' specific ones saved under the shared generic root.
    ''' </summary>
    Private Function MesuGen_Get_New_Dataset() As dtMesureDataTable
        Dim dt As New dtMesureDataTable

        _App_cube.Mesure_Config_Charger_Generiques_Depuis_Schema(dt)
        _App_cube.Mesure_Config_Charger_Depuis_Registre(dt, _RacineMesu_Generique, "mesure_gen")

        Return dt
    End Function

#End Region

#Region "Saisie mesures calculées m2m"

    Private Sub MesuCalcTyp_Charger_Dataset()

        gri_MesuCalcTyp.dt_Mesure = MesuCalcTyp_Get_New_Dataset()

    End Sub

    Private Sub MesuCalcTyp_Raffraichir_Dataset()

        gri_MesuCalcTyp.dt_Mesure.Merge(MesuCalcTyp_Get_New_Dataset())

    End Sub

    Private Function MesuCalcTyp_Get_New_Dataset() As dtMesureDataTable
        Dim dt As New dtMesureDataTable

        _App_cube.Mesure_Config_Charger_Depuis_Registre(dt, _RacineMesuCalc_Typee, "mesure_calc_typ")

        Return dt
    End Function

#End Region

#Region "Saisie mesures calculées generiques"

    Private Sub MesuCalcGen_Charger_Dataset()

        gri_MesuCalcGen.dt_Mesure = MesuCalcGen_Get_New_Dataset()

    End Sub

    Private Sub MesuCalcGen_Raffraichir_Dataset()

        gri_MesuCalcGen.dt_Mesure.Merge(MesuCalcGen_Get_New_Dataset())

    End Sub

    ''' <summary>
    ''' Calculated generic measures combine the standard ones from the schema with the specific ones
    ''' saved under the shared calculated generic root, in that order.
    ''' </summary>
    Private Function MesuCalcGen_Get_New_Dataset() As dtMesureDataTable
        Dim dt As New dtMesureDataTable

        _App_cube.Mesure_Config_Charger_Calculees_Generiques_Depuis_Schema(dt)
        _App_cube.Mesure_Config_Charger_Depuis_Registre(dt, _RacineMesuCalc_Generique, "mesure_calc_gen")

        Return dt
    End Function

#End Region

#Region "Agencement des axes configurables."

    ''' <summary>
    ''' Blocks creation and duplication once ten rows exist, the same limit AxeConf_GetNewIndex
    ''' uses. Rows for parent axes count towards it.
    ''' </summary>
    Public Sub AxeConf_Agencer()
        If dt_AxeConf.Rows.Count < 10 Then
            btn_ts_AxeConf_Nouveau.Enabled = True
            btn_ts_AxeConf_Dupliquer.Enabled = True
        Else
            btn_ts_AxeConf_Nouveau.Enabled = False
            btn_ts_AxeConf_Dupliquer.Enabled = False
        End If
    End Sub

#End Region

#Region "definition grilles Axes configurables"

    ''' <summary>
    ''' Builds the axe grid's table style, with code, name and a hidden Enabled column. Each
    ''' column's CellFormat is wired to AxeConf_Grille_FormatterCellules.
    ''' </summary>
    Public Sub AxeConf_InitGrille()

        Dim ts As New System.Windows.Forms.DataGridTableStyle
        Dim col(2) As VSDataGridTextBoxColumn
        Dim i As Integer

        For i = 0 To 2
            col(i) = New VSDataGridTextBoxColumn(i)
            AddHandler col(i).CellFormat, AddressOf AxeConf_Grille_FormatterCellules
        Next i

        gri_AxeConf.TableStyles.Add(ts)

        With ts
            .GridColumnStyles.AddRange(col)
            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None
            .HeaderBackColor = SystemColors.Control
            .HeaderForeColor = SystemColors.ControlText
            ' Must match the table name given in AxeConf_Get_New_Dataset, otherwise the style does
            ' not apply to the bound view.
            .MappingName = "dtAxeConf"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
        End With

        With col(0)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0091", "Code")
            .MappingName = "FieldName"
            .Width = 250
            .ReadOnly = True
            .ColumnType = eTextBoxColumnType.[String]
        End With

        With col(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0315", "Nom")
            .MappingName = "LongName"
            .ReadOnly = True
            .Autosize = True
        End With

        ' Zero width hides Enabled, but the cell formatter still reads it as column 2.
        With col(2)
            .HeaderText = ""
            .MappingName = "Enabled"
            .ReadOnly = True
            .Width = 0
        End With

        gri_AxeConf.CalcAutosize()

    End Sub

    ''' <summary>
    ''' Removes the CellFormat handlers from the first table style's text columns. Any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub AxeConf_Grille_Deconnecter_Evenements()
        Dim col As System.Windows.Forms.DataGridColumnStyle

        Try
            If gri_AxeConf.TableStyles.Count > 0 Then
                For Each col In gri_AxeConf.TableStyles(0).GridColumnStyles
                    If TypeOf col Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf AxeConf_Grille_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Applies the grid's usual row brushes, then draws in red every row whose hidden Enabled cell
    ''' is False, which marks the parent cube's axes.
    ''' </summary>
    Private Sub AxeConf_Grille_FormatterCellules(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        e.Grid.SetRowBrushes(e)

        If e.Grid.Item(e.Row, 2) = False Then
            e.ForeBrush = Brushes.Red
        End If

    End Sub

    ''' <summary>
    ''' Detaches the filter bar and the grid before binding a new view of the current dt_AxeConf.
    ''' Rebinding is needed because AxeConf_Charger_Dataset replaces the table object. The filter
    ''' bar is then rebuilt and the list filtered.
    ''' </summary>
    Public Sub AxeConf_Charger_Grille()

        grf_AxeConf.DataGrid = Nothing
        gri_AxeConf.DataSource = Nothing
        gri_AxeConf.DataMember = Nothing

        dv_AxeConf = New DataView(dt_AxeConf)

        gri_AxeConf.DataSource = dv_AxeConf
        gri_AxeConf.DataMember = "" ' Obligatoire sinon LibDisplayString echoue
        grf_AxeConf.DataGrid = gri_AxeConf

        grf_AxeConf.BuildFilter()

        AxeConf_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' The filter bar's expression is applied only when it parses, and matching ignores case. Rows
    ''' are always ordered by NumAxe. If the filter still throws, the view is left unfiltered rather
    ''' than failing.
    ''' </summary>
    Public Sub AxeConf_Filtrer_Liste()

        Dim FilterStr As String = ""

        Cursor.Current = Cursors.WaitCursor

        gri_AxeConf.UnSelectAllRows()

        ' Filtrage via la barre de filtre
        If Not grf_AxeConf.SyntaxError Then
            SqlTools.addAnd(FilterStr, grf_AxeConf.Filter)
        End If

        ' Application du filtre
        Try
            dv_AxeConf.Table.CaseSensitive = False
            dv_AxeConf.RowFilter = FilterStr
            dv_AxeConf.Sort = "NumAxe"
        Catch
            dv_AxeConf.RowFilter = ""
        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns the FieldName of the row above the current one, or "" when there is no selection or
    ''' the first row is selected. Used so that focus lands on the neighbour after a delete.
    ''' </summary>
    Private Function AxeConf_Grille_Memoriser_FieldName_Precedent() As String

        If gri_AxeConf.CurrentRowIndex <= 0 Then
            Return ""
        End If

        Return CStr(dv_AxeConf(gri_AxeConf.CurrentRowIndex - 1).Row("FieldName"))

    End Function

    ''' <summary>
    ''' Selects the row with the given FieldName. A single-row view selects row 0 directly, a
    ''' missing or empty name also falls back to row 0, and an empty view selects nothing.
    ''' </summary>
    Private Sub AxeConf_Grille_Select_FieldName_Courant(ByVal p_FieldName_Courant As String)

        Dim I As Integer
        Dim TrouveFieldName As Boolean = False

        ' Si la liste recherchee n'existe pas, on se place sur le premier element
        gri_AxeConf.UnSelectAllRows()

        If dv_AxeConf.Count = 1 Then
            gri_AxeConf.Select(0)
            Exit Sub
        End If

        If dv_AxeConf.Count > 1 Then
            ' Recherche du FieldName courant
            If p_FieldName_Courant.Length > 0 Then
                For I = 0 To dv_AxeConf.Count - 1
                    If dv_AxeConf(I)("FieldName") = p_FieldName_Courant Then
                        gri_AxeConf.Select(I)
                        TrouveFieldName = True
                        Exit For
                    End If
                Next
            End If

            ' Si la liste recherchee n'existe pas, on se place sur le premier element
            If Not TrouveFieldName Then
                gri_AxeConf.Select(0)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Replaces the axe table object, which is why AxeConf_Charger_Grille must follow before the
    ''' grid shows it.
    ''' </summary>
    Private Sub AxeConf_Charger_Dataset()

        dt_AxeConf = AxeConf_Get_New_Dataset()

    End Sub

    ''' <summary>
    ''' Merges by NumAxe into the table bound to the grid. Rows for axes no longer in the registry
    ''' stay in the table.
    ''' </summary>
    Private Sub AxeConf_Raffraichir_Dataset()

        dt_AxeConf.Merge(AxeConf_Get_New_Dataset())

    End Sub

    ''' <summary>
    ''' Builds a table keyed on NumAxe. This cube's axes are loaded first, with Enabled True. The
    ''' parent's axes then fill only the numbers still free and are labelled unavailable. For
    ''' example, an own axe 2 and parent axes 2 and 5 give row 2 as its own and row 5 as
    ''' unavailable.
    ''' </summary>
    Private Function AxeConf_Get_New_Dataset() As DataTable

        Dim dt As DataTable
        Dim PKs(0) As DataColumn

        dt = New DataTable("dtAxeConf")

        ' Define table columns.
        PKs(0) = New DataColumn("NumAxe", Type.GetType("System.Int32"))
        dt.Columns.AddRange(PKs)
        dt.Columns.Add(New DataColumn("FieldName", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("LongName", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("Enabled", Type.GetType("System.Boolean")))

        ' Define primary keys.
        dt.PrimaryKey = PKs

        ' Ajout des colonnes saisies
        AxeConf_Remplir_Dataset(dt, _RacineAxeConf, True)

        If Not String.IsNullOrWhiteSpace(_ColonneConfigCubeHeritage) Then
            AxeConf_Remplir_Dataset(dt, _RacineAxeConfHeritage, False)
        End If

        Return dt

    End Function

    ''' <summary>
    ''' For numbers 1 to 10, adds one row for each axe that has a non-empty name under p_Racine and
    ''' whose number is not already in the table. Unavailable rows show the localised "&lt;
    ''' Indisponible &gt;" label instead of their name.
    ''' </summary>
    Private Sub AxeConf_Remplir_Dataset(ByRef p_dt As DataTable,
                                        p_Racine As String,
                                        ByVal p_flag_Disponible As Boolean)
        Dim i As Integer
        Dim row As DataRow
        Dim NomRegKey As String
        Dim NomCol As String
        Dim LibName As String

        LibName = "< " + g_Local.GetText(Asy.IdRes, "_#0985", "Indisponible") + " >"

        For i = 1 To 10

            NomRegKey = p_Racine & i.ToString & "nom"
            NomCol = _App_cube.Registre_ReadKey_Env(NomRegKey, "", False)

            If String.IsNullOrEmpty(NomCol) OrElse p_dt.Rows.Contains(i) Then
                Continue For
            End If

            row = p_dt.NewRow()

            row("NumAxe") = i
            row("FieldName") = "axe_conf_" & i.ToString
            row("LongName") = IIf(p_flag_Disponible, NomCol, LibName)

            NomRegKey = p_Racine & i.ToString & "grp"
            row("Enabled") = p_flag_Disponible

            p_dt.Rows.Add(row)
        Next i

    End Sub


#End Region

#Region "Acces bases"

    ''' <summary>
    ''' Connects to the ERP with engine, data source, database, driver and login read from the
    ''' environment registry. The engine defaults to "ora" and the database to "atlas". After the
    ''' connection, the company and environment are initialised. Any failure shows the base object's
    ''' error and disconnects. The result is returned through the function name.
    ''' </summary>
    Private Function Connexion_Base_ERP() As Boolean

        Dim Codsoc As String
        Dim BaseInfo As New claDataBaseInfo

        BaseInfo.Source = _Type_Client_Source

        BaseInfo.Moteur = _App_cube.Registre_ReadKey_Env("Moteur", "ora", False)
        BaseInfo.DataSourceName = _App_cube.Registre_ReadKey_Env("DataSourceName", "", False)
        BaseInfo.DataBaseName = _App_cube.Registre_ReadKey_Env("DataBaseName", "atlas", False)
        BaseInfo.DriverName = _App_cube.Registre_ReadKey_Env("DriverName", "", False)
        BaseInfo.Login = _App_cube.Registre_ReadKey_Env("Login", "", False)
        ' The password is the only key read here with the last argument True.
        BaseInfo.Password = _App_cube.Registre_ReadKey_Env("Password", "", True)

        Codsoc = _App_cube.Registre_ReadKey_Env("CodSocieteERP", "", False)

        ' The base object uses the current user's environment, not a gateway environment set on
        ' this form.
        Creer_Objet_Base_Source(BaseInfo, g_WinUser.Id_Env)

        Connexion_Base_ERP = _oBaseERP.Connexion(BaseInfo)

        If Connexion_Base_ERP Then
            Connexion_Base_ERP = _oBaseERP.Initialiser_Societe_et_Environnement_ERP(Codsoc)
        End If
        If Not Connexion_Base_ERP Then
            MsgBox(_oBaseERP.ErrorMsg,
                   MsgBoxStyle.Critical,
                   "")
            Deconnexion_Base_ERP()
        End If

    End Function

    ''' <summary>
    ''' Connects to the gateway with engine "sql". The login and password come from application
    ''' settings. The target comes from the Passerelle_* properties, or from the registry and the
    ''' current user's environment when no database name was set. Initialisation uses an empty
    ''' company code.
    ''' </summary>
    Private Function Connexion_Base_Passerelle() As Boolean

        Dim TitreParHeritage As String
        Dim BaseInfo As New claDataBaseInfo

        TitreParHeritage = g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle")

        ' The three fields are filled together, so a later call finds them set and reuses them.
        If String.IsNullOrWhiteSpace(_Passerelle_Databasename) Then
            _Passerelle_Datasourcename = _App_cube.Registre_ReadKey_Env("DataSourceName", "", False)
            _Passerelle_Databasename = _App_cube.Registre_ReadKey_Env("DataBaseName", "atlas", False)
            _Passerelle_Id_Env = g_WinUser.Id_Env
        End If

        BaseInfo.Source = "passerelle"
        BaseInfo.Moteur = "sql"
        BaseInfo.DataSourceName = _Passerelle_Datasourcename
        BaseInfo.DataBaseName = _Passerelle_Databasename
        BaseInfo.Login = My.Settings.PasserelleUserId
        BaseInfo.Password = My.Settings.PasserelleMajAvancePassword

        Creer_Objet_Base_Source(BaseInfo, _Passerelle_Id_Env)

        Connexion_Base_Passerelle = _oBaseERP.Connexion(BaseInfo)

        If Connexion_Base_Passerelle Then
            Connexion_Base_Passerelle = _oBaseERP.Initialiser_Societe_et_Environnement_ERP(String.Empty)
        End If

        If Not Connexion_Base_Passerelle Then
            MsgBox(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, "")
            Deconnexion_Base_ERP()
        End If

    End Function

    ''' <summary>
    ''' "passerelle" gives the gateway object. Any other source, including "prileza", gives the ERP
    ''' object, which receives the source name.
    ''' </summary>
    Private Sub Creer_Objet_Base_Source(ByVal p_BaseInfo As claDataBaseInfo,
                                     ByVal p_ID_Env As Integer)

        Select Case p_BaseInfo.Source
            Case "passerelle"
                _oBaseERP = New claAppBaseCubePass(_oBag, p_ID_Env)
            Case Else ' le choix prileza est conservé à l'identique !
                _oBaseERP = New claAppBaseCubeERP(_oBag, p_ID_Env, p_BaseInfo.Source)
        End Select


    End Sub

    ''' <summary>
    ''' Terminates the current base object if one was ever created. The object is left in the field,
    ''' so a later connection replaces it.
    ''' </summary>
    Private Sub Deconnexion_Base_ERP()

        If _oBaseERP IsNot Nothing Then
            _oBaseERP.Terminate()
        End If

    End Sub

#End Region

#Region "Action sur la saisie de cube detaillé"

    Private Sub btn_MAJ_Click(sender As Object, e As EventArgs) Handles btn_MAJ_Axe.Click, btn_MAJ_Mesure.Click

        AxeConf_Action_Calculer_Donnees_Base()

    End Sub

    ''' <summary>
    ''' Closes the form the same way as the Escape key, setting the same flag.
    ''' </summary>
    Private Sub btn_Fermer_Click(sender As Object, e As EventArgs) Handles btn_Fermer.Click

        _Btn_Escape_clic = True
        Me.Close()

    End Sub

    Private Sub btn_AgencerGroupes_Click(sender As Object, e As EventArgs) Handles btn_AgencerGroupes.Click

        Formulaire_Ouvrir_Fenetre_Groupes()

    End Sub

    ''' <summary>
    ''' Each box opens the column dialog for the simple measure one above its array position, so box
    ''' 0 edits measure 1 and box 4 edits measure 5.
    ''' </summary>
    Private Sub txt_mesure0_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Mesure0.RightButtonClick
        MesuConf_Ouvrir_Fenetre_Colonne("mesure_conf", _LibMesure, 1)
    End Sub

    Private Sub txt_mesure1_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Mesure1.RightButtonClick
        MesuConf_Ouvrir_Fenetre_Colonne("mesure_conf", _LibMesure, 2)
    End Sub

    Private Sub txt_mesure2_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Mesure2.RightButtonClick
        MesuConf_Ouvrir_Fenetre_Colonne("mesure_conf", _LibMesure, 3)
    End Sub

    Private Sub txt_mesure3_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Mesure3.RightButtonClick
        MesuConf_Ouvrir_Fenetre_Colonne("mesure_conf", _LibMesure, 4)
    End Sub

    Private Sub txt_mesure4_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Mesure4.RightButtonClick
        MesuConf_Ouvrir_Fenetre_Colonne("mesure_conf", _LibMesure, 5)
    End Sub

    ''' <summary>
    ''' Only the ERP grid has an automatic refresh button, and it is visible only for sources other
    ''' than "fichier".
    ''' </summary>
    Private Sub gri_mesuerp_btn_Actualiser_Click(sender As Object, e As EventArgs)
        MesuERP_Action_MiseAJourAuto()
    End Sub

    Private Sub gri_mesuerp_btn_Nouveau_Click(sender As Object, e As EventArgs)
        MesuERP_Action_Creer()
    End Sub

    Private Sub gri_mesuerp_btn_Modifier_Click(sender As Object, e As EventArgs)
        MesuERP_Action_Modifier()
    End Sub

    Private Sub gri_mesuerp_btn_Dupliquer_Click(sender As Object, e As EventArgs)
        MesuERP_Action_Dupliquer()
    End Sub

    Private Sub gri_mesuerp_btn_Supprimer_Click(sender As Object, e As EventArgs)
        MesuERP_Action_Supprimer()
    End Sub

    ''' <summary>
    ''' The two flags are generic and external: typed measures pass False, False, external measures
    ''' False, True and generic measures True, False. The calculated grids pass only the generic
    ''' flag.
    ''' </summary>
    Private Sub gri_mesutyp_btn_Nouveau_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Creer(gri_MesuTyp, False, False)
    End Sub

    Private Sub gri_mesutyp_btn_Modifier_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Modifier(gri_MesuTyp)
    End Sub

    Private Sub gri_mesutyp_btn_Dupliquer_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Dupliquer(gri_MesuTyp)
    End Sub

    Private Sub gri_mesutyp_btn_Supprimer_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Supprimer(gri_MesuTyp)
    End Sub

    Private Sub gri_mesuExt_btn_Nouveau_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Creer(gri_MesuExt, False, True)
    End Sub

    Private Sub gri_mesuExt_btn_Modifier_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Modifier(gri_MesuExt)
    End Sub

    Private Sub gri_mesuExt_btn_Dupliquer_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Dupliquer(gri_MesuExt)
    End Sub

    Private Sub gri_mesuExt_btn_Supprimer_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Supprimer(gri_MesuExt)
    End Sub

    Private Sub gri_MesuGen_btn_Nouveau_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Creer(gri_MesuGen, True, False)
    End Sub

    Private Sub gri_MesuGen_btn_Modifier_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Modifier(gri_MesuGen)
    End Sub

    Private Sub gri_MesuGen_btn_Dupliquer_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Dupliquer(gri_MesuGen)
    End Sub

    Private Sub gri_MesuGen_btn_Supprimer_Click(sender As Object, e As EventArgs)
        MesuAgre_Action_Supprimer(gri_MesuGen)
    End Sub

    Private Sub gri_mesucalctyp_btn_Nouveau_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Creer(gri_MesuCalcTyp, False)
    End Sub

    Private Sub gri_mesucalctyp_btn_Modifier_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Modifier(gri_MesuCalcTyp)
    End Sub

    Private Sub gri_mesucalctyp_btn_Dupliquer_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Dupliquer(gri_MesuCalcTyp)
    End Sub

    Private Sub gri_mesucalctyp_btn_Supprimer_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Supprimer(gri_MesuCalcTyp)
    End Sub

    Private Sub gri_mesucalcGen_btn_Nouveau_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Creer(gri_MesuCalcGen, True)
    End Sub

    Private Sub gri_mesucalcGen_btn_Modifier_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Modifier(gri_MesuCalcGen)
    End Sub

    Private Sub gri_mesucalcGen_btn_Dupliquer_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Dupliquer(gri_MesuCalcGen)
    End Sub

    Private Sub gri_mesucalcGen_btn_Supprimer_Click(sender As Object, e As EventArgs)
        MesuCalc_Action_Supprimer(gri_MesuCalcGen)
    End Sub

    Private Sub gri_AxeConf_btn_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_AxeConf_Nouveau.Click
        AxeConf_Action_Creer()
    End Sub

    Private Sub gri_AxeConf_btn_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_AxeConf_Modifier.Click
        AxeConf_Action_Modifier()
    End Sub

    Private Sub gri_AxeConf_btn_Dupliquer_Click(sender As Object, e As EventArgs) Handles btn_ts_AxeConf_Dupliquer.Click
        AxeConf_Action_Dupliquer()
    End Sub

    Private Sub gri_AxeConf_btn_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_AxeConf_Supprimer.Click
        AxeConf_Action_Supprimer()
    End Sub

    ''' <summary>
    ''' Double-clicking an axe row opens it for editing, with the same refusal for parent axes.
    ''' </summary>
    Private Sub gri_AxeConf_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_AxeConf.DoubleClick
        AxeConf_Action_Modifier()
    End Sub

    ''' <summary>
    ''' Ignored until configuration ends. While the form loads, AxeConf_Charger_Grille applies the
    ''' filter itself after building the filter bar.
    ''' </summary>
    Private Sub grf_AxeConf_FilterChanged() Handles grf_AxeConf.FilterChanged
        If _FormulaireCharge Then
            AxeConf_Filtrer_Liste()
        End If
    End Sub

#End Region

End Class
