Option Explicit On

Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Math
Imports ReflexClient
Imports ReflexClient.Common
Imports ReflexClient.Common.esys

Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region " Variables diverses dans le rapport "

    ''' <summary>
    ''' Created by CreateContainer; Dispose(Boolean) disposes it only when disposing is True.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Set through CubeTable as a copy of the caller's table. ValidateSettings checks level fields
    ''' and measure codes against its columns, and AddDataColumn adds a column to it. Clear leaves
    ''' it in place.
    ''' </summary>
    Private _dataTable As DataTable ' La Datatable du cube
    ''' <summary>
    ''' GetValues_RowAxis and GetValues_ColumnAxis look its rows up with Rows.Find, which needs a
    ''' primary key on this table. Clear replaces it with an empty table.
    ''' </summary>
    Private _reportTable As DataTable ' La Datatable du rapport
    ''' <summary>
    ''' Replaced by an empty table in Clear. ValidateSorting resets any row level whose sort column
    ''' is not among its columns.
    ''' </summary>
    Private BuildTable As DataTable
    ''' <summary>
    ''' Rebuilt by Clear. The report-sum queries scan its headers from the last one backwards to
    ''' find the report total.
    ''' </summary>
    Private _rowAxis As VSCubeAxis ' L'axe-lignes
    Private _columnAxis As VSCubeAxis ' L'axe-colonnes
    ''' <summary>
    ''' Three column-axis levels, indexes 0 to 2. ValidateSettings requires index 2 to be named and
    ''' allows index 0 only with index 1. Clear fills all three, and ColumnLevel0 to ColumnLevel2
    ''' can replace them afterwards.
    ''' </summary>
    Private ColumnLevels(2) As VSCubeAxisLevel ' Colonne(s) sur l'axe-colonnes
    ''' <summary>
    ''' Row-axis counterpart with the same index rules; ClearSort and ValidateSorting act on these
    ''' levels only.
    ''' </summary>
    Private _axisLevels(2) As VSCubeAxisLevel ' Colonne(s) sur l'axe-lignes
    Private _calcs As List(Of VSCubeCalc) ' Les colonnes calculées
    ''' <summary>
    ''' ValidateSettings requires a cube column for each non-calculated measure's Key.Code;
    ''' MeasureList exposes this same list instance.
    ''' </summary>
    Private _measures As List(Of VSCubeMeasure) ' La liste des mesures
    ''' <summary>
    ''' Backs PrimaryMeasureCubeName.
    ''' </summary>
    Private SelectedKey As String ' Le nom de la mesure principale
    Private _firstCell As VSCubeCell
    Private _captionCell As VSCubeCell
    Private _hitCell As VSCubeHittedCell ' La cellule "touchée"
    Private _headerBox As VSCubeHeaderBox
    Private _selectedCell As VSCubeCell
    Private _columnHeader As VSCubeHeader
    Private _rowHeader As VSCubeHeader
    ''' <summary>
    ''' Set to 80 by Clear.
    ''' </summary>
    Private _cellWidth As Integer ' Largeur d'une cellule
    ''' <summary>
    ''' Recomputed by SetDefaultFont as font height plus 5, so it changes whenever the default font
    ''' is set.
    ''' </summary>
    Private _cellHeight As Integer ' Hauteur d'une cellule
    ''' <summary>
    ''' SavedWidth and SavedHeight are read back through CubeWidth and CubeHeight and are 0 after
    ''' Clear.
    ''' </summary>
    Private SavedWidth As Integer ' Largeur du rapport
    Private SavedHeight As Integer ' Hauteur du rapport
    ''' <summary>
    ''' HeaderPadding and Precision are read back through OffsetX and OffsetY; Clear sets them to 6
    ''' and 8.
    ''' </summary>
    Private HeaderPadding As Integer
    Private Precision As Integer
    ''' <summary>
    ''' Backs MaxCellsCount; 20000 after Clear.
    ''' </summary>
    Private MaxRowCount As Integer ' Nombre maximum de cellules
    Private TextColor As Color ' Couleur du total : Texte
    Private BackgroundColor As Color ' Couleur du total : Fond
    ''' <summary>
    ''' Both margins start at 7, and their setters never store less than 7.
    ''' </summary>
    Private _verticalMargin As Integer ' Marge haute et basse
    Private _horizontalMargin As Integer ' Marge gauche et droite
    Private _dateFieldName As String ' Nom de la colonne "date" dans la cube
    Private _score As VSCubeScore ' Paramètres pour le calcul des scores
    Private DefaultDimension As eCubeDimension ' Dimension pour les scores
    ''' <summary>
    ''' Backs ScoreVisible.
    ''' </summary>
    Private IsLoaded As Boolean ' Scores visibles : Oui/Non
    ''' <summary>
    ''' Backs Highlight.
    ''' </summary>
    Private IsDirty As Boolean ' Mise en évidence : Oui/Non
    Private _highlightType As eCubeHighlightType ' Type de mise en évidence
    Private _cellImages As System.Windows.Forms.ImageList ' Catalogue d'images
    ''' <summary>
    ''' Backs ColorOrderDimension.
    ''' </summary>
    Private FocusDimension As eCubeDimension ' Dimension pour l'ordre des couleurs
    Private _toolTip As ToolTip ' Pour les tooltips
    ''' <summary>
    ''' These five strings back InitStepMessage, AxesStepMessage, CubeStepMessage, CalcStepMessage
    ''' and SortStepMessage, in that order. InitializeControl sets them once, and Clear does not
    ''' reset them.
    ''' </summary>
    Private SourceFilter As String
    Private RowFilter As String
    Private ColumnFilter As String
    Private MeasureFilter As String
    Private DetailFilter As String
    Private MainTitle As VSCubeTitle
    Private ColumnTitle As VSCubeTitle
    Private LabelTitle As VSCubeTitle
    Private DataTitle As VSCubeTitle
    ''' <summary>
    ''' Clear sets all six flags False. ValidateSettings on an empty cube table sets IsBuilt and
    ''' HasChanges True and IsValid, IsSorted and IsFiltered False.
    ''' </summary>
    Private HasChanges As Boolean
    Private IsBuilt As Boolean
    ''' <summary>
    ''' Backs NoDraw.
    ''' </summary>
    Private IsValid As Boolean ' NoDraw ?
    Private IsSorted As Boolean
    Private IsFiltered As Boolean
    Private IsExpanded As Boolean
    ''' <summary>
    ''' Clear empties these four filter and sort strings.
    ''' </summary>
    Private _baseFilter As String
    Private FilterText As String
    Private SortText As String
    Private _sortExpression As String
    ''' <summary>
    ''' Off-screen bitmap and its Graphics, created at construction with the client size and cleared
    ''' to white.
    ''' </summary>
    Private BufferGraphics As Graphics
    Private Buffer As Bitmap
    Private AxisTop As Integer
    Private TitleBounds As Rectangle
    ''' <summary>
    ''' Backs MeasureDimension. The value queries compare it with Row and Column to decide whether
    ''' an axis header must carry the requested measure.
    ''' </summary>
    Private _dimension As eCubeDimension ' DimensionIndex des mesures
    ''' <summary>
    ''' Eleven entries each, indexes 0 to 10, filled by InitializePalettes.
    ''' </summary>
    Private _positiveColors(10) As Color
    Private _negativeColors(10) As Color
    Private BaseDate As VSCubeDate
    ''' <summary>
    ''' Backs ErrorNumber; ValidateSettings sets 2 when the cube table has no rows.
    ''' </summary>
    Private BuildState As Integer ' Last Error

