' Keeps the ordered list of header entries for one dimension of a cube, either rows or columns,
' where each header carries three level groups indexed 0 to 2 and an axis with fewer levels uses
' only the highest indices. Headers enter the list through RegisterHeader, usually via one of the
' Apply…Spans methods, which first set how many consecutive headers (Span) and how many levels
' (Span_AcrossLevels) each level cell covers. Later passes rewrite those spans: ResetSpans for
' hidden headers, ApplySplitLevels for multi-level labels, and CreateSubLevels for the measure
' level. ComputeColumnWidths, then ComputeLineCounts, then ComputeLayout size the levels and build
' the header boxes that the Draw and Print methods render. The remaining methods read the same
' shared header list to produce labels, header selections and export arrays, or add rows for
' required key combinations to the cube's table.
Imports ReflexClient
Imports System.Windows.Forms
Imports System.Drawing
Imports VSKernel10

''' <summary>
''' Classe définissant un axe du VSCube
''' </summary>
Partial Public Class VSCubeAxis
    ''' <summary>
    ''' Owning cube; it supplies default cell sizes, the score template, the measure dimension, the
    ''' data table and the opposite axis used by the export methods.
    ''' </summary>
    Private m_Cube As VSCube

#Region "Variables de dimensionnement de l'axe (Valorisées par VSCubeAxisLevel)"
    ''' <summary>
    ''' Nombre de Colonnes visibles
    ''' </summary>
    Private m_VisibleCount As Integer

    ''' <summary>
    ''' Nombre maximum de colonnes visibles
    ''' </summary>
    Private m_MaxCount As Integer

#End Region

    ''' <summary>
    ''' Holds visible and hidden headers in registration order; RegisterHeader gives each header an
    ''' Index equal to its position in this list.
    ''' </summary>
    Private m_HeaderList As List(Of VSCubeHeader)

    ''' <summary>
    ''' Empty after construction; most layout and merge methods index levels 0, 1 and 2 directly, so
    ''' three entries must be present before they run.
    ''' </summary>
    Private m_Level() As VSCubeAxisLevel

    ''' <summary>
    ''' Dimension à laquelle est associé l'axe
    ''' </summary>
    Private m_Dimension As Common.eCubeDimension

    ''' <summary>
    ''' Abscisse du coin supérieur gauche de l'axe
    ''' </summary>
    Private m_LeftX As Integer

    ''' <summary>
    ''' Ordonnée du coin supérieur gauche de l'axe
    ''' </summary>
    Private m_TopY As Integer

    ''' <summary>
    ''' Nombre de niveaux de l'axe
    ''' </summary>
    Private m_NbLevels As Integer

    ''' <summary>
    ''' Hauteur de l'axe
    ''' </summary>
    Private m_Height As Integer

    ''' <summary>
    ''' Largeur de l'axe
    ''' </summary>
    Private m_Width As Integer

    ''' <summary>
    ''' Index de la colonne de classement
    ''' </summary>
    Private m_RankingIndex As Integer

    ''' <summary>
    ''' Index de la première colonne Somme
    ''' </summary>
    Private m_ReportSumFirstIndex As Integer

    ''' <summary>
    ''' Index de la ligne supérieure
    ''' </summary>
    Private m_TopRowIndex As Integer

    ''' <summary>
    ''' Index de la ligne des cumuls autres
    ''' </summary>
    Private m_OtherRowIndex As Integer

    ''' <summary>
    ''' Flag indiquant si les données autres doivent être affichés. Non sauvegardée.
    ''' </summary>
    Private m_OtherRowVisible As Boolean

#Region "Variables servant au détail de colonnes"

    ''' <summary>
    ''' Liste des zones affichant le texte (rectangles) sur chaque BackBuffer (0 = BackBuffer gauche, 1 = BackBuffer droit)
    ''' </summary>
    Private m_CubeHeaderBoxes() As VSCubeHeaderBox = New VSCubeHeaderBox(1) {} 'Au maximum 2 BackBuffers

    ''' <summary>
    ''' Two entries, one per back buffer; PrintRows treats each as the row index where the box
    ''' waiting in the matching m_CubeHeaderBoxes slot ends.
    ''' </summary>
    Private m_NbVisibleBox() As Integer
#End Region

    ''' <summary>
    ''' Nom de champ de reporting de l'axe
    ''' </summary>
    Private m_ReportFieldName As String

    ''' <summary>
    ''' Each index field starts at -1, meaning that no such special header has been registered;
    ''' RegisterHeader fills them in as matching calc headers arrive.
    ''' </summary>
    Friend Sub New(ByVal p_Cube As VSCube, ByVal p_Dimension As Common.eCubeDimension)
        MyBase.New()

        ' The two slots match the two back-buffer entries of m_CubeHeaderBoxes.
        m_NbVisibleBox = New Integer(1) {}
        Me.m_Cube = p_Cube
        Me.m_Dimension = p_Dimension
        m_HeaderList = New List(Of VSCubeHeader)
        m_Level = New VSCubeAxisLevel() {}  'Aucun niveau par défaut
        m_NbLevels = 0
        m_LeftX = 0
        m_TopY = 0
        m_Height = 0
        m_Width = 0
        m_VisibleCount = 0
        m_MaxCount = 0
        ' While this stays -1, RegisterHeader accepts the next matching sum header; after that it
        ' keeps the first one.
        m_ReportSumFirstIndex = -1
        m_TopRowIndex = -1
        m_OtherRowIndex = -1
        m_RankingIndex = -1
        m_OtherRowVisible = True

        ' The reporting field name depends on the dimension; RegisterHeader compares it with the
        ' upper-cased field name of each calc header to spot the special report rows.
        If p_Dimension = Common.eCubeDimension.Column Then
            m_ReportFieldName = StringCipher.Decode("", 60254)
        Else
            m_ReportFieldName = StringCipher.Decode("", 62774)
        End If
    End Sub

    ''' <summary>
    ''' Retourne l'élément de la collection d'en-tête ciblé par l'index
    ''' </summary>
    Default Public ReadOnly Property Items(ByVal p_intIndex As Integer) As VSCubeHeader
        Get
            ' Uses the List indexer, so an index outside 0 to Count - 1 raises
            ' ArgumentOutOfRangeException; hidden headers are included in the numbering.
            Return m_HeaderList(p_intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Retourne la liste des en-tête de l'Axe
    ''' </summary>
    Public ReadOnly Property Headers() As List(Of VSCubeHeader)
        Get
            ' Returns the axis's own list, so adding or removing items through it bypasses
            ' RegisterHeader and leaves indices and VisibleCount unchanged.
            Return m_HeaderList
        End Get
    End Property

    ''' <summary>
    ''' Retourne le nombre d'Item
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' Counts hidden headers as well; VisibleCount counts only the visible ones.
            Return m_HeaderList.Count
        End Get
    End Property

    ''' <summary>
    ''' Rang du premier niveau affiché
    ''' </summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public ReadOnly Property FirstLevelndex() As Integer
        Get
            ' Levels are right-aligned in the three groups: 3 levels give 0, 2 give 1 and 1 gives
            ' 2. With 0 levels it returns 3, so loops running from FirstLevelndex to 2 do nothing.
            Return 3 - m_NbLevels
        End Get
    End Property

    ''' <summary>
    ''' Retourne le cube associé à l'axe
    ''' </summary>
    Public ReadOnly Property Cube() As VSCube
        Get
            Return m_Cube
        End Get
    End Property

    ''' <summary>
    ''' Retourne la dimension associée à l'axe
    ''' </summary>
    Public ReadOnly Property Dimension() As Common.eCubeDimension
        Get
            Return m_Dimension
        End Get
    End Property

    ''' <summary>
    ''' Retourne le nom de champ de reporting de l'axe permettant de déterminer la gestion de la ligne Autres
    ''' </summary>
    Public ReadOnly Property ReportFieldName() As String
        Get
            Return m_ReportFieldName
        End Get
    End Property

    ''' <summary>
    ''' Rang de la colonne Somme du COUNT TOTAL DISTINCT dans l'Affichage Rapport
    ''' </summary>
    Public ReadOnly Property ReportSumFirstIndex() As Integer
        Get
            ' Still -1 if no sum header matching the reporting field was registered.
            Return m_ReportSumFirstIndex
        End Get
    End Property

    ''' <summary>
    ''' Rang de la colonne masquée par Libellé
    ''' </summary>
    Public ReadOnly Property RankingColumnIndex() As Integer
        Get
            ' -1 when no ranking header exists; Get_Visible_DataColumnKey_List then excludes no
            ' header.
            Return m_RankingIndex
        End Get
    End Property

    ''' <summary>
    ''' Retourne l'index de la ligne supérieure
    ''' </summary>
    Public ReadOnly Property TopRowIndex() As Integer
        Get
            Return m_TopRowIndex
        End Get
    End Property

    ''' <summary>
    ''' retourne la ligne des cumuls Autres
    ''' </summary>
    Public ReadOnly Property OtherRowIndex() As Integer
        Get
            ' Exists_Several_Keys_OnLevel and GetHeaderList treat the header at this index as an
            ' exception to their calc-header filters; -1 matches no header.
            Return m_OtherRowIndex
        End Get
    End Property

    ''' <summary>
    ''' Indique que les lignes Autres doivent être affichées ou non
    ''' </summary>
    Public Property OtherRowVisible() As Boolean
        Get
            Return m_OtherRowVisible
        End Get
        Set(ByVal value As Boolean)
            m_OtherRowVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne ou Change le tableau "Statut" associé à l'Axe
    ''' </summary>
    Public Property Level() As VSCubeAxisLevel()
        Get
            Return m_Level
        End Get
        Set(ByVal value() As VSCubeAxisLevel)
            ' Replaces the whole array but does not update NbLevels, so the caller must keep both
            ' consistent.
            m_Level = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne l'objet Statut de dernière ligne de l'axe de colonnes ou de lignes
    ''' </summary>
    Public Property LastLevel() As VSCubeAxisLevel
        Get
            ' Reads the highest entry, so it needs at least one level; on the empty array from the
            ' constructor the index is -1 and the access throws.
            Return m_Level(m_Level.Count - 1)
        End Get
        Set(ByVal value As VSCubeAxisLevel)
            m_Level(m_Level.Count - 1) = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne ou change le nombre de niveaux de l'Axe
    ''' </summary>
    Public Property NbLevels() As Integer
        Get
            Return m_NbLevels
        End Get
        Set(ByVal value As Integer)
            ' Only the counter changes here; the code uses it to decide which groups are real
            ' levels (for example, group 0 only when it equals 3), independently of the size of
            ' the Level array.
            m_NbLevels = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne ou modifie l'abscisse du coin supérieur gauche de l'axe
    ''' </summary>
    Public Property X() As Integer
        Get
            Return m_LeftX
        End Get
        Set(ByVal value As Integer)
            m_LeftX = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne ou modifie l'ordonnée du coin supérieur gauche de l'axe
    ''' </summary>
    Public Property Y() As Integer
        Get
            Return m_TopY
        End Get
        Set(ByVal value As Integer)
            m_TopY = value
        End Set
    End Property

    ''' <summary>
    ''' Hauteur de l'axe
    ''' </summary>
    Public ReadOnly Property Height As Integer
        Get
            ' Set only by ComputeLayout.
            Return m_Height
        End Get
    End Property

    ''' <summary>
    ''' Largeur de l'axe
    ''' </summary>
    Public ReadOnly Property Width As Integer
        Get
            Return m_Width
        End Get
    End Property

