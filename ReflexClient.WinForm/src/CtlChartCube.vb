' Builds and styles a Windows Forms chart of cube data and handles the user's mouse and
' context-menu actions on it. Callers must first call Initialiser, which resets the chart area,
' palette, 3D style and the two measure units and stores the graph description that most other
' methods read. After that they configure the axes and graduations, add series with Ajouter_Serie
' or Ajouter_Serie_Courbe_Total, and fill them with the Ajouter_Points methods.
' Configurer_Graduation_Verticale builds the label format that the point methods later stamp onto
' points, so it has to run before points are added. Each MouseDown stores the hit-test result, and
' the context-menu handlers read it to explode a pie slice; the same menu also copies, saves and
' prints the chart.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Linq
Imports System.Xml.Linq
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports System.Drawing.Printing

Public Class CtlChartCube
    Implements IChartCube

    Private _oBag As claBag

    ''' <summary>
    ''' Upper limit on the number of points per series, enforced by f_Controler_graduations for
    ''' every Ajouter_Points method.
    ''' </summary>
    Public Const MAX_GRADUATIONS As Integer = 101
    Public Const MAX_POINTS_PAR_GRADUATION As Integer = 101
    ''' <summary>
    ''' When an axis's value range is at most this many units, its labels get decimals. For example,
    ''' with 2 decimals and values from 1.25 to 3.75 the range is 2.5, so labels use "#,##0.00". A
    ''' range of 10 keeps "#,##0".
    ''' </summary>
    Private Const PIVOT_GRADUATION_DECIMALE As Double = 4
    ''' <summary>
    ''' Integer format with a thousands separator, so 12345.6 is shown as 12,346 (separators follow
    ''' the current culture).
    ''' </summary>
    Private Const GRADUATION_INTEGER As String = "#,##0"

    Private _Nom_Diagramme As String = ""
    Private _Graph As dicGraphCube.claGraphCube
    Private _Unite1 As claWinCubeChartUnit
    Private _Unite2 As claWinCubeChartUnit
    ''' <summary>
    ''' Set only by f_Controler_graduations when a point count is rejected, and cleared by
    ''' Initialiser, so callers read it after an Ajouter_Points method returns False.
    ''' </summary>
    Private _Message_Erreur As String = ""
    ''' <summary>
    ''' Label template given to each labelled point. It stays empty until
    ''' Configurer_Graduation_Verticale runs for unit 1.
    ''' </summary>
    Private _Format_Etiquettes_Points As String = ""
    Private _Couleur_Courbe_Total As Color = Color.LightSalmon
    ''' <summary>
    ''' Result of the last MouseDown inside an initialised chart. It stays Nothing until the first
    ''' such click, and the context-menu handlers depend on it.
    ''' </summary>
    Private _HitTestResult As HitTestResult

    Private _Flag_Dessiner_Etiquettes As Boolean = False
    Private _Flag_Dessiner_Marqueurs As Boolean = True
    ''' <summary>
    ''' Becomes True once f_Configurer_Marqueurs gives a series full-size markers. Initialiser
    ''' resets it.
    ''' </summary>
    Private _Flag_Contient_Marqueurs As Boolean = False
    Private _Flag_Impression_Active As Boolean = False
    Private _Flag_Interpolation As Boolean = False

    ''' <summary>
    ''' Keyword templates resolved by the chart or by Remplacer_MotsCles. The closing brace of the
    ''' VALY templates is the anchor where other methods insert decimals and unit symbols; for
    ''' example, LABEL_VALY_DECIMAL expands to "#VALY{#,##0}".
    ''' </summary>
    Public Const LABEL_VALX_PERCENT As String = "#VALX : #PERCENT{P1}"
    Public Const LABEL_VALY_DECIMAL As String = "#VALY{" & GRADUATION_INTEGER & "}"
    Public Const LABEL_VALY_PERCENT As String = "#VALY{#,#0 '%'}"
    Public Const LABEL_VALY2_DECIMAL As String = "#VALY2{" & GRADUATION_INTEGER & "}"

    ''' <summary>
    ''' Keeps the bag passed in, lets the designer code build the child components, then docks the
    ''' control so it fills its parent.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New()

        _oBag = p_oBag

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Dock = DockStyle.Fill
    End Sub

    Public Overloads Sub Dispose() Implements IChartCube.Dispose
        MyBase.Dispose()
    End Sub

    Property Unite1() As claWinCubeChartUnit Implements IChartCube.Unite1
        Get
            Return _Unite1
        End Get
        Set(ByVal value As claWinCubeChartUnit)
            _Unite1 = value
        End Set
    End Property

    Property Unite2() As claWinCubeChartUnit Implements IChartCube.Unite2
        Get
            Return _Unite2
        End Get
        Set(ByVal value As claWinCubeChartUnit)
            _Unite2 = value
        End Set
    End Property

    Property Impression_Active() As Boolean Implements IChartCube.Impression_Active
        Get
            Return _Flag_Impression_Active
        End Get
        Set(ByVal value As Boolean)
            _Flag_Impression_Active = value
        End Set
    End Property

    ReadOnly Property HitTestResult() As HitTestResult
        Get
            Return _HitTestResult
        End Get
    End Property

    ReadOnly Property Message_Erreur() As String Implements IChartCube.Message_Erreur
        Get
            Return _Message_Erreur
        End Get
    End Property

    Property Nom_Diagramme() As String Implements IChartCube.Nom_Diagramme
        Get
            Return _Nom_Diagramme
        End Get
        Set(ByVal value As String)
            ' The condensed name is reused as the default file name in the save dialog.
            _Nom_Diagramme = f_Condenser_Texte(value)
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the first title, which Initialiser creates. Before that the getter returns
    ''' an empty string and the setter does nothing.
    ''' </summary>
    Property Titre_General() As String Implements IChartCube.Titre_General
        Get
            Return If(Titles.Count > 0, Titles(0).Text, "")
        End Get
        Set(ByVal value As String)
            If Titles.Count > 0 Then
                Titles(0).Text = f_Condenser_Texte(value)
            End If
        End Set
    End Property

    Property Dessiner_Etiquettes() As Boolean
        Get
            Return _Flag_Dessiner_Etiquettes
        End Get
        Set(ByVal value As Boolean)
            _Flag_Dessiner_Etiquettes = value
        End Set
    End Property

    Property Dessiner_Marqueurs() As Boolean Implements IChartCube.Dessiner_Marqueurs
        Get
            Return _Flag_Dessiner_Marqueurs
        End Get
        Set(ByVal value As Boolean)
            _Flag_Dessiner_Marqueurs = value
        End Set
    End Property

    ReadOnly Property Contient_Marqueurs() As Boolean
        Get
            Return _Flag_Contient_Marqueurs
        End Get
    End Property

    Property Flag_Interpolation() As Boolean
        Get
            Return _Flag_Interpolation
        End Get
        Set(ByVal value As Boolean)
            _Flag_Interpolation = value
        End Set
    End Property

    ''' <summary>
    ''' True once Ajouter_Annotation_Column has added at least one value annotation.
    ''' </summary>
    ReadOnly Property Contient_Annotations() As Boolean Implements IChartCube.Contient_Annotations
        Get
            Return (Annotations.Count > 0)
        End Get
    End Property

