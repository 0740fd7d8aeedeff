' Sets up the cube form: it declares the form's state, lays out the designer controls once they
' exist, and handles keyboard shortcuts, activation and closing. The constructor runs
' InitializeComponent and then Formulaire_Initialiser. Formulaire_Initialiser registers the
' instance as the shared default, scales the toolbar buttons and docks the side panels around
' pan_Cube. A freeze flag guarded by a token blocks closing until a release call passes that same
' token. When the form does close, the cube, the graph and the application cube are torn down in
' turn; pan_Cube's scroll position is saved on deactivation and restored on activation.
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexCube
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports ReflexClient.WinControl
Imports ReflexClient.WinForm.frmCube

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region " Declaration des variables "


    Private Const _Ratio_Largeur_Cube As Single = 0.85
    Private Const _Ratio_Hauteur_Cube As Single = 0.85

    Private WithEvents _WinCube As claWinCube

    Public Property WinCube() As claWinCube
        Set(ByVal Value As claWinCube)
            _WinCube = Value
        End Set
        Get
            Return _WinCube
        End Get
    End Property

    Public Property AppCube() As AppLayer.claAppCubeAbstract
        Set(ByVal value As AppLayer.claAppCubeAbstract)
            _App_Cube = value
        End Set
        Get
            Return _App_Cube
        End Get
    End Property

    Private _FormulaireCharge As Boolean = False

    Public ReadOnly Property FormulaireCharge() As Boolean
        Get
            Return _FormulaireCharge
        End Get
    End Property

    ''' <summary>
    ''' Set by Formulaire_Geler and cleared only by Formulaire_Degeler with the matching token;
    ''' while it is True, FormClosing cancels every close.
    ''' </summary>
    Private _FormulaireGele As Boolean = False
    Friend _Contexte_AppelDepuisFicheSociete As Boolean = False
    Friend _Contexte_IdSociete As Integer = -1
    Friend _Contexte_CodeSociete As String = ""

    'Indique l'ID du xmldoc qui sera enregistré lors de l'enregistrement en contexte fiche société
    Public _Contexte_Id_xmldoc As Integer = -1

    Public ReadOnly Property FormulaireGele() As Boolean
        Get
            Return _FormulaireGele
        End Get
    End Property


    Private _AxeCube_Col As CtlPanelAxeCube
    Private _AxeCube_Row As CtlPanelAxeCube

    Public Property AxeCol() As CtlPanelAxeCube
        Get
            Return _AxeCol
        End Get
        Set(ByVal Value As CtlPanelAxeCube)
            _AxeCol = Value
        End Set
    End Property


    Public Property AxeRow() As CtlPanelAxeCube
        Get
            Return _AxeRow
        End Get
        Set(ByVal Value As CtlPanelAxeCube)
            _AxeRow = Value
        End Set
    End Property


    Private ds_Cube As New DataSet

    Private _cbo_PanelDecomposition() As ComboBox

    Private _dic_Flag_Decomposition As New Generic.Dictionary(Of String, Boolean)

    ''' <summary>
    ''' VB array bounds are upper limits, so this holds a single wait handle at index 0.
    ''' </summary>
    Friend _EventHandle(0) As Threading.EventWaitHandle


    Private _Titre_Filtre As String = ""             'Valeurs du champ
    Private _Titre_Mesure As String = ""             'NomFormuleUI

    ''=====================================================
    '' Panel de construction
    ''=====================================================
    '2 Booleans pour gérer l'agencement des objets dans pan_Construction
    'Gestion des effets par modification de la zone.
    'FlagConstruction_en_cours = False Si Ajustement Taille en AutoSize Mode
    '                          = True si changement de plusieurs propriétés zone.Visible est positionné en dernier
    '                                 et provoque l'effet Reflow
    'Quant aux DragnDrop Axe => Cuve ce cas ce suspend la mise à jour de du panel de construction
    Private _flag_Agencement_pan_Construction_en_cours As Boolean = False


#Region "Variables mesures calculées"

    'Emplacement du niveau 1 initial de niveau deteau, par défaut -1
    '* Initialisé au clic droit, si non mesure de niveau 1
    Private _LevelIndex_MesuresCalculees_Report As Integer = -1
#End Region

#Region "Variables Co-dépendantes Tablequb.vb, frmCube_V4"

    ''' <summary>
    ''' Ten format slots, indices 0 through 9.
    ''' </summary>
    Private _CubeFormat(9) As VSCubeFormat
    Friend WithEvents _oCube As VSCube

