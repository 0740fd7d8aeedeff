' Shows a strip of filter text boxes directly above a VSDataGridView, one box per
' VSDataGridViewColumn, and combines what the user types into one AND filter string. Setting
' DataGridView sizes the strip, builds the boxes and hooks the grid's resize, scroll, width and
' display-order events. Those events reposition the strip and realign the boxes with their
' columns, including frozen columns and horizontal scrolling. A typed edit marks the bar dirty,
' and the box's Validated event then rebuilds Filter and raises FilterChanging and FilterChanged.
' Text set from code with SetFilterText or Filters is not applied until BuildFilter is called.
Imports System.ComponentModel

Partial Public Class VSDataGridViewFilterBar

    Public Event FilterChanging As CancelEventHandler
    Public Event FilterChanged As EventHandler

    Public Sub New()
        MyBase.New()
        ' The edit flags are cleared before InitializeComponent and InitControl run, so no event
        ' raised during construction can trigger DoFilter.
        m_keystroke_triggered = False
        m_KeySensitive = False
        InitializeComponent()
        InitControl()
    End Sub

    Private Sub InitControl()
        ' Doing all painting in the paint message with double buffering keeps the strip from
        ' flickering while boxes are moved during a scroll.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.UserPaint Or _
        ControlStyles.DoubleBuffer, True)

        ' This is only the first height; OnDataGridViewChanged sets it to 23 once a grid is
        ' attached.
        Me.Height = 24
        ' An empty array makes GetUpperBound(0) return -1, so FilterText, SetFilterText, Clear and
        ' Filters do nothing harmful before a grid is set.
        m_arrFilterTextBoxes = New VSFilterTextBox() {}
        m_strFilter = ""
        m_Syntax_Error = False
    End Sub

    Private m_DataGridView As VSDataGridView
    Private m_arrFilterTextBoxes() As VSFilterTextBox
    Private m_strFilter As String
    Private m_Syntax_Error As Boolean
    ''' <summary>
    ''' This is true only while SetFilterText assigns text, so OnValidated can tell a code change
    ''' from a user edit.
    ''' </summary>
    Private m_setting_text As Boolean = False
    ''' <summary>
    ''' Set on every key-up, and cleared by DoFilter, SetFilterText and CreateFilterBar, so only a
    ''' typed change is applied on validation.
    ''' </summary>
    Private m_keystroke_triggered As Boolean
    Private m_KeySensitive As Boolean

    Private Const FILTER_BTN_TEXT As String = " (?)"

    Public Property DataGridView() As VSDataGridView
        Get
            Return m_DataGridView
        End Get
        Set(ByVal Value As VSDataGridView)
            ' The old grid is unhooked first, and setting Nothing keeps the existing boxes but
            ' stops tracking.
            RemoveDataGridEventHandlers()
            m_DataGridView = Value
            If Value IsNot Nothing Then
                ReplicateDataGridState()
            End If
        End Set
    End Property

    Public ReadOnly Property Filter() As String
        Get
            Return m_strFilter
        End Get
    End Property

    Default Public ReadOnly Property FilterText(ByVal Index As Integer) As String
        Get
            ' An index past either end, or a slot left empty for a column that is not a
            ' VSDataGridViewColumn, yields "" instead of throwing.
            If Index >= 0 And Index <= m_arrFilterTextBoxes.GetUpperBound(0) AndAlso Not m_arrFilterTextBoxes(Index) Is Nothing Then
                Return m_arrFilterTextBoxes(Index).BoxText
            Else
                Return ""
            End If
        End Get
    End Property

    Public Sub SetFilterText(ByVal index As Integer, ByVal Text As String)
        If index >= 0 And index <= m_arrFilterTextBoxes.GetUpperBound(0) Then
            ' Empty slots and hidden boxes are skipped silently, so a hidden column keeps its old
            ' text.
            If m_arrFilterTextBoxes(index) Is Nothing OrElse m_arrFilterTextBoxes(index).Visible = False Then Exit Sub
            ' The guard flag spans only the assignment, so a Validated event raised by it cannot
            ' start a filter pass.
            m_setting_text = True
            m_arrFilterTextBoxes(index).BoxText = Text
            m_setting_text = False
            m_keystroke_triggered = False
        End If
    End Sub

    Public Sub BuildFilter()
        DoFilter()
    End Sub

    Public Property BtnBackColor() As System.Drawing.Color
        Get
            Return FilterButton.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            FilterButton.BackColor = Value
        End Set
    End Property

    Public Property BtnVisible() As Boolean
        Get
            Return FilterButton.Visible
        End Get
        Set(ByVal Value As Boolean)
            FilterButton.Visible = Value
        End Set
    End Property

    Public Property KeySensitive() As Boolean
        Get
            Return m_KeySensitive
        End Get
        Set(ByVal Value As Boolean)
            m_KeySensitive = Value
        End Set
    End Property

    Public ReadOnly Property SyntaxError() As Boolean
        Get
            Return m_Syntax_Error
        End Get
    End Property

    ''' <summary>
    ''' False with no grid or with zero columns, and every rebuild then stops before touching the
    ''' array.
    ''' </summary>
    Private Function CheckGridColumns() As Boolean
        If m_DataGridView Is Nothing Then Return False
        With m_DataGridView
            Return .Columns.Count > 0
        End With
    End Function

    Private Sub ReplicateDataGridState()
        ' The strip is sized to the grid before the columns are checked, so it is placed even when
        ' no boxes can be built.
        OnDataGridViewChanged(Me, New System.EventArgs)
        RemoveDataGridEventHandlers()
        If CheckGridColumns() Then
            CreateFilterBar()
            m_DataGridView.FilterBar = Me
        End If
    End Sub

    Private Sub CreateFilterBar()
        RemoveDataGridEventHandlers()
        If Not CheckGridColumns() Then Exit Sub

        Dim ctr, tot As Integer
        ' One slot per grid column, but only VSDataGridViewColumn columns get a box; the rest stay
        ' Nothing.
        ReDim m_arrFilterTextBoxes(m_DataGridView.Columns.Count - 1)
        Dim offset As Integer = 0
        tot = m_DataGridView.Columns.Count - 1
        For ctr = 0 To tot
            If TypeOf m_DataGridView.Columns(ctr) Is VSDataGridViewColumn Then
                ' Offset sums the widths of all earlier columns, hidden ones included, minus the
                ' scroll offset. With widths 100 and 80 and a scroll of 30, the second box starts
                ' at 100 - 30 + 2 = 72. ResetLeftEnabled corrects this afterwards.
                LoadFilterTextBox(ctr, m_DataGridView.Columns(ctr), offset - m_DataGridView.HorizontalScrollingOffset)
            End If
            offset += m_DataGridView.Columns(ctr).Width
        Next
        ResetLeftEnabled()
        m_strFilter = ""
        m_Syntax_Error = False
        m_keystroke_triggered = False
        ' Removing each handler before adding it keeps exactly one subscription, however often the
        ' bar is rebuilt.
        RemoveHandler m_DataGridView.Resize, AddressOf Me.OnDataGridViewChanged
        RemoveHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnDataGridColumnMoved
        RemoveHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnColumnWidthChanged
        AddHandler m_DataGridView.Resize, AddressOf Me.OnDataGridViewChanged
        AddHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnDataGridColumnMoved
        AddHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnColumnWidthChanged
    End Sub

    Private Sub LoadFilterTextBox(ByVal index As Integer, ByVal column As VSDataGridViewColumn, ByVal offset As Integer)
        m_arrFilterTextBoxes(index) = New VSFilterTextBox
        With m_arrFilterTextBoxes(index)
            .ColumnName = column.DataPropertyName
            .ColumnType = CType(column.ColumnType, eFilterTextBoxColumnType)
            ' The 2-pixel inset and one-pixel-narrower width leave a gap between neighbouring
            ' boxes.
            .Left = offset + 2
            .Top = 2
            .Width = column.Width - 1
            .Height = Me.Height
            .BoxWidth = .Width
            If column.RelationActive Then
                .SetRelation(column.RelationName, column.ColumnRelationName)
            End If
            AddHandler m_arrFilterTextBoxes(index).KeyUp, AddressOf Me.OnKeyPress
            AddHandler m_arrFilterTextBoxes(index).Validated, AddressOf Me.OnValidated
        End With
        Me.Controls.Add(m_arrFilterTextBoxes(index))
        ' This runs once per box, and remove-then-add keeps the grid handlers single across the
        ' loop.
        RemoveHandler m_DataGridView.Scroll, AddressOf Me.f_OnScroll
        RemoveHandler m_DataGridView.ColumnWidthChanged, AddressOf Me.f_OnColumnWidthChanged
        RemoveHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnColumnWidthChanged
        AddHandler m_DataGridView.Scroll, AddressOf Me.f_OnScroll
        AddHandler m_DataGridView.ColumnWidthChanged, AddressOf Me.f_OnColumnWidthChanged
        AddHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnColumnWidthChanged
    End Sub

    ''' <summary>
    ''' Unhooks the bar from the grid, so a rebuild or a new grid never leaves handlers twice.
    ''' </summary>
    Private Sub RemoveDataGridEventHandlers()
        If m_DataGridView Is Nothing Then Exit Sub
        RemoveHandler m_DataGridView.Resize, AddressOf Me.OnDataGridViewChanged
        RemoveHandler m_DataGridView.Scroll, AddressOf Me.f_OnScroll
        RemoveHandler m_DataGridView.ColumnWidthChanged, AddressOf Me.f_OnColumnWidthChanged
        RemoveHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnColumnWidthChanged
        RemoveHandler m_DataGridView.ColumnDisplayIndexChanged, AddressOf Me.f_OnDataGridColumnMoved
    End Sub

    ''' <summary>
    ''' A column changed width or place: every box follows its column again.
    ''' </summary>
    Public Sub f_OnColumnWidthChanged(ByVal Sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
        OnDataGridViewChanged(Sender, e)
        ResetLeftEnabled()
    End Sub

    ''' <summary>
    ''' Builds the grid filter from the boxes, as "(A AND B)". A syntax error in any box leaves the
    ''' whole filter empty. FilterChanging may cancel; FilterChanged follows a real change.
    ''' </summary>
    Private Sub DoFilter()
        Dim previousFilter As String = m_strFilter
        Dim changing As New CancelEventArgs()
        RaiseEvent FilterChanging(Me, changing)
        ' A cancel leaves Filter, SyntaxError and the edit flag as they were.
        If changing.Cancel Then Exit Sub

        Dim filters As New List(Of String)
        m_Syntax_Error = False
        m_keystroke_triggered = False
        For Each box As VSFilterTextBox In m_arrFilterTextBoxes
            ' Empty boxes add nothing. BuildFilter returning False marks a syntax error, while a
            ' True result with an empty Filter is ignored.
            If box Is Nothing OrElse box.BoxText.Length = 0 Then Continue For
            If box.BuildFilter() Then
                If box.Filter.Length > 0 Then filters.Add(box.Filter)
            Else
                m_Syntax_Error = True
            End If
        Next
        If m_Syntax_Error OrElse filters.Count = 0 Then
            m_strFilter = ""
        ElseIf filters.Count = 1 Then
            m_strFilter = filters(0)
        Else
            ' Boxes yielding "A=1" and "B='x'" give "(A=1 AND B='x')", and a single box gives its
            ' filter without parentheses.
            m_strFilter = "(" & String.Join(" AND ", filters.ToArray) & ")"
        End If
        ' Comparing with the previous string means refiltering unchanged input raises
        ' FilterChanging but not FilterChanged.
        If previousFilter <> m_strFilter Then
            RaiseEvent FilterChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Private Function CheckControl(ByVal obj As Object) As Boolean
        CheckControl = False
        Dim col As VSFilterTextBox = TryCast(obj, VSFilterTextBox)
        ' True only for Boolean-typed boxes, after calling their Validate. Key-sensitive filtering
        ' therefore applies at once only to Boolean columns, and other boxes wait for Validated.
        If Not col Is Nothing AndAlso col.ColumnType = eFilterTextBoxColumnType.Boolean Then
            col.Validate()
            Return True
        End If
    End Function

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Every Refresh rebuilds the boxes and clears Filter and SyntaxError.
        CreateFilterBar()
    End Sub

    Public Sub Clear()
        Dim ctr As Integer
        For ctr = 0 To m_arrFilterTextBoxes.Length - 1
            SetFilterText(ctr, String.Empty)
        Next
        ' Neither event is raised here. Hidden boxes keep their text because SetFilterText skips
        ' them, so a later BuildFilter can bring their filter back.
        m_strFilter = String.Empty
    End Sub

    Public Property Filters() As IDictionary(Of Integer, String)
        Get
            Dim fdict As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            Dim ctr, tot As Integer
            tot = m_arrFilterTextBoxes.Length - 1
            For ctr = 0 To tot
                ' Keys run from 0 to the box count minus one, and every slot is listed, with ""
                ' for empty or missing boxes.
                fdict.Add(ctr, Me.FilterText(ctr))
            Next
            Return fdict
        End Get
        Set(ByVal Value As IDictionary(Of Integer, String))
            ' A dictionary of any other size is ignored without notice. Keys must be 0 to n-1,
            ' because Item throws on a missing key. Filtering is not rerun.
            If Not Value Is Nothing AndAlso Value.Count = m_arrFilterTextBoxes.Length Then
                Dim ctr, tot As Integer
                tot = m_arrFilterTextBoxes.Length - 1
                For ctr = 0 To tot
                    SetFilterText(ctr, Value.Item(ctr))
                Next
            End If
        End Set
    End Property

    Private Sub OnKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        m_keystroke_triggered = True

        ' A keystroke in a Boolean box filters at once only when KeySensitive is set.
        If Me.KeySensitive AndAlso CheckControl(sender) Then
            DoFilter()
        End If
    End Sub

    Private Sub OnValidated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only validation after a typed change refilters; text set from code is left for
        ' BuildFilter.
        If Not m_setting_text AndAlso m_keystroke_triggered Then
            DoFilter()
        End If
    End Sub

    Private Sub OnDataGridViewChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Width = m_DataGridView.Width
        Me.Height = 23
        ' The strip sits just above the grid: a grid at Top 100 puts the bar at 77. The 20x20
        ' button is pinned to its right edge.
        Me.Top = m_DataGridView.Top - Me.Height
        Me.Left = m_DataGridView.Left
        FilterButton.Width = 20
        FilterButton.Height = 20
        FilterButton.Top = 2
        FilterButton.Left = Me.Width - 20
    End Sub

    Public Sub f_OnDataGridColumnMoved(ByVal Sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
    End Sub

    Public Sub f_OnScroll(ByVal Sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        ResetLeftEnabled()
    End Sub

    ''' <summary>
    ''' Makes two passes in display order. The first lays visible frozen columns left to right from
    ''' the row-header width; their total right edge is the start of the scrolling area. The second
    ''' sets each box's visibility, places the scrolling columns minus the scroll offset, and clips
    ''' any box that slides under the frozen area.
    ''' </summary>
    Private Sub ResetLeftEnabled()
        Dim offset, right_edge As Integer
        Dim row_head As Integer
        With m_DataGridView
            If .RowHeadersVisible Then
                row_head = .RowHeadersWidth
            End If
            offset = row_head
            Dim col As VSDataGridViewColumn
            For Each col In .getColumnsByDisplayOrder
                ' Only visible frozen columns are placed here, and they ignore the scroll offset.
                If col.Visible = False OrElse col.Frozen = False Then Continue For
                m_arrFilterTextBoxes(col.Index).Left = offset
                m_arrFilterTextBoxes(col.Index).Width = .Columns(col.Index).Width - 1
                m_arrFilterTextBoxes(col.Index).BoxWidth = m_arrFilterTextBoxes(col.Index).Width
                offset += .Columns(col.Index).Width
            Next
            right_edge = offset
            For Each col In .getColumnsByDisplayOrder
                ' Visibility is set before the frozen check, so frozen boxes also follow the
                ' column's Visible and FilterVisible settings.
                If col.FilterVisible = False OrElse col.Visible = False Then
                    m_arrFilterTextBoxes(col.Index).Visible = False
                Else
                    m_arrFilterTextBoxes(col.Index).Visible = True
                End If
                If col.Visible = False OrElse col.Frozen = True Then Continue For
                m_arrFilterTextBoxes(col.Index).Left = offset - .HorizontalScrollingOffset
                m_arrFilterTextBoxes(col.Index).BoxWidth = .Columns(col.Index).Width - 1
                m_arrFilterTextBoxes(col.Index).Width = m_arrFilterTextBoxes(col.Index).BoxWidth
                ' With a 40-pixel header and a frozen column of 100, right_edge is 140. The next
                ' column, 120 wide and scrolled 50, lands at Left 90. It is trimmed from width 119
                ' to 69 and moved to 140, which gives Right 209, so it stays visible.
                If m_arrFilterTextBoxes(col.Index).Left <= right_edge Then
                    m_arrFilterTextBoxes(col.Index).BoxWidth -= (right_edge - m_arrFilterTextBoxes(col.Index).Left)
                    m_arrFilterTextBoxes(col.Index).Width = m_arrFilterTextBoxes(col.Index).BoxWidth
                    m_arrFilterTextBoxes(col.Index).Left = right_edge
                End If
                ' A box whose right edge is at or behind the frozen area is fully covered, so it
                ' is hidden.
                If m_arrFilterTextBoxes(col.Index).Right <= right_edge Then
                    m_arrFilterTextBoxes(col.Index).Visible = False
                End If
                offset += .Columns(col.Index).Width
            Next
        End With
    End Sub

End Class