#Region "Propriétés de dimensionnement"
    ''' <summary>
    '''  Retourne ou modifie le nombre de colonne visibles sur l'axe
    ''' </summary>
    Public Property VisibleCount() As Integer
        Get
            Return m_VisibleCount
        End Get
        Set(ByVal value As Integer)
            ' RegisterHeader and UpdateVisibleIndexes maintain this as the number of visible
            ' headers; setting it by hand desynchronises it from the headers' VisibleIndex values
            ' and from the export array sizes.
            m_VisibleCount = value
        End Set
    End Property

    ''' <summary>
    '''  Retourne ou modifie le nombre maximum de colonne visibles sur l'axe
    ''' </summary>
    Public Property MaxCount() As Integer
        Get
            Return m_MaxCount
        End Get
        Set(ByVal value As Integer)
            m_MaxCount = value
        End Set
    End Property
#End Region

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Property HeaderBoxes() As VSCubeHeaderBox()
        Get
            ' Two slots, 0 for the left and 1 for the right back buffer; PrintRows prints, resizes
            ' and clears them.
            Return m_CubeHeaderBoxes
        End Get
        Set(ByVal value As VSCubeHeaderBox())
            m_CubeHeaderBoxes = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne ou modifie le tableau du nombre de lignes devant être affichés sur chaque page
    ''' </summary>
    Friend Property BoxRowEnds() As Integer()
        Get
            ' Same array as m_NbVisibleBox, one row end per back buffer.
            Return m_NbVisibleBox
        End Get
        Set(ByVal value() As Integer)
            m_NbVisibleBox = value
        End Set
    End Property

    ''' <summary>
    ''' Indique si plusieurs clés différentes existent sur les niveaux jusqu'au niveau demandé
    ''' </summary>
    Public Function Exists_Several_Keys_OnLevel(ByVal p_Level As Integer) As Boolean

        ' For each level from the first used one up to p_Level, it compares the key code of every
        ' visible non-calc header, plus the Other row, with the first such header's code and stops
        ' at the first difference. Example: with 3 levels and p_Level 1, if all level-0 codes are
        ' equal it moves on to level 1, and two different codes there return True.
        Dim v_bIsKeyFound As Boolean = False
        Dim v_Key As New VSCubeKey
        Dim v_First As Boolean

        ' Levels outside the used range return False instead of throwing.
        If p_Level < FirstLevelndex Or p_Level > 2 Then Return False

        For v_LevelIndex As Integer = FirstLevelndex To p_Level
            v_First = True
            ' Reset for each level, so each level is compared against its own first qualifying
            ' header.
            v_Key = Nothing

            For v_c As Integer = 0 To m_HeaderList.Count - 1   'Parcours de tous les objets de la liste
                If m_HeaderList(v_c).Visible Then
                    ' Calc headers do not count, except the header registered as the Other row.
                    If Not m_HeaderList(v_c).IsCalc OrElse v_c = m_OtherRowIndex Then
                        If v_First Then
                            v_Key = m_HeaderList(v_c).Group(v_LevelIndex).Key
                            v_First = False
                        ElseIf m_HeaderList(v_c).Group(v_LevelIndex).Key.Code <> v_Key.Code Then
                            v_bIsKeyFound = True
                            ' This leaves only the header loop; the check after it leaves the
                            ' level loop as well.
                            Exit For
                        End If
                    End If
                End If
            Next

            If v_bIsKeyFound Then Exit For
        Next

        Return v_bIsKeyFound
    End Function

    ''' <summary>
    ''' Retourne une liste contenant les index du tableau des en-tête à dupliquer
    ''' </summary>
    Public Function Get_HeaderIndexList_ToDuplicate(ByVal p_Level As Integer) As List(Of Integer)

        ' Collects the indices of the first run of visible, non-ranking headers that share a key
        ' code at p_Level, and stops at the first header whose code differs. Example: codes A, A,
        ' B, A give [0, 1]; the final A is not collected.
        Dim v_GroupCode As String = ""
        Dim v_Key As VSCubeKey
        Dim v_List As New List(Of Integer)

        For v_c As Integer = 0 To m_HeaderList.Count - 1
            If m_HeaderList(v_c).Visible AndAlso Not m_HeaderList(v_c).IsRanking Then
                ' Headers carrying this code are skipped without ending the run.
                If m_HeaderList(v_c).Group(p_Level).Key.Code <> StringCipher.Decode("", 59709) Then
                    v_Key = m_HeaderList(v_c).Group(p_Level).Key

                    If v_GroupCode.Length = 0 Then v_GroupCode = v_Key.Code

                    If v_Key.Code <> v_GroupCode Then Exit For

                    v_List.Add(v_c)
                End If
            End If
        Next

        Return v_List
    End Function

    ''' <summary>
    ''' Retourne la liste des clés de colonne des entêtes visibles (hors colonne de classement)
    ''' </summary>
    Public Function Get_Visible_DataColumnKey_List() As List(Of String)

        ' Despite its name, v_intFirstIndex holds the last list index, Count - 1, so the loop
        ' covers every header.
        Dim v_i, v_intFirstIndex As Integer

        ' The function name acts as the result variable, so this list is what End Function
        ' returns.
        Get_Visible_DataColumnKey_List = New List(Of String)

        v_i = 0
        v_intFirstIndex = m_HeaderList.Count - 1

        While v_i <= v_intFirstIndex
            ' The ranking header is excluded by its list index; while m_RankingIndex is -1 every
            ' visible header is kept.
            If m_HeaderList(v_i).Visible AndAlso v_i <> m_RankingIndex Then
                Get_Visible_DataColumnKey_List.Add(m_HeaderList(v_i).GetDataColumnKey)
            End If

            v_i += 1
        End While

    End Function

    ''' <summary>
    ''' Forwards to the four-argument overload with p_Grouper False and flattens the resulting item
    ''' list into a string array.
    ''' </summary>
    Public Function GetLabelList(ByVal p_LevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_IgnorerAutres As Boolean) As String()
        Return GetLabelList(p_LevelIndex, p_MeasureList, p_IgnorerAutres, False).ToLabelArray()
    End Function

    ''' <summary>
    ''' Retourne la liste des libellés pour le niveau demandé
    ''' </summary>
    Public Function GetLabelList(ByVal p_LevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_IgnorerAutres As Boolean, ByVal p_Grouper As Boolean) As VSCubeItemList

        Dim v_SearchOneSameKey As Boolean = False

        ' With three levels GetUpperBound(0) is 2; an out-of-range level shows a message box and
        ' gives an empty list instead of throwing.
        If p_LevelIndex < FirstLevelndex OrElse p_LevelIndex > m_Level.GetUpperBound(0) Then
            MsgBox(StringCipher.Decode("", 60886) & p_LevelIndex)
            Return New VSCubeItemList
        End If

        ' Uses the same condition as GetHeaderList: level 2 is requested, more than one level
        ' exists, level 2 holds the measures and the levels above it carry several keys. Only then
        ' does it take the isolated-measures path, which does not receive p_Grouper.
        If p_LevelIndex = 2 AndAlso m_NbLevels > 1 AndAlso m_Level(2).IsMeasure AndAlso Exists_Several_Keys_OnLevel(1) Then
            v_SearchOneSameKey = True
        End If

        If v_SearchOneSameKey Then
            Return GetLabelList_Mesures_Isolees(p_LevelIndex, p_MeasureList, p_IgnorerAutres)
        End If

        Return GetLabelList_Standard(p_LevelIndex, p_MeasureList, p_IgnorerAutres, p_Grouper)

    End Function

#Region "Méthodes relatives à la gestion des entêtes"

    ''' <summary>
    ''' Sets the spans for a header that opens a new level-0 cell. With p_Extend its level-0 cell
    ''' covers all three levels and levels 1 and 2 get no cell of their own; without it, each level
    ''' is a one-level cell. Each cell starts by covering only this header.
    ''' </summary>
    Friend Function ApplyHeaderSpans(ByVal p_Header As VSCubeHeader, ByVal p_Extend As Boolean) As Integer
        p_Header(0).Span = 1

        If p_Extend Then
            p_Header(1).Span = 0
            p_Header(2).Span = 0
            p_Header(0).Span_AcrossLevels = 3
            p_Header(1).Span_AcrossLevels = 0
            p_Header(2).Span_AcrossLevels = 0
        Else
            p_Header(1).Span = 1
            p_Header(2).Span = 1
            p_Header(0).Span_AcrossLevels = 1
            p_Header(1).Span_AcrossLevels = 1
            p_Header(2).Span_AcrossLevels = 1
        End If

        Return RegisterHeader(p_Header)
    End Function

    ''' <summary>
    ''' Sets the spans for a header that continues the level-0 cell begun at p_LevelOneIndex and
    ''' opens a new level-1 cell. Example: headers 0, 1 and 2 share a level-0 key; header 0 is
    ''' registered with ApplyHeaderSpans and headers 1 and 2 with p_LevelOneIndex 0, which brings
    ''' header 0's Group(0).Span to 3.
    ''' </summary>
    Friend Function ApplyRowSpans(ByVal p_Header As VSCubeHeader, ByVal p_LevelOneIndex As Integer, ByVal p_Extend As Boolean) As Integer
        ' Group 0 is a real level only with three levels; with fewer, no earlier cell is extended,
        ' but this header's group 0 is still given Span 0.
        If m_NbLevels = 3 Then
            If p_LevelOneIndex > -1 Then
                m_HeaderList(p_LevelOneIndex).Group(0).Span += 1
            End If
        End If

        p_Header(0).Span = 0
        p_Header(0).Span_AcrossLevels = 0
        p_Header(1).Span = 1

        ' With p_Extend the new level-1 cell also covers level 2, so the level-2 cell is
        ' suppressed.
        If p_Extend Then
            p_Header(2).Span = 0
            p_Header(1).Span_AcrossLevels = 2
            p_Header(2).Span_AcrossLevels = 0
        Else
            p_Header(2).Span = 1
            p_Header(1).Span_AcrossLevels = 1
            p_Header(2).Span_AcrossLevels = 1
        End If

        Return RegisterHeader(p_Header)
    End Function

    ''' <summary>
    ''' This header continues both the level-0 cell of p_LevelOneIndex and the level-1 cell of
    ''' p_LevelTwoIndex, so only its level-2 cell is drawn.
    ''' </summary>
    Friend Function ApplyRowSpansWithOther(ByVal p_Header As VSCubeHeader, ByVal p_LevelOneIndex As Integer, ByVal p_LevelTwoIndex As Integer) As Integer
        If m_NbLevels = 3 Then
            If p_LevelOneIndex > -1 Then
                m_HeaderList(p_LevelOneIndex).Group(0).Span += 1
            End If
        End If

        ' The level-1 cell is extended only when at least two levels exist and a starting header
        ' index is given.
        If m_NbLevels >= 2 AndAlso p_LevelTwoIndex > -1 Then
            m_HeaderList(p_LevelTwoIndex).Group(1).Span += 1
        End If

        p_Header(0).Span = 0
        p_Header(1).Span = 0
        p_Header(2).Span = 1
        p_Header(0).Span_AcrossLevels = 0
        p_Header(1).Span_AcrossLevels = 0
        p_Header(2).Span_AcrossLevels = 1

        Return RegisterHeader(p_Header)
    End Function

    ''' <summary>
    ''' With a starting header, its level-0 cell grows to cover this header. Otherwise this header
    ''' opens a level-0 cell that spans levels 0 and 1, which is why group 1 is always set to no
    ''' cell; level 2 always gets its own cell. m_NbLevels is not checked here.
    ''' </summary>
    Friend Function ApplyColumnSpans(ByVal p_Header As VSCubeHeader, ByVal p_LevelOneIndex As Integer) As Integer
        If p_LevelOneIndex > -1 Then
            m_HeaderList(p_LevelOneIndex).Group(0).Span += 1
            p_Header.Group(0).Span = 0
            p_Header.Group(0).Span_AcrossLevels = 0
        Else
            p_Header.Group(0).Span = 1
            p_Header.Group(0).Span_AcrossLevels = 2
        End If

        p_Header.Group(1).Span = 0
        p_Header.Group(1).Span_AcrossLevels = 0
        p_Header.Group(2).Span = 1
        p_Header.Group(2).Span_AcrossLevels = 1

        Return RegisterHeader(p_Header)
    End Function

    ''' <summary>
    ''' With three levels, level 0 either extends the cell at p_LevelOneIndex or opens a one-level
    ''' cell; with fewer levels group 0 gets no cell. Level 1 then extends p_LevelTwoIndex's cell or
    ''' opens its own, and level 2 always has its own cell.
    ''' </summary>
    Friend Function ApplyColumnSpansWithOther(ByVal p_Header As VSCubeHeader, ByVal p_LevelOneIndex As Integer, ByVal p_LevelTwoIndex As Integer) As Integer
        If m_NbLevels = 3 Then
            If p_LevelOneIndex > -1 Then
                m_HeaderList(p_LevelOneIndex).Group(0).Span += 1
                p_Header.Group(0).Span = 0
                p_Header.Group(0).Span_AcrossLevels = 0
            Else
                p_Header.Group(0).Span = 1
                p_Header.Group(0).Span_AcrossLevels = 1
            End If
        Else
            p_Header.Group(0).Span = 0
            p_Header.Group(0).Span_AcrossLevels = 0
        End If

        If p_LevelTwoIndex > -1 Then
            m_HeaderList(p_LevelTwoIndex).Group(1).Span += 1
            p_Header.Group(1).Span = 0
            p_Header.Group(1).Span_AcrossLevels = 0
        Else
            p_Header.Group(1).Span = 1
            p_Header.Group(1).Span_AcrossLevels = 1
        End If

        p_Header.Group(2).Span = 1
        p_Header.Group(2).Span_AcrossLevels = 1

        Return RegisterHeader(p_Header)
    End Function

    ''' <summary>
    ''' Ajoute l'entête à l'axe et retourne son index
    ''' </summary>
    Friend Function RegisterHeader(ByVal p_Header As VSCubeHeader) As Integer
        ' A header from another axis is rejected with a message box and -1, and the list stays
        ' unchanged. Example: registering a visible, a hidden and a visible header gives list
        ' indices 0, 1, 2, visible indices 0, -1, 1 and VisibleCount 2.
        Dim v_VisibleIndex As Integer

        If p_Header.Axis IsNot Me Then
            MsgBox(StringCipher.Decode("", 60347))
            Return -1
        End If

        If p_Header.Visible Then
            v_VisibleIndex = m_VisibleCount
            m_VisibleCount += 1
        Else
            v_VisibleIndex = -1
        End If

        ' Set before Add, so Index equals the header's position in m_HeaderList.
        p_Header.SetIndices(m_HeaderList.Count, v_VisibleIndex)

        m_HeaderList.Add(p_Header)
        ' Cell height always comes from the cube; cell width is copied only when the header still
        ' holds -1, so a width set beforehand is kept.
        p_Header.CellHeight = m_Cube.CellHeight

        If p_Header.CellWidth = -1 Then
            p_Header.CellWidth = m_Cube.CellWidth
        End If

        ' Only calc headers whose upper-cased field name equals m_ReportFieldName mark a special
        ' row; the operator code then chooses which index to record.
        If p_Header.IsCalc AndAlso p_Header.Calc.UpFieldName.ToUpper() = m_ReportFieldName Then
            Select Case p_Header.Calc.Operat
                Case StringCipher.Decode("", 63119)
                    ' Only the first sum header is kept. Top row, Other row and ranking headers
                    ' overwrite the index on each match, so the last one registered wins.
                    If m_ReportSumFirstIndex = -1 Then
                        m_ReportSumFirstIndex = p_Header.Index
                    End If
                Case StringCipher.Decode("", 60860)
                    m_TopRowIndex = p_Header.Index
                Case StringCipher.Decode("", 57998)
                    m_OtherRowIndex = p_Header.Index
                Case StringCipher.Decode("", 59445)
                    m_RankingIndex = p_Header.Index
            End Select
        End If

        Return p_Header.Index
    End Function

    ''' <summary>
    ''' Réinitialise les indicateurs de visibilité des lignes
    ''' </summary>
    Friend Sub UpdateVisibleIndexes()
        ' Renumbers visible headers from 0 in list order and gives hidden ones -1, the same rule
        ' RegisterHeader applies, after visibility has changed; list indices are left alone.
        m_VisibleCount = 0

        Dim v_VisibilityIndex As Integer

        For Each v_Header As VSCubeHeader In m_HeaderList
            If v_Header.Visible Then
                v_VisibilityIndex = m_VisibleCount
                m_VisibleCount += 1
            Else
                v_VisibilityIndex = -1
            End If

            v_Header.SetVisibleIndex(v_VisibilityIndex)
        Next
    End Sub

    ''' <summary>
    ''' Returns the first box found, asking headers in list order; Nothing when no header has a box
    ''' at that print index and position.
    ''' </summary>
    Friend Function FindHeaderBox(ByVal p_intAxisPrintIndex As Integer, ByVal p_intControlPos As Integer) As VSCubeHeaderBox

        For Each v_Header As VSCubeHeader In m_HeaderList
            Dim v_CubeHeaderBox As VSCubeHeaderBox = v_Header.FindBox(p_intAxisPrintIndex, p_intControlPos)

            If v_CubeHeaderBox IsNot Nothing Then
                Return v_CubeHeaderBox
            End If
        Next

        Return Nothing
    End Function

    Friend Function FindHeaderByPosition(ByVal p_Position As Integer) As VSCubeHeader

        ' Row headers are hit-tested on the vertical coordinate and column headers on the
        ' horizontal one; a result of -1 means a miss, and the first hit in list order is
        ' returned.
        If m_Dimension = Common.eCubeDimension.Row Then
            For Each v_Header As VSCubeHeader In m_HeaderList
                If v_Header.HitTestY(p_Position) > -1 Then
                    Return v_Header
                End If
            Next
        Else
            For Each v_Header As VSCubeHeader In m_HeaderList
                If v_Header.HitTestX(p_Position) > -1 Then
                    Return v_Header
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' First header in list order whose data column key matches; Nothing if none matches.
    ''' </summary>
    Friend Function FindHeaderByDataColumnKey(ByVal p_KeyCode As String) As VSCubeHeader
        For Each v_Header As VSCubeHeader In m_HeaderList
            If v_Header.GetDataColumnKey = p_KeyCode Then
                Return v_Header
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' p_codes must hold at least three entries; all three group codes must match. The
    ''' non-short-circuit And evaluates every comparison.
    ''' </summary>
    Friend Function FindHeaderByGroupKeys(ByVal p_codes() As String) As VSCubeHeader

        For Each v_CubeHeader As VSCubeHeader In m_HeaderList
            If v_CubeHeader.Group(0).Key.Code = p_codes(0) And v_CubeHeader.Group(1).Key.Code = p_codes(1) And v_CubeHeader.Group(2).Key.Code = p_codes(2) Then
                Return v_CubeHeader
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Indique si la combinaison existe à l'intérieur du cube
    ''' </summary>
    ''' <returns>True si il y a une occurrence de la combinaison dans le cube</returns>
    Friend Function ContainsHeaderForKeys(ByVal p_codes() As String) As Boolean

        ' Same three-code test as FindHeaderByGroupKeys, returning only whether a match exists.
        For Each v_CubeHeader As VSCubeHeader In m_HeaderList
            If v_CubeHeader.Group(0).Key.Code = p_codes(0) And v_CubeHeader.Group(1).Key.Code = p_codes(1) And v_CubeHeader.Group(2).Key.Code = p_codes(2) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Hidden headers carry VisibleIndex -1, so passing -1 returns the first hidden header rather
    ''' than Nothing.
    ''' </summary>
    Friend Function FindHeaderByVisibleIndex(ByVal p_VisibleIndex As Integer) As VSCubeHeader
        For Each v_Header As VSCubeHeader In m_HeaderList
            If v_Header.VisibleIndex = p_VisibleIndex Then
                Return v_Header
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Affecte la clé de colonne aux objets Calc
    ''' </summary>
    Public Sub SetCalcColumnKey()
        ' Only calc headers are updated; the other headers are not touched.
        For Each v_Header As VSCubeHeader In m_HeaderList
            If v_Header.IsCalc Then
                v_Header.MatchCalcOperands()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hidden headers also build their texts.
    ''' </summary>
    Friend Sub BuildAllTexts()
        For Each v_Header As VSCubeHeader In m_HeaderList
            v_Header.Build_TextToWrite()
        Next
    End Sub

    ''' <summary>
    ''' Calcule la hauteur et la largeur de l'axe et construit les zones des entêtes
    ''' </summary>
    Friend Sub ComputeLayout()

        ' For rows, the axis width is the sum of the three level widths and the height is the sum
        ' of the header heights; for columns the roles swap and 10 extra units are added below.
        ' Level widths come from ComputeColumnWidths, so this must run after it.
        If m_Dimension = Common.eCubeDimension.Row Then
            For v_LevelIndex As Integer = 0 To 2
                m_Width += m_Level(v_LevelIndex).Width
            Next

            m_Height = 0

            For Each v_Header As VSCubeHeader In m_HeaderList
                ' Each header's layout is reset before its size is read, so the total uses freshly
                ' computed sizes.
                v_Header.ResetLayout()
                m_Height += v_Header.Height
            Next
        Else
            For v_LevelIndex As Integer = 0 To 2
                m_Height += m_Level(v_LevelIndex).Height
            Next

            ' These 10 units match the 10 added to each visible header's last box further down.
            m_Height += 10
            m_Width = 0

            For Each v_Header As VSCubeHeader In m_HeaderList
                v_Header.ResetLayout()
                m_Width += v_Header.Width
            Next
        End If

        ' Boxes are built in a separate pass, after every header has been reset and the axis
        ' totals are known.
        For Each v_Header As VSCubeHeader In m_HeaderList
            v_Header.BuildBoxes()
        Next

        ' Column axis only: each visible header's last box grows by 10 with equal bottom padding,
        ' filling the extra space added to the axis height.
        If m_Dimension = Common.eCubeDimension.Column Then
            For Each v_Header As VSCubeHeader In m_HeaderList
                If v_Header.Visible Then
                    v_Header.LastBox.Padding_Bottom = 10
                    v_Header.LastBox.Height += 10
                End If
            Next
        End If

    End Sub

