' Lays out and draws the header cells of a cube grid. Each header group owns at most one box plus
' a list of sub groups, one per sub level of its axis level. Calculate_NbLines wraps column texts
' and counts their lines, and the two level methods then raise the line counts kept on the axis
' levels and sub levels from those counts, so Calculate_NbLines must run first. A box that covers
' several levels leaves its remaining lines to the last level it covers. A box draws its base,
' then sort arrows on the row axis, then its text, shrinking the font when the box is too short,
' while FindBox and GetFirstGroupOfBox map a point or a covered group back to the box that owns
' it.
Option Explicit On
Option Strict On
Imports ReflexClient
Imports ReflexClient.Common

''' <summary>
''' Class VSCubeHeaderBox
''' </summary>
Partial Public Class VSCubeHeaderBox
    Inherits VSCubeBox


    ''' <summary>
    ''' Stores the owning group, which Header, LevelIndex and every axis test read, and points
    ''' TextBrush at WhiteBrush. Of these StringFormat settings only trimming and no-wrap last,
    ''' because CheckOverFont overwrites both alignments from TextAlignment and LineAlignment on
    ''' every draw.
    ''' </summary>
    Sub New(ByVal p_HeaderGroup As VSCubeHeaderGroup)

        Me.HeaderGroup = p_HeaderGroup

        Me.TextBrushValue = Me.WhiteBrush

        With Me.TextFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Near
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

    End Sub

    ''' <summary>
    ''' Errors raised while disposing the brushes are swallowed, for example when TextBrush has been
    ''' set to Nothing; after the constructor or any draw, TextBrush refers to the same brush as
    ''' WhiteBrush.
    ''' </summary>
    Public Overloads Sub Dispose()

        MyBase.Dispose()

        Try

            Me.TextBrush.Dispose()
            Me.WhiteBrush.Dispose()

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' The clone receives the same HeaderGroup through the constructor; everything else comes from
    ''' Copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim HeaderBox As New VSCubeHeaderBox(Me.HeaderGroup)
        HeaderBox.Copy(Me)

        Return HeaderBox

    End Function

#Region "Property"

    Public ReadOnly Property Header() As VSCubeHeader
        Get
            Return Me.HeaderGroup.Header
        End Get
    End Property



    Public ReadOnly Property LevelIndex() As Integer
        Get
            Return Me.HeaderGroup.LevelIndex
        End Get
    End Property

    Private TextValue As String = ""
    Public Property Text() As String
        Get
            Return Me.TextValue
        End Get
        Set(ByVal Value As String)
            Me.TextValue = Value
        End Set
    End Property

    Private ToolTipTextValue As String = ""
    Public Property ToolTipText() As String
        Get
            Return Me.ToolTipTextValue
        End Get
        Set(ByVal Value As String)
            Me.ToolTipTextValue = Value
        End Set
    End Property

    Private FontValue As Font = New Font("", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
    Public Property Font() As Font
        Get
            Return Me.FontValue
        End Get
        Set(ByVal Value As Font)
            Me.FontValue = Value
        End Set
    End Property

    Private TextAlignmentValue As StringAlignment = StringAlignment.Near
    Public Property TextAlignment() As StringAlignment
        Get
            Return Me.TextAlignmentValue
        End Get
        Set(ByVal Value As StringAlignment)
            Me.TextAlignmentValue = Value
        End Set
    End Property

    Private LineAlignmentValue As StringAlignment = StringAlignment.Near
    Public Property LineAlignment() As StringAlignment
        Get
            Return Me.LineAlignmentValue
        End Get
        Set(ByVal Value As StringAlignment)
            Me.LineAlignmentValue = Value
        End Set
    End Property

    Private ForeColorValue As Color = Color.Black
    ''' <summary>
    ''' Setting the colour replaces WhiteBrush, but TextBrush keeps the earlier brush until
    ''' FormatText runs during the next draw, so the new colour shows from the next Draw on.
    ''' </summary>
    Public Overridable Overloads Property ForeColor() As Color
        Get
            Return Me.ForeColorValue
        End Get
        Set(ByVal Value As Color)
            Me.ForeColorValue = Value
            Me.WhiteBrush = New SolidBrush(Value)
        End Set
    End Property

    ''' <summary>
    ''' Text is drawn with this brush, but FormatText resets it to WhiteBrush just before every
    ''' DrawString, so a value set from outside does not survive a draw.
    ''' </summary>
    Private TextBrushValue As SolidBrush
    Public Property TextBrush() As SolidBrush
        Get
            Return Me.TextBrushValue
        End Get
        Set(ByVal Value As SolidBrush)
            Me.TextBrushValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Pixels taken off the bottom of the text rectangle in CheckOverFont, on top of the fixed
    ''' 2-pixel inset.
    ''' </summary>
    Private Padding_BottomValue As Integer = 0
    Public Property Padding_Bottom() As Integer
        Get
            Return Me.Padding_BottomValue
        End Get
        Set(ByVal Value As Integer)
            Me.Padding_BottomValue = Value
        End Set
    End Property

    Private HeaderGroup As VSCubeHeaderGroup

    Private SortArrowsValue As VSCubeSortArrows
    Public Property SortArrows() As VSCubeSortArrows
        Get
            Return Me.SortArrowsValue
        End Get
        Set(ByVal Value As VSCubeSortArrows)
            Me.SortArrowsValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of levels the box covers; Print multiplies it by the cube's OffsetY to widen column
    ''' boxes while printing.
    ''' </summary>
    Private AcrossLevels_SpanValue As Integer = 1
    Public Property AcrossLevels_Span() As Integer
        Get
            Return Me.AcrossLevels_SpanValue
        End Get
        Set(ByVal Value As Integer)
            Me.AcrossLevels_SpanValue = Value
        End Set
    End Property

    Private TextFormat As New StringFormat
    ''' <summary>
    ''' Holds the ForeColor brush: it starts black, matching the default ForeColor, and the
    ''' ForeColor setter replaces it.
    ''' </summary>
    Private WhiteBrush As New SolidBrush(Color.Black)

#End Region

    Private Sub InitializeHeaderBoxes(ByVal p_Text As String)

    End Sub

    ''' <summary>
    ''' Draws the header box
    ''' </summary>
    Public Overrides Overloads Sub Draw(ByVal g As System.Drawing.Graphics)

        ' The base drawing comes first so that the arrows and then the text are painted over it.
        MyBase.Draw(g)

        If Me.HeaderGroup.Header.Axis.Dimension = eCubeDimension.Row AndAlso _
        Not Me.SortArrowsValue Is Nothing Then
            ' The arrows take the box's current rectangle on every draw, so they follow the box,
            ' including the temporary shift made by Print.
            SortArrowsValue.Rect = Me.Rect
            SortArrowsValue.Draw(g)

        End If

        Me.CheckOverFont(g)

    End Sub

    ''' <summary>
    ''' Initializes the sort arrows for the header box
    ''' </summary>
    Public Sub Init_SortArrows()

        ' Boxes on other axes keep whatever SortArrows holds, and Draw ignores it there.
        If Me.HeaderGroup.Header.Axis.Dimension = eCubeDimension.Row Then
            Me.SortArrowsValue = New VSCubeSortArrows
            Me.SortArrowsValue.NbLevels = Me.HeaderGroup.Header.Axis.Cube.RowAxis.NbLevels
        End If

    End Sub

    ''' <summary>
    ''' Formats the text
    ''' </summary>
    Protected Function FormatText(ByVal p_Text As String) As String

        ' Resetting the brush here makes every DrawString use the current ForeColor; the text
        ' itself is returned unchanged.
        Me.TextBrush = Me.WhiteBrush
        Return p_Text

    End Function

    ''' <summary>
    ''' Shifts the box to p_Origin, shortens it by p_Correction_Height and, on the column axis,
    ''' widens it by OffsetY per covered level, draws it, then undoes each change so the screen
    ''' geometry is restored. With origin (10, 20), correction 3, OffsetY 5 and span 2, the box
    ''' moves by (10, 20), loses 3 of height and gains 10 of width only during the draw.
    ''' </summary>
    Public Sub Print(ByVal g As System.Drawing.Graphics, ByVal p_Origin As Point, ByVal p_Correction_Height As Integer)

        Me.X += p_Origin.X

        Me.Y += p_Origin.Y
        Me.Height -= p_Correction_Height

        If Me.HeaderGroup.Header.Axis.Dimension = eCubeDimension.Column Then
            Me.Width += HeaderGroup.Header.Axis.Cube.OffsetY * Me.AcrossLevels_SpanValue
        End If

        Me.Draw(g)

        Me.X -= p_Origin.X

        Me.Y -= p_Origin.Y
        Me.Height += p_Correction_Height

        If Me.HeaderGroup.Header.Axis.Dimension = eCubeDimension.Column Then
            Me.Width -= HeaderGroup.Header.Axis.Cube.OffsetY * Me.AcrossLevels_SpanValue
        End If

    End Sub


    ''' <summary>
    ''' Writes the text in the box. A font taller than the box is drawn at the height the box has.
    ''' </summary>
    Private Sub CheckOverFont(ByVal g As System.Drawing.Graphics)
        ' The text area is inset 2 pixels on the left, top and right, and 2 plus Padding_Bottom at
        ' the bottom: a 100 x 20 box at (0, 0) with Padding_Bottom 3 gives (2, 2, 96, 15).
        Dim TextRect As New Rectangle(Me.X + 2, Me.Y + 2, Me.Width - 4, Me.Height - 2 - Me.Padding_BottomValue)
        Dim TextFont As Font = Me.FontValue

        ' Nothing is drawn for empty text or when no positive text area is left, which also keeps
        ' the scaling below from working with a zero or negative height.
        If Me.TextValue.Length = 0 OrElse TextRect.Width <= 0 OrElse TextRect.Height <= 0 Then Exit Sub

        ' The size is scaled by the ratio of available height to the font's line height: size 12
        ' with a 20-pixel line in a 15-pixel area becomes 12 * 15 / 20 = 9. Only the local
        ' TextFont changes; FontValue keeps its size.
        If TextFont.Height > TextRect.Height Then
            TextFont = New Font(TextFont.FontFamily, TextFont.Size * TextRect.Height / TextFont.Height, TextFont.Style, TextFont.Unit)
        End If

        Me.TextFormat.Alignment = Me.TextAlignmentValue
        Me.TextFormat.LineAlignment = Me.LineAlignmentValue
        g.DrawString(Me.FormatText(Me.TextValue), TextFont, Me.TextBrush, TextRect, Me.TextFormat)
    End Sub

End Class

''' <summary>
''' Represents a group for header boxes
''' </summary>
Public Class VSCubeHeaderGroup

    ''' <summary>
    ''' Top-level group of a header for one axis level: index and level index are both p_Index,
    ''' there is no parent, and spans and line count stay zero until the layout code sets them.
    ''' </summary>
    Public Sub New(ByVal p_Header As VSCubeHeader, ByVal p_Index As Integer)

        Me.Header = p_Header

        Me.GroupParentValue = Nothing
        Me.LevelIndexValue = p_Index
        Me.IndexValue = p_Index
        Me.IsSubGroupValue = False
        Me.KeyValue = New VSCubeKey(Me)
        Me.SpanValue = 0
        Me.Span_AcrossLevelsValue = 0
        Me.NbLinesValue = 0
        Me.LastSubGroupBoxValue = Nothing
        Me.SubGroupValue = New List(Of VSCubeHeaderGroup)

    End Sub

    ''' <summary>
    ''' Sub group inside p_GroupParent: it shares the parent's header and level index, and p_Index
    ''' is its position among the parent's sub groups, one per sub level of that level.
    ''' </summary>
    Public Sub New(ByVal p_GroupParent As VSCubeHeaderGroup, ByVal p_Index As Integer)

        Me.Header = p_GroupParent.Header

        Me.GroupParentValue = p_GroupParent
        Me.LevelIndexValue = p_GroupParent.LevelIndex
        Me.IndexValue = p_Index
        Me.IsSubGroupValue = True
        Me.KeyValue = New VSCubeKey(Me)
        Me.SpanValue = 0
        Me.Span_AcrossLevelsValue = 0
        Me.NbLinesValue = 0
        Me.LastSubGroupBoxValue = Nothing
        Me.SubGroupValue = New List(Of VSCubeHeaderGroup)

    End Sub

