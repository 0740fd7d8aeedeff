Partial Public Class VSDataGridViewLiteLiteFilterBar

#Region " Instancing "

    Public Sub New()
        MyBase.New()
        m_Active = False
        m_KeySensitive = False
        InitializeComponent()
        InitializeComponent2()
    End Sub

    Private Sub InitializeComponent2()

        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Me.Height = 24
        ReDim m_TextBoxes(-1)
        m_Filter = ""
        m_SyntaxError = False

    End Sub

#End Region

    Public Event FilterChanged()

    'Used for the Default Text
    Private Const DEFAULT_TEXT As String = " (?)"
    Private m_Grid As VSDataGridViewLite     ' reference to the datagrid
    Private m_TextBoxes() As VSFilterTextBox ' array of textboxes
    Private m_Filter As String
    Private m_SyntaxError As Boolean
    Private m_SettingText As Boolean = False
    Private m_Active As Boolean
    Private m_KeySensitive As Boolean

    '
    ' Property: DataGridView
    '   Sets and Gets the DataGridView associated with the FilterBar
    '
    Public Property DataGridView() As VSDataGridViewLite
        Get
            Return m_Grid
        End Get
        Set(ByVal value As VSDataGridViewLite)
            m_Grid = value
            ' Setting Nothing disposes all boxes. Any other grid rebuilds them from that grid's
            ' columns.
            If value Is Nothing Then
                f_DestroyTextBoxes()
            Else
                f_InitGrid()
            End If
        End Set
    End Property

    '
    ' Property: Filter
    '
    Public ReadOnly Property Filter() As String
        Get
            Return m_Filter
        End Get
    End Property

    '
    ' Property: FilterText
    '   Gets the text of the filter textbox at the given index
    '
    Default Public ReadOnly Property FilterText(ByVal Index As Integer) As String
        Get
            If Index >= 0 And Index <= m_TextBoxes.GetUpperBound(0) Then
                Return m_TextBoxes(Index).BoxText
            Else
                Return ""
            End If
        End Get
    End Property

    '
    ' METHOD: SetFilterText
    '   Sets the text of the filter textbox at the given index
    '
    Public Sub SetFilterText(ByVal index As Integer, ByVal Text As String)
        If index >= 0 And index <= m_TextBoxes.GetUpperBound(0) Then
            m_SettingText = True
            m_TextBoxes(index).BoxText = Text
            m_SettingText = False
            ' Clearing m_Active means later validations do not rebuild the filter until the user
            ' types again.
            m_Active = False
        End If
    End Sub

    Public Sub BuildFilter()
        f_BuildFilter()
    End Sub

    Public Property BtnBackColor() As System.Drawing.Color
        Get
            Return ClearButton.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ClearButton.BackColor = value
        End Set
    End Property

    Public Property BtnVisible() As Boolean
        Get
            Return ClearButton.Visible
        End Get
        Set(ByVal value As Boolean)
            ClearButton.Visible = value
        End Set
    End Property

    Public Property KeySensitive() As Boolean
        Get
            Return m_KeySensitive
        End Get
        Set(ByVal value As Boolean)
            m_KeySensitive = value
        End Set
    End Property

    Public ReadOnly Property SyntaxError() As Boolean
        Get
            Return m_SyntaxError
        End Get
    End Property

    '
    ' METHOD: f_DestroyTextBoxes
    '   Dispose all filter textboxes and reset the filter
    '
    Private Sub f_DestroyTextBoxes()

        Dim flCount As Integer
        Dim fl As Integer

        flCount = m_TextBoxes.GetUpperBound(0)

        For fl = 0 To flCount
            If m_TextBoxes(fl) IsNot Nothing Then
                m_TextBoxes(fl).Dispose()
            End If
        Next

        ' A zero-length array, not Nothing, keeps every GetUpperBound call valid. With no boxes
        ' the upper bound is -1, so loops run zero times and FilterText returns "".
        ReDim m_TextBoxes(-1)

        m_Filter = ""
        m_SyntaxError = False
        m_Active = False

    End Sub

    '
    ' METHOD: f_HasColumns
    '
    Private Function f_HasColumns() As Boolean
        Return m_Grid IsNot Nothing AndAlso m_Grid.Columns.Count > 0
    End Function

    '
    ' METHOD: f_InitGrid
    '
    Private Sub f_InitGrid()
        f_OnDataGridResize(Me, New EventArgs())
        f_DestroyTextBoxes()
        If f_HasColumns() Then
            f_UpdateUI()
        End If
    End Sub

    '
    ' METHOD: f_UpdateUI
    '   Update the FilterBar UI.
    '
    Private Sub f_UpdateUI()

        Dim l As Integer
        Dim hrect As System.Drawing.Rectangle

        ' Destroy any existing textboxes
        f_DestroyTextBoxes()

        ' Allocate the Filter Text Boxes
        If f_HasColumns() Then

            ' Slot i always matches grid column i. Slots for columns that are not text columns
            ' stay Nothing, which is why the loops over m_TextBoxes check for Nothing.
            ReDim m_TextBoxes(m_Grid.Columns.Count - 1)

            ' draw the actual textboxes
            For l = 0 To m_Grid.Columns.Count - 1
                If TypeOf m_Grid.Columns(l) Is VSDataGridViewLiteTextBoxColumn Then
                    hrect = m_Grid.Columns(l).HeaderCell.ContentBounds
                    Call f_DrawTextBox(l, CType(m_Grid.Columns(l), VSDataGridViewLiteTextBoxColumn), hrect.Left)
                End If
            Next

            m_Filter = ""
            m_SyntaxError = False
            m_Active = False

            ' Detach before attaching so that repeated rebuilds, such as each Refresh, leave
            ' exactly one handler per grid event. RemoveHandler does nothing when the handler was
            ' never attached.
            RemoveHandler m_Grid.Resize, AddressOf f_OnDataGridResize
            RemoveHandler m_Grid.ColumnDisplayIndexChanged, AddressOf f_OnDataGridColumnMoved
            AddHandler m_Grid.Resize, AddressOf f_OnDataGridResize
            AddHandler m_Grid.ColumnDisplayIndexChanged, AddressOf f_OnDataGridColumnMoved

        End If

    End Sub

    '
    ' METHOD: f_DrawTextBox
    '   Draw a single textbox based on a column
    '
    Private Sub f_DrawTextBox(ByVal fl As Integer, ByVal dgc As VSDataGridViewLiteTextBoxColumn, ByVal headerLeft As Integer)

        m_TextBoxes(fl) = New VSFilterTextBox

        With m_TextBoxes(fl)
            .ColumnName = dgc.DataPropertyName
            .ColumnType = CType(dgc.ColumnType, eFilterTextBoxColumnType)
            ' The box starts 2 pixels right of the header content's left edge and is one pixel
            ' narrower than the column.
            .Left = headerLeft + 2
            .Top = 2
            .Width = dgc.Width - 1
            .Height = Me.Height
            .BoxWidth = .Width     ' TextBox width
        End With

        AddHandler m_TextBoxes(fl).KeyUp, AddressOf f_KeyUp
        AddHandler m_TextBoxes(fl).Validated, AddressOf f_Validated

        Me.Controls.Add(m_TextBoxes(fl))

        ' This runs once per text column on every rebuild. Removing first keeps a single Scroll
        ' and ColumnWidthChanged subscription.
        RemoveHandler m_Grid.Scroll, AddressOf f_OnScroll
        RemoveHandler m_Grid.ColumnWidthChanged, AddressOf f_OnColumnWidthChanged
        AddHandler m_Grid.Scroll, AddressOf f_OnScroll
        AddHandler m_Grid.ColumnWidthChanged, AddressOf f_OnColumnWidthChanged

    End Sub

    '
    ' METHOD: fl_CanValidateEntries
    '   Return True if the entry was validated, and False if
    '   validation is skipped.
    '
    Private Function fl_CanValidateEntries(ByVal sender As Object) As Boolean

        Dim filterTextBox As VSFilterTextBox
        Dim bo As Boolean = False

        filterTextBox = TryCast(sender, VSFilterTextBox)
        If filterTextBox IsNot Nothing Then
            ' Only boxes whose ColumnType is 0 are validated here. For any other type, a key-up
            ' never rebuilds the filter.
            If filterTextBox.ColumnType = 0 Then
                filterTextBox.Validate()
                bo = True
            End If
        End If

        Return bo

    End Function

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Every box is recreated, so text already typed into the filter boxes is lost.
        f_UpdateUI()
    End Sub

    '
    ' EVENT: f_KeyUp
    '   On a key press, build the filter
    '
    Private Sub f_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' This is set on every key, even when KeySensitive is off, so a later validation can still
        ' rebuild the filter.
        m_Active = True
        If m_KeySensitive Then      'Need to be KeySensitive
            ' If we can validate the data
            If fl_CanValidateEntries(sender) Then
                Call f_BuildFilter()
            End If
        End If
    End Sub

    '
    ' EVENT: f_Validated
    '   When a textbox is validated, build the filter
    Private Sub f_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If we can validate the data
        Dim bSuccess As Boolean = Not m_SettingText

        ' The filter is rebuilt here only when the text was not set by SetFilterText and a key has
        ' been typed since the last reset.
        If bSuccess Then
            If m_Active Then
                Call f_BuildFilter()
            End If
        End If
    End Sub

    '
    ' EVENT: f_OnDataGridColumnMoved
    '
    Public Sub f_OnDataGridColumnMoved(ByVal Sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
    End Sub

    '
    ' EVENT: f_OnColumnWidthChanged
    '
    Public Sub f_OnColumnWidthChanged(ByVal Sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)

        ' This keeps the bar flush above the grid. For example, a grid at Top 100 places the
        ' 23-pixel bar at Top 77.
        Me.Width = m_Grid.Width
        Me.Height = 23
        Me.Top = m_Grid.Top - Me.Height
        Me.Left = m_Grid.Left

        If f_HasColumns() Then
            If TypeOf (e.Column) Is VSDataGridViewLiteTextBoxColumn Then
                ' e.Column.Index can index m_TextBoxes directly because the array has one slot per
                ' grid column, in column order.
                m_TextBoxes(e.Column.Index).Width = e.Column.Width - 1
            End If
        End If

    End Sub

    '
    ' EVENT: f_OnDataGridResize
    '   Keeps the bar flush above the grid, as wide as it, with the clear button on the right.
    '
    Private Sub f_OnDataGridResize(ByVal Sender As Object, ByVal e As EventArgs)
        Me.Width = m_Grid.Width
        Me.Height = 23
        Me.Top = m_Grid.Top - Me.Height
        Me.Left = m_Grid.Left
        ClearButton.Top = 2
        ClearButton.Left = Me.Width - ClearButton.Width - 1
    End Sub

    '
    ' EVENT: f_OnScroll
    '   Each box follows its column when the grid scrolls; a box whose column is out of sight is
    '   hidden.
    '
    Private Sub f_OnScroll(ByVal Sender As Object, ByVal e As ScrollEventArgs)
        For fl As Integer = 0 To m_TextBoxes.GetUpperBound(0)
            If m_TextBoxes(fl) Is Nothing Then Continue For
            Dim rect As Rectangle = m_Grid.GetColumnDisplayRectangle(fl, False)
            m_TextBoxes(fl).Visible = rect.Width > 0
            If rect.Width > 0 Then
                m_TextBoxes(fl).Left = rect.Left + 2
                m_TextBoxes(fl).Width = rect.Width - 1
                m_TextBoxes(fl).BoxWidth = m_TextBoxes(fl).Width
            End If
        Next
    End Sub

    '
    ' METHOD: f_BuildFilter
    '   Joins the box filters as "(A AND B)". A syntax error in any box leaves the whole filter
    '   empty. FilterChanged is raised only when the filter text changes.
    '
    Private Sub f_BuildFilter()
        Dim previousFilter As String = m_Filter
        Dim filters As New List(Of String)
        m_SyntaxError = False
        m_Active = False
        For Each box As VSFilterTextBox In m_TextBoxes
            If box Is Nothing OrElse box.BoxText.Length = 0 Then Continue For
            If box.BuildFilter() Then
                If box.Filter.Length > 0 Then filters.Add(box.Filter)
            Else
                m_SyntaxError = True
            End If
        Next
        If m_SyntaxError OrElse filters.Count = 0 Then
            m_Filter = ""
        ElseIf filters.Count = 1 Then
            m_Filter = filters(0)
        Else
            m_Filter = "(" & String.Join(" AND ", filters.ToArray) & ")"
        End If
        If previousFilter <> m_Filter Then
            RaiseEvent FilterChanged()
        End If
    End Sub

    '
    ' METHOD: ClearAllFilters
    '
    Private Sub ClearAllFilters(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        Dim flCount As Integer
        Dim fl As Integer

        flCount = m_TextBoxes.GetUpperBound(0)

        For fl = 0 To flCount
            If m_TextBoxes(fl) IsNot Nothing Then
                m_TextBoxes(fl).BoxText = ""
            End If
        Next

        m_Filter = ""
        m_SyntaxError = False
        ' Unlike f_DestroyTextBoxes, this leaves m_Active True. It raises FilterChanged without
        ' calling f_BuildFilter.
        m_Active = True
        RaiseEvent FilterChanged()

    End Sub

End Class