#End Region

#Region " Constantes publiques "

    ''' <summary>
    ''' Name of the Int16 column that AddDataColumn adds to the cube table.
    ''' </summary>
    Public Const ct_MeasureFieldName As String = "measure"
    Public Const ct_DimensionColumnName As String = "dimension"
    Public Const ct_NeutralCode As String = "*"
    Public Const ct_Report_ColumAxis As String = "REPORT-COLUMNAXIS"
    Public Const ct_Report_RowAxis As String = "REPORT-ROWAXIS"
    Public Const ct_Report_SumCode As String = "REPORT-SUM"
    Public Const ct_Report_CumCode As String = "REPORT-CUM"
    Public Const ct_Level_SumCode As String = "LEVEL-SUM"
    Public Const ct_Level_CumCode As String = "LEVEL-CUM"

#End Region

#Region " Constantes privées "

    Private Const DefaultPadding As Integer = 12
    Private Const ObligatoryRowMarker As String = "<ObligatoryRow>"
    Friend Const MinGridSpacing As Integer = 4
    Friend Const MinCellSpacing As Integer = 10
    Private Const MaxPaletteSize As Integer = 256

    Private Const GridLineColor As Integer = -9099
    Private Const HeaderColor As Integer = -135483
    Private Const SubHeaderColor As Integer = -65613
    Private Const SeparatorOffset As Integer = -47
    Private Const TotalRowColor As Integer = -6763009
    Private Const TotalColumnColor As Integer = -5576961
    Private Const SumCellColor As Integer = -4852225
    Private Const SelectionColor As Integer = -16776961
    Private Const HighlightColor As Integer = -14185217

#End Region

#Region " Evènements "

    Public Event CellClic As VSCubeCellClicEventHandler
    Public Event MouseClickOnRowsHeader As VSCubeHeaderClicEventHandler
    Public Event RightMouseClickOnRowsHeader As VSCubeHeaderClicEventHandler
    Public Event MouseClickOnColumnsHeader As VSCubeHeaderClicEventHandler
    Public Event RightMouseClickOnColumnsHeader As VSCubeHeaderClicEventHandler
    Public Event MouseClickOnColumnsHeaderForSort As VSCubeCellClicEventHandler
    Public Event MouseClickOnRowsHeaderForSort As VSCubeCellClicEventHandler
    Public Event BuildConfirm As VSCubeBuildConfirmEventHandler
    Public Event BeforePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    Public Event AfterPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    Public Event ProcessingStep As VSCubeProcessingStepEventHandler

#End Region

#Region " Construction et destruction "

    ''' <summary>
    ''' InitializeControl ends by calling Clear, so a new control already has every default that
    ''' Clear sets.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        CreateContainer()
        InitializeControl()
    End Sub

    ''' <summary>
    ''' Only the container is released here; the first and caption cells are disposed only by the
    ''' parameterless Dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub CreateContainer()
        _components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' The lists and BaseDate are created before Clear runs, because Clear calls Clear on each of
    ''' them and would fail on Nothing. The step messages are set only here.
    ''' </summary>
    Private Sub InitializeControl()
        ' These three styles together make the control paint itself in WM_PAINT with double
        ' buffering.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        Buffer = New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        BufferGraphics = Graphics.FromImage(Buffer)
        BufferGraphics.Clear(Color.White)
        _toolTip = New ToolTip()
        ' Delays in milliseconds: the tip shows after 200, hides after 4000, and reappears after
        ' 100 when the pointer moves between controls.
        _toolTip.AutoPopDelay = 4000
        _toolTip.InitialDelay = 200
        _toolTip.ReshowDelay = 100
        _toolTip.ShowAlways = False
        _verticalMargin = 7
        _horizontalMargin = 7
        AxisTop = 7
        _calcs = New List(Of VSCubeCalc)()
        _measures = New List(Of VSCubeMeasure)()
        BaseDate = New VSCubeDate()
        SourceFilter = ""
        RowFilter = ""
        ColumnFilter = ""
        MeasureFilter = ""
        DetailFilter = ""
        InitializePalettes()
        Clear()
    End Sub

    ''' <summary>
    ''' Runs the base disposal first, then disposes the two cells if they exist.
    ''' </summary>
    Public Overloads Sub Dispose()
        MyBase.Dispose()
        If _firstCell IsNot Nothing Then
            _firstCell.Dispose()
        End If
        If _captionCell IsNot Nothing Then
            _captionCell.Dispose()
        End If
    End Sub

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Clear sets BaseYearDate on the assigned object and calls its Clear, so an object assigned
    ''' here is modified by the next Clear.
    ''' </summary>
    <Browsable(False)> _
    Public Property CubeDate() As VSCubeDate
        Get
            Return BaseDate
        End Get
        Set(ByVal value As VSCubeDate)
            BaseDate = value
        End Set
    End Property

    ''' <summary>
    ''' Reads 2 after ValidateSettings meets an empty cube table.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property ErrorNumber() As Integer
        Get
            Return BuildState
        End Get
    End Property

    <Browsable(False)> _
    Public Property PrimaryMeasureCubeName() As String
        Get
            Return SelectedKey
        End Get
        Set(ByVal value As String)
            SelectedKey = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the internal list itself. Items a caller adds are checked by ValidateSettings, and
    ''' Clear empties the list the caller holds.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property MeasureList() As List(Of VSCubeMeasure)
        Get
            Return _measures
        End Get
    End Property

    ''' <summary>
    ''' After Clear a new table is returned, while earlier references still point to the old one.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property ReportTable() As DataTable
        Get
            Return _reportTable
        End Get
    End Property

    <Category("Cellules Données"), DefaultValue(""), Description("Largeur d'une cellule.")> _
    Public Property CellWidth() As Integer
        Get
            Return _cellWidth
        End Get
        Set(ByVal value As Integer)
            _cellWidth = value
        End Set
    End Property

    ''' <summary>
    ''' A value set here is replaced the next time SetDefaultFont runs, including from Clear.
    ''' </summary>
    <Category("Cellules Données"), DefaultValue(""), Description("Hauteur d'une cellule.")> _
    Public Property CellHeight() As Integer
        Get
            Return _cellHeight
        End Get
        Set(ByVal value As Integer)
            _cellHeight = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Nombre maximum de cellules.")> _
    Public Property MaxCellsCount() As Integer
        Get
            Return MaxRowCount
        End Get
        Set(ByVal value As Integer)
            MaxRowCount = value
        End Set
    End Property

    ''' <summary>
    ''' OffsetX and OffsetY return HeaderPadding and Precision, 6 and 8 after Clear.
    ''' </summary>
    <Browsable(False)> _
    Friend ReadOnly Property OffsetX() As Integer
        Get
            Return HeaderPadding
        End Get
    End Property

    <Browsable(False)> _
    Friend ReadOnly Property OffsetY() As Integer
        Get
            Return Precision
        End Get
    End Property

    <Category("Cellules"), DefaultValue(""), Description("Couleur de texte du total général.")> _
    Public Property SumForeColor() As Color
        Get
            Return TextColor
        End Get
        Set(ByVal value As Color)
            TextColor = value
        End Set
    End Property

    <Category("Cellules"), DefaultValue(""), Description("Couleur de fond du total général.")> _
    Public Property SumBackColor() As Color
        Get
            Return BackgroundColor
        End Get
        Set(ByVal value As Color)
            BackgroundColor = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Title() As VSCubeTitle
        Get
            Return MainTitle
        End Get
        Set(ByVal value As VSCubeTitle)
            MainTitle = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property SubTitle() As VSCubeTitle
        Get
            Return ColumnTitle
        End Get
        Set(ByVal value As VSCubeTitle)
            ColumnTitle = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property AxisTitle() As VSCubeTitle
        Get
            Return LabelTitle
        End Get
        Set(ByVal value As VSCubeTitle)
            LabelTitle = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property EmptyCubeText() As VSCubeTitle
        Get
            Return DataTitle
        End Get
        Set(ByVal value As VSCubeTitle)
            DataTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Values below 7 are raised to 7: setting 3 stores 7, setting 12 stores 12. IIf returns an
    ''' Object, hence the CInt.
    ''' </summary>
    <Category("Cube"), DefaultValue("7"), Description("Marge en haut et en bas du rapport.")> _
    Public Property VerticalMargin() As Integer
        Get
            Return _verticalMargin
        End Get
        Set(ByVal value As Integer)
            _verticalMargin = CInt(IIf(value < 7, 7, value))
        End Set
    End Property

    <Category("Cube"), DefaultValue("7"), Description("Marge à gauche et à droite du rapport.")> _
    Public Property HorizontalMargin() As Integer
        Get
            Return _horizontalMargin
        End Get
        Set(ByVal value As Integer)
            _horizontalMargin = CInt(IIf(value < 7, 7, value))
        End Set
    End Property

    ''' <summary>
    ''' The setter stores a copy made with DataTable.Copy, so later changes to the caller's table
    ''' are not seen. Changes made through the getter's table do reach the cube. Nothing is ignored,
    ''' and the previous table stays.
    ''' </summary>
    <Category("Cube"), DefaultValue("5"), Description("DataTable des données brutes (le cube).")> _
    Public Property CubeTable() As DataTable
        Get
            Return _dataTable
        End Get
        Set(ByVal value As DataTable)
            If value IsNot Nothing Then
                _dataTable = value.Copy()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property ColumnAxis() As VSCubeAxis
        Get
            Return _columnAxis
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property RowAxis() As VSCubeAxis
        Get
            Return _rowAxis
        End Get
    End Property

    ''' <summary>
    ''' Both array properties return the internal arrays, so assigning an element replaces that
    ''' level in the control.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property ColumnAxisLevel() As VSCubeAxisLevel()
        Get
            Return ColumnLevels
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property RowAxisLevel() As VSCubeAxisLevel()
        Get
            Return _axisLevels
        End Get
    End Property

    ''' <summary>
    ''' Level setters replace the level object. Clear creates new ones, so levels assigned before a
    ''' Clear are discarded.
    ''' </summary>
    <Category("Cube"), DefaultValue(""), Description("Colonne sur axe-colonnes, niveau 1.")> _
    Public Property ColumnLevel0() As VSCubeAxisLevel
        Get
            Return ColumnLevels(0)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            ColumnLevels(0) = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Colonne sur axe-colonnes, niveau 2.")> _
    Public Property ColumnLevel1() As VSCubeAxisLevel
        Get
            Return ColumnLevels(1)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            ColumnLevels(1) = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Colonne sur axe-colonnes, niveau 3.")> _
    Public Property ColumnLevel2() As VSCubeAxisLevel
        Get
            Return ColumnLevels(2)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            ColumnLevels(2) = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Colonne sur axe-lignes, niveau 1.")> _
    Public Property RowLevel0() As VSCubeAxisLevel
        Get
            Return _axisLevels(0)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            _axisLevels(0) = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Colonne sur axe-lignes, niveau 2.")> _
    Public Property RowLevel1() As VSCubeAxisLevel
        Get
            Return _axisLevels(1)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            _axisLevels(1) = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Colonne sur axe-lignes, niveau 3.")> _
    Public Property RowLevel2() As VSCubeAxisLevel
        Get
            Return _axisLevels(2)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            _axisLevels(2) = value
        End Set
    End Property

    ''' <summary>
    ''' The setter trims surrounding whitespace; Clear restores a default name taken from the
    ''' resources.
    ''' </summary>
    <Category("Cube"), DefaultValue(""), Description("Nom de la colonne 'Date'.")> _
    Public Property DateFieldName() As String
        Get
            Return _dateFieldName
        End Get
        Set(ByVal value As String)
            _dateFieldName = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Backs DefaultDimension, which Clear resets to None.
    ''' </summary>
    <Category("Cube"), DefaultValue(""), Description("Dimension pour les scores.")> _
    Public Property ScoreDimension() As eCubeDimension
        Get
            Return DefaultDimension
        End Get
        Set(ByVal value As eCubeDimension)
            DefaultDimension = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Liste des images associée.")> _
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return _cellImages
        End Get
        Set(ByVal value As System.Windows.Forms.ImageList)
            _cellImages = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Dimension pour l'ordre des couleurs.")> _
    Public Property ColorOrderDimension() As eCubeDimension
        Get
            Return FocusDimension
        End Get
        Set(ByVal value As eCubeDimension)
            FocusDimension = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Définit si les scores sont visibles (hors colonnes calculées).")> _
    Public Property ScoreVisible() As Boolean
        Get
            Return IsLoaded
        End Get
        Set(ByVal value As Boolean)
            IsLoaded = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(""), Description("Définit si la mise en évidence est activée (hors lignes de total).")> _
    Public Property Highlight() As Boolean
        Get
            Return IsDirty
        End Get
        Set(ByVal value As Boolean)
            IsDirty = value
        End Set
    End Property

    <Category("Cube"), DefaultValue(0), Description("Type de mise en évidence.")> _
    Public Property HighlightType() As eCubeHighlightType
        Get
            Return _highlightType
        End Get
        Set(ByVal value As eCubeHighlightType)
            _highlightType = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Score() As VSCubeScore
        Get
            Return _score
        End Get
        Set(ByVal value As VSCubeScore)
            _score = value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property CubeWidth() As Integer
        Get
            Return SavedWidth
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property CubeHeight() As Integer
        Get
            Return SavedHeight
        End Get
    End Property

    <Category("Messages"), DefaultValue(""), Description("Message d'attente : Initialisation.")> _
    Public Property InitStepMessage() As String
        Get
            Return SourceFilter
        End Get
        Set(ByVal value As String)
            SourceFilter = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property AxesStepMessage() As String
        Get
            Return RowFilter
        End Get
        Set(ByVal value As String)
            RowFilter = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property CubeStepMessage() As String
        Get
            Return ColumnFilter
        End Get
        Set(ByVal value As String)
            ColumnFilter = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property CalcStepMessage() As String
        Get
            Return MeasureFilter
        End Get
        Set(ByVal value As String)
            MeasureFilter = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property SortStepMessage() As String
        Get
            Return DetailFilter
        End Get
        Set(ByVal value As String)
            DetailFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Returns IsValid, which both Clear and the empty-table path of ValidateSettings set to False.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property NoDraw() As Boolean
        Get
            Return IsValid
        End Get
    End Property

    ''' <summary>
    ''' No setter here; Clear resets it to None.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property MeasureDimension() As eCubeDimension
        Get
            Return _dimension
        End Get
    End Property

