' A header cell that spans several column headers and paints one 30-pixel band over them, with the
' group's label inside. Member cells are added through AddColumn. getFirstColumn and getLastColumn
' pick the leftmost and rightmost visible, displayed members, and Paint sizes the band from their
' CurrentBounds. Paint also keeps the band from starting left of the previous group's painted
' right edge, which it reads through the owning collection. Each painted rectangle is stored so
' the next group can read it through CurrentBounds. Paint reads the collection, and so does
' turning HighLight on, so VsGroupeCollection must be set before either.
#Region "Imports"

Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms.VisualStyles
Imports System.Design

#End Region

Public Class VSDatagridViewHeaderGroup
    Inherits Windows.Forms.DataGridViewColumnHeaderCell

#Region "Champs"

    ''' <summary>
    ''' Member header cells keyed by insertion position 0, 1, 2…, because AddColumn uses the current
    ''' Count as the key.
    ''' </summary>
    Private _ColumnsHeader As System.Collections.Generic.Dictionary(Of Integer, VsDataGridViewColumnHeaderCell)
    Private _ColFirstColumn As VsDataGridViewColumnHeaderCell
    Private _ColLastColumn As VsDataGridViewColumnHeaderCell
    Private _Rect As System.Drawing.Rectangle
    Private _CStrNom As String
    Private _CStrLibelle As String
    Private _IsHighLight As Boolean
    Private _GroupCollection As VSDatagridViewHeaderGroupCollection
    ''' <summary>
    ''' Rectangle of the last band Paint actually drew; it stays Empty until a paint with positive
    ''' width.
    ''' </summary>
    Private _Bounds As System.Drawing.Rectangle
    Private _NumGroup As Short
    ''' <summary>
    ''' Held as Object so that Nothing can mean "no custom colour", in which case Paint falls back
    ''' to light grey.
    ''' </summary>
    Private _BackColor As Object

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' The group name is fixed here, since GroupName has no setter, while the label can later
    ''' change through Libelle.
    ''' </summary>
    Public Sub New(ByVal p_strNom As String, ByVal p_strLibelle As String)
        Me._ColumnsHeader = New Dictionary(Of Integer, VsDataGridViewColumnHeaderCell)
        Me._CStrLibelle = p_strLibelle
        Me._CStrNom = p_strNom
        Me._BackColor = Nothing
        Me._Rect = Rectangle.Empty
        Me._Bounds = Rectangle.Empty
    End Sub

#End Region

#Region "Méthodes implicites"

    ''' <summary>
    ''' Clears the member list and drops the links to the collection and the cached first and last
    ''' cells; the member cells themselves are not disposed.
    ''' </summary>
    Public Sub Dispose()
        Me._ColumnsHeader.Clear()
        Me._GroupCollection = Nothing
        Me._ColLastColumn = Nothing
        Me._ColFirstColumn = Nothing
    End Sub

#End Region

#Region "Proprietés"

    Public Property BackColor() As Color
        Get
            Return Me._BackColor
        End Get
        Set(ByVal Value As Color)
            Me._BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the same value does nothing. Only a change to True notifies the collection through
    ''' ChangeHighLightGroup, so turning it off just clears the flag.
    ''' </summary>
    Public Property HighLight() As Boolean
        Get
            Return Me._IsHighLight
        End Get
        Set(ByVal p_value As Boolean)
            If Me._IsHighLight <> p_value Then
                Me._IsHighLight = p_value
                If p_value = True Then
                    Me._GroupCollection.ChangeHighLightGroup(Me)
                End If
            End If
        End Set
    End Property

    Public Property VsGroupeCollection() As VSDatagridViewHeaderGroupCollection
        Get
            Return Me._GroupCollection
        End Get
        Set(ByVal Value As VSDatagridViewHeaderGroupCollection)
            Me._GroupCollection = Value
        End Set
    End Property

    Public ReadOnly Property CurrentBounds() As Rectangle
        Get
            Return Me._Bounds
        End Get
    End Property

    Public Property Libelle() As String
        Get
            Return Me._CStrLibelle
        End Get
        Set(ByVal value As String)
            Me._CStrLibelle = value
            ' Invalidates every member header so the new label is redrawn at once.
            Me.Invalidate()
        End Set
    End Property

    Public ReadOnly Property GroupName() As String
        Get
            Return Me._CStrNom
        End Get
    End Property

    Public Property NumGroup() As Short
        Get
            Return Me._NumGroup
        End Get
        Set(ByVal value As Short)
            Me._NumGroup = value
        End Set
    End Property

    Public ReadOnly Property ColumnsCount() As Integer
        Get
            Return Me._ColumnsHeader.Count
        End Get
    End Property

