' Builds a fixed catalogue of chart types, keyed by the eGraphCube enumeration and holding one
' claGraphCube descriptor per key, and tracks which descriptor is currently selected. The
' constructor fills the dictionary through f_Initialiser and then selects the Aucun entry, so the
' Aucun key must exist before any selection happens. Every entry goes through the overloaded Add,
' which writes the key into the descriptor's Id so a descriptor can report its own type. Each
' descriptor pairs a display text and image with a charting-library SeriesChartType, a model value
' and a set of boolean flags. Entries that share a SeriesChartType are told apart by those flags.
Imports ReflexClient.Common

''' <summary>
''' Lookups go through the inherited Dictionary members, so an enumeration value with no entry
''' raises KeyNotFoundException from the indexer. The selection is stored next to the entries rather
''' than inside them.
''' </summary>
Public Class dicGraphCube
    Inherits Dictionary(Of eGraphCube, claGraphCube)

    ''' <summary>
    ''' The numeric values act as the dictionary keys. f_Initialiser rebuilds each one as ID_AUCUN
    ''' plus an offset, so renumbering a member without changing its matching offset there would put
    ''' that entry under a different key. Each member declared here gets exactly one entry.
    ''' </summary>
    Public Enum eGraphCube
        Aucun = 0
        HistoSimple = 1
        HistoDetail = 2
        HistoPile = 3
        HistoPile100 = 4
        Histo3dSimple = 5
        Histo3dDetail = 6
        Histo3dPile = 7
        Histo3dPile100 = 8
        Histo3dDetailProf = 9
        HistoCylSimple = 10
        HistoCylDetail = 11
        HistoCylPile = 12
        HistoCylPile100 = 13
        HistoCylDetailProf = 14
        BarreSimple = 15
        BarreDetail = 16
        BarrePile = 17
        BarrePile100 = 18
        Barre3dSimple = 19
        Barre3dDetail = 20
        Barre3dPile = 21
        Barre3dPile100 = 22
        BarreCylSimple = 23
        BarreCylDetail = 24
        BarreCylPile = 25
        BarreCylPile100 = 26
        CourbeSimple = 27
        CourbeDetail = 28
        ''' <summary>
        ''' The numbering jumps from 28 to 31, so 29 and 30 are not members; casting either of them
        ''' to eGraphCube and passing it to Select or the indexer fails because no entry has that
        ''' key.
        ''' </summary>
        Courbe3dSimple = 31
        Courbe3dDetail = 32
        AireSimple = 33
        AireDetail = 34
        AirePile = 35
        AirePile100 = 36
        Aire3dSimple = 37
        Aire3dDetail = 38
        Aire3dPile = 39
        Aire3dPile100 = 40
        Secteurs = 41
        Anneau = 42
        Pyramide = 43
        Entonnoir = 44
        RadarSimple = 45
        RadarDetail = 46
        RadarPleinSimple = 47
        RadarPleinDetail = 48
        NuageSimple = 49
        NuageDetail = 50
        Bulles = 51
        Bulles3d = 52
        ''' <summary>
        ''' Treemap has the highest value but is added between Anneau and Pyramide in f_Initialiser;
        ''' its position in the source has no effect on lookups by key.
        ''' </summary>
        Treemap = 53
    End Enum

    ''' <summary>
    ''' Each entry chooses one of these values. Simple and Detaille are spread across most families,
    ''' Secteurs is used by the pie, doughnut, pyramid and funnel entries, DeuxMesures only by the
    ''' two bubble entries, and Treemap only by the treemap entry.
    ''' </summary>
    Public Enum eGraphCubeModele
        Simple
        Detaille
        Secteurs
        DeuxMesures
        Treemap
    End Enum

    ''' <summary>
    ''' A plain descriptor with no behaviour beyond GetName. Every property has a default, so an
    ''' entry sets only what differs from those defaults and anything it leaves out keeps the value
    ''' shown here.
    ''' </summary>
    Public Class claGraphCube
        ''' <summary>
        ''' Stays Aucun until the dictionary's Add writes the key into it, so a descriptor made
        ''' outside this class reports Aucun from GetName.
        ''' </summary>
        Public Property Id As eGraphCube = eGraphCube.Aucun
        Public Property Description As String = ""
        ''' <summary>
        ''' Stays Nothing for the Aucun entry, which sets only a description; code that draws the
        ''' image must handle that case.
        ''' </summary>
        Public Property Image As Image = Nothing

        ''' <summary>
        ''' Groups related entries: the 2D, 3D and cylinder forms of columns and bars each have
        ''' their own group, pie and doughnut share Secteur, and pyramid and funnel share Pyramide.
        ''' </summary>
        Public Property GraphGroup As dicGraphGroupCube.eGraphGroupCube = dicGraphGroupCube.eGraphGroupCube.Aucun
        ''' <summary>
        ''' Column is the default, and the treemap entry never sets a chart type, so it also reports
        ''' Column.
        ''' </summary>
        Public Property ChartType As DataVisualization.Charting.SeriesChartType = DataVisualization.Charting.SeriesChartType.Column
        Public Property Modele As eGraphCubeModele = eGraphCubeModele.Simple
        ''' <summary>
        ''' Set on the 3D column, bar, line and area entries and also on the pie, doughnut, pyramid,
        ''' funnel and 3D bubble entries, even though those have no separate 2D form.
        ''' </summary>
        Public Property En_3D As Boolean = False
        ''' <summary>
        ''' Each entry that sets this to True also sets En_3D to True, so a cylinder look always
        ''' comes with the 3D setting in this catalogue.
        ''' </summary>
        Public Property En_Cylindres As Boolean = False
        ''' <summary>
        ''' Set only on the two "detailed in depth" column entries, Histo3dDetailProf and
        ''' HistoCylDetailProf. Both keep the plain Column chart type and the Detaille model, so
        ''' this flag is the only thing that separates them from the grouped detailed entries.
        ''' </summary>
        Public Property En_Profondeur As Boolean = False
        ''' <summary>
        ''' True on exactly the eight entries whose chart type is StackedColumn100, StackedBar100 or
        ''' StackedArea100, so the flag and the 100% chart type always appear together.
        ''' </summary>
        Public Property En_Pourcentage As Boolean = False
        ''' <summary>
        ''' Only the two RadarPlein entries set this. They use the same Radar chart type as
        ''' RadarSimple and RadarDetail, so the filled look can come only from this flag.
        ''' </summary>
        Public Property En_Plein As Boolean = False
        ''' <summary>
        ''' True on all twelve bar entries, Bar, StackedBar and StackedBar100 in 2D, 3D and cylinder
        ''' form, and on no other entry.
        ''' </summary>
        Public Property En_Axes_Inverses As Boolean = False
        ''' <summary>
        ''' Set on every line entry and on the simple and grouped area entries; the stacked area
        ''' entries leave it False.
        ''' </summary>
        Public Property Option_Interpol As Boolean = False
        ''' <summary>
        ''' Set on the stacked (non-100%) column and bar entries in all three looks, and on the
        ''' grouped detailed area entries in 2D and 3D. The stacked area entries do not set it.
        ''' </summary>
        Public Property Option_EtiqDetail As Boolean = False
        ''' <summary>
        ''' Only HistoDetail turns this on; its 3D counterpart Histo3dDetail leaves it False.
        ''' </summary>
        Public Property Option_CourbeTotal As Boolean = False

        ''' <summary>
        ''' Returns the enumeration member name for Id. For example, an Id of 17 gives "BarrePile".
        ''' For a number that is not a member, such as 29, the .NET Enum.GetName call returns
        ''' Nothing.
        ''' </summary>
        Public Function GetName() As String
            Return [Enum].GetName(GetType(eGraphCube), Id)
        End Function

    End Class

    ''' <summary>
    ''' Holds a reference to one descriptor. After construction it points to the Aucun entry.
    ''' </summary>
    Private _SelectedItem As claGraphCube
    ''' <summary>
    ''' The setter stores whatever it receives without checking that it belongs to this dictionary,
    ''' and it accepts Nothing. Select is the route that guarantees the selection is one of the
    ''' catalogue entries.
    ''' </summary>
    Public Property SelectedItem() As claGraphCube
        Get
            Return _SelectedItem
        End Get
        Set(ByVal p_oValue As claGraphCube)
            _SelectedItem = p_oValue
        End Set
    End Property

    ''' <summary>
    ''' The order matters: f_Initialiser has to fill the dictionary before Select runs, because
    ''' Select looks up the Aucun key and the dictionary is empty until then.
    ''' </summary>
    Sub New(ByVal p_oBag As claBag)
        MyBase.New()

        f_Initialiser(p_oBag)

        'à 'Aucun'
        Me.[Select](eGraphCube.Aucun)

    End Sub

    ''' <summary>
    ''' Looks the key up with the indexer, so a key with no entry throws KeyNotFoundException and
    ''' leaves the previous selection in place. The selection refers to the stored descriptor
    ''' itself, so changes made through SelectedItem are seen through the dictionary as well.
    ''' </summary>
    Public Sub [Select](ByVal p_GraphCube As eGraphCube)
        _SelectedItem = Me.Item(p_GraphCube)
    End Sub

    ''' <summary>
    ''' Stamps the key into the descriptor before storing it, which keeps Id equal to the key for
    ''' every entry f_Initialiser adds. A Nothing value fails on the Id assignment before the
    ''' dictionary changes. A duplicate key makes Dictionary.Add throw ArgumentException after Id
    ''' has already been overwritten. Dictionary.Add is not virtual, so a call made through a
    ''' reference typed as the base Dictionary skips this method and leaves Id unchanged.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As eGraphCube, ByVal value As claGraphCube)
        value.Id = key
        MyBase.Add(key, value)
    End Sub

    ''' <summary>
    ''' Adds one entry for each of the 52 enumeration members, grouped by family. Each block creates
    ''' a new descriptor, sets only the properties that differ from the defaults, then stores it
    ''' through the local Add so that Id is filled in.
    ''' </summary>
    Private Sub f_Initialiser(ByVal p_oBag As claBag)

        '--------------------------------------------------
        'Initialiser les valeurs du dictionnaire
        '--------------------------------------------------
        'Histogrammes, colonnes
        Dim l_oValeur As claGraphCube

        ' Every key below is computed as this constant plus an offset and then cast to eGraphCube.
        ' Each offset has to equal the numeric value of the intended member; for example, ID_AUCUN
        ' + 31 gives 31, which is Courbe3dSimple.
        Const ID_AUCUN As Integer = 0
        l_oValeur = New claGraphCube
        ' The placeholder text is wrapped in angle brackets, so if GetText returns "Aucun" the
        ' description becomes "< Aucun >". This keeps it apart from the real chart-type
        ' descriptions.
        l_oValeur.Description = "< " & g_Local.GetText(Asy.IdRes, "_#1619", "Aucun") & " >"
        ' No image, group or chart type is set, so this entry keeps the defaults: Image Nothing,
        ' GraphGroup Aucun, ChartType Column, Modele Simple and every flag False.
        Add(CType(ID_AUCUN, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Graphiques 2D
        '--------------------------------------------------
        Dim ID_HISTO_SIMPLE As Integer = ID_AUCUN + 1
        ' A new instance is needed in every block. The dictionary keeps the object reference, so
        ' reusing one descriptor would make every key share the last values set on it.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1620", "Histogramme simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_2D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_Cylindres = False
        Add(CType(ID_HISTO_SIMPLE, eGraphCube), l_oValeur)

        ' The detailed grouped column keeps the plain Column type and differs from HistoSimple
        ' through the Detaille model. Detaille is the only one of the pair to get the total-curve
        ' option.
        Dim ID_HISTO_DETAIL As Integer = ID_AUCUN + 2
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1621", "Histogramme détaillé groupé")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_2D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Cylindres = False
        ' This is the only entry in the catalogue where Option_CourbeTotal is True.
        l_oValeur.Option_CourbeTotal = True
        Add(CType(ID_HISTO_DETAIL, eGraphCube), l_oValeur)

        Dim ID_HISTO_PILE As Integer = ID_AUCUN + 3
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1622", "Histogramme détaillé empilé")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_2D_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo
        ' The stacked variants switch to StackedColumn and turn on Option_EtiqDetail. The 100%
        ' variant below turns on En_Pourcentage instead of Option_EtiqDetail.
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.Option_EtiqDetail = True
        l_oValeur.En_Cylindres = False
        Add(CType(ID_HISTO_PILE, eGraphCube), l_oValeur)

        Dim ID_HISTO_PILE100 As Integer = ID_AUCUN + 4
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1623", "Histogramme détaillé empilé 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_2D_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo
        ' StackedColumn100 is paired with En_Pourcentage = True here and in every other 100%
        ' entry.
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Cylindres = False
        l_oValeur.En_Pourcentage = True
        Add(CType(ID_HISTO_PILE100, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Graphiques 3D
        '--------------------------------------------------
        Dim ID_HISTO3D_SIMPLE As Integer = ID_AUCUN + 5
        ' The 3D column entries repeat the 2D pattern (simple, grouped, stacked, stacked 100%)
        ' with En_3D set and their own group Histo3d, then add one "in depth" form.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1624", "Histogramme 3D simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_3D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_3D = True
        Add(CType(ID_HISTO3D_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_HISTO3D_DETAIL As Integer = ID_AUCUN + 6
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1625", "Histogramme 3D détaillé groupé")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_3D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        Add(CType(ID_HISTO3D_DETAIL, eGraphCube), l_oValeur)

        Dim ID_HISTO3D_PILE As Integer = ID_AUCUN + 7
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1626", "Histogramme 3D détaillé empilé")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_3D_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.Option_EtiqDetail = True
        l_oValeur.En_3D = True
        Add(CType(ID_HISTO3D_PILE, eGraphCube), l_oValeur)

        Dim ID_HISTO3D_PILE100 As Integer = ID_AUCUN + 8
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1627", "Histogramme 3D détaillé empilé 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_3D_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Pourcentage = True
        Add(CType(ID_HISTO3D_PILE100, eGraphCube), l_oValeur)

        ' The in-depth form uses the plain Column type with the Detaille model, the same as the
        ' grouped entry, so En_Profondeur is the only property that tells them apart.
        Dim ID_HISTO3D_DETAILPROF As Integer = ID_AUCUN + 9
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1628", "Histogramme 3D détaillé en profondeur")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_3D_5
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Histo3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Profondeur = True
        Add(CType(ID_HISTO3D_DETAILPROF, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Graphiques 3D cylindriques 1
        '--------------------------------------------------
        Dim ID_HISTOCYL_SIMPLE As Integer = ID_AUCUN + 10
        ' The cylinder entries repeat the 3D column set with En_Cylindres added. Each one also
        ' sets En_3D, so none of them has a 2D cylinder form.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1629", "Histogramme en cylindres simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_Cylindre_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.HistoCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        Add(CType(ID_HISTOCYL_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_HISTOCYL_DETAIL As Integer = ID_AUCUN + 11
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1630", "Histogramme en cylindres détaillé groupé")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_Cylindre_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.HistoCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        Add(CType(ID_HISTOCYL_DETAIL, eGraphCube), l_oValeur)

        Dim ID_HISTOCYL_PILE As Integer = ID_AUCUN + 12
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1631", "Histogramme en cylindres détaillé empilé")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_Cylindre_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.HistoCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.Option_EtiqDetail = True
        Add(CType(ID_HISTOCYL_PILE, eGraphCube), l_oValeur)

        Dim ID_HISTOCYL_PILE100 As Integer = ID_AUCUN + 13
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1632", "Histogramme en cylindres détaillé empilé 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_Cylindre_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.HistoCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.En_Pourcentage = True
        Add(CType(ID_HISTOCYL_PILE100, eGraphCube), l_oValeur)

        Dim ID_HISTOCYL_DETAILPROF As Integer = ID_AUCUN + 14
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1633", "Histogramme en cylindres détaillé en profondeur")
        l_oValeur.Image = My.Resources.resImagesGraph.Histogramme_Cylindre_5
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.HistoCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Column
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.En_Profondeur = True
        Add(CType(ID_HISTOCYL_DETAILPROF, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Barres
        '--------------------------------------------------
        Dim ID_BARRE_SIMPLE As Integer = ID_AUCUN + 15
        ' The bar family uses the Bar, StackedBar and StackedBar100 types and sets
        ' En_Axes_Inverses on all of its entries. Otherwise it follows the same simple, grouped,
        ' stacked and stacked-100% pattern as the columns.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1634", "Barres simples")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_2D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bar
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_Cylindres = False
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRE_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_BARRE_DETAIL As Integer = ID_AUCUN + 16
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1635", "Barres détaillées groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_2D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Cylindres = False
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRE_DETAIL, eGraphCube), l_oValeur)

        Dim ID_BARRE_PILE As Integer = ID_AUCUN + 17
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1636", "Barres détaillées empilées")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_2D_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Cylindres = False
        l_oValeur.En_Axes_Inverses = True
        l_oValeur.Option_EtiqDetail = True
        Add(CType(ID_BARRE_PILE, eGraphCube), l_oValeur)

        Dim ID_BARRE_PILE100 As Integer = ID_AUCUN + 18
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1637", "Barres détaillées empilées 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_2D_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Cylindres = False
        l_oValeur.En_Pourcentage = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRE_PILE100, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Barres 3D
        '--------------------------------------------------
        Dim ID_BARRE3D_SIMPLE As Integer = ID_AUCUN + 19
        ' The 3D bars add En_3D to the same four forms and use group Barre3d.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1638", "Barres 3D simples")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_3D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bar
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_3D = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRE3D_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_BARRE3D_DETAIL As Integer = ID_AUCUN + 20
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1639", "Barres 3D détaillées groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_3D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRE3D_DETAIL, eGraphCube), l_oValeur)

        Dim ID_BARRE3D_PILE As Integer = ID_AUCUN + 21
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1640", "Barres 3D détaillées empilées")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_3D_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Axes_Inverses = True
        l_oValeur.Option_EtiqDetail = True
        Add(CType(ID_BARRE3D_PILE, eGraphCube), l_oValeur)

        Dim ID_BARRE3D_PILE100 As Integer = ID_AUCUN + 22
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1641", "Barres 3D détaillées empilées 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_3D_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Barre3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Pourcentage = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRE3D_PILE100, eGraphCube), l_oValeur)

        ' The cylindrical bars come after the 3D bars without a separate header. They set En_3D,
        ' En_Cylindres and En_Axes_Inverses together and use group BarreCyl.
        Dim ID_BARRECYL_SIMPLE As Integer = ID_AUCUN + 23
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1642", "Barres cylindriques simples")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_Cylindre_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.BarreCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bar
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRECYL_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_BARRECYL_DETAIL As Integer = ID_AUCUN + 24
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1643", "Barres cylindriques groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_Cylindre_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.BarreCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRECYL_DETAIL, eGraphCube), l_oValeur)

        Dim ID_BARRECYL_PILE As Integer = ID_AUCUN + 25
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1644", "Barres cylindriques détaillées empilées")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_Cylindre_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.BarreCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.En_Axes_Inverses = True
        l_oValeur.Option_EtiqDetail = True
        Add(CType(ID_BARRECYL_PILE, eGraphCube), l_oValeur)

        Dim ID_BARRECYL_PILE100 As Integer = ID_AUCUN + 26
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1645", "Barres cylindriques détaillées empilées 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Barres_Cylindre_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.BarreCyl
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Cylindres = True
        l_oValeur.En_Pourcentage = True
        l_oValeur.En_Axes_Inverses = True
        Add(CType(ID_BARRECYL_PILE100, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Courbes 2D
        '--------------------------------------------------
        Dim ID_COURBE_SIMPLE As Integer = ID_AUCUN + 27
        ' The line entries all use the Line type and set Option_Interpol. Simple and detailed
        ' differ only through Modele.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1646", "Courbe simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Courbe_2D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Courbe
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Line
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.Option_Interpol = True
        Add(CType(ID_COURBE_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_COURBE_DETAIL As Integer = ID_AUCUN + 28
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1647", "Courbes détaillées groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Courbe_2D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Courbe
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Line
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.Option_Interpol = True
        Add(CType(ID_COURBE_DETAIL, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Courbes 3D
        '--------------------------------------------------
        Dim ID_COURBE3D_SIMPLE As Integer = ID_AUCUN + 31
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1648", "Courbe 3D simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Courbe_3D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Courbe3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Line
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_3D = True
        l_oValeur.Option_Interpol = True
        Add(CType(ID_COURBE3D_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_COURBE3D_DETAIL As Integer = ID_AUCUN + 32
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1649", "Courbes 3D détaillées groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Courbe_3D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Courbe3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Line
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.Option_Interpol = True
        Add(CType(ID_COURBE3D_DETAIL, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Aires 2D
        '--------------------------------------------------
        Dim ID_AIRE_SIMPLE As Integer = ID_AUCUN + 33
        ' The simple and grouped area entries set Option_Interpol, as the lines do. The stacked
        ' area entries below set neither Option_Interpol nor Option_EtiqDetail.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1650", "Aire simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_2D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Area
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.Option_Interpol = True
        Add(CType(ID_AIRE_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_AIRE_DETAIL As Integer = ID_AUCUN + 34
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1651", "Aires détaillées groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_2D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Area
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.Option_Interpol = True
        ' The grouped detailed area turns on the detail labels even though its chart type is plain
        ' Area. Among the area entries, only the grouped detailed ones set this flag.
        l_oValeur.Option_EtiqDetail = True
        Add(CType(ID_AIRE_DETAIL, eGraphCube), l_oValeur)

        Dim ID_AIRE_PILE As Integer = ID_AUCUN + 35
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1652", "Aires détaillées empilées")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_2D_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire
        ' StackedArea without En_Pourcentage marks the plain stacked form. The next entry pairs
        ' StackedArea100 with En_Pourcentage.
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedArea
        l_oValeur.Modele = eGraphCubeModele.Detaille
        Add(CType(ID_AIRE_PILE, eGraphCube), l_oValeur)

        Dim ID_AIRE_PILE100 As Integer = ID_AUCUN + 36
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1653", "Aires détaillées empilées 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_2D_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedArea100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Pourcentage = True
        Add(CType(ID_AIRE_PILE100, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Aires 3D
        '--------------------------------------------------
        Dim ID_AIRE3D_SIMPLE As Integer = ID_AUCUN + 37
        ' The 3D area block repeats the 2D area flags, including the interpolation and
        ' detail-label choices, and adds En_3D.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1654", "Aire 3D simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_3D_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Area
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_3D = True
        l_oValeur.Option_Interpol = True
        Add(CType(ID_AIRE3D_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_AIRE3D_DETAIL As Integer = ID_AUCUN + 38
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1655", "Aires 3D détaillées groupées")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_3D_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Area
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.Option_Interpol = True
        l_oValeur.Option_EtiqDetail = True
        Add(CType(ID_AIRE3D_DETAIL, eGraphCube), l_oValeur)

        Dim ID_AIRE3D_PILE As Integer = ID_AUCUN + 39
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1656", "Aires 3D détaillées empilées")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_3D_3
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedArea
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        Add(CType(ID_AIRE3D_PILE, eGraphCube), l_oValeur)

        Dim ID_AIRE3D_PILE100 As Integer = ID_AUCUN + 40
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1657", "Aires 3D détaillées empilées 100%")
        l_oValeur.Image = My.Resources.resImagesGraph.Aire_3D_4
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Aire3d
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.StackedArea100
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_3D = True
        l_oValeur.En_Pourcentage = True
        Add(CType(ID_AIRE3D_PILE100, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Secteurs et anneaux
        '--------------------------------------------------
        Dim ID_PIE As Integer = ID_AUCUN + 41
        ' Pie and doughnut share the Secteur group and the Secteurs model and both set En_3D, so
        ' their only difference is the chart type.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1536", "Secteurs")
        l_oValeur.Image = My.Resources.resImagesGraph.Secteur
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Secteur
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Pie
        l_oValeur.Modele = eGraphCubeModele.Secteurs
        l_oValeur.En_3D = True
        Add(CType(ID_PIE, eGraphCube), l_oValeur)

        Dim ID_DOUGHNUT As Integer = ID_AUCUN + 42
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1658", "Anneau")
        l_oValeur.Image = My.Resources.resImagesGraph.Anneau
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Secteur
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Doughnut
        l_oValeur.Modele = eGraphCubeModele.Secteurs
        l_oValeur.En_3D = True
        Add(CType(ID_DOUGHNUT, eGraphCube), l_oValeur)

        ' The treemap is keyed at 53 even though it is added between the doughnut and the pyramid.
        Dim ID_TREEMAP As Integer = ID_AUCUN + 53
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#2038", "Treemap")
        l_oValeur.Image = My.Resources.resImagesGraph.TreeMap
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Treemap
        ' No ChartType is assigned, so this entry reports the default Column. Code that branches
        ' on the Treemap model or group is the only way to tell it apart from a real column chart.
        l_oValeur.Modele = eGraphCubeModele.Treemap
        Add(CType(ID_TREEMAP, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Pyramides et Entonnoirs
        '--------------------------------------------------
        Dim ID_PYRAMIDE As Integer = ID_AUCUN + 43
        ' Pyramid and funnel reuse the Secteurs model but have their own Pyramide group. Both set
        ' En_3D.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1538", "Pyramide")
        l_oValeur.Image = My.Resources.resImagesGraph.Pyramide
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Pyramide
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Pyramid
        l_oValeur.Modele = eGraphCubeModele.Secteurs
        l_oValeur.En_3D = True
        Add(CType(ID_PYRAMIDE, eGraphCube), l_oValeur)

        Dim ID_FUNNEL As Integer = ID_AUCUN + 44
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1539", "Entonnoir")
        l_oValeur.Image = My.Resources.resImagesGraph.Entonnoir
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Pyramide
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Funnel
        l_oValeur.Modele = eGraphCubeModele.Secteurs
        l_oValeur.En_3D = True
        Add(CType(ID_FUNNEL, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Radars
        '--------------------------------------------------
        Dim ID_RADAR_SIMPLE As Integer = ID_AUCUN + 45
        ' Both radar entries use the Radar chart type with no flags set, and they differ only
        ' through Modele.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1659", "Radar simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Radar_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Radar
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Radar
        l_oValeur.Modele = eGraphCubeModele.Simple
        Add(CType(ID_RADAR_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_RADAR_DETAIL As Integer = ID_AUCUN + 46
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1660", "Radar détaillé")
        l_oValeur.Image = My.Resources.resImagesGraph.Radar_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Radar
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Radar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        Add(CType(ID_RADAR_DETAIL, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Radars pleins
        '--------------------------------------------------
        Dim ID_RADARPLEIN_SIMPLE As Integer = ID_AUCUN + 47
        ' The filled radars keep the Radar chart type and add En_Plein, which is the only
        ' difference from the plain radar entries with the same model.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1661", "Radar simple plein")
        l_oValeur.Image = My.Resources.resImagesGraph.Radar_Plein_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.RadarPlein
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Radar
        l_oValeur.Modele = eGraphCubeModele.Simple
        l_oValeur.En_Plein = True
        Add(CType(ID_RADARPLEIN_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_RADARPLEIN_DETAIL As Integer = ID_AUCUN + 48
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1662", "Radar détaillé plein")
        l_oValeur.Image = My.Resources.resImagesGraph.Radar_Plein_2_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.RadarPlein
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Radar
        l_oValeur.Modele = eGraphCubeModele.Detaille
        l_oValeur.En_Plein = True
        Add(CType(ID_RADARPLEIN_DETAIL, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Nuages de points
        '--------------------------------------------------
        Dim ID_NUAGE_SIMPLE As Integer = ID_AUCUN + 49
        ' Point clouds use the Point chart type. Simple and detailed again differ only by Modele.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1663", "Nuage de points simple")
        l_oValeur.Image = My.Resources.resImagesGraph.Nuage_1
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Nuage
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Point
        l_oValeur.Modele = eGraphCubeModele.Simple
        Add(CType(ID_NUAGE_SIMPLE, eGraphCube), l_oValeur)

        Dim ID_NUAGE_DETAIL As Integer = ID_AUCUN + 50
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1664", "Nuage de points détaillé")
        l_oValeur.Image = My.Resources.resImagesGraph.Nuage_2
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Nuage
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Point
        l_oValeur.Modele = eGraphCubeModele.Detaille
        Add(CType(ID_NUAGE_DETAIL, eGraphCube), l_oValeur)

        '--------------------------------------------------
        'Bulles
        '--------------------------------------------------
        Dim ID_BULLES As Integer = ID_AUCUN + 51
        ' Both bubble entries use the Bubble chart type and the DeuxMesures model. This is the
        ' only family built on that model.
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1665", "Bulles")
        l_oValeur.Image = My.Resources.resImagesGraph.Bulles_2D
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Bulle
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bubble
        l_oValeur.Modele = eGraphCubeModele.DeuxMesures
        Add(CType(ID_BULLES, eGraphCube), l_oValeur)

        ' This entry matches Bulles except for En_3D, which is the only property that separates
        ' the two bubble variants.
        Dim ID_BULLES3d As Integer = ID_AUCUN + 52
        l_oValeur = New claGraphCube
        l_oValeur.Description = g_Local.GetText(Asy.IdRes, "_#1666", "Bulles avec effets 3D")
        l_oValeur.Image = My.Resources.resImagesGraph.Bulles_3D
        l_oValeur.GraphGroup = dicGraphGroupCube.eGraphGroupCube.Bulle
        l_oValeur.ChartType = DataVisualization.Charting.SeriesChartType.Bubble
        l_oValeur.Modele = eGraphCubeModele.DeuxMesures
        l_oValeur.En_3D = True
        Add(CType(ID_BULLES3d, eGraphCube), l_oValeur)

    End Sub

End Class
