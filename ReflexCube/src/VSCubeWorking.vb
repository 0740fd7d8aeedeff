' Four plain data classes for cube display work together here. VSCubeTitle measures a title of up
' to four parts (Label1, Text, Label2, Text2) with a Graphics object and can also join those parts
' into one string. VSCubeHittedCell holds an area, header box, row and column headers and a
' rectangle, and compares two instances by area and rectangle only. VSCubeItemList holds
' VSCubeItem objects and a code-to-text group map; BuildText fills each item's Text from its
' Labels, and ToLabelArray then returns those texts. The width and height properties stay at zero
' until CalculateSize runs, and item texts stay unset until BuildText or a caller assigns them.
Option Explicit On
Imports ReflexClient.Common
Imports ReflexCube.VSCubeStyle
Imports System.Drawing

''' <summary>
''' The four strings start as "" and must not be set to Nothing, because both Get_FullText and
''' CalculateSize read Length on them directly.
''' </summary>
Public Class VSCubeTitle

    Private m_label1 As String = ""
    Private m_label2 As String = ""
    Private m_text As String = ""
    Private m_text2 As String = ""
    Private m_labelFont As Font
    Private m_textFont As Font
    ''' <summary>
    ''' m_width is the sum of the four part widths and m_height is the tallest measured part, both
    ''' set by CalculateSize.
    ''' </summary>
    Private m_width As Single
    Private m_label1Width As Single
    Private m_label2Width As Single
    Private m_textWidth As Single
    Private m_text2Width As Single
    Private m_height As Single

    Public Property Label1() As String
        Get
            Return Me.m_label1
        End Get
        Set(ByVal p_value As String)
            Me.m_label1 = p_value
        End Set
    End Property

    Public Property Label2() As String
        Get
            Return Me.m_label2
        End Get
        Set(ByVal p_value As String)
            Me.m_label2 = p_value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me.m_text
        End Get
        Set(ByVal p_value As String)
            Me.m_text = p_value
        End Set
    End Property

    Public Property Text2() As String
        Get
            Return Me.m_text2
        End Get
        Set(ByVal p_value As String)
            Me.m_text2 = p_value
        End Set
    End Property

    Public Property LabelFont() As Font
        Get
            Return Me.m_labelFont
        End Get
        Set(ByVal p_value As Font)
            Me.m_labelFont = p_value
        End Set
    End Property

    Public Property TextFont() As Font
        Get
            Return Me.m_textFont
        End Get
        Set(ByVal p_value As Font)
            Me.m_textFont = p_value
        End Set
    End Property

    Public ReadOnly Property Width() As Single
        Get
            Return Me.m_width
        End Get
    End Property

    Public ReadOnly Property Label1Width() As Single
        Get
            Return Me.m_label1Width
        End Get
    End Property

    Public ReadOnly Property Label2Width() As Single
        Get
            Return Me.m_label2Width
        End Get
    End Property

    Public ReadOnly Property TextWidth() As Single
        Get
            Return Me.m_textWidth
        End Get
    End Property

    Public ReadOnly Property Text2Width() As Single
        Get
            Return Me.m_text2Width
        End Get
    End Property

    Public ReadOnly Property Height() As Single
        Get
            Return Me.m_height
        End Get
    End Property

    ''' <summary>
    ''' The Do While True block runs at most once and uses Exit Do to pick one case. For example,
    ''' Label1 "From", Text "A", Label2 "to", Text2 "B" gives "From A to B". If Text is empty and
    ''' Text2 is "B", the result is "From B": Label1 is paired with Text2 and Label2 is dropped. If
    ''' both texts are empty the result is "", whatever the labels hold.
    ''' </summary>
    Public Function Get_FullText() As String

        Dim l_return As String = ""

        Do While True

            If Me.m_text.Length > 0 Then

                l_return = Me.m_label1 & " " & Me.m_text

                If Me.m_text2.Length > 0 Then
                    l_return = l_return & " " & Me.m_label2 & " " & Me.m_text2
                End If

                Exit Do
            End If

            If Me.m_text2.Length > 0 Then
                l_return = Me.m_label1 & " " & Me.m_text2
                Exit Do
            End If

            Exit Do

        Loop

        Return l_return
    End Function

    ''' <summary>
    ''' All sizes are reset first, so a part that is now empty or has no font reports zero. Each
    ''' non-empty part is then measured with its own font, and a part whose font is Nothing is
    ''' skipped. Such a part adds nothing to the width and does not affect the height.
    ''' </summary>
    Public Sub CalculateSize(ByVal g As Graphics)

        Dim l_size As SizeF

        Me.m_width = 0
        Me.m_label1Width = 0
        Me.m_label2Width = 0
        Me.m_textWidth = 0
        Me.m_text2Width = 0
        Me.m_height = 0

        If Me.m_label1.Length > 0 Then
            If Not Me.m_labelFont Is Nothing Then
                ' The trailing space is part of the measured width, which matches the single space
                ' Get_FullText puts after Label1, Text and Label2. Text2 comes last and is
                ' measured without one.
                l_size = g.MeasureString(Me.m_label1 & " ", Me.m_labelFont)
                Me.m_label1Width = l_size.Width
                Me.m_height = Math.Max(Me.m_height, l_size.Height)
            End If
        End If

        If Me.m_text.Length > 0 Then
            If Not Me.m_textFont Is Nothing Then
                l_size = g.MeasureString(Me.m_text & " ", Me.m_textFont)
                Me.m_textWidth = l_size.Width
                Me.m_height = Math.Max(Me.m_height, l_size.Height)
            End If
        End If

        If Me.m_label2.Length > 0 Then
            If Not Me.m_labelFont Is Nothing Then
                l_size = g.MeasureString(Me.m_label2 & " ", Me.m_labelFont)
                Me.m_label2Width = l_size.Width
                Me.m_height = Math.Max(Me.m_height, l_size.Height)
            End If
        End If

        If Me.m_text2.Length > 0 Then
            If Not Me.m_textFont Is Nothing Then
                l_size = g.MeasureString(Me.m_text2, m_textFont)
                Me.m_text2Width = l_size.Width
                Me.m_height = Math.Max(Me.m_height, l_size.Height)
            End If
        End If


        ' For example, part widths of 30, 40, 0 (Label2 empty) and 35 give a Width of 105.
        Me.m_width = Me.m_label1Width + Me.m_textWidth + Me.m_label2Width + Me.m_text2Width

    End Sub

End Class

''' <summary>
''' Beyond holding data, this class's only behaviour is Equals. The header box and headers play no
''' part in equality.
''' </summary>
Public Class VSCubeHittedCell

    Private m_area As eCubeArea
    Private m_headerBox As VSCubeHeaderBox
    Private m_colHeader As VSCubeHeader
    Private m_rowHeader As VSCubeHeader
    Private m_rect As Rectangle

    Public Property Area() As eCubeArea
        Get
            Return m_area
        End Get
        Set(ByVal Value As eCubeArea)
            m_area = Value
        End Set
    End Property

    Public Property HeaderBox() As VSCubeHeaderBox
        Get
            Return m_headerBox
        End Get
        Set(ByVal Value As VSCubeHeaderBox)
            m_headerBox = Value
        End Set
    End Property

    Public Property ColumnHeader() As VSCubeHeader
        Get
            Return m_colHeader
        End Get
        Set(ByVal Value As VSCubeHeader)
            m_colHeader = Value
        End Set
    End Property

    Public Property RowHeader() As VSCubeHeader
        Get
            Return m_rowHeader
        End Get
        Set(ByVal Value As VSCubeHeader)
            m_rowHeader = Value
        End Set
    End Property

    Public Property Rect() As Rectangle
        Get
            Return m_rect
        End Get
        Set(ByVal Value As Rectangle)
            m_rect = Value
        End Set
    End Property

    ''' <summary>
    ''' Equals returns False for Nothing or for a different runtime type, so a derived-class
    ''' instance never equals a base instance.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        If obj Is Nothing Then
            Return False
        End If

        If Me.GetType IsNot obj.GetType Then
            Return False
        End If

        ' The cast cannot fail, because the runtime types were just checked to match.
        Dim l_obj As VSCubeHittedCell = obj

        ' Comparing with Nothing tests against the default value of eCubeArea. A cell whose area
        ' holds that default is therefore unequal to every cell, including itself.
        If Me.m_area = Nothing Or Not Me.m_area = l_obj.Area Then
            Return False
        End If

        ' For a Rectangle, Nothing is the all-zero default rectangle, so a zero rectangle on
        ' either side makes the result False.
        If Me.m_rect = Nothing Or l_obj.Rect = Nothing Then
            Return False
        End If

        Return Me.m_rect.Equals(l_obj.Rect)

    End Function

