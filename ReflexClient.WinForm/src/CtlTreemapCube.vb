' Displays cube measures as a treemap that fills its parent, behind the chart-cube interface.
' Callers run Initialiser first, which creates both units and empties the levels. Next comes one
' of the level builders, whose choice sets the grouping flag. Configurer_Format then needs the
' first unit from Initialiser. Last, Ajouter_Points builds the item tree in the shape the grouping
' flag picks. The display flags for values and percentages are copied into levels when those
' levels are created, so they must be set before the level builders run. Every title and name
' passes through f_Condenser_Texte.
Imports ReflexClient.Common
Imports ReflexCube
Imports System.Drawing.Drawing2D

Public Class CtlTreemapCube
    Inherits CalreVo.Controls.VSTreemap
    Implements IChartCube

    Private _oBag As claBag
    Private _Nom_Diagramme As String = ""
    Private _Unite1 As claWinCubeChartUnit
    Private _Unite2 As claWinCubeChartUnit
    Private _Message_Erreur As String = ""
    ''' <summary>
    ''' Set only by the level builders and read by Ajouter_Points, which uses it to choose a
    ''' two-tier or a flat item tree.
    ''' </summary>
    Private _Flag_Groupement As Boolean = False
    Private _Flag_Dessiner_Marqueurs As Boolean = True
    Private _Flag_Impression_Active As Boolean = False
    ''' <summary>
    ''' Like the percentage flag, this value is copied into each new level, so changing it later
    ''' does not alter levels already added.
    ''' </summary>
    Private _Flag_Afficher_Valeurs As Boolean = True
    Private _Flag_Afficher_Pourcentages As Boolean = True

    Sub New(ByVal p_oBag As claBag)
        Me._oBag = p_oBag
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Dock = DockStyle.Fill

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub


    Public Overloads Sub Dispose() Implements IChartCube.Dispose
        MyBase.Dispose()
    End Sub

    Public Property Unite1 As claWinCubeChartUnit Implements IChartCube.Unite1
        Get
            Return _Unite1
        End Get
        Set(ByVal value As claWinCubeChartUnit)
            _Unite1 = value
        End Set
    End Property

    Public Property Unite2 As claWinCubeChartUnit Implements IChartCube.Unite2
        Get
            Return _Unite2
        End Get
        Set(ByVal value As claWinCubeChartUnit)
            _Unite2 = value
        End Set
    End Property


    Public Property Impression_Active As Boolean Implements IChartCube.Impression_Active
        Get
            Return _Flag_Impression_Active
        End Get
        Set(ByVal value As Boolean)
            Me._Flag_Impression_Active = value
        End Set
    End Property


    Public ReadOnly Property Message_Erreur As String Implements IChartCube.Message_Erreur
        Get
            Return _Message_Erreur
        End Get
    End Property


    Public Property Nom_Diagramme As String Implements IChartCube.Nom_Diagramme
        Get
            Return Me._Nom_Diagramme
        End Get
        Set(value As String)
            ' Only the condensed text is stored, so the getter never returns the slash sequences
            ' that were passed in.
            Me._Nom_Diagramme = f_Condenser_Texte(value)
        End Set
    End Property


    Public Property Titre_General As String Implements IChartCube.Titre_General
        Get
            Return MyBase.Title.Text
        End Get
        Set(value As String)
            MyBase.Title.Text = f_Condenser_Texte(value)
        End Set
    End Property


    Public Property Dessiner_Marqueurs As Boolean Implements IChartCube.Dessiner_Marqueurs
        Get
            Return Me._Flag_Dessiner_Marqueurs
        End Get
        Set(value As Boolean)
            Me._Flag_Dessiner_Marqueurs = value
        End Set
    End Property


    ''' <summary>
    ''' Always False: this chart reports no annotations.
    ''' </summary>
    Public ReadOnly Property Contient_Annotations As Boolean Implements IChartCube.Contient_Annotations
        Get
            Return False
        End Get
    End Property


    Public Property Afficher_Valeurs As Boolean
        Get
            Return Me._Flag_Afficher_Valeurs
        End Get
        Set(value As Boolean)
            Me._Flag_Afficher_Valeurs = value
        End Set
    End Property


    Public Property Afficher_Pourcentages As Boolean
        Get
            Return Me._Flag_Afficher_Pourcentages
        End Get
        Set(value As Boolean)
            Me._Flag_Afficher_Pourcentages = value
        End Set
    End Property

    Public Sub Initialiser(p_Graph As dicGraphCube.claGraphCube, p_Id_Style1 As eCubeStyleMesure, p_Id_Style2 As eCubeStyleMesure, p_SymboleDevise As String) Implements IChartCube.Initialiser
        ' Marker drawing is forced off here even though the field starts as True.
        Me._Flag_Dessiner_Marqueurs = False
        Me._Flag_Impression_Active = False
        Me._Message_Erreur = ""

        Me.MapPadding = 35
        Me.BackColor = Color.White
        MyBase.Title.Font = New Font("Arial", 12, FontStyle.Bold)
        Me._Unite1 = New claWinCubeChartUnit(p_Id_Style1, p_SymboleDevise)
        Me._Unite2 = New claWinCubeChartUnit(p_Id_Style2, p_SymboleDevise)
        ' These are ToolTip delays in milliseconds: a tip appears after 2 s, stays 8 s, and takes
        ' 1 s to show again between items.
        Me.Tooltip.AutoPopDelay = 8000
        Me.Tooltip.InitialDelay = 2000
        Me.Tooltip.ReshowDelay = 1000
        ' Clearing matters because the level builders only append, so a reused control would
        ' otherwise stack old levels under the new ones.
        Me.Levels.Clear()

    End Sub

    ''' <summary>
    ''' Builds one level with no label, for a flat list of items under the root.
    ''' </summary>
    Public Sub Ajouter_Level_Unique()
        Me._Flag_Groupement = False
        Dim oLevel As New CalreVo.Controls.VSTreemapLevel
        oLevel.BorderWidth = 1
        oLevel.Label = ""
        oLevel.ShowValues = Me._Flag_Afficher_Valeurs
        oLevel.ShowProportions = Me._Flag_Afficher_Pourcentages
        oLevel.ColorTable.BorderColor = Color.White
        oLevel.ColorTable.Rule = CalreVo.Controls.VSTreemap.eTreemapColorRule.Enumeration
        Me.Levels.Add(oLevel)
    End Sub


    ''' <summary>
    ''' Builds a labelled level for the groups plus a leaf level beneath it, matching the two-tier
    ''' tree that Ajouter_Points builds when grouping is on.
    ''' </summary>
    Public Sub Ajouter_Levels_Groupement()
        Me._Flag_Groupement = True

        Dim oLevel As New CalreVo.Controls.VSTreemapLevel
        oLevel.BorderWidth = 1
        oLevel.Label = g_Local.GetText(Asy.IdRes, "_#2036", "Groupement")
        oLevel.ShowValues = Me._Flag_Afficher_Valeurs
        oLevel.ShowProportions = Me._Flag_Afficher_Pourcentages
        oLevel.ColorTable.BorderColor = Color.White
        oLevel.ColorTable.Rule = CalreVo.Controls.VSTreemap.eTreemapColorRule.Enumeration
        Me.Levels.Add(oLevel)

        oLevel = New CalreVo.Controls.VSTreemapLevel
        oLevel.BorderWidth = 1
        oLevel.Label = ""
        oLevel.ShowValues = Me._Flag_Afficher_Valeurs
        oLevel.ShowProportions = Me._Flag_Afficher_Pourcentages
        oLevel.ColorTable.BorderColor = Color.White
        ' The leaf level differs from the group level only by its empty label and by this Parent
        ' colour rule in place of Enumeration.
        oLevel.ColorTable.Rule = CalreVo.Controls.VSTreemap.eTreemapColorRule.Parent
        Me.Levels.Add(oLevel)
    End Sub

    ''' <summary>
    ''' Needs Initialiser to have run first; otherwise _Unite1 is Nothing. Only the first unit
    ''' drives the format and divisor.
    ''' </summary>
    Public Sub Configurer_Format(ByRef p_Valeurs() As Double)
        'Calculer les valeurs max et min
        Me._Unite1.Calculer_MinMax(p_Valeurs)

        Me.ValueFormat = "#,0"
        If Me._Unite1.Symbole_Unite.Length > 0 Then
            ' The quotes make the symbol a literal in a .NET custom numeric format. For example,
            ' "%" gives #,0 "%", so the value is not multiplied by 100.
            Me.ValueFormat &= " """ & Me._Unite1.Symbole_Unite & """"
        End If
        ' A divisor of 1 leaves values unscaled when the unit does not ask for division.
        If Me._Unite1.Diviser_Valeurs Then
            Me.ValueDivisor = Me._Unite1.Diviseur
        Else
            Me.ValueDivisor = 1
        End If
    End Sub

    ''' <summary>
    ''' Items and values are paired by index. With grouping on, each item is hung under the group
    ''' whose Code matches its Code_Group. Only the root's children are passed on, so the root
    ''' itself never appears. Every path that completes returns True.
    ''' </summary>
    Public Function Ajouter_Points(p_ItemList As VSCubeItemList, p_Valeurs() As Double) As Boolean
        Dim oItemRoot As New CalreVo.Controls.VSTreemapItem(-1)

        If Me._Flag_Groupement Then
            Dim oItem As CalreVo.Controls.VSTreemapItem
            For Each oGroupe As KeyValuePair(Of String, String) In p_ItemList.Group
                oItem = New CalreVo.Controls.VSTreemapItem(0)
                oItem.Code = oGroupe.Key
                oItem.Label = oGroupe.Value
                oItemRoot.SubItems.Add(oItem)
            Next
        End If
        Dim oItemLevel1 As CalreVo.Controls.VSTreemapItem
        ' The loop stops at the shorter of the two inputs. For example, 3 items and 2 values give
        ' i = 0 to Min(2, 1) = 1, so only two tiles are made.
        For i As Integer = 0 To Math.Min(p_ItemList.Items.Count - 1, p_Valeurs.GetUpperBound(0))
            oItemLevel1 = New CalreVo.Controls.VSTreemapItem(0)
            ' CDec throws an OverflowException for NaN, infinities or values outside the Decimal
            ' range.
            oItemLevel1.Value = CDec(p_Valeurs(i))
            oItemLevel1.Label = p_ItemList.Items(i).Text

            If Me._Flag_Groupement Then
                ' An item whose group code matches no group gets Nothing back here, so it is left
                ' out of the map.
                Dim oItemLevel0 As CalreVo.Controls.VSTreemapItem = oItemRoot.FindSubItem(p_ItemList.Items(i).Code_Group)
                If Not oItemLevel0 Is Nothing Then oItemLevel0.SubItems.Add(oItemLevel1)
            Else
                oItemRoot.SubItems.Add(oItemLevel1)
            End If
        Next

        MyBase.BuildNodes(oItemRoot.SubItems)

        ' This only sets the status text; it is not reset when no negative value exists.
        If MyBase.ExistsNegativeValue Then
            MyBase.StatusMessage.Text = g_Local.GetText(Asy.IdRes, "_#2037", "Il existe des valeurs négatives")
        End If
        Return True
    End Function
    
    Public Sub Imprimer(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal p_rectangle As Rectangle) Implements IChartCube.Imprimer
        ' The control is drawn into a bitmap the size of the target rectangle, and the Using block
        ' frees that bitmap once it is on the page.
        Using img As Bitmap = New Bitmap(p_rectangle.Width, p_rectangle.Height)
        Me.DrawToBitmap(img, New Rectangle(0, 0, p_rectangle.Width, p_rectangle.Height))
        ' The image is shifted up and left by MapPadding. For example, with margins at (100, 100)
        ' and the padding of 35 from Initialiser, it is drawn at (65, 65).
        e.Graphics.DrawImage(img, e.MarginBounds.Left - MyBase.MapPadding, e.MarginBounds.Top - MyBase.MapPadding)
        End Using
    End Sub

    Public Event LeftClick As MouseEventHandler Implements IChartCube.LeftClick
    Public Event Print As EventHandler Implements IChartCube.Print

    Public Sub Ajouter_Sous_Titre(p_Texte As String) Implements IChartCube.Ajouter_Sous_Titre
        MyBase.SubTitle.Font = New Font("Arial", 10, FontStyle.Italic)
        MyBase.SubTitle.Text = Me.f_Condenser_Texte(p_Texte)
    End Sub

    Public Sub Cacher_Tooltip() Implements IChartCube.Cacher_Tooltip

        ' Removes every tip text from the tooltip, so no tip is left showing for any item.
        MyBase.Tooltip.RemoveAll()

    End Sub

    ''' <summary>
    ''' The triple slash is replaced first. For example, "A///B//C" becomes "A B C". Doing "//"
    ''' first would turn "///" into " /" and leave a slash behind.
    ''' </summary>
    Private Function f_Condenser_Texte(ByVal p_Texte As String) As String
        Return p_Texte.Replace("///", " ").Replace("//", " ")
    End Function
End Class