#End Region

#Region "Méthodes publiques"

    ''' <summary>
    ''' Overloads rather than overrides the base Paint, so the caller must invoke it explicitly with
    ''' the group's cell bounds.
    ''' </summary>
    Public Overloads Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle)

        Dim LastRight As Integer = 0
        ' When getPrevious yields this group itself, no left limit applies. Otherwise a displayed
        ' previous group's right edge becomes the lowest X the band may take.
        Dim PrevGroup As VSDatagridViewHeaderGroup = Me._GroupCollection.getPrevious(Me)
        If PrevGroup IsNot Me AndAlso PrevGroup.Displayed Then
            LastRight = PrevGroup.CurrentBounds.Right
        End If

        'on cherche la Premier et la dernière colonnes pour connaître la
        'longueur du Groupe
        Me._ColFirstColumn = Me.getFirstColumn
        If Me._ColFirstColumn IsNot Nothing Then
            ' Clamps the start so bands never overlap. For example, a first column at left 80
            ' after a previous band ending at 120 gives X 120.
            cellBounds.X = Math.Max(Me._ColFirstColumn.CurrentBounds.Left, LastRight)
            cellBounds.Y = 1
            cellBounds.Height = 30
        End If
        ' If no member is visible, both ends are Nothing and the incoming cellBounds width is kept
        ' unchanged.
        Me._ColLastColumn = Me.getLastColumn
        If Me._ColFirstColumn IsNot Nothing AndAlso Me._ColLastColumn IsNot Nothing Then
            ' Width runs from the band's X to the last column's right edge, e.g. X 100 and
            ' Right 340 give 240.
            cellBounds.Width = Me._ColLastColumn.CurrentBounds.Right - cellBounds.X
        End If

        ' A zero or negative width returns before _Bounds is updated, so CurrentBounds keeps the
        ' previously painted rectangle.
        If Not cellBounds.Width > 0 Then Exit Sub

        'on mémorise la surface du groupe
        Me._Bounds = cellBounds

        Dim cellBackground As LinearGradientBrush
        ' Vertical gradient to white from light blue when highlighted, else from BackColor if set,
        ' else from light grey.
        If Me._IsHighLight = True Then
            cellBackground = New LinearGradientBrush(cellBounds, Color.FromArgb(189, 237, 255), Color.White, 90.0F, False)
        Else
            If Me._BackColor IsNot Nothing Then
                cellBackground = New LinearGradientBrush(cellBounds, CType(Me._BackColor, Color), Color.White, 90.0F, False)
            Else
                cellBackground = New LinearGradientBrush(cellBounds, Color.FromArgb(255, 240, 240, 240), Color.White, 90.0F, False)
            End If
        End If
        graphics.FillRectangle(cellBackground, cellBounds)

        'On récuoère le premier Group visible
        Dim OneColumn As VsDataGridViewColumnHeaderCell = getFirstColumnText

        Dim IsScrolling As Boolean = Me._GroupCollection.Scrolling
        graphics.DrawRectangle(Pens.Gray, cellBounds)

        'on verifie si c'est la première colonne du groupf
        If OneColumn IsNot Nothing AndAlso OneColumn IsNot Me._ColFirstColumn Then
            cellBounds.X = OneColumn.CurrentBounds.X
        End If

        Dim groupTextBrush As SolidBrush = New SolidBrush(cellStyle.ForeColor)
        ' The text sits 3 pixels in from the left, and its Y is a third of the band height, which
        ' is 10 for the fixed 30.
        graphics.DrawString(Me._CStrLibelle, cellStyle.Font, groupTextBrush, New Point(cellBounds.Left + 3, cellBounds.Height / 3))
        groupTextBrush.Dispose()
        cellBackground.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the same 30-pixel band over a header that belongs to no group, using the cell style's
    ''' back colour and starting one pixel to the right.
    ''' </summary>
    Public Overloads Shared Sub Paint_Blank_Header(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle)

        cellBounds.X = cellBounds.Left + 1

        Dim cellBackground As LinearGradientBrush
        cellBounds.Height = 30
        cellBounds.Width = cellBounds.Width
        cellBounds.Y = 1
        cellBackground = New LinearGradientBrush(cellBounds, cellStyle.BackColor, Color.White, 90.0F, False)
        graphics.FillRectangle(cellBackground, cellBounds)
        cellBackground.Dispose()
    End Sub

    ''' <summary>
    ''' Shadows the base method, so it only runs when called through this type. Height is fixed at
    ''' 30. Width is the sum of the visible member columns' widths, but never less than the label
    ''' width: columns of 100 and 60 with a 50-pixel label give 160.
    ''' </summary>
    Public Shadows Function GetPreferredSize(ByVal graphics As System.Drawing.Graphics, ByVal cellStyle As DataGridViewCellStyle, ByVal rowIndex As Integer, ByVal constraintSize As System.Drawing.Size) As System.Drawing.Size
        Dim groupSize As System.Drawing.Size = New System.Drawing.Size

        'Je fixe la hauteur de la cellule à la hauteur des header de second
        'niveau afin de créer deux lignes pour le headerGroup
        groupSize.Height = 30
        ' A group with no members reports Size.Empty instead of a 30-high band.
        If Me._ColumnsHeader.Count = 0 Then Return Size.Empty

        ' Label width measured within the 30-pixel band height.
        Dim labelWidth As Integer = System.Windows.Forms.DataGridViewCell.MeasureTextWidth(graphics, Me._CStrLibelle, cellStyle.Font, 30, System.Windows.Forms.TextFormatFlags.Default)
        'on calcule la longueur du groupe en additionnat la longueur de chaque
        'header de la collection
        For Each OneColumn In Me._ColumnsHeader.Values
            If OneColumn.Visible Then
                groupSize.Width = groupSize.Width + OneColumn.OwningColumn.Width
            End If
        Next
        groupSize.Width = Math.Max(labelWidth, groupSize.Width)

        Return groupSize
    End Function

    ''' <summary>
    ''' Renvoie ou définit la taille et la position d'une cellule par rapport
    ''' à sa ligne
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="rowIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetContentBounds(ByVal graphics As System.Drawing.Graphics, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal rowIndex As Integer) As System.Drawing.Rectangle
        ' Keeps the base position but forces the height to the group band's 30 pixels.
        Dim contentBounds As System.Drawing.Rectangle = MyBase.GetContentBounds(graphics, cellStyle, rowIndex)

        contentBounds.Height = 30

        Return contentBounds
    End Function

    ''' <summary>
    ''' Invalide le Groupe afin de le redessiner
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Invalidate()
        ' Each member header is invalidated in its own grid; members not yet attached to a grid
        ' are skipped.
        Dim Grid As VSDataGridView
        For Each OneColHeader In Me._ColumnsHeader.Values
            Grid = OneColHeader.VSDataGridView
            If Grid IsNot Nothing Then
                OneColHeader.VSDataGridView.InvalidateCell(OneColHeader.OwningColumn.HeaderCell)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends under key Count and returns the new count. The same cell can be added twice under
    ''' two keys and would then be counted twice in GetPreferredSize.
    ''' </summary>
    Public Function AddColumn(ByRef p_Column As VsDataGridViewColumnHeaderCell) As Integer
        Me._ColumnsHeader.Add(Me._ColumnsHeader.Count, p_Column)

        Me._ColLastColumn = getLastColumn()
        Me._ColFirstColumn = getFirstColumn()

        ' Only the latest added column's width is kept here; earlier widths are overwritten.
        Me._Rect.Width = p_Column.Size.Width

        Return Me._ColumnsHeader.Count
    End Function

    Public Function getColumn(ByVal p_shtNum As Short) As VsDataGridViewColumnHeaderCell
        ' The argument is an insertion position; a position never added makes the Dictionary throw
        ' KeyNotFoundException.
        Return Me._ColumnsHeader.Item(p_shtNum)
    End Function

    ''' <summary>
    ''' Scans for the smallest DisplayIndex among members that are visible, displayed and attached
    ''' to a grid. It returns Nothing when none qualify, and on a tie the first one met wins.
    ''' </summary>
    Public Function getFirstColumn() As VsDataGridViewColumnHeaderCell
        Dim FirstDisplayIndex As Integer = Integer.MaxValue
        Dim FirstGridColumn As VsDataGridViewColumnHeaderCell = Nothing
        For Each OneColumn In Me._ColumnsHeader.Values
            Dim ColumnIsVisible As Boolean = OneColumn.OwningColumn.Visible
            If ColumnIsVisible AndAlso OneColumn.OwningColumn.Displayed AndAlso OneColumn.OwningColumn.DisplayIndex < FirstDisplayIndex AndAlso OneColumn.OwningColumn.DataGridView IsNot Nothing Then
                FirstDisplayIndex = OneColumn.OwningColumn.DisplayIndex
                FirstGridColumn = OneColumn
            End If
        Next
        Return FirstGridColumn
    End Function

    ''' <summary>
    ''' Same scan as getFirstColumn, except that the grid's first scrolling column is skipped when
    ''' part of it is scrolled out, so the label is not drawn half-hidden.
    ''' </summary>
    Public Function getFirstColumnText() As VsDataGridViewColumnHeaderCell
        Dim FirstDisplayIndex As Integer = Integer.MaxValue
        Dim FirstGridColumn As VsDataGridViewColumnHeaderCell = Nothing
        For Each OneColumn In Me._ColumnsHeader.Values
            Dim ColumnIsVisible As Boolean = OneColumn.OwningColumn.Visible
            If ColumnIsVisible AndAlso OneColumn.OwningColumn.Displayed AndAlso OneColumn.OwningColumn.DisplayIndex < FirstDisplayIndex AndAlso OneColumn.OwningColumn.DataGridView IsNot Nothing Then
                'Dans le cas où la colonne est la number_one, c'est à dire la
                'colonne la plus à gauche, on prend en compte le Scroll,
                'sinon on affiche une ligne comme réference pour le Groupe
                If OneColumn.OwningColumn.DataGridView.FirstDisplayedScrollingColumnIndex = OneColumn.ColumnIndex _
                    AndAlso OneColumn.OwningColumn.DataGridView.FirstDisplayedScrollingColumnHiddenWidth <> 0 Then
                    ' With a single member there is no other column to fall back on, so the partly
                    ' hidden one is still taken.
                    If Not Me._ColumnsHeader.Count > 1 Then
                        FirstDisplayIndex = OneColumn.OwningColumn.DisplayIndex
                        FirstGridColumn = OneColumn
                    End If
                Else
                    FirstDisplayIndex = OneColumn.OwningColumn.DisplayIndex
                    FirstGridColumn = OneColumn
                End If
            End If
        Next
        Return FirstGridColumn
    End Function

    ''' <summary>
    ''' Scans for the largest DisplayIndex among visible, displayed members. Unlike the first-column
    ''' scans, it does not require the column to be attached to a grid.
    ''' </summary>
    Public Function getLastColumn() As VsDataGridViewColumnHeaderCell
        Dim LastDisplayIndex As Integer = Integer.MinValue
        Dim LastGridColumn As VsDataGridViewColumnHeaderCell = Nothing
        For Each OneColumn In Me._ColumnsHeader.Values
            Dim ColumnIsVisible As Boolean = OneColumn.OwningColumn.Visible
            If ColumnIsVisible AndAlso OneColumn.OwningColumn.Displayed _
            AndAlso OneColumn.OwningColumn.DisplayIndex > LastDisplayIndex Then
                LastDisplayIndex = OneColumn.OwningColumn.DisplayIndex
                LastGridColumn = OneColumn
            End If
        Next
        Return LastGridColumn
    End Function

#End Region

End Class
