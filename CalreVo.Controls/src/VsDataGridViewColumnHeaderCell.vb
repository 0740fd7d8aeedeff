' Draws a custom column header cell for a VSDataGridView and handles input on it. The header can
' show an optional 16 px add button in its bottom-right corner, vertical text, a sort triangle,
' and a 30 px group band along the top when the grid has any groups. Paint stores the cell's drawn
' rectangle in m_CurrentBounds, and the click and mouse-down handlers hit-test against that stored
' rectangle, so hit-testing always reflects the last paint. Mouse-move, mouse-down and mouse-up
' set hover and pressed flags. The next Paint reads those flags to pick the normal, highlighted or
' pressed button drawing. A click on the header body cycles the sort order and updates column
' selection through the grid, while a click on the button or the band raises ButtonAddClick or
' GroupClick.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class VsDataGridViewColumnHeaderCell
    Inherits System.Windows.Forms.DataGridViewColumnHeaderCell
    ''' <summary>
    ''' When True, Paint draws the header text rotated by -90 degrees, and both size methods swap
    ''' width and height.
    ''' </summary>
    Private m_DrawTextVert As Boolean
    ''' <summary>
    ''' Controls whether the add button is drawn, hit-tested and counted in the cell's width. It
    ''' also moves the sort triangle 16 px further left.
    ''' </summary>
    Private m_AddButtonVisible As Boolean
    ''' <summary>
    ''' DrawButtonAdd casts this to PushButtonState before passing it to ButtonRenderer.
    ''' </summary>
    Private m_ButtonState As System.Windows.Forms.ButtonState
    ''' <summary>
    ''' True while OnMouseMove finds the pointer over the add button. Paint draws the highlighted
    ''' button when this is set and the button is not pressed.
    ''' </summary>
    Private m_MouseEnterButtonAdd As Boolean
    ''' <summary>
    ''' Set by a mouse-down on the add button and cleared by any mouse-up. While it is set, Paint
    ''' draws the button in the pressed style.
    ''' </summary>
    Private m_ButtonPressed As Boolean
    ''' <summary>
    ''' Cell rectangle from the last Paint, with the group band already removed. OnClick and
    ''' OnMouseDown hit-test the add button and the band against it.
    ''' </summary>
    Private m_CurrentBounds As Rectangle
    ''' <summary>
    ''' Text drawn on the add button in a symbol font by DrawButton and DrawButtonPressed. The shown
    ''' code never uses it as a tooltip.
    ''' </summary>
    Private m_ToolTipText As String = "Additional String"
    ''' <summary>
    ''' Group this column belongs to, or Nothing. When it is set, the band hit test is active, Paint
    ''' calls Groupe.Paint, and GetPreferredSize can widen the column to the group label.
    ''' </summary>
    Private m_Groupe As VSDatagridViewHeaderGroup
    ''' <summary>
    ''' Colours for the unpressed button. Both constructors fill them from string table entries, and
    ''' DrawButton and DrawButtonAdd read them.
    ''' </summary>
    Private m_ButtonPressedBgOutOpacity As Color
    Private m_ButtonPressedBgCenterOpacity As Color
    Private m_ButtonPressedBorderOutOpacity As Color
    Private m_ButtonPressedBorderInOpacity As Color
    Private m_ButtonPressedGlossyNorthOpacity As Color
    Private m_ButtonPressedGlossySouthOpacity As Color
    ''' <summary>
    ''' Colours for the pressed button, read only by DrawButtonPressed. The constructors set them
    ''' from fixed hex codes; callers may overwrite any of them.
    ''' </summary>
    Public ButtonPressedBgOut As Color
    Public ButtonPressedBgCenter As Color
    Public ButtonPressedBorderOut As Color
    Public ButtonPressedBorderIn As Color
    Public ButtonPressedGlossyNorth As Color
    Public ButtonPressedGlossySouth As Color
    ''' <summary>
    ''' Holds the numeric SortOrder value unchanged. The property converts it back, so None,
    ''' Ascending and Descending survive the round trip as distinct values.
    ''' </summary>
    Private m_SortGlyphDirection As ListSortDirection
    ''' <summary>
    ''' True while the pointer is over the header body, away from the button and the band.
    ''' OnMouseMove sets it, and the enter, leave and unshare hooks clear it. Paint uses it for the
    ''' hover tint and to suppress the gray selected background.
    ''' </summary>
    Private m_MouseOverCellAdd As Boolean
#Region "Delegate Group Header Button Add"
    ''' <summary>
    ''' Raised by OnClick when the click lands on the add button. Nothing else happens for that
    ''' click: no sort and no selection change.
    ''' </summary>
    Event ButtonAddClick(ByRef sender As Object, ByRef e As DataGridViewCellEventArgs)
    ''' <summary>
    ''' Raised by OnClick when the click lands in the group band. It fires before the base click and
    ''' the column selection update.
    ''' </summary>
    Event GroupClick(ByRef sender As Object, ByRef e As DataGridViewCellEventArgs)
#End Region

#Region "Control properties"
    Public Shadows Property DrawTextVertical() As Boolean
        Get
            Return m_DrawTextVert
        End Get
        Set(ByVal value As Boolean)
            m_DrawTextVert = value
        End Set
    End Property
    Public Shadows Property AddButtonVisible() As Boolean
        Get
            Return m_AddButtonVisible
        End Get
        Set(ByVal value As Boolean)
            m_AddButtonVisible = value
        End Set
    End Property
    ''' <summary>
    ''' CType returns Nothing when the cell has no grid and throws InvalidCastException for any
    ''' other grid type. The handlers and Paint dereference it without checks, so the cell must sit
    ''' in a VSDataGridView.
    ''' </summary>
    Public ReadOnly Property VSDataGridView As VSDataGridView
        Get
            Return CType(DataGridView, VSDataGridView)
        End Get
    End Property
    Public Property Groupe As VSDatagridViewHeaderGroup
        Get
            Return m_Groupe
        End Get
        Set(ByVal value As VSDatagridViewHeaderGroup)
            m_Groupe = value
        End Set
    End Property
    ''' <summary>
    ''' Because Paint stores the rectangle after shifting it down, Y and Height exclude the 30 px
    ''' group band whenever groups exist.
    ''' </summary>
    Public ReadOnly Property CurrentBounds As Rectangle
        Get
            Return m_CurrentBounds
        End Get
    End Property
    ''' <summary>
    ''' Shadows the base property, so the value lives only in this cell's field. Paint draws the
    ''' triangle itself from this value, and OnClick advances it after each sort.
    ''' </summary>
    Public Shadows Property SortGlyphDirection() As System.Windows.Forms.SortOrder
        Get
            Return CType(m_SortGlyphDirection, SortOrder)
        End Get
        Set(ByVal value As SortOrder)
            m_SortGlyphDirection = CType(value, ListSortDirection)
        End Set
    End Property
    ''' <summary>
    ''' Throws InvalidCastException if the owning column is not a VSDataGridViewColumn. OnClick,
    ''' Paint and GetPreferredSize read its RelationActive, SortedLinkColumn, Copied and
    ''' AutoSizeWidth members.
    ''' </summary>
    Public Shadows ReadOnly Property OwningColumn As VSDataGridViewColumn
        Get
            Return CType(MyBase.OwningColumn, VSDataGridViewColumn)
        End Get

    End Property