#End Region

#Region " Méthodes privées "

    ''' <summary>
    ''' Adds an Int16 column named by ct_MeasureFieldName to the cube table and sets it to 0 on
    ''' every existing row; with three rows, all three read 0 afterwards. The cube table must be set
    ''' first, and a second call fails because DataTable column names must be unique.
    ''' </summary>
    Private Sub AddDataColumn()
        Dim value As Short = 0
        Dim column As New DataColumn(ct_MeasureFieldName, Type.GetType("System.Int16"))
        _dataTable.Columns.Add(column)
        For Each row As DataRow In _dataTable.Rows
            row(column) = value
        Next
    End Sub

    ''' <summary>
    ''' Fills both eleven-entry palettes through Color.FromArgb; index 0 holds the same value in
    ''' both arrays.
    ''' </summary>
    Private Sub InitializePalettes()
        _negativeColors(0) = Color.FromArgb(-1)
        _negativeColors(1) = Color.FromArgb(-2323)
        _negativeColors(2) = Color.FromArgb(-4645)
        _negativeColors(3) = Color.FromArgb(-6967)
        _negativeColors(4) = Color.FromArgb(-9289)
        _negativeColors(5) = Color.FromArgb(-11611)
        _negativeColors(6) = Color.FromArgb(-13933)
        _negativeColors(7) = Color.FromArgb(-16254)
        _negativeColors(8) = Color.FromArgb(-18576)
        _negativeColors(9) = Color.FromArgb(-20898)
        _negativeColors(10) = Color.FromArgb(-22708)
        _positiveColors(0) = Color.FromArgb(-1)
        _positiveColors(1) = Color.FromArgb(-1179667)
        _positiveColors(2) = Color.FromArgb(-2359333)
        _positiveColors(3) = Color.FromArgb(-3538999)
        _positiveColors(4) = Color.FromArgb(-4718665)
        _positiveColors(5) = Color.FromArgb(-5898331)
        _positiveColors(6) = Color.FromArgb(-7077997)
        _positiveColors(7) = Color.FromArgb(-8192126)
        _positiveColors(8) = Color.FromArgb(-9371792)
        _positiveColors(9) = Color.FromArgb(-10551458)
        _positiveColors(10) = Color.FromArgb(-11731124)
    End Sub

#End Region

End Class