End Class

''' <summary>
''' Group maps a group code to its text. Items keeps its insertion order, which is the order used by
''' BuildText and ToLabelArray.
''' </summary>
Public Class VSCubeItemList

    Private m_group As New Dictionary(Of String, String)
    Private m_items As New List(Of VSCubeItem)

    Public Property Group() As Dictionary(Of String, String)
        Get
            Return Me.m_group
        End Get
        Set(ByVal p_value As Dictionary(Of String, String))
            Me.m_group = p_value
        End Set
    End Property

    Public Property Items() As List(Of VSCubeItem)
        Get
            Return Me.m_items
        End Get
        Set(ByVal p_value As List(Of VSCubeItem))
            Me.m_items = p_value
        End Set
    End Property

    ''' <summary>
    ''' The first text added for a code is kept. Later duplicates are ignored instead of letting
    ''' Dictionary.Add throw.
    ''' </summary>
    Public Sub AddGroup(ByVal p_code As String, ByVal p_text As String)
        If Not Me.m_group.ContainsKey(p_code) Then
            Me.m_group.Add(p_code, p_text)
        End If
    End Sub

    ''' <summary>
    ''' This returns each item's Text in list order. Passing the String type makes ArrayList.ToArray
    ''' build a typed String array, so the result can be returned as String().
    ''' </summary>
    Public Function ToLabelArray() As String()

        Dim l_ret As New ArrayList

        For Each l_item As VSCubeItem In Me.m_items
            l_ret.Add(l_item.Text)
        Next

        Return l_ret.ToArray(Type.GetType("System.String"))
    End Function

    ''' <summary>
    ''' BuildText finds the label positions where not all items share the same label, then sets each
    ''' item's Text to its labels at those positions joined by " - ". For example, labels [A,X,1],
    ''' [A,X,2] and [A,Y,3] give positions 1 and 2, so the texts become "X - 1", "X - 2" and "Y -
    ''' 3". The search only runs when p_FirstLevelIndex is below p_LastLevelIndex and there are
    ''' items. The two indexes are used for nothing else.
    ''' </summary>
    Public Sub BuildText(ByVal p_FirstLevelIndex As Integer, ByVal p_LastLevelIndex As Integer)

        Dim refVal As String = ""
        Dim l_LabelsDiffer As Boolean
        Dim l_index As New List(Of Integer)

        Dim l_FirstLabelSetted As Boolean = True

        '-------------------------------------------------
        'calcola quali sono i checkpoint
        '-------------------------------------------------

        Dim l_LabelMaxCount As Integer = Integer.MaxValue

        ' Only positions that exist in every item's Labels are checked, so the bound is the
        ' shortest list's last index. With no items it stays Integer.MaxValue, but the guard below
        ' skips the loop. If any item has no labels, the bound is -1 and no position is checked.
        For Each l_item As VSCubeItem In Me.m_items
            l_LabelMaxCount = Math.Min(l_LabelMaxCount, l_item.Labels.Count - 1)
        Next

        If p_FirstLevelIndex < p_LastLevelIndex AndAlso Me.m_items.Count > 0 Then

            For i As Integer = 0 To l_LabelMaxCount

                l_FirstLabelSetted = True
                l_LabelsDiffer = False

                '-------------------------------------------------
                'cerca se c'è un'etichetta di inizio colonna
                '-------------------------------------------------

                For Each l_item As VSCubeItem In Me.m_items

                    ' The first item supplies the reference value for this position, and Continue
                    ' For avoids comparing it with itself.
                    If l_FirstLabelSetted Then
                        refVal = l_item.Labels.Item(i)
                        l_FirstLabelSetted = False
                        Continue For
                    End If

                    ' One mismatch is enough to mark the position, so the scan of the remaining
                    ' items stops.
                    If Not refVal = l_item.Labels.Item(i) Then
                        l_LabelsDiffer = True
                        Exit For
                    End If

                Next l_item

                '-------------------------------------------------
                'se non è stata trovata un'etichetta comune (te pareva)...
                '-------------------------------------------------
                If l_LabelsDiffer Then
                    l_index.Add(i)
                End If

            Next


        End If

        '-------------------------------------------------
        'se non ci sono checkpoint mette almeno il primo elemento
        '-------------------------------------------------

        If l_index.Count = 0 Then
            ' Position 0 is the fallback when all positions agree, when there is a single item, or
            ' when the search was skipped. An item with an empty Labels list then makes
            ' Labels.Item(0) throw ArgumentOutOfRangeException.
            l_index.Add(0)
        End If

        '-------------------------------------------------
        'costruisce il testo dell'elemento
        '-------------------------------------------------

        For Each l_item As VSCubeItem In Me.m_items
            ' Text is cleared first, so calling BuildText again replaces the old text instead of
            ' appending to it.
            l_item.Text = ""
            For Each l_value As Integer In l_index

                ' The separator goes only between parts, never before the first one.
                If l_item.Text.Length > 0 Then
                    l_item.Text += " - "
                End If


                l_item.Text += l_item.Labels.Item(l_value)

            Next l_value
        Next l_item

    End Sub

End Class

''' <summary>
''' Labels starts as an empty list, while Code, Text and Code_Group start as Nothing. Text is
''' normally filled by VSCubeItemList.BuildText.
''' </summary>
Public Class VSCubeItem

    Private m_code As String
    Private m_text As String
    Private m_Code_Group As String
    Private m_labels As New List(Of String)

    Public Property Code() As String
        Get
            Return Me.m_code
        End Get
        Set(ByVal p_value As String)
            Me.m_code = p_value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me.m_text
        End Get
        Set(ByVal p_value As String)
            Me.m_text = p_value
        End Set
    End Property

    Public Property Code_Group() As String
        Get
            Return Me.m_Code_Group
        End Get
        Set(ByVal p_value As String)
            Me.m_Code_Group = p_value
        End Set
    End Property

    Public Property Labels() As List(Of String)
        Get
            Return Me.m_labels
        End Get
        Set(ByVal p_value As List(Of String))
            Me.m_labels = p_value
        End Set
    End Property

End Class