#End Region


#Region "Clone Method"
    ''' <summary>
    ''' Copy constructor used by Clone. It copies only AddButtonVisible and DrawTextVertical from
    ''' p_Header. The group, sort direction, hover and pressed flags, and any changed pressed
    ''' colours start at their defaults. The unpressed colours come from different string table
    ''' entries than in the parameterless constructor.
    ''' </summary>
    Public Sub New(ByRef p_Header As VsDataGridViewColumnHeaderCell)
        MyBase.New()
        m_ButtonPressedBgOutOpacity = ParseHexColor(StringTable.cmj(38829))
        m_ButtonPressedBgCenterOpacity = ParseHexColor(StringTable.cmj(38789))
        m_ButtonPressedBorderOutOpacity = ParseHexColor(StringTable.cmj(38781))
        m_ButtonPressedBorderInOpacity = ParseHexColor(StringTable.cmj(38805))
        m_ButtonPressedGlossyNorthOpacity = ParseHexColor(StringTable.cmj(38837))
        m_ButtonPressedGlossySouthOpacity = ParseHexColor(StringTable.cmj(38845))
        ' ParseHexColor reads the six digits as red, green, blue pairs. For example, "F39507"
        ' gives 243, 149, 7, fully opaque.
        ButtonPressedBgOut = ParseHexColor("F39507")
        ButtonPressedBgCenter = ParseHexColor("F6AF2B")
        ButtonPressedBorderOut = ParseHexColor("BF8111")
        ButtonPressedBorderIn = ParseHexColor("F9BD37")
        ButtonPressedGlossyNorth = ParseHexColor("FAC234")
        ButtonPressedGlossySouth = ParseHexColor("F4A506")
        m_ButtonState = ButtonState.Normal
        m_AddButtonVisible = p_Header.AddButtonVisible
        m_DrawTextVert = p_Header.DrawTextVertical
    End Sub
    ''' <summary>
    ''' Default constructor. m_ButtonState keeps its zero default here, and both flags start False.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_ButtonPressedBgOutOpacity = ParseHexColor(StringTable.cmj(38699))
        m_ButtonPressedBgCenterOpacity = ParseHexColor(StringTable.cmj(38707))
        m_ButtonPressedBorderOutOpacity = ParseHexColor(StringTable.cmj(38723))
        m_ButtonPressedBorderInOpacity = ParseHexColor(StringTable.cmj(38715))
        m_ButtonPressedGlossyNorthOpacity = ParseHexColor(StringTable.cmj(38683))
        m_ButtonPressedGlossySouthOpacity = ParseHexColor(StringTable.cmj(38675))
        ButtonPressedBgOut = ParseHexColor("F39507")
        ButtonPressedBgCenter = ParseHexColor("F6AF2B")
        ButtonPressedBorderOut = ParseHexColor("BF8111")
        ButtonPressedBorderIn = ParseHexColor("F9BD37")
        ButtonPressedGlossyNorth = ParseHexColor("FAC234")
        ButtonPressedGlossySouth = ParseHexColor("F4A506")
    End Sub
    ''' <summary>
    ''' Only drops the group reference, so the cell stops hit-testing and painting its own group. It
    ''' releases no drawing resources.
    ''' </summary>
    Public Sub Dispose()
        Groupe = Nothing
    End Sub
    ''' <summary>
    ''' Builds the copy through the copy constructor, so a clone keeps the button and vertical-text
    ''' flags but not the group or the sort state.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim dataGridViewCell As _
            VsDataGridViewColumnHeaderCell = _
            Me

        ' Use the constructor that takes a cell.

        Return New VsDataGridViewColumnHeaderCell(dataGridViewCell)

    End Function

#End Region
#Region "Mouse actions"
    Protected Overrides Sub OnContentClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnContentClick(e)
    End Sub
    Protected Overrides Sub OnEnter(ByVal rowIndex As Integer, ByVal throughMouseClick As Boolean)
        MyBase.OnEnter(rowIndex, throughMouseClick)
    End Sub
    Protected Overrides Sub OnLeave(ByVal rowIndex As Integer, ByVal throughMouseClick As Boolean)
        MyBase.OnLeave(rowIndex, throughMouseClick)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        ' The position comes from the grid rather than from e. The tests below compare it with
        ' m_CurrentBounds, which holds the cellBounds Paint received, so both must be in the same
        ' coordinate space.
        Dim clickPosition As System.Drawing.Point = VSDataGridView.CurrentClickPosition()
#Region "Click logic"
        ' The add button takes precedence over everything else. For example, with stored bounds
        ' Right 200 and Bottom 60, a click at (185, 50) falls in the button square (182, 42, 16,
        ' 16) and only raises ButtonAddClick.
        If IsInsideRectangle(clickPosition, m_CurrentBounds) Then
            RaiseEvent ButtonAddClick(Me, e)
            Exit Sub
        End If

        ' The band spans the column's width and reaches 30 px down from Y = 0. A click there
        ' raises GroupClick and may change selection, but it never sorts.
        If IsInsideGroupRectangle(clickPosition, m_CurrentBounds) Then

            RaiseEvent GroupClick(Me, e)
            MyBase.OnClick(e)
            ' When the grid's selection-on-click switch is off, the handler stops here. Otherwise
            ' Ctrl adds this column, Shift selects a range up to it, and a plain click replaces
            ' the selection.
            If VSDataGridView.ActivateColumnSelectionOnClick = False Then Exit Sub
            If My.Computer.Keyboard.CtrlKeyDown Then
                VSDataGridView.ColumnSelectionAdd(ColumnIndex)
            ElseIf My.Computer.Keyboard.ShiftKeyDown Then
                VSDataGridView.ColumnSelectionRange(ColumnIndex)

            Else
                VSDataGridView.ColumnSelectionChange(ColumnIndex)

            End If
            Exit Sub
        End If


        MyBase.OnClick(e)

        ' Alt is sampled once, before sorting. With Alt held, the click adds this column to, or
        ' removes it from, a multi-column sort instead of replacing the whole sort.
        Dim lbnAltKeyPressed As Boolean = My.Computer.Keyboard.AltKeyDown


        ' A SizeWE cursor means the pointer sits on a column edge. Such a click ends a resize, so
        ' it neither sorts nor changes selection.
        If VSDataGridView.Cursor = Cursors.SizeWE Then
            Exit Sub 'if you are in a resize
        End If
        ' Clicks with Ctrl or Shift skip sorting and only change selection further down. A plain
        ' click or an Alt click sorts.
        If Not My.Computer.Keyboard.CtrlKeyDown AndAlso Not My.Computer.Keyboard.ShiftKeyDown Then
            'Does the column have sorting?
            If Not OwningColumn.SortMode = DataGridViewColumnSortMode.NotSortable Then
                'If in a RelationScreen Deactivate Sort
                If Not OwningColumn.RelationActive Then
                    'An unbound column sorts only through its Link Column
                    If OwningColumn.IsDataBound OrElse Not OwningColumn.SortedLinkColumn = -1 Then

                        ' Three-state cycle driven by the stored glyph: None goes to Ascending,
                        ' Ascending to Descending, Descending back to None. For example, three
                        ' plain clicks on a sortable bound column sort it up, then down, then
                        ' UnSort clears the grid's sorting.
                        Select Case SortGlyphDirection
                            ' Switching SortMode to Programmatic before sorting means the grid's
                            ' own automatic header sort does not also act on the click.
                            Case System.Windows.Forms.SortOrder.None
                                'Sort Ascending
                                OwningColumn.SortMode = DataGridViewColumnSortMode.Programmatic

                                If lbnAltKeyPressed Then
                                    VSDataGridView.AddSort(OwningColumn, ListSortDirection.Ascending)
                                Else
                                    VSDataGridView.Sort(OwningColumn, ListSortDirection.Ascending)

                                End If

                                'Draw the Glyph
                                SortGlyphDirection = SortOrder.Ascending
                            Case System.Windows.Forms.SortOrder.Ascending
                                OwningColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                                If lbnAltKeyPressed Then
                                    VSDataGridView.AddSort(OwningColumn, ListSortDirection.Descending)
                                Else
                                    VSDataGridView.Sort(OwningColumn, ListSortDirection.Descending)

                                End If
                                'Draw the Glyph
                                SortGlyphDirection = SortOrder.Descending

                            ' From Descending the glyph returns to None. Alt removes only this
                            ' column from the sort, while a plain click clears all sorting.
                            Case System.Windows.Forms.SortOrder.Descending
                                If lbnAltKeyPressed Then
                                    VSDataGridView.RemoveSort(OwningColumn)
                                Else
                                    VSDataGridView.UnSort()
                                End If
                                'DrawGlyph Remove
                                SortGlyphDirection = SortOrder.None

                        End Select
                    End If
                End If
            End If
        End If

        ' Plain and Alt clicks reach this point after sorting, so a sorting click also updates
        ' column selection.
        If VSDataGridView.ActivateColumnSelectionOnClick = False Then Exit Sub
        If My.Computer.Keyboard.CtrlKeyDown Then
            VSDataGridView.ColumnSelectionAdd(ColumnIndex)
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            VSDataGridView.ColumnSelectionRange(ColumnIndex)

        Else
            VSDataGridView.ColumnSelectionChange(ColumnIndex)

        End If
#End Region

    End Sub

    ''' <summary>
    ''' Pressing the add button only records the pressed state and skips the base handler. A press
    ''' in the group band also skips the base handler, so only presses elsewhere reach it.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Dim clickPosition As System.Drawing.Point = VSDataGridView.CurrentClickPosition()
        If IsInsideRectangle(clickPosition, m_CurrentBounds) Then
            m_ButtonPressed = True
            Exit Sub
        End If

        If IsInsideGroupRectangle(clickPosition, m_CurrentBounds) Then
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
        ' Entering and leaving clear the body-hover flag. OnMouseMove sets it again once the
        ' pointer is over the body.
        m_MouseOverCellAdd = False
        MyBase.OnMouseEnter(rowIndex)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal rowIndex As Integer)
        m_MouseOverCellAdd = False
        MyBase.OnMouseLeave(rowIndex)
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' Any mouse-up clears the flag, wherever it happens. The next Paint then shows the normal
        ' or hover button.
        m_ButtonPressed = False
        MyBase.OnMouseUp(e)
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        'If the Column is in Resize then exit
        Select Case Me.VSDataGridView.Resizing
            ' While the grid is resizing a column, only the base handler runs and the hover state
            ' is left untouched. In every other case the base OnMouseMove is not called.
            Case True
                MyBase.OnMouseMove(e)
                Exit Sub
            Case Else
        End Select

        ' e.Location is relative to the cell, so the test uses a rectangle at (0, 0). For a 120 x
        ' 60 cell, the button square is (102, 42, 16, 16).
        Dim _blnInside As Boolean = IsInsideRectangle(e.Location, New System.Drawing.Rectangle(0, 0, Me.Size.Width, Me.Size.Height))
        m_MouseOverCellAdd = False
        ' The cell is invalidated only when the over-button state changes, not on every move.
        If m_MouseEnterButtonAdd = True Then
            If _blnInside = False Then
                m_MouseEnterButtonAdd = False
                VSDataGridView.InvalidateCell(Me.OwningColumn.HeaderCell)
            End If
        ElseIf _blnInside Then
            m_MouseEnterButtonAdd = True
            VSDataGridView.InvalidateCell(Me.OwningColumn.HeaderCell)
        End If
        ' Over the button, the body-hover flag stays False and the group highlight is left as it
        ' was.
        If _blnInside Then Exit Sub

        _blnInside = IsInsideGroupRectangle(e.Location, New System.Drawing.Rectangle(0, 0, Me.Size.Width, Me.Size.Height))
        ' With no group, any position off the button counts as body hover. No invalidation happens
        ' on this path.
        If Groupe Is Nothing Then
            m_MouseOverCellAdd = True
            Exit Sub
        End If
        ' Entering the band turns on the group highlight once and repaints the group strip through
        ' the grid's Groupes object.
        If _blnInside Then
            If Groupe.HighLight = False Then
                Groupe.HighLight = True
                VSDataGridView.Groupes.Invalidate()
            End If
            Exit Sub
        End If
        ' Leaving the band clears the highlight. The cell is then marked as body-hovered and
        ' invalidated.
        If Groupe.HighLight = True Then
            Groupe.HighLight = False
            VSDataGridView.Groupes.Invalidate()
        End If
        m_MouseOverCellAdd = True
        VSDataGridView.InvalidateCell(Me.OwningColumn.HeaderCell)
    End Sub
    Protected Overrides Function MouseLeaveUnsharesRow(ByVal rowIndex As Integer) As Boolean
        ' The grid calls these unshare hooks before the matching mouse events. Clearing the flag
        ' here means a stale body hover is not painted.
        m_MouseOverCellAdd = False
        Return MyBase.MouseLeaveUnsharesRow(rowIndex)
    End Function
    Protected Overrides Function MouseMoveUnsharesRow(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) As Boolean

        m_MouseOverCellAdd = False
        Return MyBase.MouseMoveUnsharesRow(e)
    End Function
    Protected Overrides Function EnterUnsharesRow(ByVal rowIndex As Integer, ByVal throughMouseClick As Boolean) As Boolean

        Return MyBase.EnterUnsharesRow(rowIndex, throughMouseClick)
    End Function
    Protected Overrides Function LeaveUnsharesRow(ByVal rowIndex As Integer, ByVal throughMouseClick As Boolean) As Boolean

        Return MyBase.LeaveUnsharesRow(rowIndex, throughMouseClick)
    End Function
    Protected Overrides Function MouseEnterUnsharesRow(ByVal rowIndex As Integer) As Boolean
        m_MouseOverCellAdd = False
        Return MyBase.MouseEnterUnsharesRow(rowIndex)
    End Function