#End Region

#Region " Variable de gestion du graph "


    Private _Flag_Graph_Dessiner_Marqueurs As Boolean = True
    Private _Flag_Graph_OK As Boolean = False


    Private _Flag_Graph_Etiquettes_detail As Boolean = False
    Private _Flag_Graph_Etiquettes_total As Boolean = False

    Private _Flag_Graph_Impression As Boolean = False

    Friend _Pan_Graph_Impression As New Panel
#End Region

#Region " Variable de gestion des filtres "

    ''' <summary>
    ''' Ten filter boxes, indices 0 through 9.
    ''' </summary>
    Friend _tab_txt_Filtre(9) As VSFilterTextBox


#End Region

#Region " Variables DragNDrop Colonnes "

    Private _DragDrop_SortName_Index As Integer = -1
    Private _DragDrop_SortOrder_Index As Integer = -1
    Private _DragDrop_Barre_Checked As Boolean = False

#End Region

    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    Private _ToolTip As New ToolTip
    Private _oVSCtlManager As New VSCtlManager
    ''' <summary>
    ''' Holds the offset as read from AutoScrollPosition, which WinForms reports with negative
    ''' coordinates; frmCube_Activated flips the sign before writing it back.
    ''' </summary>
    Private _Cube_ScrollPosition As New Point(0, 0)

#End Region

    ''' <summary>
    ''' InitializeComponent must come first, because Formulaire_Initialiser reads, moves and docks
    ''' the designer-created controls.
    ''' </summary>
    Public Sub New()
        MyBase.New
        'InitializeComponent() is required by the Windows Form Designer.
        InitializeComponent()

        Me.Formulaire_Initialiser()

    End Sub
    ''' <summary>
    ''' Disposes the shared default instance and clears it, so DefInstance returns Nothing until a
    ''' new form registers itself in Formulaire_Initialiser.
    ''' </summary>
    Public Shared Sub UnloadDefInstance()
        If Not s_DefInstance Is Nothing Then
            s_DefInstance.Dispose()
            s_DefInstance = Nothing
        End If
    End Sub
    Public Shared ReadOnly Property DefInstance() As frmCube
        Get
            ' A disposed form is reported as Nothing even if the shared field still points at it,
            ' so callers only need a Nothing check.
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then
                Return Nothing
            Else
                Return s_DefInstance
            End If
        End Get
    End Property

    ''' <summary>
    ''' Both factors start at 1 and are passed to SetScaleFactor during initialisation; the Y factor
    ''' then scales the toolbar button heights.
    ''' </summary>
    Private _XScaleFactor As Single = 1.0!
    Private _YScaleFactor As Single = 1.0!

    Public ReadOnly Property XScaleFactor() As Single
        Get
            Return _XScaleFactor
        End Get
    End Property

    Public ReadOnly Property YScaleFactor() As Single
        Get
            Return _YScaleFactor
        End Get
    End Property

    Private Sub frmCube_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A frozen form refuses to close whatever triggered the close, including the Escape key.
        If _FormulaireGele Then
            'Do Not Close (Geler Verrouille les controles)
            e.Cancel = True
            Return
        End If
        ' Teardown order: the cube object, then the chart, then the application cube, and last the
        ' category panels are unplugged.
        _oCube.Dispose()
        Graph_Detruire()
        _App_Cube.Detruire_Cube()
        Call Formulaire_Debrancher_Panel_Categories()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode

            Case Keys.Escape
                ' The flag lets OnClosing tell a close by Escape apart from other closes and
                ' return Abort.
                _Btn_Escape_clic = True
                e.Handled = True
                Me.Close()

            Case Keys.F5
                ' Selecting the calculate button first moves focus off whatever control was being
                ' edited before the cube is recomputed.
                btn_Construction_Calculer.Select()
                Cube_MiseAJour()

            Case Keys.F11
                If e.Control Then

                    'appel le TableViewer, si Ctrl + F11
                    Dim TableViewer = New CalreVo.Kernel.frmTableViewer
                    Call TableViewer.Ajouter_Datatable(_oCube.CubeTable, "CubeTable")
                    Call TableViewer.Ajouter_Datatable(_oCube.ReportTable, "ReportTable")
                    Call TableViewer.Ajouter_Dataset(ds_Cube, "Extraction")
                    ' The external datamart is added only when it exists, under its dataset name
                    ' with " restreint" appended.
                    If Not _App_Cube.External.dsDatamart Is Nothing Then
                        Call TableViewer.Ajouter_Dataset(_App_Cube.Debug_Get_Dataset_Donnees_Externes_From_Database, _App_Cube.External.dsDatamart.DataSetName & " restreint")
                    End If

                    Call TableViewer.Formulaire_Configurer()
                    TableViewer.Show()

                End If

            Case Keys.F12
                If e.Control Then
                    ' Any clipboard or message failure is swallowed, so this shortcut never
                    ' raises.
                    Try
                        My.Computer.Clipboard.Clear()
                        My.Computer.Clipboard.SetText(_App_Cube.LastExtractorRequest)
                        MsgBox(_App_Cube.LastExtractorRequest)
                    Catch : End Try
                End If

        End Select
    End Sub


    Private Sub frmCube_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' AutoScrollPosition reads back negative offsets but must be set with positive ones; e.g.
        ' a saved (-40, -120) becomes (40, 120) here.
        _Cube_ScrollPosition.X *= -1
        _Cube_ScrollPosition.Y *= -1
        pan_Cube.AutoScrollPosition = _Cube_ScrollPosition

    End Sub

    Private Sub frmCube_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        _Cube_ScrollPosition = pan_Cube.AutoScrollPosition
    End Sub

    Private Sub frmCube_LocationChanged_OR_ReSizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged, Me.ResizeEnd

    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Turns the Escape flag into an Abort dialog result and resets it, so a later close by
        ' other means does not inherit it.
        If _Btn_Escape_clic Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            _Btn_Escape_clic = False
        End If
    End Sub

    Public Sub Formulaire_Geler(ByVal p_Jeton As eJetonGelFormulaire)
        ' Only the first freeze counts: a second call while frozen keeps the original token.
        If _FormulaireGele Then Exit Sub
        _FormulaireGele = True
        _Jeton_GelFormulaire = p_Jeton
    End Sub

    Public Sub Formulaire_Degeler(ByVal p_Jeton As eJetonGelFormulaire)
        If Not _FormulaireGele Then Exit Sub
        ' Release needs the same token; e.g. frozen with token A, a call with token B leaves the
        ' form frozen and closing still blocked.
        If p_Jeton <> _Jeton_GelFormulaire Then Exit Sub
        _FormulaireGele = False
    End Sub


    Private _Msg_Sum_R_Report_NOT_Visible As String = ""
    Private _Msg_Sum_R0_NOT_Visible As String = ""
    Private _Msg_Sum_R1_NOT_Visible As String = ""
    Private _Msg_Controle As String = ""
    Friend _Msg_Test_Syntaxe As String = ""

    Private _Color_VertNiveau1 As Color = Color.FromArgb(-852026)
    Private _Color_Cube_Extraction_New As Color
    Private _Color_Cube_Extraction_Old As Color

    Private Sub Formulaire_Initialiser()

        Dim tab_oCol(4) As Integer

        ' Registers this form as the shared default first, so DefInstance works as soon as
        ' construction ends.
        s_DefInstance = Me
        _WinBox = New claWinBox(Me)

        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True
        Call CalreVo.Kernel.SystemTools.SetScaleFactor(Me, _XScaleFactor, _YScaleFactor)

        ' Heights are whole pixels, so the scaled value is converted back to an integer; e.g. a
        ' 24-pixel button at factor 1.25 becomes 30.
        btn_ts_ChoixPanel_Construction.Height *= _YScaleFactor
        btn_ts_ChoixPanel_Selection.Height *= _YScaleFactor
        btn_ts_ChoixPanel_FiltresTemporels.Height *= _YScaleFactor
        btn_ts_ChoixPanelGraphique_Construction.Height *= _YScaleFactor

        _WinPrint = New claWinPrint(Me.PrintDocument1)
        _WinPrint.AdjustmentVisible = True

        'Positionnement des panels
        pan_Construction.Location = New Point(ts_ChoixPanelTableau.Width, 0)
        ' Each side panel starts just right of the toolstrip and is then docked left. pan_Cube is
        ' brought to the front and set to Fill, so it is docked last and takes the space the
        ' docked panels leave.
        pan_Selection1.Location = New Point(ts_ChoixPanelTableau.Width, 0)
        pan_Selection2.Location = New Point(ts_ChoixPanelTableau.Width, 0)
        pan_Construction.Dock = DockStyle.Left
        pan_Selection1.Dock = DockStyle.Left
        pan_Selection2.Dock = DockStyle.Left
        pan_Cube.BringToFront()
        pan_Cube.Dock = DockStyle.Fill
        pan_Graph.Dock = DockStyle.Left
        pan_Chart.Dock = DockStyle.Fill

        Me.Text = ""
        bar_Status_Id.Text = ""
        bar_Status_Msg.Text = ""


        'Regroupement des controles pour accéler l'affichage des panels
        Call Formulaire_Grouper_Controles()

        'Chargement des images du formulaire
        Call Formulaire_Charger_Images()

        ' One entry per decomposition panel, each starting False. Dictionary.Add throws on a
        ' repeated key, so this must run only once per form.
        _dic_Flag_Decomposition.Add("pan_R1", False)
        _dic_Flag_Decomposition.Add("pan_R2", False)
        _dic_Flag_Decomposition.Add("pan_C1", False)
        _dic_Flag_Decomposition.Add("pan_C2", False)

        'Implantation des panels cachés
        grp_Devis.Location = grp_Commande.Location
        ' The alternative group boxes share grp_Commande's position and overlap there; the
        ' cost-price box is then moved 10 pixels below grp_Commande.
        grp_PrixRevient.Location = grp_Commande.Location
        grp_PrixRevient.Top = grp_Commande.Bottom + 10

        grp_Affretement.Location = grp_Commande.Location

        ' The opportunity probability box is stacked 10 pixels under the opportunity box.
        grp_Opport.Location = grp_Commande.Location
        grp_Opport_Probabilite.Location = grp_Commande.Location
        grp_Opport_Probabilite.Top = grp_Opport.Bottom + 10

        chk_Graph_Groupement.Top = cbo_Graph_Detaille.Top
        ' BoxLeft is added to the axes group's Left so the checkbox lines up with the inner box of
        ' cbo_Graph_Detaille, at the same height.
        chk_Graph_Groupement.Left = grp_Graph_Axes.Left + cbo_Graph_Detaille.BoxLeft

        ' Toolbar buttons and menu entries start unchecked to match the side panels hidden just
        ' below.
        btn_ts_ChoixPanel_Construction.Checked = False
        btn_ts_ChoixPanel_Selection.Checked = False
        btn_ts_ChoixPanel_FiltresTemporels.Checked = False
        btn_ts_ChoixPanelGraphique_Construction.Checked = False
        mnu_PanConstruction.Checked = False
        mnu_PanSelection1.Checked = False
        mnu_PanSelection2.Checked = False
        mnu_PanGraphique.Checked = False

        'Toujours le faire à la fin
        pan_Construction.Visible = False
        ' Visibility is changed after every other property so the reflow of the docked layout runs
        ' once, with the final settings.
        pan_Selection1.Visible = False
        pan_Selection2.Visible = False
        pan_Graph.Visible = False

        ' The table tab is the one shown when the form opens.
        ongr_Principal.SelectedTab = ong_Tableau

    End Sub


End Class