#Region "Constantes"

    ''' <summary>
    ''' Sixteen opaque colours used as the custom palette for every graph except AireDetail.
    ''' </summary>
    Private _ColorPalette() As Color = {Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), Color.FromArgb(224, 64, 10), Color.LimeGreen,
                            Color.FromArgb(5, 100, 146), Color.FromArgb(194, 191, 191), Color.FromArgb(26, 59, 105), Color.FromArgb(255, 227, 130),
                            Color.FromArgb(18, 156, 221), Color.FromArgb(202, 107, 75), Color.FromArgb(0, 92, 219), Color.FromArgb(243, 210, 136),
                            Color.FromArgb(80, 99, 129), Color.FromArgb(241, 185, 168), Color.FromArgb(224, 131, 10), Color.FromArgb(120, 147, 190)}
    ''' <summary>
    ''' Half-transparent versions (alpha 127) of the opaque palette, used for AireDetail graphs so
    ''' that overlapping areas stay visible.
    ''' </summary>
    Private _TransparentPalette() As Color = {Color.FromArgb(127, 65, 140, 240), Color.FromArgb(127, 252, 180, 65), Color.FromArgb(127, 224, 64, 10),
                            Color.FromArgb(127, 50, 205, 50), Color.FromArgb(127, 5, 127, 146), Color.FromArgb(127, 194, 191, 191),
                            Color.FromArgb(127, 26, 59, 105), Color.FromArgb(127, 255, 227, 130), Color.FromArgb(127, 18, 156, 221),
                            Color.FromArgb(127, 202, 107, 75), Color.FromArgb(127, 0, 92, 219), Color.FromArgb(127, 243, 210, 136),
                            Color.FromArgb(127, 80, 99, 129), Color.FromArgb(127, 241, 185, 168), Color.FromArgb(127, 224, 131, 10),
                            Color.FromArgb(127, 120, 147, 190)}

    ReadOnly Property ColorPalette() As Color()
        Get
            Return _ColorPalette
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Resets areas, legends and series to a single fresh area, and adds a title. It also resets
    ''' the marker, print and error state, so it has to run before any other configuration method
    ''' and again for each new graph.
    ''' </summary>
    Public Sub Initialiser(ByVal p_Graph As dicGraphCube.claGraphCube, _
                           ByVal p_Id_Style1 As eCubeStyleMesure, _
                           ByVal p_Id_Style2 As eCubeStyleMesure, _
                           ByVal p_SymboleDevise As String) Implements IChartCube.Initialiser

        Dim area1 As New ChartArea
        Dim titre As New Title

        ChartAreas.Clear()
        Legends.Clear()
        Series.Clear()
        ChartAreas.Add(area1)
        Titles.Add(titre)

        _Graph = p_Graph
        _Flag_Dessiner_Marqueurs = True
        _Flag_Contient_Marqueurs = False
        _Flag_Impression_Active = False
        _Message_Erreur = ""

        BackColor = Color.White
        ' AireDetail graphs get the transparent palette on a plain background. All other graphs
        ' get a blue-to-white vertical gradient and the opaque palette.
        If p_Graph.Id = dicGraphCube.eGraphCube.AireDetail Then
            PaletteCustomColors = _TransparentPalette
        Else
            area1.BackColor = Color.FromArgb(209, 222, 238)
            area1.BackSecondaryColor = Color.White
            area1.BackGradientStyle = GradientStyle.TopBottom
            PaletteCustomColors = _ColorPalette
        End If

        ' Setting Palette to None makes the chart colour its series from PaletteCustomColors
        ' instead of a built-in palette.
        Palette = ChartColorPalette.None

        If p_Graph.En_3D Then
            area1.Area3DStyle.Enable3D = True
            area1.Area3DStyle.IsClustered = True
            area1.Area3DStyle.IsRightAngleAxes = True
            area1.Area3DStyle.LightStyle = LightStyle.Realistic
            area1.Area3DStyle.PointDepth = 15
            area1.Area3DStyle.WallWidth = 5
        End If

        titre.Font = New Font("Arial", 12, FontStyle.Bold)

        ' The units are rebuilt on every initialisation from the style ids and currency symbol.
        ' The graduation and label methods read them later.
        _Unite1 = New claWinCubeChartUnit(p_Id_Style1, p_SymboleDevise)
        _Unite2 = New claWinCubeChartUnit(p_Id_Style2, p_SymboleDevise)
    End Sub

    Private Sub f_customize()
    End Sub

    ''' <summary>
    ''' Paints the chart into the given rectangle of the page being printed, using the page's
    ''' Graphics.
    ''' </summary>
    Public Sub Imprimer(ByVal e As PrintPageEventArgs, ByVal p_rectangle As Rectangle) Implements IChartCube.Imprimer
        Printing.PrintPaint(e.Graphics, p_rectangle)
    End Sub

    ''' <summary>
    ''' Subtitles are added after the main title in 10pt italic, so Titles(0) stays the main title
    ''' that Titre_General works with.
    ''' </summary>
    Public Sub Ajouter_Sous_Titre(ByVal p_Texte As String) Implements IChartCube.Ajouter_Sous_Titre
        Dim titre As New Title
        Titles.Add(titre)
        titre.Font = New Font("Arial", 10, FontStyle.Italic)
        titre.Text = f_Condenser_Texte(p_Texte)
    End Sub

    Public Sub Ajouter_Legende()
        Dim legende As New Legend
        Legends.Add(legende)
    End Sub

    ''' <summary>
    ''' Has an effect only in 3D. It turns off clustering that Initialiser turned on.
    ''' </summary>
    Public Sub Configurer_Detail_en_Profondeur()
        If ChartAreas(0).Area3DStyle.Enable3D Then
            ChartAreas(0).Area3DStyle.IsClustered = False
        End If
    End Sub

    ''' <summary>
    ''' Radar Y axis: integer labels and major grid lines only, with no tick marks.
    ''' </summary>
    Public Sub Configurer_Axe_Radar()
        With ChartAreas(0).AxisY
            .LabelStyle.Format = GRADUATION_INTEGER
            .MajorGrid.Enabled = True
            .MinorGrid.Enabled = False
            .MajorGrid.LineWidth = 1
            .MajorTickMark.Enabled = False
            .MinorTickMark.Enabled = False
        End With
    End Sub

    ''' <summary>
    ''' Interval 1 makes every category get its own label. Labels are slanted by -35 degrees unless
    ''' the graph has inverted axes.
    ''' </summary>
    Public Sub Configurer_Axe_Horizontal(ByVal p_Titre As String)
        With ChartAreas(0).AxisX
            .Title = p_Titre
            .TitleFont = New Font("Arial", 12)

            If Not _Graph.En_Axes_Inverses Then
                .LabelStyle.Angle = -35
            End If

            .MajorGrid.Enabled = False
            .Interval = 1
        End With
    End Sub

    ''' <summary>
    ''' Shared styling for the primary or secondary Y axis. Only the secondary axis has its title
    ''' rotated 270 degrees.
    ''' </summary>
    Public Sub Configurer_Axe_Vertical(ByVal p_Titre As String, Optional ByVal p_Axe_Secondaire As Boolean = False)
        Dim axe As Axis

        If p_Axe_Secondaire Then
            axe = ChartAreas(0).AxisY2
            axe.TextOrientation = TextOrientation.Rotated270
        Else
            axe = ChartAreas(0).AxisY
        End If
        axe.Title = p_Titre
        axe.TitleFont = New Font("Arial", 12)
        axe.LabelStyle.Format = GRADUATION_INTEGER
        axe.MajorGrid.LineDashStyle = ChartDashStyle.Dot
        axe.MinorTickMark.Enabled = True
        axe.MinorTickMark.TickMarkStyle = TickMarkStyle.InsideArea
    End Sub

    ''' <summary>
    ''' Chooses the label format of one Y axis from its unit and the plotted values. For unit 1 it
    ''' first resets the point-label template to the integer form, so repeated calls do not stack
    ''' decimals. If the unit has no decimals, the axis format is left untouched. Otherwise it
    ''' computes min and max and adds as many zero decimals as the unit has, when the values have
    ''' decimals and span at most PIVOT_GRADUATION_DECIMALE. Substring requires Nb_Decimales to be
    ''' between 0 and 5.
    ''' </summary>
    Public Sub Configurer_Graduation_Verticale(ByVal p_Valeurs() As Double, Optional ByVal p_flag_Unite_2 As Boolean = False)
        Dim axe As Axis
        Dim unite As claWinCubeChartUnit

        If p_flag_Unite_2 Then
            unite = _Unite2
            axe = ChartAreas(0).AxisY2
        Else
            unite = _Unite1
            axe = ChartAreas(0).AxisY
            _Format_Etiquettes_Points = LABEL_VALY_DECIMAL   'Cas standard - affichage unite 1
        End If

        If unite.Nb_Decimales <> 0 Then
            unite.Calculer_MinMax(p_Valeurs)
            axe.LabelStyle.Format = GRADUATION_INTEGER
            If unite.Contient_Decimales AndAlso unite.Valeur_Max - unite.Valeur_Min <= PIVOT_GRADUATION_DECIMALE Then
                axe.LabelStyle.Format &= "." & "00000".Substring(0, unite.Nb_Decimales)
                If Not p_flag_Unite_2 Then
                    ' Point labels follow the unit-1 axis. For example, "#VALY{#,##0}" becomes
                    ' "#VALY{#,##0.00}" when the unit has 2 decimals.
                    _Format_Etiquettes_Points = _Format_Etiquettes_Points.Replace("}", "." & "00000".Substring(0, unite.Nb_Decimales) & "}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rotation and perspective are fixed at 20; only the inclination comes from the caller.
    ''' </summary>
    Public Sub Incliner_3D(ByVal p_Degres As Integer)
        ChartAreas(0).Area3DStyle.Rotation = 20
        ChartAreas(0).Area3DStyle.Perspective = 20
        ChartAreas(0).Area3DStyle.Inclination = p_Degres
    End Sub

    ''' <summary>
    ''' Adds an empty series, sets its chart type from the graph and then its type-specific look.
    ''' The series is returned so the caller can fill it with one of the Ajouter_Points methods.
    ''' </summary>
    Public Function Ajouter_Serie() As Series
        'Remarque : les types de series non abordés appartiennent à la catégorie PolarChart : Polar, EQYield, Contour, DateTime, etc.
        Dim serie As Series

        serie = New Series
        Series.Add(serie)

        'Cas particulier de l'interpolation.
        If _Flag_Interpolation Then
            Select Case _Graph.ChartType
                Case SeriesChartType.Line
                    serie.ChartType = SeriesChartType.Spline
                Case SeriesChartType.Area
                    serie.ChartType = SeriesChartType.SplineArea
                Case Else
                    serie.ChartType = _Graph.ChartType
            End Select
        Else
            serie.ChartType = _Graph.ChartType
        End If

        ' Styling is chosen from the graph's own type rather than the series type, so a Line graph
        ' drawn as Spline under interpolation still gets line markers and width.
        Select Case _Graph.ChartType
            Case SeriesChartType.Point
                serie.MarkerStyle = MarkerStyle.Square
                f_Configurer_Marqueurs(serie)


            ' Lines get circle markers in 3D and square markers in 2D. Marker size then depends on
            ' Dessiner_Marqueurs.
            Case SeriesChartType.Line
                serie.BorderWidth = 2
                If ChartAreas(0).Area3DStyle.Enable3D Then
                    serie.MarkerStyle = MarkerStyle.Circle
                Else
                    serie.MarkerStyle = MarkerStyle.Square
                End If
                f_Configurer_Marqueurs(serie)


            Case SeriesChartType.Bar, _
                 SeriesChartType.StackedBar, _
                 SeriesChartType.Column, _
                 SeriesChartType.StackedColumn
                If _Graph.En_Cylindres Then
                    serie("DrawingStyle") = "cylinder"
                End If


            Case SeriesChartType.StackedBar100, _
                 SeriesChartType.StackedColumn100
                If _Graph.En_Cylindres Then
                    serie("DrawingStyle") = "cylinder"
                End If
                ' All 100% stacked series share one stack group so they stack together. Their
                ' labels show the value as a percent in the centre, so 25 is shown as "25 %".
                serie("StackedGroupName") = "group1"
                serie.IsValueShownAsLabel = True
                serie.LabelFormat = "#0 '%'"
                serie("LabelStyle") = "Center"


            Case SeriesChartType.Pie
                ' Pie and doughnut labels are placed outside the slices. The context menu and
                ' double-click later toggle each slice's "Exploded" property.
                serie("PieLabelStyle") = "Outside"


            Case SeriesChartType.Doughnut
                serie("PieLabelStyle") = "Outside"


            Case SeriesChartType.Pyramid
                serie("PyramidLabelStyle") = "Outside"
                ' Gap and minimum height of 1 keep the segments separated, and keep very small
                ' values visible.
                serie("PyramidPointGap") = "1"
                serie("PyramidMinPointHeight") = "1"


            Case SeriesChartType.Funnel
                serie("FunnelLabelStyle") = "Outside"
                serie("FunnelPointGap") = "1"
                serie("FunnelMinPointHeight") = "1"

            Case SeriesChartType.Bubble
                serie.MarkerStyle = MarkerStyle.Circle
                serie("BubbleMinSize") = "1"


            ' A filled radar draws areas. An unfilled one draws thick lines.
            Case SeriesChartType.Radar
                If _Graph.En_Plein Then
                    serie("RadarDrawingStyle") = "Area"
                Else
                    serie("RadarDrawingStyle") = "Line"
                    serie.BorderWidth = 4
                End If
                serie("AreaDrawingStyle") = "Polygon"
                serie("CircularLabelsStyle") = "Horizontal"
        End Select

        Return serie
    End Function

    ''' <summary>
    ''' Adds a series for the grand total. It is a red 2-pixel spline in 2D; in 3D the colour and
    ''' width are left to the chart. The legend text is localised, and the series can be plotted
    ''' against the secondary Y axis.
    ''' </summary>
    Public Function Ajouter_Serie_Courbe_Total(Optional ByVal p_Axe_Y_Secondaire As Boolean = False) As Series
        Dim serie As Series
        serie = New Series
        Series.Add(serie)

        serie.ChartType = SeriesChartType.Spline
        If Not ChartAreas(0).Area3DStyle.Enable3D Then
            serie.BorderColor = Color.Red
            serie.BorderWidth = 2
        End If
        serie.LegendText = g_Local.GetText(Asy.IdRes, "_#0719", "Total général")
        If p_Axe_Y_Secondaire Then
            serie.YAxisType = AxisType.Secondary
        End If
        Return serie
    End Function

    ''' <summary>
    ''' Adds one point per label/value pair, stopping at the shorter array. For example, 5 labels
    ''' and 3 values give upper bounds 4 and 2, so 3 points are added. Empty arrays give a count of
    ''' 0 and more than 101 pairs exceed the limit; in both cases it returns False with
    ''' Message_Erreur set and adds nothing.
    ''' </summary>
    Public Function Ajouter_Points(ByVal p_Series As Series, ByVal p_Labels() As String, ByVal p_Valeurs() As Double) As Boolean
        Dim index_point, j As Integer
        Dim nb_min_label As Integer

        nb_min_label = Math.Min(p_Labels.GetUpperBound(0), p_Valeurs.GetUpperBound(0))

        If Not f_Controler_graduations(nb_min_label + 1) Then
            Return False
        End If

        For j = 0 To nb_min_label
            index_point = p_Series.Points.AddXY(p_Labels(j), p_Valeurs(j))
            ' When labels are enabled, only non-zero points get the current template, so zero
            ' values leave no label.
            If _Flag_Dessiner_Etiquettes AndAlso p_Valeurs(j) <> 0 Then
                p_Series.Points(index_point).Label = _Format_Etiquettes_Points
            End If
        Next

        'Il faut confirmer les points par l'ouverture de cette section du 'Select Case'
        Select Case p_Series.ChartType
            ' Area types show marker lines at each point.
            Case SeriesChartType.Area, _
                 SeriesChartType.SplineArea, _
                 SeriesChartType.StackedArea
                p_Series("ShowMarkerLines") = "true"

            Case SeriesChartType.Funnel, _
                 SeriesChartType.Pyramid
                ' Funnels and pyramids have their points reordered with the largest Y first.
                DataManipulator.Sort(PointSortOrder.Descending, "Y", p_Series)
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Each point carries two Y values, one from each measure array. The point count comes from the
    ''' labels and the second array, and a label is added only when the second value is non-zero.
    ''' </summary>
    Public Function Ajouter_Points_2Mesures(ByVal p_Series As Series, ByVal p_Labels() As String, ByVal p_Valeurs1() As Double, ByVal p_Valeurs2() As Double) As Boolean
        Dim index_point, j As Integer
        Dim nb_min_label As Integer

        nb_min_label = Math.Min(p_Labels.GetUpperBound(0), p_Valeurs2.GetUpperBound(0))

        If Not f_Controler_graduations(nb_min_label + 1) Then
            Return False
        End If

        For j = 0 To nb_min_label
            index_point = p_Series.Points.AddXY(p_Labels(j), p_Valeurs1(j), p_Valeurs2(j))
            If _Flag_Dessiner_Etiquettes AndAlso p_Valeurs2(j) <> 0 Then
                p_Series.Points(index_point).Label = _Format_Etiquettes_Points
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Total-curve points have no X label; they are placed by index, so they line up with the
    ''' categories of the other series in the same order.
    ''' </summary>
    Public Function Ajouter_Points_Courbe_Total(ByVal p_Series As Series, ByVal p_Valeurs() As Double) As Boolean
        Dim index_point, j As Integer
        Dim nb_min_label As Integer

        nb_min_label = p_Valeurs.GetUpperBound(0)

        If Not f_Controler_graduations(nb_min_label + 1) Then
            Return False
        End If

        For j = 0 To nb_min_label
            index_point = p_Series.Points.AddY(p_Valeurs(j))
            If _Flag_Dessiner_Etiquettes AndAlso p_Valeurs(j) <> 0 Then
                p_Series.Points(index_point).Label = _Format_Etiquettes_Points
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Anchors a transparent text annotation with the matching value, formatted as an integer, to
    ''' each point of the series, so the text follows its column. A zero value is annotated only if
    ''' every Y value of the point is also zero. For example, 0 over Y {0} shows "0", while 0 over Y
    ''' {5} is skipped. p_Valeurs needs at least as many entries as the series has points.
    ''' </summary>
    Public Function Ajouter_Annotation_Column(ByVal p_Serie As Series, ByVal p_Valeurs() As Double) As Boolean
        Dim rect_annot As RectangleAnnotation
        Dim i, j As Integer
        Dim annoter As Boolean

        For i = 0 To p_Serie.Points.Count - 1
            annoter = True
            If p_Valeurs(i) = 0 Then
                For j = 0 To p_Serie.Points(i).YValues.GetUpperBound(0)
                    If p_Serie.Points(i).YValues(j) <> 0 Then annoter = False : Exit For
                Next
            End If
            If annoter Then
                rect_annot = New RectangleAnnotation
                rect_annot.Text = p_Valeurs(i).ToString(GRADUATION_INTEGER)
                rect_annot.BackColor = Color.Transparent
                rect_annot.ClipToChartArea = "Default"
                rect_annot.AnchorDataPoint = p_Serie.Points(i)
                ' With inverted axes the text is moved right and slightly up; otherwise it is
                ' moved only down.
                If _Graph.En_Axes_Inverses Then
                    rect_annot.AnchorOffsetX = 4
                    rect_annot.AnchorOffsetY = -1
                Else
                    rect_annot.AnchorOffsetX = 0
                    rect_annot.AnchorOffsetY = 2
                End If
                Annotations.Add(rect_annot)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Moves every palette colour one slot later, dropping the last one, and puts the total-curve
    ''' colour first. With 16 colours, the old entry 0 moves to slot 1 and the old entry 15 is lost.
    ''' The loop runs downward so each colour is copied before its slot is overwritten; each call
    ''' inserts one more salmon entry.
    ''' </summary>
    Public Sub Ajouter_couleur_courbe_total()
        Dim i As Integer
        For i = PaletteCustomColors.GetUpperBound(0) To 1 Step -1
            PaletteCustomColors(i) = PaletteCustomColors(i - 1)
        Next
        PaletteCustomColors(0) = _Couleur_Courbe_Total
    End Sub

    ''' <summary>
    ''' Builds a Y-value label template that carries the unit-1 symbol. Decimals are added only when
    ''' Configurer_Graduation_Verticale has already put them on the Y axis format. The symbol is
    ''' inserted as a quoted literal before each section separator and before the closing brace. For
    ''' example, with 2 decimals and "€" the result is "#VALY{#,##0.00 '€'}".
    ''' </summary>
    Public Function Get_Label_VALY_Avec_Unite() As String
        Dim unite As claWinCubeChartUnit = _Unite1

        With ChartAreas(0).AxisY
            Dim label As String = LABEL_VALY_DECIMAL
            If .LabelStyle.Format.Contains(".") Then
                label = label.Replace("}", "." & "00000".Substring(0, unite.Nb_Decimales) & "}")
            End If
            Return label.Replace(";", " '" & unite.Symbole_Unite & "';").Replace("}", " '" & unite.Symbole_Unite & "'}")
        End With
    End Function

    ''' <summary>
    ''' Same as the unit-1 version, but reads the secondary axis and the second unit, and builds a
    ''' VALY2 template.
    ''' </summary>
    Public Function Get_Label_VALY2_Avec_Unite() As String
        Dim unite As claWinCubeChartUnit = _Unite2

        With ChartAreas(0).AxisY2
            Dim label As String = LABEL_VALY2_DECIMAL
            If .LabelStyle.Format.Contains(".") Then
                label = label.Replace("}", "." & "00000".Substring(0, unite.Nb_Decimales) & "}")
            End If
            Return label.Replace(";", " '" & unite.Symbole_Unite & "';").Replace("}", " '" & unite.Symbole_Unite & "'}")
        End With
    End Function

    Public Sub Cacher_Tooltip() Implements IChartCube.Cacher_Tooltip
    End Sub

    ''' <summary>
    ''' Accepts point counts from 1 to MAX_GRADUATIONS. Otherwise it stores a localised message,
    ''' passing the limit as an argument, and returns False.
    ''' </summary>
    Private Function f_Controler_graduations(ByVal p_Nombre As Integer) As Boolean
        If p_Nombre < 1 Then
            _Message_Erreur = g_Local.GetText(Asy.IdRes, "_#0649", "Il faut au moins 1 élément sur chacun des axes.")
            Return False
        End If

        If p_Nombre > MAX_GRADUATIONS Then
            _Message_Erreur = g_Local.GetText(Asy.IdRes, "_#0650", "Le nombre d'éléments sur chacun des axes ne doit pas dépasser %1.", CStr(MAX_GRADUATIONS))
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces "///" before "//" so a triple slash becomes one space. "A///B" gives "A B", whereas
    ''' the reverse order would give "A /B".
    ''' </summary>
    Private Function f_Condenser_Texte(ByVal p_Texte As String) As String
        Return p_Texte.Replace("///", " ").Replace("//", " ")
    End Function

    ''' <summary>
    ''' Markers are size 6 when enabled, and the chart then records that it contains markers.
    ''' Otherwise they shrink to 1 pixel.
    ''' </summary>
    Private Sub f_Configurer_Marqueurs(ByVal p_Serie As Series)
        If _Flag_Dessiner_Marqueurs Then
            p_Serie.MarkerSize = 6
            _Flag_Contient_Marqueurs = True
        Else
            p_Serie.MarkerSize = 1
        End If
    End Sub

    ''' <summary>
    ''' Turns chart label keywords into String.Format placeholders: {0} is the axis label, {1} the
    ''' first Y value and {2} the second. Longer keywords are replaced first, so "#VALY2" is not
    ''' caught as "#VALY" followed by "2", and "#VALY" is not caught by "#VAL". For example, "#VALX
    ''' : #PERCENT{P1}" becomes "{0} : {1:P1}", which formats the first Y value itself as a
    ''' percentage.
    ''' </summary>
    Public Shared Function Remplacer_MotsCles(ByVal p_Text As String, ByVal p_Point As DataPoint) As String
        p_Text = p_Text.Replace("#VALX{", "{0:")
        p_Text = p_Text.Replace("#VALX", "{0}")
        p_Text = p_Text.Replace("#VALY2{", "{2:")
        p_Text = p_Text.Replace("#VALY2", "{2}")
        p_Text = p_Text.Replace("#VALY{", "{1:")
        p_Text = p_Text.Replace("#VALY", "{1}")
        p_Text = p_Text.Replace("#VAL{", "{1:")
        p_Text = p_Text.Replace("#VAL", "{1}")
        p_Text = p_Text.Replace("#PERCENT{", "{1:")
        p_Text = p_Text.Replace("#PERCENT", "{1:p}")

        ' Points with a single Y value get an empty string for {2}, so templates that use it still
        ' format without error.
        If p_Point.YValues.GetUpperBound(0) > 0 Then
            Return String.Format(p_Text, p_Point.AxisLabel, p_Point.YValues(0), p_Point.YValues(1))
        Else
            Return String.Format(p_Text, p_Point.AxisLabel, p_Point.YValues(0), "")
        End If
    End Function

#Region "Events"

    ''' <summary>
    ''' LeftClick is raised on a single left click. Print is raised by the context menu's print
    ''' item.
    ''' </summary>
    Event LeftClick As MouseEventHandler Implements IChartCube.LeftClick
    Event Print As EventHandler Implements IChartCube.Print

    ''' <summary>
    ''' Does nothing before Initialiser has added an area. Otherwise the hit test is stored before
    ''' dispatch, so the menu and slice handlers see the clicked element. Windows raises a
    ''' single-click MouseDown before the double-click one, so LeftClick also fires at the start of
    ''' a double click.
    ''' </summary>
    Private Sub Chart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If ChartAreas.Count = 0 Then
            Exit Sub
        End If

        _HitTestResult = Me.HitTest(e.X, e.Y)

        Select Case e.Button
            Case MouseButtons.Left
                If e.Clicks = 2 Then
                    CtlChart_DoubleClick(Me, e)
                    Exit Sub
                End If
                If e.Clicks = 1 Then
                    RaiseEvent LeftClick(Me, e)
                    Exit Sub
                End If
            Case MouseButtons.Right
                If e.Clicks = 1 Then
                    CtlChart_RightClick(Me, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A double click explodes or retracts a slice only on pie and doughnut graphs.
    ''' </summary>
    Private Sub CtlChart_DoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case _Graph.ChartType
            Case SeriesChartType.Pie, _
                 SeriesChartType.Doughnut
                pop_GraphiqueSortir_Click(sender, e)
        End Select
    End Sub

    Private Sub CtlChart_RightClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Opens the context menu at the cursor. Its Opening handler then decides which items
        ' appear.
        cms_Chart.Show(Me, e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The print item appears only when printing is enabled. The slice item appears only over a pie
    ''' or doughnut data point, and its text shows whether the click will pull the slice out or push
    ''' it back.
    ''' </summary>
    Private Sub cms_Chart_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
        cms_Chart.Opening

        pop_GraphiqueImprimer.Visible = _Flag_Impression_Active

        If HitTestResult.ChartElementType = ChartElementType.DataPoint Then
            Dim pt As DataPoint = HitTestResult.Series.Points(HitTestResult.PointIndex)
            Select Case _Graph.ChartType
                Case SeriesChartType.Pie, _
                     SeriesChartType.Doughnut
                    pop_GraphiqueSortir.Visible = True
                    If pt("Exploded") = "true" Then
                        pop_GraphiqueSortir.Text = g_Local.GetText(Asy.IdRes, "_#0615", "Rentrer la part")
                    Else
                        pop_GraphiqueSortir.Text = g_Local.GetText(Asy.IdRes, "_#0823", "Sortir la part")
                    End If
                Case Else
                    pop_GraphiqueSortir.Visible = False
            End Select
        Else
            pop_GraphiqueSortir.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Toggles the point's "Exploded" property. Any value other than "true" counts as retracted, so
    ''' the first toggle explodes the slice.
    ''' </summary>
    Private Sub pop_GraphiqueSortir_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles pop_GraphiqueSortir.Click

        If HitTestResult.ChartElementType = ChartElementType.DataPoint Then
            Dim pt As DataPoint = HitTestResult.Series.Points(HitTestResult.PointIndex)
            If pt("Exploded") = "true" Then
                pt("Exploded") = "false"
            Else
                pt("Exploded") = "true"
            End If
        End If
    End Sub

    Private Sub pop_GraphiqueCopier_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles pop_GraphiqueCopier.Click

        ' Renders the chart as PNG into memory, then places it on the clipboard as a bitmap.
        Dim img As MemoryStream = New MemoryStream()
        SaveImage(img, System.Drawing.Imaging.ImageFormat.Png)
        Clipboard.SetDataObject(New Bitmap(img))
    End Sub

    Private Sub pop_GraphiqueEnregistrerSous_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles pop_GraphiqueEnregistrerSous.Click

        Dim img As MemoryStream = New MemoryStream()
        Dim saveImageDialog As New SaveFileDialog

        saveImageDialog.Title = g_Local.GetText(Asy.IdRes, "_#0888", "Enregistrer une image du graphique")
        ' The default file name comes from the diagram name when one is set; otherwise it is
        ' "chart.png".
        If _Nom_Diagramme.Length > 0 Then
            saveImageDialog.FileName = FileTools.Convert_String_to_FileName(_Nom_Diagramme) & ".png"
        Else
            saveImageDialog.FileName = "chart.png"
        End If
        saveImageDialog.DefaultExt = "png"
        saveImageDialog.Filter = g_Local.GetText(Asy.IdRes, "_#0922", "Images") & " PNG (*.png)|*.png|" & g_Local.GetText(Asy.IdRes, "_#0922", "Images") & " JPEG (*.jpg)|*.jpg|" & g_Local.GetText(Asy.IdRes, "_#0922", "Images") & " Bitmap (*.bmp)|*.bmp|" & g_Local.GetText(Asy.IdRes, "_#0924", "Tous les fichiers") & " (*.*)|*.*"
        saveImageDialog.FilterIndex = 1
        saveImageDialog.RestoreDirectory = True

        If saveImageDialog.ShowDialog = DialogResult.OK Then
            ' The image format follows the chosen extension. Any extension other than .png, .jpg
            ' or .bmp returns without writing anything.
            Select Case Path.GetExtension(saveImageDialog.FileName)
                Case ".png"
                    SaveImage(img, System.Drawing.Imaging.ImageFormat.Png)
                Case ".jpg"
                    SaveImage(img, System.Drawing.Imaging.ImageFormat.Jpeg)
                Case ".bmp"
                    SaveImage(img, System.Drawing.Imaging.ImageFormat.Bmp)
                Case Else
                    Exit Sub
            End Select
            ' The rendered image is reloaded as a bitmap, then written to the chosen file. A
            ' failure is shown in a message box, and the bitmap is disposed in every case.
            Dim Image As New Bitmap(img)
            Try
                Image.Save(saveImageDialog.FileName)
            Catch ex As Exception
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1032", "Echec à l'enregistrement du fichier") & " :" & Chr(13) & Chr(10) & ex.Message, MsgBoxStyle.Critical, saveImageDialog.Title)
            Finally
                Image.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Leaves printing to the handlers of the Print event.
    ''' </summary>
    Private Sub pop_GraphiqueImprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        pop_GraphiqueImprimer.Click

        RaiseEvent Print(Me, e)
    End Sub

#End Region
End Class