#End Region
#Region "Helper functions"
    ''' <summary>
    ''' Returns False whenever the button is hidden. Otherwise the button is a 16 px square 2 px in
    ''' from the bottom-right corner: Right 200 and Bottom 60 give (182, 42, 16, 16). Contains
    ''' excludes the right and bottom edges, so x = 198 misses.
    ''' </summary>
    Private Function IsInsideRectangle(ByVal p_Location As System.Drawing.Point, ByVal p_Rectangle As System.Drawing.Rectangle) As Boolean
        Dim _Rectangle As System.Drawing.Rectangle
        If m_AddButtonVisible = True Then
            _Rectangle.X = p_Rectangle.Right - 18
            _Rectangle.Y = p_Rectangle.Bottom - 18
            _Rectangle.Width = 16
            _Rectangle.Height = 16
            If _Rectangle.Contains(p_Location) = True Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns False when the cell has no group. The band takes its X and width from the rectangle,
    ''' but Y is fixed at 0 and the height at 30, whatever the rectangle's own Y.
    ''' </summary>
    Private Function IsInsideGroupRectangle(ByVal p_Location As System.Drawing.Point, ByVal p_Rectangle As System.Drawing.Rectangle) As Boolean
        Dim _Rectangle As System.Drawing.Rectangle
        If Not m_Groupe Is Nothing Then
            _Rectangle.X = p_Rectangle.X
            _Rectangle.Y = 0
            _Rectangle.Width = p_Rectangle.Width
            _Rectangle.Height = 30
            If _Rectangle.Contains(p_Location) = True Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

#Region "Paint Method"
    ''' <summary>
    ''' Paints background, borders, text, button, sort triangle, group band and right-edge separator
    ''' in that order. Later parts draw over earlier ones.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal dataGridViewElementState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)


        ' Checked once per paint. When any group exists, every header reserves the band, so
        ' headers without a group still line up with grouped ones.
        Dim _blnGroupExiste As Boolean = VSDataGridView.GroupExiste()

        Dim _CellStyle As New DataGridViewCellStyle(cellStyle)
        Dim _RowHeaderHeight As Integer


        If _blnGroupExiste Then
            ' Reserves the top 30 px for the band. For example, Y 0 and Height 60 become Y 30 and
            ' Height 30, and the rest of Paint works in this smaller rectangle.
            cellBounds.Height = cellBounds.Height - 30
            cellBounds.Y += 30
        End If

        ' Ensure that the cell borders are redrawn when they are repainted. 
        paintParts = System.Windows.Forms.DataGridViewPaintParts.Background Or System.Windows.Forms.DataGridViewPaintParts.Border Or System.Windows.Forms.DataGridViewPaintParts.Focus Or System.Windows.Forms.DataGridViewPaintParts.SelectionBackground
        If m_MouseOverCellAdd Then
            Dim _StartColor As Color
            Dim _EndColor As Color
            _StartColor = Color.FromArgb(227, 247, 255)
            _EndColor = Color.FromArgb(183, 231, 251)
            ' The gradient runs from top to bottom because of the 90-degree angle.
            Using _colTintBrush As New LinearGradientBrush(cellBounds, _StartColor, _EndColor, 90)
                graphics.FillRectangle(_colTintBrush, cellBounds)
            End Using

            paintParts = paintParts And Not System.Windows.Forms.DataGridViewPaintParts.Background
        End If

        ' Background colour choice: gray for a selected column unless it is hovered, otherwise the
        ' header cell's own style colour if one is set, otherwise the caller's style colour.
        ' _CellStyle is a copy, so the caller's style is not changed.
        If OwningColumn.Selected = True And Not m_MouseOverCellAdd Then
            _CellStyle.BackColor = Color.Gray
        ElseIf Not OwningColumn.HeaderCell.Style.BackColor = Color.Empty Then
            _CellStyle.BackColor = OwningColumn.HeaderCell.Style.BackColor
        End If

        Using _BackBrush As New System.Drawing.SolidBrush(_CellStyle.BackColor)
            graphics.FillRectangle(_BackBrush, cellBounds)
        End Using

        Dim _FontSize As SizeF
        Dim _SortDirection As SortOrder

        ' Background is removed because it was just filled. The base still paints borders, focus
        ' and selection, and it gets empty value strings so it draws no text.
        paintParts = paintParts And Not System.Windows.Forms.DataGridViewPaintParts.Background
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, "", "", errorText, cellStyle, advancedBorderStyle, paintParts)
        ' Stores the shifted bounds for the next click and mouse-down hit tests.
        m_CurrentBounds.Width = cellBounds.Width
        m_CurrentBounds.Height = cellBounds.Height
        m_CurrentBounds.X = cellBounds.X
        m_CurrentBounds.Y = cellBounds.Y

        If m_DrawTextVert = True Then
            Dim _X As Integer = cellBounds.Left
            ' MatrixOrder.Append applies each step after the previous one. Points are shifted,
            ' then rotated -90 degrees so text reads bottom to top, then moved into the cell near
            ' its bottom, less the row header width and 5 px.
            graphics.TranslateTransform(-clipBounds.X, clipBounds.Y, MatrixOrder.Append) 'Traduit Vers (0,0)
            graphics.RotateTransform(-90, MatrixOrder.Append)
            If VSDataGridView.RowHeadersVisible = True Then _RowHeaderHeight = VSDataGridView.RowHeadersWidth Else _RowHeaderHeight = 0
            graphics.TranslateTransform(m_CurrentBounds.X, m_CurrentBounds.Y + (m_CurrentBounds.Height - _RowHeaderHeight) - 5, MatrixOrder.Append) 'Traduit Vers (0,0)

            'Text into a rotated system
            Using _TextFormat As New StringFormat(StringFormatFlags.NoClip)
                graphics.DrawString(CType(value, String), cellStyle.Font, Brushes.Black, New Point, _TextFormat)
            End Using
            ' Returns to the identity transform, so the button, triangle, band and edge lines
            ' below are drawn unrotated.
            graphics.ResetTransform()
        Else
            ' _RowHeaderHeight is reused here as the band offset for centring.
            If _blnGroupExiste Then _RowHeaderHeight = 30

            _FontSize = MeasureTextSize(graphics, CType(Me.Value, String), cellStyle.Font, TextFormatFlags.Default)
            Using _TextFormat As New StringFormat(StringFormatFlags.NoWrap)
                ' Text starts 3 px from the left edge and is centred vertically in the clip area
                ' below the band. Example: clip height 55, band 30 and text height 15 give Y = 30
                ' + (55 - 45) / 2 = 35.
                graphics.DrawString(CType(value, String), cellStyle.Font, Brushes.Black, New Rectangle(cellBounds.Left + 3, CInt(_RowHeaderHeight + (clipBounds.Height - (_RowHeaderHeight + _FontSize.Height)) / 2), cellBounds.Width - 1, cellBounds.Height - 1), _TextFormat)
            End Using
        End If


        ' Button drawing precedence: a hidden button draws nothing, a pressed button beats hover,
        ' and hover without a press gets the highlight.
        If m_AddButtonVisible = False Then
        ElseIf m_MouseEnterButtonAdd = True And m_ButtonPressed = False Then
            DrawButton(graphics, cellBounds, Corners.All, True)
        ElseIf m_ButtonPressed = True Then
            DrawButtonPressed(graphics, cellBounds, Corners.All)
        Else
            DrawButton(graphics, cellBounds, Corners.All, False)
        End If


        _SortDirection = SortGlyphDirection
        ' Nothing converts to 0, which is SortOrder.None, so no triangle is drawn for an unsorted
        ' column.
        If Not _SortDirection = Nothing Then
            Select Case _SortDirection
                    'Needs SortGlyph
                Case SortOrder.Ascending, SortOrder.Descending
                    DrawSortGlyph(graphics, clipBounds, cellBounds)

            End Select
        End If

        If Not Groupe Is Nothing Then
            ' The band is painted after the header body, using the already shifted cellBounds
            ' together with the clip rectangle.
            Groupe.Paint(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
        ElseIf _blnGroupExiste Then

            ' Draws an empty band for a column without a group, so it matches grouped columns when
            ' any groups exist.
            VSDatagridViewHeaderGroup.Paint_Blank_Header(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
        End If

        If OwningColumn.Copied Then
            Using bShape As New Pen(Brushes.Blue, 2)
                graphics.DrawLine(bShape, New Point(cellBounds.Right, cellBounds.Bottom - 2), New Point(cellBounds.Left, cellBounds.Bottom - 2))
            End Using
        End If

        ' A light gray line at Right - 1 and a white line at Right together form the column
        ' separator. Both are inset 1 px at the top and 2 px at the bottom.
        graphics.DrawLine(Pens.LightGray, cellBounds.Right - 1, cellBounds.Top + 1, cellBounds.Right - 1, cellBounds.Bottom - 2)

        graphics.DrawLine(Pens.White, cellBounds.Right, cellBounds.Top + 1, cellBounds.Right, cellBounds.Bottom - 2)
        _CellStyle = Nothing

    End Sub

    ''' <summary>
    ''' Fills a dark gray triangle pointing up for ascending or down for descending in a 16 px box.
    ''' Nothing is drawn for None.
    ''' </summary>
    Private Sub DrawSortGlyph(ByVal p_Graphics As Graphics, ByVal p_ClipBounds As Rectangle, ByVal p_CellBounds As Rectangle)

        Dim marg As Integer = 4
        Dim GlyphBounds As Rectangle
        If m_AddButtonVisible Then
            'Leave room for the add button
            GlyphBounds.X = p_CellBounds.Right - 18 - 16
            GlyphBounds.Y = p_CellBounds.Bottom - 18
            GlyphBounds.Width = 16
            GlyphBounds.Height = 16
        Else
            ' Without the button, the box sits flush in the bottom-right corner: Right 200 and
            ' Bottom 60 give (184, 44).
            GlyphBounds.X = p_CellBounds.Right - 16
            GlyphBounds.Y = p_CellBounds.Bottom - 16
            GlyphBounds.Width = 16
            GlyphBounds.Height = 16
        End If

        Using arrow As New GraphicsPath()
            Select Case SortGlyphDirection
                Case SortOrder.Ascending
                    ' With marg 4 and a box at (100, 40), the upward triangle has the points (104,
                    ' 52), (108, 44), (112, 52).
                    arrow.AddPolygon(New Point() {New Point(GlyphBounds.Left + marg, GlyphBounds.Bottom - marg), New Point(GlyphBounds.Left + 8, GlyphBounds.Top + marg), New Point(GlyphBounds.Right - marg, GlyphBounds.Bottom - marg), New Point(GlyphBounds.Left + marg, GlyphBounds.Bottom - marg)})
                Case SortOrder.Descending
                    ' The downward triangle sits 1 px lower at its base. With the same box it has
                    ' the points (104, 45), (108, 52), (112, 45).
                    arrow.AddPolygon(New Point() {New Point(GlyphBounds.Left + marg, GlyphBounds.Top + marg + 1), New Point(GlyphBounds.Left + 8, GlyphBounds.Bottom - marg), New Point(GlyphBounds.Right - marg, GlyphBounds.Top + marg + 1), New Point(GlyphBounds.Left + marg, GlyphBounds.Top + marg + 1)})
            End Select
            p_Graphics.FillPath(System.Drawing.Brushes.DarkGray, arrow)
        End Using

    End Sub
    ''' <summary>
    ''' Draws the add button as a system push button in the same 16 px square as the hit test. With
    ''' visual styles it draws a top highlight on hover; without them it draws a downward arrow on
    ''' the button.
    ''' </summary>
    Private Sub DrawButtonAdd(ByVal p_Graphics As Graphics, ByVal p_ClipBounds As Rectangle, ByVal p_CellBounds As Rectangle, ByVal p_RowIndex As Integer, ByVal p_ElementState As DataGridViewElementStates, ByVal p_Value As Object, ByVal p_FormattedValue As Object, ByVal P_ErrorText As String, ByVal p_CellStyle As DataGridViewCellStyle, ByVal p_AdvancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal p_PaintParts As DataGridViewPaintParts)
        Dim ButtonBounds As Rectangle
        Dim _Corners As Corners
        Dim orangeHighLight As Rectangle
        ButtonBounds.X = p_CellBounds.Right - 18
        ButtonBounds.Y = p_CellBounds.Bottom - 18
        ButtonBounds.Width = 16
        ButtonBounds.Height = 16
        _Corners = Corners.All

        Dim FaceRect As Rectangle = Rectangle.FromLTRB( _
            ButtonBounds.Left, _
            ButtonBounds.Top, _
            ButtonBounds.Right - 1, _
            ButtonBounds.Bottom - 1 _
            )
        Dim WhiteFaceRect As Rectangle = Rectangle.FromLTRB( _
            ButtonBounds.Left + 1, _
            ButtonBounds.Top + 1, _
            ButtonBounds.Right - 2, _
            ButtonBounds.Bottom - 2 _
            )

        ' The highlight strip covers roughly the top third. For a 16 px button, 16 * 0.36 = 5.76
        ' rounds to 6, so the strip runs from Top + 1 to Top + 6.
        orangeHighLight = Rectangle.FromLTRB( _
            ButtonBounds.Left + 1, _
            ButtonBounds.Top + 1 _
            , ButtonBounds.Right - 2 _
            , ButtonBounds.Top + Convert.ToInt32(ButtonBounds.Height * 0.36) _
            )

        If Application.RenderWithVisualStyles Then 'Use the theme to draw this
            If m_MouseEnterButtonAdd Then
                '-----------------------------------------------------------------------------
                'Fill Highlight
                '-----------------------------------------------------------------------------
                Using frontPath As GraphicsPath = RoundRectangle(orangeHighLight, 3, _Corners And Corners.NorthWest Or _Corners And Corners.NorthEast)
                    Using bgBrush As New LinearGradientBrush(orangeHighLight, m_ButtonPressedBgOutOpacity, m_ButtonPressedBgCenterOpacity, 90)
                        bgBrush.WrapMode = WrapMode.TileFlipXY
                        p_Graphics.FillPath(bgBrush, frontPath)
                    End Using
                End Using
            End If
            ButtonRenderer.DrawButton(p_Graphics, ButtonBounds, StringTable.cmj(37099), p_CellStyle.Font, False, CType(m_ButtonState, System.Windows.Forms.VisualStyles.PushButtonState))
            Return
        End If

        Dim _Offset As Integer = 0
        ' On this path the arrow is drawn over the push button once the button has been drawn.
        ButtonRenderer.DrawButton(p_Graphics, ButtonBounds, StringTable.cmj(37099), p_CellStyle.Font, False, CType(m_ButtonState, System.Windows.Forms.VisualStyles.PushButtonState))
        ' For a button at (L, T), the integer divisions give the points (L+7, T+11), (L+4, T+7),
        ' (L+11, T+7), which form a downward triangle. _Offset is 0, so the arrow stays at that
        ' position.
        p_Graphics.FillPolygon(SystemBrushes.ControlText, New Point() { _
            New Point(ButtonBounds.Width \ 2 + ButtonBounds.Left - 1 + _Offset, ButtonBounds.Height * 3 \ 4 + ButtonBounds.Top - 1 + _Offset), _
            New Point(ButtonBounds.Width \ 4 + ButtonBounds.Left + _Offset, ButtonBounds.Height \ 2 + ButtonBounds.Top - 1 + _Offset), _
            New Point(ButtonBounds.Width * 3 \ 4 + ButtonBounds.Left - 1 + _Offset, ButtonBounds.Height \ 2 + ButtonBounds.Top - 1 + _Offset)})

    End Sub
    ''' <summary>
    ''' Bit flags combined with Or. All is 2+4+8+16 = 30, and North, South, East and West each hold
    ''' the two corners on that side; 1 is not used.
    ''' </summary>
    Public Enum Corners
        None = 0
        NorthWest = 2
        NorthEast = 4
        SouthEast = 8
        SouthWest = 16
        All = 30
        North = 6
        South = 24
        East = 12
        West = 18
    End Enum
    ''' <summary>
    ''' Draws the unpressed add button in layers: face fill, radial shading, outer outline, inner
    ''' outline, an optional hover highlight, then the glyph text. p_blnSelect adds the highlight,
    ''' and Paint passes True while the pointer is over the button.
    ''' </summary>
    Public Sub DrawButton(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal corners__1 As Corners, ByVal p_blnSelect As Boolean)

        ' Skips empty or negative bounds, which would give degenerate paths and brushes.
        If bounds.Height <= 0 Then Exit Sub
        If bounds.Width <= 0 Then Exit Sub

        ' Draw a button with the color tint.
        Dim BtnBounds As Rectangle
        ' Same 16 px square as IsInsideRectangle, so what is drawn matches what is hit-tested.
        BtnBounds.X = bounds.Right - 18
        BtnBounds.Width = 16
        BtnBounds.Y = bounds.Bottom - 18
        BtnBounds.Height = 16

        bounds = BtnBounds

        ' One pixel smaller on the right and bottom, so the stroked outline stays inside the 16 px
        ' square.
        Dim faceRect As Rectangle = Rectangle.FromLTRB( _
         bounds.Left, _
         bounds.Top, _
         bounds.Right - 1, _
         bounds.Bottom - 1 _
        )

        Dim whiteFaceRect As Rectangle = Rectangle.FromLTRB( _
         bounds.Left + 1, _
         bounds.Top + 1, _
         bounds.Right - 2, _
         bounds.Bottom - 2 _
        )

        ' With a height of 16, the strip runs from Top + 1 to Top + 6, because
        ' Convert.ToInt32(5.76) is 6.
        Dim orangeHighLight As Rectangle = Rectangle.FromLTRB( _
         bounds.Left + 1, _
         bounds.Top + 1, _
         bounds.Right - 2, _
         bounds.Top + Convert.ToInt32(bounds.Height * 0.36) _
        )

        Using frontPath As GraphicsPath = RoundRectangle(faceRect, 3, corners__1)

            '------------------------------------------------------------------------------------
            'Draw the button rectangle
            '------------------------------------------------------------------------------------
            Using bgBrush As New SolidBrush(m_ButtonPressedBorderOutOpacity)
                g.FillPath(bgBrush, frontPath)
            End Using


            '------------------------------------------------------------------------------------
            'Fill in the center
            '------------------------------------------------------------------------------------

            Using pathAttitude As New GraphicsPath
                ' The ellipse is twice the button's height, so only its upper half overlaps the
                ' button. The shading is brightest toward the bottom centre.
                pathAttitude.AddEllipse(New Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height * 2))
                pathAttitude.CloseFigure()

                '------------------------------------------------------------------------------------
                'Fill in the shadow above
                '------------------------------------------------------------------------------------

                Using pathAttitudeBrush As New PathGradientBrush(pathAttitude)
                    pathAttitudeBrush.WrapMode = WrapMode.Clamp

                    ' The gradient radiates from the middle of the bottom edge, blending from the
                    ' BorderIn colour outward to the BorderOut colour.
                    pathAttitudeBrush.CenterPoint = New PointF( _
                 Convert.ToSingle(bounds.Left + (bounds.Width / 2)), _
                 Convert.ToSingle(bounds.Bottom))

                    pathAttitudeBrush.CenterColor = m_ButtonPressedBorderInOpacity

                    Dim colors() As Color = {m_ButtonPressedBorderOutOpacity}
                    pathAttitudeBrush.SurroundColors = colors

                    'Create a blending object
                    Dim blend As New Blend(3)

                    'We need some Factors
                    blend.Factors = New Single() {0.0, 0.8, 0}

                    'We need some points
                    blend.Positions = New Single() {0.0, 0.3, 1.0}

                    ' The fill is limited to where the button path and the existing clip overlap.
                    ' The previous clip is put back afterwards, so later drawing in Paint is not
                    ' clipped to the button.
                    Dim oldClip As Region = g.Clip
                    Dim ClipCenter As New Region(frontPath)
                    ClipCenter.Intersect(oldClip)
                    ' SetClip receives the bounding rectangle of that overlap, so the clip follows
                    ' the square around the rounded path rather than the path itself.
                    g.SetClip(ClipCenter.GetBounds(g))
                    g.FillPath(pathAttitudeBrush, pathAttitude)
                    g.Clip = oldClip
                    oldClip.Dispose()
                    ClipCenter.Dispose()

                End Using
            End Using


            '------------------------------------------------------------------------------------
            'Draw the orange outline
            '------------------------------------------------------------------------------------
            Using orangeOutlinePen As New Pen(m_ButtonPressedGlossyNorthOpacity)
                g.DrawPath(orangeOutlinePen, frontPath)
            End Using

            '------------------------------------------------------------------------------------
            'Draw the white outline
            '------------------------------------------------------------------------------------
            Using whitePath As GraphicsPath = RoundRectangle(whiteFaceRect, 3, corners__1)
                Using whiteOutlinePen As New Pen(m_ButtonPressedGlossySouthOpacity)
                    g.DrawPath(whiteOutlinePen, whitePath)
                End Using
            End Using


            '------------------------------------------------------------------------------------
            'Draw the glossy highlight
            '------------------------------------------------------------------------------------
            If p_blnSelect Then
                ' Only the top corners of the strip are rounded.
                Using glossyPath As GraphicsPath = RoundRectangle(orangeHighLight, 3, corners__1 And _
                        (Corners.NorthWest Or Corners.NorthEast))
                    'Create a tinted background for the pressed button
                    Using bgBrush As New LinearGradientBrush(orangeHighLight, m_ButtonPressedBgOutOpacity, m_ButtonPressedBgCenterOpacity, 90)
                        bgBrush.WrapMode = WrapMode.TileFlipXY
                        g.FillPath(bgBrush, glossyPath)
                    End Using
                End Using
            End If

            ' Inflate(0, 2) adds 2 px above and below: a 16 px box at Y becomes 20 px tall
            ' starting at Y - 2, giving the 12-point glyph room to draw.
            bounds.Inflate(0, 2)
            Using reflectGradient As New Font("Wingdings 2", 12)
                g.DrawString(m_ToolTipText, reflectGradient, Brushes.Black, bounds)
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' The add button while pressed: the same 16 px square as DrawButton, filled in the pressed
    ''' colours with a shadow along its top edge.
    ''' </summary>
    Public Sub DrawButtonPressed(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal corners__1 As Corners)

        ' Same degenerate-size guard as DrawButton.
        If bounds.Height <= 0 OrElse bounds.Width <= 0 Then Exit Sub

        ' Same 16 px square as DrawButton and the hit test.
        Dim BtnBounds As New Rectangle(bounds.Right - 18, bounds.Bottom - 18, 16, 16)
        Dim faceRect As Rectangle = Rectangle.FromLTRB(BtnBounds.Left, BtnBounds.Top, BtnBounds.Right - 1, BtnBounds.Bottom - 1)
        Dim innerRect As Rectangle = Rectangle.FromLTRB(BtnBounds.Left + 1, BtnBounds.Top + 1, BtnBounds.Right - 2, BtnBounds.Bottom - 2)

        Using frontPath As GraphicsPath = RoundRectangle(faceRect, 3, corners__1)
            ' The face gradient runs top to bottom, from BgOut to BgCenter.
            Using bgBrush As New LinearGradientBrush(faceRect, ButtonPressedBgOut, ButtonPressedBgCenter, 90)
                g.FillPath(bgBrush, frontPath)
            End Using
            Using glossyBrush As New LinearGradientBrush(faceRect, ButtonPressedGlossyNorth, ButtonPressedGlossySouth, 90)
                ' Gloss covers the top half of the inner rectangle, and And Corners.North rounds
                ' only its top corners. The inner height is 13, so 13 \ 2 gives 6 px.
                Using glossyPath As GraphicsPath = RoundRectangle(Rectangle.FromLTRB(innerRect.Left, innerRect.Top, innerRect.Right, innerRect.Top + innerRect.Height \ 2), 3, corners__1 And Corners.North)
                    g.FillPath(glossyBrush, glossyPath)
                End Using
            End Using
            Using outPen As New Pen(ButtonPressedBorderOut)
                g.DrawPath(outPen, frontPath)
            End Using
            Using innerPath As GraphicsPath = RoundRectangle(innerRect, 3, corners__1), inPen As New Pen(ButtonPressedBorderIn)
                g.DrawPath(inPen, innerPath)
            End Using
        End Using
        ' The shadow is drawn after the outlines, so it darkens the top edge, border included.
        DrawPressedShadow(g, faceRect)

        ' Grows the box to 20 px tall around the glyph, as in DrawButton.
        BtnBounds.Inflate(0, 2)
        Using symbolFont As New Font("Wingdings 2", 12)
            g.DrawString(m_ToolTipText, symbolFont, Brushes.Black, BtnBounds)
        End Using
    End Sub

#Region "Headers Data"
    ''' <summary>
    ''' Minimum preferred header height. GetPreferredSize raises any shorter measured text height to
    ''' this value.
    ''' </summary>
    Private _HighestHeight As Integer = 25
#End Region

#End Region

#Region "Size"
    ''' <summary>
    ''' Widens the base content bounds by 16 for the button and swaps width and height for vertical
    ''' text. Example: base 60 x 20 with both flags set becomes 76 x 20, then 20 x 76. Groups then
    ''' add 30 to the height.
    ''' </summary>
    Protected Overrides Function GetContentBounds(ByVal graphics As Graphics, ByVal cellStyle As DataGridViewCellStyle, ByVal rowIndex As Integer) As Rectangle
        Dim _Width As Integer
        Dim _Bounds As Rectangle
        If Not m_AddButtonVisible AndAlso Not m_DrawTextVert Then
            _Bounds = MyBase.GetContentBounds(graphics, cellStyle, rowIndex)
        Else
            _Bounds = MyBase.GetContentBounds(graphics, cellStyle, rowIndex)
            If m_AddButtonVisible Then
                _Bounds.Width += 16
            End If
            If m_DrawTextVert Then
                _Width = _Bounds.Width
                _Bounds.Width = _Bounds.Height
                _Bounds.Height = _Width
            End If
        End If
        If VSDataGridView.GroupExiste() Then
            _Bounds.Height += 30
        End If
        Return _Bounds
    End Function

    ''' <summary>
    ''' Preferred size starts from the header text, measured with a slightly larger font, and the
    ''' height is raised to at least 25. The width can grow to the group label; the button adds 16;
    ''' vertical text swaps the axes; the band adds 30; and MinimumWidth sets the floor. Example: a
    ''' 60 x 14 text with the button and no groups gives 76 x 25.
    ''' </summary>
    Protected Overrides Function GetPreferredSize(ByVal graphics As Graphics, ByVal cellStyle As DataGridViewCellStyle, ByVal rowIndex As Integer, ByVal constraintSize As Size) As Size
        Dim _Size As Size
        Dim _Font As Font
        Dim _Height As Integer = 0

        ' Measuring with a font half a point larger leaves some slack around the text. The
        ' temporary font is disposed right after measuring.
        _Font = New Font(cellStyle.Font.FontFamily, CSng(cellStyle.Font.Size + 0.5))
        _Size = MeasureTextSize(graphics, OwningColumn.HeaderText, _Font, TextFormatFlags.Default)
        _Font.Dispose()
        If _Size.Height < _HighestHeight Then
            _Size.Height = _HighestHeight
        End If

        ' The width grows to the group label only for auto-sized columns whose mode is neither
        ' Fill, None, NotSet nor AllCellsExceptHeader.
        If OwningColumn.AutoSizeWidth AndAlso OwningColumn.AutoSizeMode <> DataGridViewAutoSizeColumnMode.Fill AndAlso OwningColumn.AutoSizeMode <> DataGridViewAutoSizeColumnMode.None Then
            If Groupe IsNot Nothing AndAlso OwningColumn.AutoSizeMode <> DataGridViewAutoSizeColumnMode.NotSet AndAlso OwningColumn.AutoSizeMode <> DataGridViewAutoSizeColumnMode.AllCellsExceptHeader Then
                _Size.Width = Math.Max(_Size.Width, MeasureTextSize(graphics, Groupe.Libelle, cellStyle.Font, TextFormatFlags.Default).Width)
            End If
        End If

        If m_AddButtonVisible OrElse m_DrawTextVert Then
            ' A group spanning a single column widens the header to its label plus 5 px, so the
            ' label fits over that one column.
            If Groupe IsNot Nothing AndAlso Groupe.ColumnsCount = 1 Then
                _Size.Width = Math.Max(_Size.Width, MeasureTextSize(graphics, Groupe.Libelle, cellStyle.Font, TextFormatFlags.Default).Width + 5)
            End If
            If m_AddButtonVisible Then
                _Size.Width += 16
            End If
            ' Width and height are swapped first, then the height is overwritten with the value's
            ' text width plus 5.
            If m_DrawTextVert Then
                _Height = _Size.Width
                _Size.Width = _Size.Height
                _Size.Height = _Height
                _Size.Height = MeasureTextSize(graphics, CType(Me.Value, String), cellStyle.Font, TextFormatFlags.Default).Width + 5
            End If
        End If

        If VSDataGridView.GroupExiste() Then
            _Size.Height += 30
        End If
        ' The preferred width never drops below the column's MinimumWidth.
        _Size.Width = Math.Max(_Size.Width, OwningColumn.MinimumWidth)
        Return _Size
    End Function
#End Region

    ''' <summary>
    ''' Builds a closed path around r in which each corner named in corners__1 is a quarter arc and
    ''' every other corner is square. Each side's line is shortened by the size of the adjacent
    ''' corners, so lines and arcs join end to end.
    ''' </summary>
    Public Shared Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners__1 As Corners) As GraphicsPath

        Dim path As New GraphicsPath()

        ' Each corner arc is drawn inside a square whose side is twice the radius: radius 3 gives
        ' 6 px corners.
        Dim diameter As Integer = radius * 2

        ' Size of each corner, zero when the corner is square. 
        Dim tl As Integer = If((corners__1 And Corners.NorthWest) = Corners.NorthWest, diameter, 0)
        ' A corner not in the mask gets size 0, so the side lines meet exactly at that rectangle
        ' corner and no arc is added.
        Dim tr As Integer = If((corners__1 And Corners.NorthEast) = Corners.NorthEast, diameter, 0)
        Dim br As Integer = If((corners__1 And Corners.SouthEast) = Corners.SouthEast, diameter, 0)
        Dim bl As Integer = If((corners__1 And Corners.SouthWest) = Corners.SouthWest, diameter, 0)

        ' Top side and top right corner. 
        path.AddLine(r.Left + tl, r.Top, r.Right - tr, r.Top)
        If tr > 0 Then
            ' Angles are measured clockwise from the positive X axis. Starting at -90 and sweeping
            ' 90 degrees runs from the top edge to the right edge.
            path.AddArc( _
             Rectangle.FromLTRB( _
              r.Right - tr, _
              r.Top, _
              r.Right, _
              r.Top + tr _
             ), _
             -90, _
             90 _
            )
        End If

        ' Right side and bottom right corner. 
        path.AddLine(r.Right, r.Top + tr, r.Right, r.Bottom - br)
        If br > 0 Then
            path.AddArc( _
             Rectangle.FromLTRB( _
              r.Right - br, _
              r.Bottom - br, _
              r.Right, _
              r.Bottom _
             ), _
             0, _
             90 _
            )
        End If

        ' Bottom side and bottom left corner. 
        path.AddLine(r.Right - br, r.Bottom, r.Left + bl, r.Bottom)
        If bl > 0 Then
            path.AddArc( _
             Rectangle.FromLTRB( _
              r.Left, _
              r.Bottom - bl, _
              r.Left + bl, _
              r.Bottom _
             ), _
             90, _
             90 _
            )
        End If

        ' Left side and top left corner. 
        path.AddLine(r.Left, r.Bottom - bl, r.Left, r.Top + tl)
        If tl > 0 Then
            path.AddArc( _
             Rectangle.FromLTRB( _
              r.Left, _
              r.Top, _
              r.Left + tl, _
              r.Top + tl _
             ), _
             180, _
             90 _
            )
        End If

        ' Closes the outline back to the start of the top line.
        path.CloseFigure()
        Return path
    End Function