#Region "Properties"

    Private HeaderValue As VSCubeHeader
    Public Property Header() As VSCubeHeader
        Get
            Return Me.HeaderValue
        End Get
        Set(ByVal Value As VSCubeHeader)
            Me.HeaderValue = Value
        End Set
    End Property
    Private IndexValue As Integer
    Public ReadOnly Property Index() As Integer
        Get
            Return Me.IndexValue
        End Get
    End Property
    Private LevelIndexValue As Integer
    Public ReadOnly Property LevelIndex() As Integer
        Get
            Return Me.LevelIndexValue
        End Get
    End Property

    Private IsSubGroupValue As Boolean
    Public ReadOnly Property IsSubGroup() As Boolean
        Get
            Return Me.IsSubGroupValue
        End Get
    End Property

    Private GroupParentValue As VSCubeHeaderGroup
    Public ReadOnly Property GroupParent() As VSCubeHeaderGroup
        Get
            Return Me.GroupParentValue
        End Get
    End Property

    Private KeyValue As VSCubeKey
    Public Property Key() As VSCubeKey
        Get
            Return Me.KeyValue
        End Get
        Set(ByVal Value As VSCubeKey)
            Me.KeyValue = Value
        End Set
    End Property

    Private BoxValue As VSCubeHeaderBox
    Public Property Box() As VSCubeHeaderBox
        Get
            Return Me.BoxValue
        End Get
        Set(ByVal Value As VSCubeHeaderBox)
            Me.BoxValue = Value
        End Set
    End Property

    ''' <summary>
    ''' GetFirstGroupOfBox and the line-count methods treat a group with Span &gt; 0 as one where a
    ''' box starts, and a zero span as one covered by a box started elsewhere.
    ''' </summary>
    Private SpanValue As Integer
    Public Property Span() As Integer
        Get
            Return Me.SpanValue
        End Get
        Set(ByVal Value As Integer)
            Me.SpanValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of levels, or sub levels for sub groups, that the box started here covers; zero for a
    ''' covered group. Calculate_NbLines_Level_Group uses it to find the last level of such a box.
    ''' </summary>
    Private Span_AcrossLevelsValue As Integer

    Public Property Span_AcrossLevels() As Integer
        Get
            Return Me.Span_AcrossLevelsValue
        End Get
        Set(ByVal Value As Integer)
            Me.Span_AcrossLevelsValue = Value
        End Set
    End Property

    Private Split_LevelIndexValue As Integer = -1
    Public Property SplitLevelIndex() As Integer
        Get
            Return Me.Split_LevelIndexValue
        End Get
        Set(ByVal Value As Integer)
            Me.Split_LevelIndexValue = Value
        End Set
    End Property

    Private Style_LevelIndexValue As Integer = -1
    Public Property StyleLevelIndex() As Integer
        Get
            Return Me.Style_LevelIndexValue
        End Get
        Set(ByVal Value As Integer)
            Me.Style_LevelIndexValue = Value
        End Set
    End Property

    Private TextValue As String = ""
    Public Property Text() As String
        Get
            Return Me.TextValue
        End Get
        Set(ByVal Value As String)
            Me.TextValue = Value
        End Set
    End Property
    Private ToolTipTextValue As String = ""
    Public Property ToolTipText() As String
        Get
            Return Me.ToolTipTextValue
        End Get
        Set(ByVal Value As String)
            Me.ToolTipTextValue = Value
        End Set
    End Property

    ''' <summary>
    ''' For multi-lines
    ''' </summary>

    Private NbLinesValue As Integer 'NbLines that can be printed
    ''' <summary>
    ''' Filled by Calculate_NbLines after any wrapping; the level and sub level line counts are
    ''' raised from it.
    ''' </summary>
    Public Property NbLines() As Integer
        Get
            Return Me.NbLinesValue
        End Get
        Set(ByVal Value As Integer)
            Me.NbLinesValue = Value
        End Set
    End Property

    Private LastSubGroupBoxValue As VSCubeHeaderBox
    Public Property LastSubGroupBox() As VSCubeHeaderBox
        Get
            Return Me.LastSubGroupBoxValue
        End Get
        Set(ByVal Value As VSCubeHeaderBox)
            Me.LastSubGroupBoxValue = Value
        End Set
    End Property

    Private SubGroupValue As List(Of VSCubeHeaderGroup)
    Public Overloads Property SubGroup() As List(Of VSCubeHeaderGroup)
        Get
            Return Me.SubGroupValue
        End Get
        Set(ByVal Value As List(Of VSCubeHeaderGroup))
            Me.SubGroupValue = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Points the Group of the key returned by p_Key.Clone at this group, so that key reports this
    ''' group as its owner.
    ''' </summary>
    Public Sub SetNewKey(ByVal p_Key As VSCubeKey)

        Me.Key = DirectCast(p_Key.Clone, VSCubeKey)
        Me.Key.Group = Me

    End Sub




    ''' <summary>
    ''' Creates sub groups
    ''' </summary>
    Public Sub CreateSubGroups()

        ' Count - 1 is the last sub level index, so the loop makes one sub group per sub level.
        Dim NbSubLevels As Integer = Me.Header.Axis.Level(Me.LevelIndexValue).SubLevel.Count - 1
        Dim i As Integer
        For i = 0 To NbSubLevels
            Me.SubGroupValue.Add(New VSCubeHeaderGroup(Me, i))
        Next

        ' Unless the header is a ranking calculation on an axis with more than one level, the
        ' first sub group takes this group's key and, for a visible header, a box that starts
        ' there and covers every sub level: with three sub levels it gets Span 1 and
        ' Span_AcrossLevels 3. OrElse keeps Calc from being read when IsCalc is False.
        If Not Me.Header.IsCalc OrElse Not Me.Header.Calc.IsRanking OrElse _
        Me.Header.Axis.NbLevels <= 1 Then
            Me.SubGroupValue(0).SetNewKey(Me.KeyValue)

            If Me.Header.Visible Then
                Me.SubGroupValue(0).Span = 1

                Me.SubGroupValue(0).Span_AcrossLevels = Me.Header.Axis.Level(Me.LevelIndexValue).SubLevel.Count
            End If
        End If

    End Sub


    ''' <summary>
    ''' Calculates the number of lines that can be printed at each level
    ''' </summary>
    Public Sub Calculate_NbLines_Level_SubGroup()

        Dim NbLinesAccumulated As Integer = 0
        Dim TheSubGroupIndex As Integer
        Dim Level As VSCubeAxisLevel

        Level = Me.Header.Axis.Level(Me.LevelIndexValue)

        ' Acts only where a box ends: at the last sub level, or when the next sub group starts its
        ' own box. The second test and the loop below read GroupParent, which only the sub group
        ' constructor sets.
        If Me.IndexValue = Level.NbSubLevels - 1 OrElse _
        (Me.IndexValue < Level.NbSubLevels - 1 AndAlso Me.GroupParentValue.SubGroup(Me.IndexValue + 1).Span > 0) Then

            ' A box starting here raises the sub level's count to its own, so the sub level ends
            ' with the largest count among its boxes.
            If Me.SpanValue > 0 Then

                If Me.NbLinesValue > Level.SubLevel(Me.IndexValue).NbLines Then
                    Level.SubLevel(Me.IndexValue).NbLines = Me.NbLinesValue 'Set nb of lines for the sublevel
                End If

            ElseIf Me.IndexValue > 0 Then

                ' Otherwise walks back to the sub group where the covering box starts, adding for
                ' each earlier sub group its lines minus what its sub level already shows. For
                ' index 2: sub group 1 with 0 lines on a 1-line sub level gives -1, and sub group
                ' 0 with 5 lines on a 2-line sub level adds 3, for a total of 2. Because sub group
                ' 0 has Span_AcrossLevels > 0, sub level 2 is raised to at least 2.
                For TheSubGroupIndex = Me.IndexValue - 1 To 0 Step -1
                    NbLinesAccumulated += Me.GroupParentValue.SubGroup(TheSubGroupIndex).NbLines - Level.SubLevel(TheSubGroupIndex).NbLines

                    If Header.Group(Me.LevelIndexValue).SubGroup(TheSubGroupIndex).Span_AcrossLevels > 0 Then
                        If NbLinesAccumulated > Level.SubLevel(Me.IndexValue).NbLines Then
                            Level.SubLevel(Me.IndexValue).NbLines = NbLinesAccumulated
                        End If
                        Exit Sub
                    End If
                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Number of lines of the text; on the column axis a text too wide for its columns is cut at
    ''' spaces onto several lines.
    ''' </summary>
    Public Sub Calculate_NbLines(ByRef p_Graphics As Graphics, ByVal p_Font As Font)
        ' Only the column axis wraps, against the width of the cells the group spans; a span of 0
        ' still gets one cell width. The wrapped text replaces Text only when GetText inserted a
        ' break.
        Dim TheText As String = Me.TextValue

        If Me.Header.Axis.Dimension = eCubeDimension.Column Then
            If GetText(TheText, p_Graphics, p_Font, Me.Header.CellWidth * Math.Max(1, Me.SpanValue)) Then
                Me.TextValue = TheText
            End If
        End If

        ' Counts both CRLF and bare LF breaks: "Total Sales", a newline and "Amount" count 2
        ' lines, and a text with no break counts 1, including an empty one.
        Me.NbLinesValue = TheText.Split(New String() {vbNewLine, vbLf}, StringSplitOptions.None).Length
    End Sub

    ''' <summary>
    ''' Sets the number of lines of the level: the lines of a box on this level alone, or, for the
    ''' last level of a box spread over several levels, the lines the levels above leave to it.
    ''' </summary>
    Public Sub Calculate_NbLines_Level_Group()
        Dim Axis As VSCubeAxis = Me.Header.Axis
        Dim Level As VSCubeAxisLevel = Axis.Level(Me.LevelIndexValue)
        Dim NbLinesLeft As Integer
        Dim TheGroup As VSCubeHeaderGroup

        ' A box confined to this level sets the level's count directly, keeping the largest one.
        If Me.SpanValue > 0 AndAlso Me.Span_AcrossLevelsValue = 1 Then
            If Me.NbLinesValue > Level.NbLines Then Level.NbLines = Me.NbLinesValue
            Exit Sub
        End If

        ' A box covering several levels is handled from its last level, where the lines it has
        ' left are known.
        If Me.Span_AcrossLevelsValue > 0 Then Exit Sub

        ' A covered group looks upward for the nearest group with Span_AcrossLevels set and stops
        ' if that box has no span or does not end on this level. The NbLines of the levels in
        ' between are read, so those levels must be done first. For example, a box at level 1
        ' covering 3 levels with 6 lines, over levels 1 and 2 with 2 and 1 lines, leaves 3 lines,
        ' so level 3 gets at least 3.
        For TheLevelIndex As Integer = Me.LevelIndexValue - 1 To Axis.FirstLevelndex Step -1
            TheGroup = Me.Header.Group(TheLevelIndex)
            If TheGroup.Span_AcrossLevels = 0 Then Continue For
            If TheGroup.Span = 0 OrElse TheLevelIndex + TheGroup.Span_AcrossLevels - 1 <> Me.LevelIndexValue Then Exit Sub
            NbLinesLeft = TheGroup.NbLines
            For i As Integer = TheLevelIndex To Me.LevelIndexValue - 1
                NbLinesLeft -= Axis.Level(i).NbLines
            Next
            If NbLinesLeft > Level.NbLines Then Level.NbLines = NbLinesLeft
            Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' Finds a box inside the sub groups
    ''' </summary>
    Public Function FindBox(ByVal X As Integer, ByVal Y As Integer) As VSCubeHeaderBox

        ' Depth first: a group with sub groups never tests its own box, only its descendants, and
        ' the first hit in sub group order wins; Nothing means no leaf box contains the point.
        Dim TheBox As VSCubeHeaderBox = Nothing

        If Me.SubGroupValue.Count > 0 Then
            For Each TheSubGroup As VSCubeHeaderGroup In Me.SubGroupValue
                TheBox = TheSubGroup.FindBox(X, Y)
                If Not TheBox Is Nothing Then
                    Return TheBox
                End If
            Next
        Else
            If Not Me.BoxValue Is Nothing Then
                If Me.BoxValue.Rect.Contains(X, Y) Then
                    Return Me.BoxValue
                End If
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Gets the first group of a box
    ''' </summary>
    Public Function GetFirstGroupOfBox() As VSCubeHeaderGroup
        ' A sub group looks back from this header's index to 0 for the sub group at the same
        ' parent index and position whose span is set, which is where the covering box starts.
        If Me.IsSubGroupValue Then

            For i As Integer = Me.Header.Index To 0 Step -1
                Dim SpanOfSubGroup As Integer = Me.Header.Axis(i).Group(Me.GroupParentValue.Index).SubGroup(Me.IndexValue).Span
                If SpanOfSubGroup > 0 Then
                    Return Me.Header.Axis(i).Group(Me.GroupParentValue.Index).SubGroup(Me.IndexValue)
                End If
            Next

        Else
            ' A calculated header at calc level 0 returns Nothing on level 1 without searching.
            If Me.Header.IsCalc AndAlso Me.Header.Calc.Level = 0 AndAlso Me.LevelIndexValue = 1 Then
                Return Nothing
            End If

            ' Walks back from this header's index to 0 and returns the first group at the same
            ' index with Span > 0, or Nothing if every span is zero.
            Dim ii As Integer = Me.Header.Index
            While ii >= 0

                If Me.Header.Axis(ii).Group(Me.IndexValue).Span > 0 Then
                    Return Me.Header.Axis(ii).Group(Me.IndexValue)
                End If

                ii -= 1

            End While

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Gets the text and calculates the size used
    ''' </summary>
    Private Function GetText(ByRef p_Text As String, ByRef p_Graphics As Graphics, ByVal p_Font As Font, ByVal p_WidthAvailable As Integer) As Boolean

        Dim strResult As String
        Dim strText As String
        Dim sizText As SizeF

        ' Because this starts at Int32.MaxValue, the outer loop runs at least once whenever the
        ' text has a space, so any such text gets one break even if it would fit on one line.
        Dim intMinWidth As Integer = System.Int32.MaxValue
        Dim intIndex As Integer

        strText = p_Text.Trim
        strResult = strText
        intIndex = strText.IndexOf(CChar(" "))

        Dim strTemp As String
        Dim intIndexTemp As Integer
        Dim intWidthTemp As Integer
        Dim sizTextTemp As SizeF
        GetText = False
        ' Lines are built from the end: each pass breaks the current first line at the leftmost
        ' space whose tail, plus OffsetX, fits p_WidthAvailable, then repeats on the part before
        ' that space. With width 80 and OffsetX 4, if "Sales Amount" measures 90 (94) and "Amount"
        ' 50 (54), "Total Sales Amount" becomes "Total Sales" over "Amount", and the loop stops
        ' once "Total Sales" gives 80 or less.
        While intIndex > -1 AndAlso intMinWidth > p_WidthAvailable
            intIndexTemp = intIndex
            intWidthTemp = System.Int32.MaxValue
            ' If no tail fits, the search runs out of spaces and the break falls on the last
            ' space, leaving the last word alone on its line.
            While intIndexTemp > -1 AndAlso intWidthTemp > p_WidthAvailable
                strTemp = strText.Substring(intIndexTemp + 1)
                sizTextTemp = p_Graphics.MeasureString(strTemp, p_Font)
                intWidthTemp = CInt(Math.Ceiling(sizTextTemp.Width)) + Me.Header.Axis.Cube.OffsetX
                intIndex = intIndexTemp
                intIndexTemp = strText.IndexOf(CChar(" "), intIndexTemp + 1)
            End While

            strText = strText.Substring(0, intIndex)
            ' strText is always a prefix of strResult, so intIndex points at the same space in
            ' both and the breaks already made after it are kept.
            strResult = (strText & vbNewLine & strResult.Substring(intIndex + 1))
            GetText = True
            sizText = p_Graphics.MeasureString(strText, p_Font)

            intMinWidth = CInt(Math.Ceiling(sizText.Width)) + Me.Header.Axis.Cube.OffsetX
            intIndex = strText.IndexOf(CChar(" "))

        End While

        ' p_Text receives the trimmed text even when no break was made and the function returns
        ' False.
        p_Text = strResult

    End Function

End Class