#End Region

#Region "Méthodes servant à mettre les données GRAPHIQUES ou SPECIALES"
    ''' <summary>
    ''' Construit la table des libellés en effectuant les fusions de cellules
    ''' </summary>
    Friend Sub DrawHeaders(ByVal p_Graphics As Graphics)
        ' Draws every header in list order; any skipping of hidden headers is left to each
        ' header's Draw.
        For v_c As Integer = 0 To m_HeaderList.Count - 1
            m_HeaderList(v_c).Draw(p_Graphics)
        Next v_c
    End Sub

    ''' <summary>
    ''' Dessine les entêtes de colonne
    ''' </summary>
    Friend Sub PrintColumns(ByVal p_Graphics As Graphics, ByVal p_LeftTop As Point)
        For v_c As Integer = 0 To m_HeaderList.Count - 1
            m_HeaderList(v_c).PrintColumn(p_Graphics, p_LeftTop)
        Next v_c
    End Sub

    ''' <summary>
    ''' Dessine les entêtes de ligne entre les index de début et de fin
    ''' </summary>
    Friend Sub PrintRows(ByVal p_Graphics As Graphics, ByVal p_LeftTop As Point, ByVal p_StartRowIndex As Integer, ByVal p_EndRowIndex As Integer)

        ' v_LastIndex clamps the page end to the last header. On a later page (start above 0),
        ' boxes left from the previous page are printed first. A box that ends past this page is
        ' printed at this page's height and then shrunk to its remaining rows. Example: CellHeight
        ' 20, start 40, end 59, box end 75 gives a printed height of 400 and a remaining height of
        ' 320. A box ending within the page is printed and cleared.
        Dim v_LastIndex As Integer = Math.Min(p_EndRowIndex, m_HeaderList.Count - 1)

        If p_StartRowIndex > 0 Then
            For v_BoxIndex As Integer = 0 To 1
                If HeaderBoxes(v_BoxIndex) IsNot Nothing Then
                    If m_NbVisibleBox(v_BoxIndex) > p_EndRowIndex Then
                        m_CubeHeaderBoxes(v_BoxIndex).Height = m_Cube.CellHeight * (v_LastIndex - p_StartRowIndex + 1)
                        m_CubeHeaderBoxes(v_BoxIndex).Print(p_Graphics, p_LeftTop, 0)
                        m_CubeHeaderBoxes(v_BoxIndex).Height = m_Cube.CellHeight * (m_NbVisibleBox(v_BoxIndex) - v_LastIndex)
                    Else
                        m_CubeHeaderBoxes(v_BoxIndex).Print(p_Graphics, p_LeftTop, 0)
                        m_CubeHeaderBoxes(v_BoxIndex) = Nothing
                    End If
                End If
            Next
        Else
            ' On the first page no box carries over, so both slots are cleared.
            m_CubeHeaderBoxes(0) = Nothing
            m_CubeHeaderBoxes(1) = Nothing
        End If

        ' Each header on the page prints itself and receives the full page range, including the
        ' unclamped end index.
        For v_ScrollIndex As Integer = p_StartRowIndex To v_LastIndex
            m_HeaderList(v_ScrollIndex).PrintRow(p_Graphics, p_LeftTop, p_StartRowIndex, p_EndRowIndex)
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Actualise les clés par défaut des niveaux à partir des lignes de calcul
    ''' </summary>
    Friend Sub UpdateCalcKeys()
        ' Both default keys are replaced first, so the array needs at least two levels; with one
        ' level nothing more happens.
        m_Level(0).DefaultKey = New VSCubeKey
        m_Level(1).DefaultKey = New VSCubeKey

        ' With 2 levels, the first calc header with this operator at calc level 2 supplies level
        ' 1's default key and the method stops. With 3 levels, level-2 matches keep overwriting
        ' level 1's key until a level-1 match sets level 0's key and ends the scan.
        Select Case m_NbLevels
            Case 2
                For v_i As Integer = 0 To m_HeaderList.Count - 1
                    If m_HeaderList(v_i).IsCalc Then
                        If m_HeaderList(v_i).Calc.Operat = StringCipher.Decode("", 60578) AndAlso _
                            m_HeaderList(v_i).Calc.Level = 2 Then
                            m_Level(1).DefaultKey.Code = m_HeaderList(v_i).Group(2).Key.Code
                            Exit Sub
                        End If
                    End If
                Next

            Case 3
                For v_i As Integer = 0 To m_HeaderList.Count - 1
                    If m_HeaderList(v_i).IsCalc AndAlso m_HeaderList(v_i).Calc.Operat = StringCipher.Decode("", 60578) Then
                        If m_HeaderList(v_i).Calc.Level = 1 Then
                            m_Level(0).DefaultKey.Code = m_HeaderList(v_i).Group(1).Key.Code
                            Exit Sub
                        ElseIf m_HeaderList(v_i).Calc.Level = 2 Then
                            m_Level(1).DefaultKey.Code = m_HeaderList(v_i).Group(2).Key.Code
                        End If
                    End If
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Maps each measure key to its total code from GetMeasureExpression. Dictionary.Add throws on
    ''' a repeated key, so p_MeasureList must not contain duplicates; an empty list gives an empty
    ''' map.
    ''' </summary>
    Friend Function BuildMeasureLabelMap(ByVal p_LevelIndex As Integer, ByVal p_MeasureList As List(Of String)) As Dictionary(Of String, String)
        Dim v_Labels As New Dictionary(Of String, String)

        For Each v_MesureKey As String In p_MeasureList
            v_Labels.Add(v_MesureKey, GetMeasureExpression(p_LevelIndex, v_MesureKey))
        Next

        Return v_Labels
    End Function

    ''' <summary>
    ''' Finds the first total calc header whose calc level is one below p_LevelIndex and returns its
    ''' key code at that lower level. It returns an empty code when the level is out of range (after
    ''' a message), when it is the last level, or when nothing matches.
    ''' </summary>
    Friend Function GetMeasureExpression(ByVal p_LevelIndex As Integer, ByVal p_MeasureKey As String) As String
        Dim v_Code As String = ""

        If p_LevelIndex < FirstLevelndex OrElse p_LevelIndex > m_Level.GetUpperBound(0) Then
            MsgBox(StringCipher.Decode("", 58113) & p_LevelIndex)
            Return v_Code
        End If

        ' The last level has no level below it to read a total from.
        If p_LevelIndex = m_Level.GetUpperBound(0) Then Return v_Code

        For v_i As Integer = 0 To m_HeaderList.Count - 1
            If m_HeaderList(v_i).IsCalc Then
                If m_HeaderList(v_i).Calc.IsTotal AndAlso m_HeaderList(v_i).Calc.Level = p_LevelIndex + 1 Then
                    ' When measures lie on the other dimension, the first total of the right level
                    ' is accepted for any measure; when they lie on this axis, its measure name
                    ' must equal the key.
                    If m_Cube.MeasureDimension <> m_Dimension OrElse m_HeaderList(v_i).Calc.MeasureCubeName = p_MeasureKey Then
                        v_Code = m_HeaderList(v_i).Group(p_LevelIndex + 1).Key.Code
                        Exit For
                    End If
                End If
            End If
        Next

        Return v_Code
    End Function

    ''' <summary>
    ''' Affecte le score du cube à chaque entête non calculée
    ''' </summary>
    Friend Sub AssignScores()
        ' Each non-calc header receives its own Clone of the cube's score instead of the cube's
        ' instance; calc headers keep whatever score they already hold.
        For v_i As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_i).IsCalc Then
                m_HeaderList(v_i).Score = CType(m_Cube.Score.Clone(), VSCubeScore)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rétablit l'affichage progressif pour les colonnes concernées
    ''' </summary>
    Friend Sub ComputeScoreProgression()
        ' Takes the sort direction of the first level whose field name has the given prefix;
        ' without such a level the order is treated as ascending. Each scorecard header is then
        ' linked to the nearest matching scorecard header after it (descending) or before it
        ' (ascending).
        Dim v_Descending As Boolean = False

        For v_LevelIndex As Integer = 0 To 2
            If m_Level(v_LevelIndex).FieldName.StartsWith(StringCipher.Decode("", 58042)) Then
                v_Descending = m_Level(v_LevelIndex).DescendingSort
                Exit For
            End If
        Next

        ' Example for the ascending branch: scorecard headers 1, 3 and 5 with equal group keys
        ' give 3 → 1 and 5 → 3. Header 1 finds no earlier match and keeps its previous
        ' ScoreProgressionIndex, because nothing resets it here.
        If v_Descending Then
            For v_c As Integer = m_HeaderList.Count - 1 To 0 Step -1
                If m_HeaderList(v_c).Score.ScoreType = Common.eCubeScoreType.SCORECARD Then
                    For v_d As Integer = v_c + 1 To m_HeaderList.Count - 1
                        If IsSameScoreLine(v_c, v_d) Then
                            m_HeaderList(v_c).ScoreProgressionIndex = v_d
                            Exit For
                        End If
                    Next v_d
                End If
            Next v_c
            Exit Sub
        End If

        For v_c As Integer = 0 To m_HeaderList.Count - 1
            If m_HeaderList(v_c).Score.ScoreType = Common.eCubeScoreType.SCORECARD Then
                For v_d As Integer = v_c - 1 To 0 Step -1
                    If IsSameScoreLine(v_c, v_d) Then
                        m_HeaderList(v_c).ScoreProgressionIndex = v_d
                        Exit For
                    End If
                Next v_d
            End If
        Next v_c
    End Sub

    ''' <summary>
    ''' Indique si les deux lignes ont les mêmes clés de regroupement de score
    ''' </summary>
    Private Function IsSameScoreLine(ByVal p_CompareIndex As Integer, ByVal p_ReportIndex As Integer) As Boolean
        ' Compares group codes only on levels flagged IsScoreGroup and only where that level is in
        ' use; the candidate must also be a scorecard. If no level is a score group, the nearest
        ' scorecard header of any key counts as the same line.
        Dim v_IsSameLine As Boolean = True

        If m_NbLevels = 3 Then
            If m_Level(0).IsScoreGroup Then
                v_IsSameLine = m_HeaderList(p_ReportIndex).Group(0).Key.Code = m_HeaderList(p_CompareIndex).Group(0).Key.Code
            End If
        End If

        If v_IsSameLine AndAlso m_NbLevels >= 2 Then
            If m_Level(1).IsScoreGroup Then
                v_IsSameLine = m_HeaderList(p_ReportIndex).Group(1).Key.Code = m_HeaderList(p_CompareIndex).Group(1).Key.Code
            End If
        End If

        If v_IsSameLine Then
            If m_Level(2).IsScoreGroup Then
                v_IsSameLine = m_HeaderList(p_ReportIndex).Group(2).Key.Code = m_HeaderList(p_CompareIndex).Group(2).Key.Code
            End If
        End If

        If v_IsSameLine Then
            v_IsSameLine = m_HeaderList(p_ReportIndex).Score.ScoreType = Common.eCubeScoreType.SCORECARD
        End If

        Return v_IsSameLine
    End Function

    ''' <summary>
    ''' Calcule la largeur de chaque niveau
    ''' </summary>
    Friend Sub ComputeColumnWidths(ByRef p_Graphics As Graphics)
        ' Level sizes and line counts are reset first; ComputeLineCounts only adds to NbLines, so
        ' this reset must come before it. Visible non-calc headers measure each level where they
        ' open a cell; level 2 is measured for every visible header, calc ones included.
        Dim v_Header As VSCubeHeader

        For v_LevelIndex As Integer = 0 To 2
            m_Level(v_LevelIndex).Width = 0
            m_Level(v_LevelIndex).Height = 0
            m_Level(v_LevelIndex).NbLines = 0
        Next

        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            v_Header = m_HeaderList(v_HeaderIndex)

            If v_Header.Visible Then
                ' The mixed And/AndAlso still evaluates v_Header(0).Span, so every header needs a
                ' group 0 even when the axis has fewer than three levels.
                If (m_NbLevels = 3 AndAlso v_Header(0).Span > 0) And Not v_Header.IsCalc Then
                    v_Header.MeasureLevelWidth(m_Level(0), p_Graphics)
                End If

                If (m_NbLevels >= 2 AndAlso v_Header(1).Span > 0) And Not v_Header.IsCalc Then
                    v_Header.MeasureLevelWidth(m_Level(1), p_Graphics)
                End If

                If v_Header(2).Span > 0 Then
                    v_Header.MeasureLevelWidth(m_Level(2), p_Graphics)
                End If
            End If
        Next

        ' Calc headers of levels 0 and 1 are measured in a second pass, after the first pass is
        ' finished, so MeasureCalcLevelWidth sees the widths that pass produced.
        If m_NbLevels >= 2 Then
            For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
                v_Header = m_HeaderList(v_HeaderIndex)

                If v_Header.Visible Then
                    If (m_NbLevels = 3 AndAlso v_Header(0).Span > 0) And v_Header.IsCalc Then
                        v_Header.MeasureCalcLevelWidth(m_Level, 0, p_Graphics)
                    End If

                    If v_Header(1).Span > 0 And v_Header.IsCalc Then
                        v_Header.MeasureCalcLevelWidth(m_Level, 1, p_Graphics)
                    End If
                End If
            Next
        End If

        ' A used level left at width 0 falls back to the cube's cell width; an unused level 0
        ' stays at 0, so ComputeLayout's sum covers only real levels.
        If m_NbLevels = 3 Then
            If m_Level(0).Width = 0 Then
                m_Level(0).Width = m_Cube.CellWidth
            End If
        End If

        If m_NbLevels >= 2 Then
            If m_Level(1).Width = 0 Then
                m_Level(1).Width = m_Cube.CellWidth
            End If
        End If

        If m_Level(2).Width = 0 Then
            m_Level(2).Width = m_Cube.CellWidth
        End If
    End Sub

    ''' <summary>
    ''' Calcule le nombre de lignes de chaque niveau et sous-niveau
    ''' </summary>
    Friend Sub ComputeLineCounts(ByRef p_Graphics As Graphics)

        ' Works in three passes over the used levels: count lines for each cell that starts a
        ' merge (per sublevel when the level has some, using the level's font), then aggregate per
        ' level or sublevel, then compute layout heights. Every cell's count is therefore known
        ' before any total is built.
        For v_LevelIndex As Integer = 0 To 2
            m_Level(v_LevelIndex).RefreshSubLevels()
        Next

        For v_LevelIndex As Integer = FirstLevelndex To 2
            If m_Level(v_LevelIndex).NbSubLevels > 0 Then
                For v_SubLevelIndex As Integer = 0 To m_Level(v_LevelIndex).NbSubLevels - 1
                    For Each v_Header As VSCubeHeader In m_HeaderList
                        If v_Header.Visible AndAlso v_Header(v_LevelIndex).SubGroup(v_SubLevelIndex).Span > 0 Then
                            v_Header(v_LevelIndex).SubGroup(v_SubLevelIndex).Calculate_NbLines(p_Graphics, m_Level(v_LevelIndex).Style.Font)
                        End If
                    Next
                Next
            Else
                For Each v_Header As VSCubeHeader In m_HeaderList
                    If v_Header.Visible AndAlso v_Header(v_LevelIndex).Span > 0 Then
                        v_Header(v_LevelIndex).Calculate_NbLines(p_Graphics, m_Level(v_LevelIndex).Style.Font)
                    End If
                Next
            End If
        Next

        For v_LevelIndex As Integer = FirstLevelndex To 2
            If m_Level(v_LevelIndex).NbSubLevels > 0 Then
                For v_SubLevelIndex As Integer = 0 To m_Level(v_LevelIndex).NbSubLevels - 1
                    For Each v_Header As VSCubeHeader In m_HeaderList
                        If v_Header.Visible Then
                            ' Aggregation runs for every visible header, including those that
                            ' continue a merged cell.
                            v_Header(v_LevelIndex).SubGroup(v_SubLevelIndex).Calculate_NbLines_Level_SubGroup()
                        End If
                    Next

                    ' The level total is the sum of its sublevels' line counts and builds on the
                    ' value ComputeColumnWidths reset to 0.
                    m_Level(v_LevelIndex).NbLines += m_Level(v_LevelIndex).SubLevel(v_SubLevelIndex).NbLines
                Next
            Else
                For Each v_Header As VSCubeHeader In m_HeaderList
                    If v_Header.Visible Then
                        v_Header(v_LevelIndex).Calculate_NbLines_Level_Group()
                    End If
                Next
            End If
        Next

        For v_LevelIndex As Integer = FirstLevelndex To 2
            m_Level(v_LevelIndex).ComputeLayoutHeights()
        Next

    End Sub

#Region "Méthodes de tri"
    ''' <summary>
    ''' Initialisation des données relatives au tri.
    ''' </summary>
    Public Sub Init_SortArrows()
        ' Only column headers carry sort arrows; headers without a last box are skipped.
        If m_Dimension = Common.eCubeDimension.Column Then
            For v_r As Integer = 0 To m_HeaderList.Count - 1
                'Si la flèche est désactivée, ne pas changer les données...
                If m_HeaderList(v_r).LastBox Is Nothing Then Continue For
                m_HeaderList(v_r).LastBox.Init_SortArrows()
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' True as soon as any level asks for top rows; an empty level array gives False.
    ''' </summary>
    Public Function ExistTopRows() As Boolean
        Dim v_c As Integer = m_Level.GetUpperBound(0)

        For v_i As Integer = 0 To v_c
            If m_Level(v_i).TopRows > 0 Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the visible headers that apply to each measure key, skipping calc headers hidden
    ''' from graphs. Because it loops once per key, a header that passes for several keys appears
    ''' once for each of them. Example: two measures on the other dimension make a plain header
    ''' appear twice.
    ''' </summary>
    Public Function GetHeaderList(ByVal p_LevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_IgnorerAutres As Boolean) As List(Of VSCubeHeader)

        Dim v_LastDrawedLine As Integer
        Dim v_SearchOneSameKey As Boolean = False
        Dim v_Keys As Dictionary(Of String, String)
        Dim v_HeaderList As New List(Of VSCubeHeader)

        If p_LevelIndex < FirstLevelndex OrElse p_LevelIndex > m_Level.GetUpperBound(0) Then
            MsgBox(StringCipher.Decode("", 60031) & p_LevelIndex)
            Return v_HeaderList
        End If

        ' -1 matches no list index, so ignoring Others removes the Other row's exemption from the
        ' filters below.
        If p_IgnorerAutres Then
            v_LastDrawedLine = -1
        Else
            v_LastDrawedLine = m_OtherRowIndex
        End If

        v_Keys = BuildMeasureLabelMap(p_LevelIndex, p_MeasureList)

        ' Same isolated-measures condition as GetLabelList; in that case only level-calc report
        ' totals of the matching measure are kept.
        If p_LevelIndex = 2 AndAlso m_NbLevels > 1 Then
            If m_Level(2).IsMeasure Then
                If Exists_Several_Keys_OnLevel(1) Then
                    v_SearchOneSameKey = True
                End If
            End If
        End If

        For v_r As Integer = 0 To m_HeaderList.Count - 1
            With m_HeaderList(v_r)
                If Not .Visible Then Continue For
                If .IsCalc AndAlso Not .Calc.IsVisibleInGraph Then Continue For

                For Each v_Key As KeyValuePair(Of String, String) In v_Keys
                    If v_SearchOneSameKey Then
                        If .IsLevelCalc Then
                            If .Calc.IsReportTotal Then
                                If .MeasureCubeName = v_Key.Key Then
                                    v_HeaderList.Add(m_HeaderList(v_r))
                                End If
                            End If
                        End If
                    ElseIf v_Key.Value.Length = 0 Then
                        If Not .IsLevelCalc OrElse v_r = v_LastDrawedLine Then
                            If m_Cube.MeasureDimension <> m_Dimension OrElse .MeasureCubeName = v_Key.Key Then
                                v_HeaderList.Add(m_HeaderList(v_r))
                            End If
                        End If
                    Else
                        ' A non-empty total code occurs only below the last level, because
                        ' GetMeasureExpression returns an empty code for the last level, so
                        ' p_LevelIndex + 1 stays within the three groups. Headers under that
                        ' total, plus the Other row, are kept.
                        If .Group(p_LevelIndex + 1).Key.Code = v_Key.Value OrElse v_r = v_LastDrawedLine Then
                            If m_Cube.MeasureDimension <> m_Dimension OrElse .MeasureCubeName = v_Key.Key Then
                                v_HeaderList.Add(m_HeaderList(v_r))
                            End If
                        End If
                    End If
                Next
            End With
        Next

        Return v_HeaderList
    End Function

#Region "Export des données"

    ''' <summary>
    ''' Retourne la liste des libellés en tableau double entrée pour l'affichage "Liste"
    ''' </summary>
    ''' <remarks>Utilise les Textes des objets VSCubeHeaderGroup et SubGroup</remarks>
    Public Function GetExportList(ByVal p_flag_repeter_libelle As Boolean) As String(,)

        ' Builds one row per level or sublevel and one column per visible header, in list order. A
        ' cell gets its text when labels are repeated or when it starts a merge; otherwise it is
        ' empty. Example: level-0 spans 2, 0, 1 over "X", "X", "Y" export "X", "", "Y" without
        ' repeat. The array is sized from m_VisibleCount, so that count must match the visible
        ' headers.
        Dim v_LineIndex As Integer = -1
        Dim v_ColumnIndex As Integer
        Dim v_Export(,) As String

        v_ColumnIndex = -1

        Dim v_Title As String = CStr(IIf(m_Dimension = Common.eCubeDimension.Row, StringCipher.Decode("", 61324), StringCipher.Decode("", 57403)))

        'Affectation d'un Tableau Double Dimension
        v_Export = New String(NbLevels_AndSubLevels - 1, m_VisibleCount - 1) {}

        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then Continue For

            v_LineIndex = -1
            v_ColumnIndex += 1

            For v_Levelindex As Integer = FirstLevelndex To 2
                If m_Level(v_Levelindex).NbSubLevels > 0 Then
                    For v_SubLevelIndex As Integer = 0 To m_Level(v_Levelindex).NbSubLevels - 1
                        v_LineIndex += 1

                        If p_flag_repeter_libelle OrElse m_HeaderList(v_HeaderIndex).Group(v_Levelindex).SubGroup(v_SubLevelIndex).Span > 0 Then
                            v_Export(v_LineIndex, v_ColumnIndex) = m_HeaderList(v_HeaderIndex).Group(v_Levelindex).SubGroup(v_SubLevelIndex).Text
                        Else
                            v_Export(v_LineIndex, v_ColumnIndex) = ""
                        End If
                    Next
                Else
                    v_LineIndex += 1

                    If p_flag_repeter_libelle OrElse m_HeaderList(v_HeaderIndex).Group(v_Levelindex).Span > 0 Then
                        v_Export(v_LineIndex, v_ColumnIndex) = m_HeaderList(v_HeaderIndex).Group(v_Levelindex).Text
                    Else
                        v_Export(v_LineIndex, v_ColumnIndex) = ""
                    End If

                    ' On plain levels, this particular text is blanked as well; sublevel texts are
                    ' not checked.
                    If v_Export(v_LineIndex, v_ColumnIndex) = StringCipher.Decode("", 60747) Then
                        v_Export(v_LineIndex, v_ColumnIndex) = ""
                    End If
                End If
            Next
        Next

        Return v_Export
    End Function

    ''' <summary>
    ''' Retourne les couleurs des différents libellés chargés pour l'Export
    ''' </summary>
    Public Function GetExportColors() As Color(,)
        ' Each row holds the back colour in column 0 and the fore colour in column 1. The first
        ' rows, one per label line of the opposite axis, are white on black, and visible headers
        ' follow in order. Example: an opposite axis with 2 label lines and 3 visible headers
        ' gives 5 rows, with the second visible header at row 3.
        Dim v_VisibleIndex As Integer = -1
        Dim v_HeaderWidth As Integer
        Dim v_Colors(,) As Color

        If m_Dimension = Common.eCubeDimension.Row Then
            v_HeaderWidth = m_Cube.ColumnAxis.NbLevels_AndSubLevels
        Else
            v_HeaderWidth = m_Cube.RowAxis.NbLevels_AndSubLevels
        End If

        v_Colors = New Color(m_VisibleCount + v_HeaderWidth - 1, 1) {}

        For v_LineIndex As Integer = 0 To v_HeaderWidth - 1
            v_Colors(v_LineIndex, 0) = Color.White
            v_Colors(v_LineIndex, 1) = Color.Black
        Next

        v_VisibleIndex = -1

        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then Continue For

            v_VisibleIndex += 1

            ' A header without a style falls back to the same white and black as the leading rows.
            If m_HeaderList(v_HeaderIndex).Style Is Nothing Then
                v_Colors(v_VisibleIndex + v_HeaderWidth, 0) = Color.White
                v_Colors(v_VisibleIndex + v_HeaderWidth, 1) = Color.Black
            Else
                v_Colors(v_VisibleIndex + v_HeaderWidth, 0) = m_HeaderList(v_HeaderIndex).Style.BackColor
                v_Colors(v_VisibleIndex + v_HeaderWidth, 1) = m_HeaderList(v_HeaderIndex).Style.ForeColor
            End If
        Next

        Return v_Colors
    End Function

#End Region

#Region "Méthodes de fusion des entêtes"

    ''' <summary>
    ''' Réinitialise les fusions des entêtes masquées
    ''' </summary>
    Friend Sub ResetSpans()
        ' For each hidden header, its share of the level-0 and level-1 merged cells (only for
        ' levels in use) is handed back or passed on, and then every group's spans are zeroed, so
        ' it occupies no cell.
        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then
                If m_NbLevels = 3 Then
                    TransferHiddenSpan(v_HeaderIndex, 0)
                End If

                If m_NbLevels >= 2 Then
                    TransferHiddenSpan(v_HeaderIndex, 1)
                End If

                For Each v_Group As VSCubeHeaderGroup In m_HeaderList(v_HeaderIndex).Group
                    v_Group.Span = 0
                    v_Group.Span_AcrossLevels = 0
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' If the hidden header lies inside another header's cell, that cell loses one header. If it
    ''' starts a cell covering several headers, the next header takes the cell over, one shorter.
    ''' Example: header 4 with Span 3 hidden gives header 5 Span 2. ResetSpans walks forward, so a
    ''' span passed to another hidden header is passed on again.
    ''' </summary>
    Private Sub TransferHiddenSpan(ByVal p_HeaderIndex As Integer, ByVal p_LevelIndex As Integer)
        If m_HeaderList(p_HeaderIndex).Group(p_LevelIndex).Span = 0 Then
            Dim v_FirstHeader As VSCubeHeader = m_HeaderList(p_HeaderIndex).GetFirstHeaderOfBox(p_LevelIndex)

            If v_FirstHeader IsNot Nothing Then
                v_FirstHeader.Group(p_LevelIndex).Span -= 1
            End If
        ElseIf m_HeaderList(p_HeaderIndex).Group(p_LevelIndex).Span > 1 Then
            m_HeaderList(p_HeaderIndex + 1).Group(p_LevelIndex).Span = m_HeaderList(p_HeaderIndex).Group(p_LevelIndex).Span - 1
        End If
    End Sub

    ''' <summary>
    ''' Découpe les libellés des niveaux non mesures
    ''' </summary>
    Friend Sub ApplySplitLevels()
        ' With one level there is nothing to split; with two only level 1 is examined, with three
        ' levels 0 and 1, and measure levels are skipped.
        If m_NbLevels = 1 Then Exit Sub

        For v_LevelIndex As Integer = FirstLevelndex To 1
            If Not m_Level(v_LevelIndex).IsMeasure Then
                SplitLevel(v_LevelIndex)
            End If
        Next
    End Sub

    ''' <summary>
    ''' For cells covering several levels, it compares the label segment belonging to this level
    ''' across consecutive visible headers. Equal segments merge into the first header's cell, and
    ''' MarkSplitGroup turns the next level into a separate cell. Example: segments [A, B] and [A,
    ''' C] at level 0 merge both headers under A. It returns True if any merge happened.
    ''' </summary>
    Private Function SplitLevel(ByVal p_LevelIndex As Integer) As Boolean
        Dim v_Segments() As String = Nothing
        Dim v_Merged As Boolean = False
        Dim v_StartHeader As VSCubeHeader = Nothing
        Dim v_StartSplitIndex As Integer = -1
        Dim v_SegmentIndex As Integer = -1
        Dim v_Result As Boolean = False
        Dim v_SegmentText As String = ""
        Dim v_WithDisplay As Boolean = False
        Dim v_SplitIndex As Integer = -1
        Dim v_Header As VSCubeHeader

        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then Continue For

            ' A one-level cell, or a hidden-span cell with 0, closes the current run.
            If m_HeaderList(v_HeaderIndex).Group(p_LevelIndex).Span_AcrossLevels <= 1 Then
                If v_Merged Then
                    MarkSplitGroup(v_StartHeader.Group, p_LevelIndex, v_StartSplitIndex)
                End If

                v_SegmentText = ""
                v_StartHeader = Nothing
                v_StartSplitIndex = -1
                v_Merged = False
                Continue For
            End If

            v_Header = m_HeaderList(v_HeaderIndex)

            ' SplitLevelIndex names the level whose key the segments come from, so a cell already
            ' split from a higher level keeps reading that key and takes segment p_LevelIndex -
            ' v_SplitIndex.
            If v_Header.Group(p_LevelIndex).SplitLevelIndex > -1 Then
                v_SplitIndex = v_Header.Group(p_LevelIndex).SplitLevelIndex
            Else
                v_SplitIndex = p_LevelIndex
            End If

            ' Display text is used in the segments only for non-calc headers on a level that has a
            ' display field.
            v_WithDisplay = Not v_Header.IsCalc AndAlso m_Level(p_LevelIndex).DisplayFieldName.Length > 0
            v_Segments = v_Header.Group(v_SplitIndex).Key.GetLabelSegmentTab(m_Level(v_SplitIndex).TitleDisplay, v_WithDisplay)
            v_SegmentIndex = p_LevelIndex - v_SplitIndex

            ' Labels with fewer than two segments, or without a segment for this level, close the
            ' run and are left unsplit.
            If v_Segments.Length < 2 OrElse v_SegmentIndex > v_Segments.Length - 1 Then
                If v_Merged Then
                    MarkSplitGroup(v_StartHeader.Group, p_LevelIndex, v_StartSplitIndex)
                End If

                v_SegmentText = ""
                v_StartHeader = Nothing
                v_StartSplitIndex = -1
                v_Merged = False
                Continue For
            End If

            ' A new segment value closes the pending run and starts a new one here. A run start
            ' without followers is never marked, so a lone header keeps spanning its levels.
            If v_SegmentText <> v_Segments(v_SegmentIndex) Then
                If v_Merged Then
                    MarkSplitGroup(v_StartHeader.Group, p_LevelIndex, v_StartSplitIndex)
                End If

                v_SegmentText = v_Segments(v_SegmentIndex)
                v_StartHeader = m_HeaderList(v_HeaderIndex)
                v_StartSplitIndex = v_SplitIndex
                v_Merged = False
            Else
                ' Follower: its own cell disappears, the run's first cell grows by one, and its
                ' next level becomes a separate cell right away.
                v_Header.Group(p_LevelIndex).Span = 0
                v_StartHeader.Group(p_LevelIndex).Span += 1
                MarkSplitGroup(v_Header.Group, p_LevelIndex, v_SplitIndex)
                v_Merged = True
                v_Result = True
            End If
        Next

        ' Closes a run that reaches the end of the list.
        If v_Merged Then
            MarkSplitGroup(v_StartHeader.Group, p_LevelIndex, v_StartSplitIndex)
        End If

        Return v_Result
    End Function

    ''' <summary>
    ''' The next level becomes a one-header cell covering the remaining levels, and the current cell
    ''' shrinks to one level, or to 0 if it is merged into another. Example: Span_AcrossLevels 3 at
    ''' level 0 gives level 1 a value of 2 and level 0 a value of 1. The current SplitLevelIndex is
    ''' kept once set, while the next one is always overwritten.
    ''' </summary>
    Private Sub MarkSplitGroup(ByVal p_Groups As List(Of VSCubeHeaderGroup), ByVal p_LevelIndex As Integer, ByVal p_SplitIndex As Integer)
        p_Groups(p_LevelIndex + 1).Span = 1
        p_Groups(p_LevelIndex + 1).Span_AcrossLevels = p_Groups(p_LevelIndex).Span_AcrossLevels - 1

        If p_Groups(p_LevelIndex).Span = 0 Then
            p_Groups(p_LevelIndex).Span_AcrossLevels = 0
        Else
            p_Groups(p_LevelIndex).Span_AcrossLevels = 1
        End If

        If p_Groups(p_LevelIndex).SplitLevelIndex = -1 Then
            p_Groups(p_LevelIndex).SplitLevelIndex = p_SplitIndex
        End If

        p_Groups(p_LevelIndex + 1).SplitLevelIndex = p_SplitIndex
    End Sub

    ''' <summary>
    ''' Crée les sous-niveaux du niveau des mesures
    ''' </summary>
    Friend Sub CreateSubLevels()
        ' Applies only when level 2 holds the measures. It joins leading text segments, creates
        ' the subgroups, then merges sublevels 0, 1 and so on while CanMergeSubLevel finds a
        ' merge, and stops at the first sublevel without one. NbSubLevels is 1 plus the number of
        ' merged sublevels.
        Dim v_Changed As Boolean
        Dim v_NbSubLevels As Integer = 1
        Dim v_LevelIndex As Integer = 2
        Dim v_SubLevelCount As Integer

        If Not m_Level(v_LevelIndex).IsMeasure Then Exit Sub

        ' The count is read before CreateSubGroups runs and limits how many sublevels can be
        ' merged.
        v_SubLevelCount = m_Level(v_LevelIndex).SubLevel.Count

        v_Changed = True
        ' Each round first checks without changing anything and pastes only if the check found a
        ' run; the loop ends once a check pass reports none.
        While v_Changed
            v_Changed = MergeSegments(True)

            If v_Changed Then
                MergeSegments(False)
            End If
        End While

        For Each v_Header As VSCubeHeader In m_HeaderList
            v_Header.Group(v_LevelIndex).CreateSubGroups()
        Next

        For v_SubLevelIndex As Integer = 0 To v_SubLevelCount - 2
            If Not CanMergeSubLevel(v_SubLevelIndex) Then Exit For

            MergeSubLevel(v_SubLevelIndex)
            v_NbSubLevels += 1
        Next

        m_Level(v_LevelIndex).NbSubLevels = v_NbSubLevels

        ' Cells that reached the last original sublevel are shortened to end at the last kept one.
        ' Example: 3 sublevels with only sublevel 0 merged gives 2; a cell at sublevel 0 spanning
        ' 3 becomes 2, and one at sublevel 1 spanning 2 becomes 1.
        If v_NbSubLevels < v_SubLevelCount Then
            For Each v_Header As VSCubeHeader In m_HeaderList
                If v_Header.Visible Then
                    For v_SubLevelIndex As Integer = 0 To v_NbSubLevels - 1
                        If v_Header.Group(v_LevelIndex).SubGroup(v_SubLevelIndex).Span_AcrossLevels = v_SubLevelCount - v_SubLevelIndex Then
                            v_Header.Group(v_LevelIndex).SubGroup(v_SubLevelIndex).Span_AcrossLevels = v_NbSubLevels - v_SubLevelIndex
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks visible headers at level 2 and tracks runs of consecutive headers with the same parent
    ''' text and the same first two segments; each closed run is pasted, or only reported when
    ''' p_CheckOnly is set. It returns True if any closed run held at least one header.
    ''' </summary>
    Private Function MergeSegments(ByVal p_CheckOnly As Boolean) As Boolean
        Dim v_PreviousParentText As String = ""
        Dim v_FirstSegment As String = ""
        Dim v_SecondSegment As String = ""
        ' Acts as a no-run marker: every header index is below it, so PasteSegments returns False
        ' for it.
        Dim v_StartIndex As Integer = 2147483646
        Dim v_LevelIndex As Integer = 2
        Dim v_Found As Boolean = False
        ' Declared outside the For so that after a full pass it equals m_HeaderList.Count, which
        ' lets the final PasteSegments close a run reaching the last header.
        Dim v_HeaderIndex As Integer
        Dim v_ParentText As String = ""
        Dim v_Segments() As String

        For v_HeaderIndex = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then Continue For

            If m_NbLevels >= 2 Then
                v_ParentText = m_HeaderList(v_HeaderIndex).Group(v_LevelIndex - 1).Key.Text
            Else
                v_ParentText = ""
            End If

            v_Segments = m_HeaderList(v_HeaderIndex).Group(v_LevelIndex).Key.GetTextSegments()

            ' A label without two segments closes the current run and resets tracking, but records
            ' its parent text.
            If v_Segments.Length < 2 Then
                If PasteSegments(v_LevelIndex, v_StartIndex, v_HeaderIndex, p_CheckOnly) Then
                    v_Found = True
                End If

                v_PreviousParentText = v_ParentText
                v_FirstSegment = ""
                v_SecondSegment = ""
                v_StartIndex = 2147483646
            ElseIf v_FirstSegment = v_Segments(0) AndAlso v_PreviousParentText = v_ParentText Then
                ' A different second segment inside a run abandons the whole pass and returns
                ' False, even if earlier runs were reported; in pasting mode those earlier runs
                ' have already been pasted.
                If v_SecondSegment <> v_Segments(1) Then
                    v_SecondSegment = v_Segments(1)
                    v_StartIndex = 2147483646
                    v_Found = False
                    Exit For
                End If
            Else
                If PasteSegments(v_LevelIndex, v_StartIndex, v_HeaderIndex, p_CheckOnly) Then
                    v_Found = True
                End If

                v_PreviousParentText = v_ParentText
                v_FirstSegment = v_Segments(0)
                v_SecondSegment = v_Segments(1)
                v_StartIndex = v_HeaderIndex
            End If
        Next

        If PasteSegments(v_LevelIndex, v_StartIndex, v_HeaderIndex, p_CheckOnly) Then
            v_Found = True
        End If

        Return v_Found
    End Function

    ''' <summary>
    ''' The range is end-exclusive and index-based, so hidden headers lying inside it are pasted
    ''' too; in check mode it only reports whether the range is non-empty.
    ''' </summary>
    Private Function PasteSegments(ByVal p_LevelIndex As Integer, ByVal p_StartIndex As Integer, ByVal p_EndIndex As Integer, ByVal p_CheckOnly As Boolean) As Boolean
        If p_EndIndex <= p_StartIndex Then Return False

        If Not p_CheckOnly Then
            For v_i As Integer = p_StartIndex To p_EndIndex - 1
                m_HeaderList(v_i).Group(p_LevelIndex).Key.Paste2FirstSegments()
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same walk and test as MergeSubLevel but changes nothing and stops at the first
    ''' header that would merge with its predecessor. At a sublevel above 0, a merge also needs the
    ''' header's previous-sublevel cell to be merged away (Span 0).
    ''' </summary>
    Private Function CanMergeSubLevel(ByVal p_SubLevelIndex As Integer) As Boolean
        Dim v_LevelIndex As Integer = 2
        Dim v_Labels() As String = {"", ""}
        Dim v_PreviousLabels() As String = {"", ""}
        Dim v_PreviousSegment As String = ""
        Dim v_SplitIndex As Integer = -1
        Dim v_SegmentIndex As Integer = -1
        Dim v_Found As Boolean = False
        Dim v_WithDisplay As Boolean
        Dim v_Group As VSCubeHeaderGroup
        Dim v_SubGroup As VSCubeHeaderGroup
        Dim v_Segments() As String

        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then Continue For

            v_WithDisplay = Not m_HeaderList(v_HeaderIndex).IsCalc AndAlso m_Level(v_LevelIndex).DisplayFieldName.Length > 0

            If m_NbLevels = 3 Then
                v_Labels(0) = m_HeaderList(v_HeaderIndex).Group(0).Key.GetLabel(m_Level(0).TitleDisplay, v_WithDisplay, StringCipher.Decode("", 58162))
            Else
                v_Labels(0) = ""
            End If

            If m_NbLevels >= 2 Then
                v_Labels(1) = m_HeaderList(v_HeaderIndex).Group(1).Key.GetLabel(m_Level(1).TitleDisplay, v_WithDisplay, StringCipher.Decode("", 58162))
            Else
                v_Labels(1) = ""
            End If

            v_Group = m_HeaderList(v_HeaderIndex).Group(v_LevelIndex)
            v_SubGroup = v_Group.SubGroup(p_SubLevelIndex)

            ' Only sublevel cells covering exactly one header can merge; any other cell resets the
            ' comparison.
            If v_SubGroup.Span <> 1 Then
                v_PreviousLabels = CType(v_Labels.Clone(), String())
                v_PreviousSegment = ""
                Continue For
            End If

            If v_SubGroup.SplitLevelIndex > -1 Then
                v_SplitIndex = v_SubGroup.SplitLevelIndex
            Else
                v_SplitIndex = p_SubLevelIndex
            End If

            ' Segments come from the subgroup named by SplitLevelIndex and never include display
            ' text; a missing segment here stops the run instead of comparing as empty.
            v_Segments = v_Group.SubGroup(v_SplitIndex).Key.GetLabelSegmentTab(m_Level(v_LevelIndex).TitleDisplay, False)
            v_SegmentIndex = p_SubLevelIndex - v_SplitIndex

            If v_Segments.Length < 2 OrElse v_SegmentIndex > v_Segments.Length - 1 Then
                v_PreviousLabels = CType(v_Labels.Clone(), String())
                v_PreviousSegment = ""
                Continue For
            End If

            If v_PreviousLabels(0) <> v_Labels(0) OrElse v_PreviousLabels(1) <> v_Labels(1) OrElse _
                v_PreviousSegment <> v_Segments(v_SegmentIndex) OrElse _
                (p_SubLevelIndex > 0 AndAlso v_Group.SubGroup(p_SubLevelIndex - 1).Span > 0) Then
                v_PreviousLabels = CType(v_Labels.Clone(), String())
                v_PreviousSegment = v_Segments(v_SegmentIndex)
            Else
                v_Found = True
                Exit For
            End If
        Next

        Return v_Found
    End Function

    ''' <summary>
    ''' Performs the merges that CanMergeSubLevel detects: followers lose their cell, the run's
    ''' first cell grows, and MarkSplitGroup splits the next sublevel off. Unlike SplitLevel, every
    ''' run start is marked when its run closes, even one without followers.
    ''' </summary>
    Private Sub MergeSubLevel(ByVal p_SubLevelIndex As Integer)
        Dim v_LevelIndex As Integer = 2
        Dim v_Labels() As String = {"", ""}
        Dim v_PreviousLabels() As String = {"", ""}
        Dim v_PreviousSegment As String = ""
        Dim v_StartGroup As VSCubeHeaderGroup = Nothing
        Dim v_SplitIndex As Integer = -1
        Dim v_StartSplitIndex As Integer = -1
        Dim v_SegmentIndex As Integer = -1
        Dim v_WithDisplay As Boolean
        Dim v_Group As VSCubeHeaderGroup
        Dim v_SubGroup As VSCubeHeaderGroup
        Dim v_Segments() As String
        Dim v_OldLength As Integer

        For v_HeaderIndex As Integer = 0 To m_HeaderList.Count - 1
            If Not m_HeaderList(v_HeaderIndex).Visible Then Continue For

            v_WithDisplay = Not m_HeaderList(v_HeaderIndex).IsCalc AndAlso m_Level(v_LevelIndex).DisplayFieldName.Length > 0

            If m_NbLevels = 3 Then
                v_Labels(0) = m_HeaderList(v_HeaderIndex).Group(0).Key.GetLabel(m_Level(0).TitleDisplay, v_WithDisplay, StringCipher.Decode("", 60445))
            Else
                v_Labels(0) = ""
            End If

            If m_NbLevels >= 2 Then
                v_Labels(1) = m_HeaderList(v_HeaderIndex).Group(1).Key.GetLabel(m_Level(1).TitleDisplay, v_WithDisplay, StringCipher.Decode("", 60445))
            Else
                v_Labels(1) = ""
            End If

            v_Group = m_HeaderList(v_HeaderIndex).Group(v_LevelIndex)
            v_SubGroup = v_Group.SubGroup(p_SubLevelIndex)

            If v_SubGroup.Span <> 1 Then
                If v_StartGroup IsNot Nothing Then
                    MarkSplitGroup(v_StartGroup.SubGroup, p_SubLevelIndex, v_StartSplitIndex)
                End If

                v_PreviousLabels = CType(v_Labels.Clone(), String())
                v_PreviousSegment = ""
                v_StartGroup = Nothing
                v_StartSplitIndex = -1
                Continue For
            End If

            If v_SubGroup.SplitLevelIndex > -1 Then
                v_SplitIndex = v_SubGroup.SplitLevelIndex
            Else
                v_SplitIndex = p_SubLevelIndex
            End If

            v_Segments = v_Group.SubGroup(v_SplitIndex).Key.GetLabelSegmentTab(m_Level(v_LevelIndex).TitleDisplay, False)
            v_SegmentIndex = p_SubLevelIndex - v_SplitIndex

            ' Pads missing segments with empty text, so a header without a segment for this
            ' sublevel compares as empty instead of closing the run.
            If v_SegmentIndex > v_Segments.Length - 1 Then
                v_OldLength = v_Segments.Length
                ReDim Preserve v_Segments(v_SegmentIndex)

                For v_i As Integer = v_OldLength To v_SegmentIndex
                    v_Segments(v_i) = ""
                Next
            End If

            If v_PreviousLabels(0) <> v_Labels(0) OrElse v_PreviousLabels(1) <> v_Labels(1) OrElse _
                v_PreviousSegment <> v_Segments(v_SegmentIndex) OrElse _
                (p_SubLevelIndex > 0 AndAlso v_Group.SubGroup(p_SubLevelIndex - 1).Span > 0) Then

                If v_StartGroup IsNot Nothing Then
                    MarkSplitGroup(v_StartGroup.SubGroup, p_SubLevelIndex, v_StartSplitIndex)
                End If

                v_PreviousLabels = CType(v_Labels.Clone(), String())
                v_PreviousSegment = v_Segments(v_SegmentIndex)
                v_StartGroup = v_Group
                v_StartSplitIndex = v_SplitIndex
            Else
                v_SubGroup.Span = 0
                v_StartGroup.SubGroup(p_SubLevelIndex).Span += 1
                MarkSplitGroup(v_Group.SubGroup, p_SubLevelIndex, v_SplitIndex)
            End If
        Next

        If v_StartGroup IsNot Nothing Then
            MarkSplitGroup(v_StartGroup.SubGroup, p_SubLevelIndex, v_StartSplitIndex)
        End If
    End Sub

#End Region

#Region "Ajout des combinaisons de clés obligatoires"

    ''' <summary>
    ''' Ajoute à la table du cube les lignes correspondant aux clés obligatoires des niveaux
    ''' </summary>
    Friend Sub BuildRequiredKeyRows()
        ' Adds rows to the cube table only when at least one level has required keys and the table
        ' already holds rows. Levels with required keys use those keys; the others use
        ' GetLevelKeys. With three levels and a single required level, existing key pairs of the
        ' other two levels are crossed with the required keys.
        Dim v_LevelCount As Integer = 0

        ' With no level there is no field to fill, so the method shows a message and returns.
        If m_NbLevels = 0 Then
            MsgBox(StringCipher.Decode("", 60931))
            Exit Sub
        End If

        For v_i As Integer = 0 To m_Level.GetUpperBound(0)
            If m_Level(v_i).RequiredKeys.Count > 0 Then
                v_LevelCount += 1
            End If
        Next

        If v_LevelCount = 0 Then Exit Sub
        If m_Cube.CubeTable.Rows.Count = 0 Then Exit Sub

        ' With several required levels on a three-level axis, the outer loop runs over level 0's
        ' required keys if it has any, otherwise over its keys from GetLevelKeys.
        If m_NbLevels = 3 Then
            If v_LevelCount = 1 Then
                AddRowsFromSingleRequiredLevel()
            ElseIf m_Level(0).RequiredKeys.Count <> 0 Then
                AddRowsFromRequiredLevel0Keys()
            Else
                AddRowsFromLevel0Keys()
            End If
        ElseIf m_NbLevels = 2 Then
            If m_Level(1).RequiredKeys.Count <> 0 Then
                ' With fewer than three levels, empty keys stand in for the unused groups;
                ' AddRequiredRow writes fields only for levels in use.
                AddRowsFromRequiredLevel1Keys(New VSCubeKey)
            Else
                AddRowsFromLevel1Keys(New VSCubeKey)
            End If
        Else
            AddRowsFromRequiredLevel2Keys(New VSCubeKey, New VSCubeKey)
        End If
    End Sub

    ''' <summary>
    ''' For each level-0 key from GetLevelKeys, it expands level 1 from its required keys or from
    ''' its own level keys.
    ''' </summary>
    Private Sub AddRowsFromLevel0Keys()
        Dim v_Keys As ArrayList = GetLevelKeys(0)

        If m_Level(1).RequiredKeys.Count = 0 Then
            For v_i As Integer = 0 To v_Keys.Count - 1
                AddRowsFromLevel1Keys(CType(v_Keys(v_i), VSCubeKey))
            Next
        Else
            For v_i As Integer = 0 To v_Keys.Count - 1
                AddRowsFromRequiredLevel1Keys(CType(v_Keys(v_i), VSCubeKey))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works on a Clone of each required key instead of the stored instance.
    ''' </summary>
    Private Sub AddRowsFromRequiredLevel0Keys()
        Dim v_Key As New VSCubeKey

        If m_Level(1).RequiredKeys.Count = 0 Then
            For v_i As Integer = 0 To m_Level(0).RequiredKeys.Count - 1
                v_Key = CType(m_Level(0).RequiredKeys(v_i).Clone(), VSCubeKey)
                AddRowsFromLevel1Keys(v_Key)
            Next
        Else
            For v_i As Integer = 0 To m_Level(0).RequiredKeys.Count - 1
                v_Key = CType(m_Level(0).RequiredKeys(v_i).Clone(), VSCubeKey)
                AddRowsFromRequiredLevel1Keys(v_Key)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Expands level 1 from GetLevelKeys under the given level-0 key, then level 2 from its
    ''' required or level keys.
    ''' </summary>
    Private Sub AddRowsFromLevel1Keys(ByVal p_Key0 As VSCubeKey)
        Dim v_Keys As ArrayList = GetLevelKeys(1)

        If m_Level(2).RequiredKeys.Count = 0 Then
            For v_i As Integer = 0 To v_Keys.Count - 1
                AddRowsFromLevel2Keys(p_Key0, CType(v_Keys(v_i), VSCubeKey))
            Next
        Else
            For v_i As Integer = 0 To v_Keys.Count - 1
                AddRowsFromRequiredLevel2Keys(p_Key0, CType(v_Keys(v_i), VSCubeKey))
            Next
        End If
    End Sub

    Private Sub AddRowsFromRequiredLevel1Keys(ByVal p_Key0 As VSCubeKey)
        Dim v_Key As VSCubeKey

        If m_Level(2).RequiredKeys.Count = 0 Then
            For v_i As Integer = 0 To m_Level(1).RequiredKeys.Count - 1
                v_Key = CType(m_Level(1).RequiredKeys(v_i).Clone(), VSCubeKey)
                AddRowsFromLevel2Keys(p_Key0, v_Key)
            Next
        Else
            For v_i As Integer = 0 To m_Level(1).RequiredKeys.Count - 1
                v_Key = CType(m_Level(1).RequiredKeys(v_i).Clone(), VSCubeKey)
                AddRowsFromRequiredLevel2Keys(p_Key0, v_Key)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds one candidate row for each level-2 key from GetLevelKeys under the two given keys.
    ''' </summary>
    Private Sub AddRowsFromLevel2Keys(ByVal p_Key0 As VSCubeKey, ByVal p_Key1 As VSCubeKey)
        Dim v_Keys As ArrayList = GetLevelKeys(2)

        For v_i As Integer = 0 To v_Keys.Count - 1
            AddRequiredRow(p_Key0, p_Key1, CType(v_Keys(v_i), VSCubeKey))
        Next
    End Sub

    ''' <summary>
    ''' Crosses each existing key pair of the two non-required levels with every required key.
    ''' Example: 2 pairs and 3 required keys give up to 6 rows, filtered by IsValidCombination.
    ''' </summary>
    Private Sub AddRowsFromSingleRequiredLevel()
        Dim v_Key As VSCubeKey
        Dim v_KeyPairs As New ArrayList

        If m_Level(0).RequiredKeys.Count > 0 Then
            v_KeyPairs = GetLevelKeyPairs(1, 2)

            ' Each pair is a two-key array, ordered like the two level indices passed to
            ' GetLevelKeyPairs.
            For Each v_Pair As VSCubeKey() In v_KeyPairs
                For v_i As Integer = 0 To m_Level(0).RequiredKeys.Count - 1
                    v_Key = CType(m_Level(0).RequiredKeys(v_i).Clone(), VSCubeKey)
                    AddRequiredRow(v_Key, v_Pair(0), v_Pair(1))
                Next
            Next
        ElseIf m_Level(1).RequiredKeys.Count > 0 Then
            v_KeyPairs = GetLevelKeyPairs(0, 2)

            For Each v_Pair As VSCubeKey() In v_KeyPairs
                For v_i As Integer = 0 To m_Level(1).RequiredKeys.Count - 1
                    v_Key = CType(m_Level(1).RequiredKeys(v_i).Clone(), VSCubeKey)
                    AddRequiredRow(v_Pair(0), v_Key, v_Pair(1))
                Next
            Next
        ElseIf m_Level(2).RequiredKeys.Count > 0 Then
            v_KeyPairs = GetLevelKeyPairs(0, 1)

            For Each v_Pair As VSCubeKey() In v_KeyPairs
                For v_i As Integer = 0 To m_Level(2).RequiredKeys.Count - 1
                    v_Key = CType(m_Level(2).RequiredKeys(v_i).Clone(), VSCubeKey)
                    AddRequiredRow(v_Pair(0), v_Pair(1), v_Key)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The row is created before the check, but an invalid combination returns before Rows.Add, so
    ''' that row is never attached to the table.
    ''' </summary>
    Private Sub AddRequiredRow(ByVal p_Key0 As VSCubeKey, ByVal p_Key1 As VSCubeKey, ByVal p_Key2 As VSCubeKey)
        Dim v_Row As DataRow = m_Cube.CubeTable.NewRow()

        If Not IsValidCombination(p_Key0, p_Key1, p_Key2) Then Exit Sub

        If m_NbLevels = 3 Then
            v_Row(m_Level(0).FieldName) = p_Key0.Code

            If m_Level(0).DisplayFieldName.Length > 0 Then
                v_Row(m_Level(0).DisplayFieldName) = p_Key0.Text
            End If
        End If

        If m_NbLevels >= 2 Then
            v_Row(m_Level(1).FieldName) = p_Key1.Code

            If m_Level(1).DisplayFieldName.Length > 0 Then
                v_Row(m_Level(1).DisplayFieldName) = p_Key1.Text
            End If
        End If

        v_Row(m_Level(2).FieldName) = p_Key2.Code

        If m_Level(2).DisplayFieldName.Length > 0 Then
            v_Row(m_Level(2).DisplayFieldName) = p_Key2.Text
        End If

        ' Records which axis produced the row as the integer value of the dimension.
        v_Row(StringCipher.Decode("", 58209)) = CInt(m_Dimension)

        m_Cube.CubeTable.Rows.Add(v_Row)
    End Sub

    ''' <summary>
    ''' When two adjacent levels have field names with the two given prefixes, only the listed pairs
    ''' are accepted: each of four parent codes allows three child codes. Levels 1-2 are checked
    ''' first, then levels 0-1; any other layout accepts every combination.
    ''' </summary>
    Private Function IsValidCombination(ByVal p_Key0 As VSCubeKey, ByVal p_Key1 As VSCubeKey, ByVal p_Key2 As VSCubeKey) As Boolean
        Dim v_IsValid As Boolean = False

        If m_Level(1).FieldName.StartsWith(StringCipher.Decode("", 57888)) Then
            If m_Level(2).FieldName.StartsWith(StringCipher.Decode("", 60743)) Then
                Select Case p_Key1.Code
                    Case StringCipher.Decode("", 63345)
                        Select Case p_Key2.Code
                            Case StringCipher.Decode("", 57902), StringCipher.Decode("", 63194), StringCipher.Decode("", 59451)
                                v_IsValid = True
                        End Select
                    Case StringCipher.Decode("", 63012)
                        Select Case p_Key2.Code
                            Case StringCipher.Decode("", 63242), StringCipher.Decode("", 59816), StringCipher.Decode("", 61619)
                                v_IsValid = True
                        End Select
                    Case StringCipher.Decode("", 58783)
                        Select Case p_Key2.Code
                            Case StringCipher.Decode("", 57512), StringCipher.Decode("", 58692), StringCipher.Decode("", 61711)
                                v_IsValid = True
                        End Select
                    Case StringCipher.Decode("", 63683)
                        Select Case p_Key2.Code
                            Case StringCipher.Decode("", 57384), StringCipher.Decode("", 60024), StringCipher.Decode("", 59190)
                                v_IsValid = True
                        End Select
                End Select

                ' A match on levels 1 and 2 decides the result alone, so the level 0-1 check is
                ' skipped.
                Return v_IsValid
            End If
        End If

        If m_Level(0).FieldName.StartsWith(StringCipher.Decode("", 57888)) AndAlso m_Level(1).FieldName.StartsWith(StringCipher.Decode("", 60743)) Then
            Select Case p_Key0.Code
                Case StringCipher.Decode("", 63345)
                    Select Case p_Key1.Code
                        Case StringCipher.Decode("", 57902), StringCipher.Decode("", 63194), StringCipher.Decode("", 59451)
                            v_IsValid = True
                    End Select
                Case StringCipher.Decode("", 63012)
                    Select Case p_Key1.Code
                        Case StringCipher.Decode("", 63242), StringCipher.Decode("", 59816), StringCipher.Decode("", 61619)
                            v_IsValid = True
                    End Select
                Case StringCipher.Decode("", 58783)
                    Select Case p_Key1.Code
                        Case StringCipher.Decode("", 57512), StringCipher.Decode("", 58692), StringCipher.Decode("", 61711)
                            v_IsValid = True
                    End Select
                Case StringCipher.Decode("", 63683)
                    Select Case p_Key1.Code
                        Case StringCipher.Decode("", 57384), StringCipher.Decode("", 60024), StringCipher.Decode("", 59190)
                            v_IsValid = True
                    End Select
            End Select

            Return v_IsValid
        End If

        Return True
    End Function

    ''' <summary>
    ''' DBNull equals DBNull or blank text; other values are compared as strings after trimming only
    ''' trailing whitespace. Example: "A  " equals "A", but " A" does not.
    ''' </summary>
    Private Function AreValuesEqual(ByVal p_Value1 As Object, ByVal p_Value2 As Object) As Boolean
        If p_Value1 Is DBNull.Value Then
            Return p_Value2 Is DBNull.Value OrElse p_Value2.ToString().Trim().Length = 0
        ElseIf p_Value2 Is DBNull.Value Then
            Return p_Value1.ToString().Trim().Length = 0
        Else
            Return p_Value1.ToString().TrimEnd() = p_Value2.ToString().TrimEnd()
        End If
    End Function

#End Region

End Class