#Region "Text Property Helper"
    ''' <summary>
    ''' Parses six hex digits, with an optional leading '#', into an opaque Color. Any other length
    ''' throws Exception, and non-hex digits make Integer.Parse throw.
    ''' </summary>
    Friend Shared Function ParseHexColor(ByVal hexcolor As String) As Color

        If hexcolor.StartsWith("#") Then
            hexcolor = hexcolor.Substring(1)
        End If

        ' The length is checked after the '#' is removed: "#F39507" passes, while "F395" throws.
        If hexcolor.Length <> 6 Then
            Throw New Exception("Color not valid")
        End If
        ' Each pair is one channel, so "F6AF2B" gives red 246, green 175, blue 43. FromArgb with
        ' three values sets alpha to 255.
        Return Color.FromArgb(Integer.Parse(hexcolor.Substring(0, 2), _
System.Globalization.NumberStyles.HexNumber), _
       Integer.Parse(hexcolor.Substring(2, 2), _
       System.Globalization.NumberStyles.HexNumber), _
       Integer.Parse(hexcolor.Substring(4, 2), _
       System.Globalization.NumberStyles.HexNumber))


    End Function

#End Region

#Region "Shadow"
    ''' <summary>
    ''' Darkens the top 4 px of r with a strip rounded at its top corners. The strip fades from
    ''' alpha 50 black at the top to fully transparent at the bottom. For r at Top 42, the strip
    ''' covers 42 to 46.
    ''' </summary>
    Public Sub DrawPressedShadow(ByVal g As Graphics, ByVal r As Rectangle)
        Dim rTop As Rectangle = Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Top + 4)

        Using path As GraphicsPath = RoundRectangle( _
         rTop, 3, Corners.North)
            ' fade from 50% black to 0% black

            Using gradientBrush As New LinearGradientBrush( _
             rTop, _
             Color.FromArgb(50, Color.Black), _
             Color.FromArgb(0, Color.Black), _
             90)

                ' TileFlipXY mirrors the gradient beyond its rectangle, so pixels on the path's
                ' edge take the same fade values instead of wrapping to the start colour.
                gradientBrush.WrapMode = WrapMode.TileFlipXY
                g.FillPath(gradientBrush, path)
            End Using
        End Using

    End Sub
#End Region
End Class
