' Shows a strip of filter text boxes directly above a VSDataGrid, one for each
' VSDataGridTextBoxColumn in the grid's first table style, and keeps each box lined up with its
' column. Assigning DataGrid unhooks the previous grid, positions the bar and builds the boxes,
' and subscribes to the grid's resize and column-move events and to each column's location and
' width events. Typing and validation in the boxes lead to BuildFilterString, which ANDs the
' per-box filters into Filter and raises FilterChanged when the string changes. The flags
' mfFilterChanged and mfKeyChanged decide whether a Validated event rebuilds the filter.
Partial Public Class VSDataGridFilterBar

  Private mvwDataGrid As VSDataGrid

  ''' <summary>
  ''' Indexed by grid column position, not by box count; slots for columns that are not
  ''' VSDataGridTextBoxColumn stay Nothing.
  ''' </summary>
  Private marrFilterTextBoxes() As VSFilterTextBox
  Private mstrFilter As String
  ''' <summary>
  ''' Set when any non-empty box fails its BuildFilter; Filter is then left empty.
  ''' </summary>
  Private mfSyntaxError As Boolean
  ''' <summary>
  ''' True only while text is being set from code, so the Validated handler does not rebuild the
  ''' filter in that window.
  ''' </summary>
  Private mfFilterChanged As Boolean = False
  ''' <summary>
  ''' Set by KeyUp and cleared on every rebuild, clear or programmatic SetFilterText; Validated
  ''' rebuilds only while it is True.
  ''' </summary>
  Private mfKeyChanged As Boolean = False
#Region " Control Properties "
  ''' <summary>
  ''' When True, a KeyUp rebuilds the filter at once, but FilterTextBox limits that to boolean-type
  ''' boxes.
  ''' </summary>
  Private mfKeySensitive As Boolean = False
  Private Const c_ButtonText As String = " (?)"

#End Region
  Public Sub New()
    MyBase.New()

    InitializeFilterBar()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Public Event FilterChanged()

  ''' <summary>
  ''' The bar starts with no box and no filter, until a grid is attached.
  ''' </summary>
  Private Sub InitializeFilterBar()
    ' An upper bound of -1 gives an empty array, so GetUpperBound(0) is -1 and every index check
    ' and loop below does nothing until boxes exist.
    ReDim marrFilterTextBoxes(-1)
    mstrFilter = ""
    mfSyntaxError = False
  End Sub

  <System.ComponentModel.DefaultValue(GetType(VSDataGrid), Nothing)> Public Property DataGrid() As VSDataGrid
    Get
      Return mvwDataGrid
    End Get
    Set(ByVal Value As VSDataGrid)
      ' The old grid's handlers are removed before switching; otherwise its resize, move and width
      ' events would keep repositioning this bar's boxes.
      If Not mvwDataGrid Is Nothing Then
        RemoveHandler mvwDataGrid.Resize, AddressOf DataGrid_Resized
        RemoveHandler mvwDataGrid.ColumnMoved, AddressOf f_OnDataGridColumnMoved
        If ValidGrid() Then
          For Each vwOldColumn As DataGridColumnStyle In mvwDataGrid.TableStyles(0).GridColumnStyles
            Dim vwOldText As VSDataGridTextBoxColumn = TryCast(vwOldColumn, VSDataGridTextBoxColumn)
            If Not vwOldText Is Nothing Then
              RemoveHandler vwOldText.LocationChanged, AddressOf f_OnColumnLocationChanged
              RemoveHandler vwOldText.WidthChanged, AddressOf f_OnColumnWidthChanged
            End If
          Next
        End If
      End If
      mvwDataGrid = Value
      ' Nothing disposes all boxes and resets Filter to "" without raising FilterChanged.
      If Value Is Nothing Then
        ClearTextBoxes()
      Else
        AttachToDataGrid()
      End If
    End Set
  End Property

#Region " Filter Text Interface "
  Public ReadOnly Property Filter() As String
    Get
      Return mstrFilter

    End Get
  End Property
  <Runtime.CompilerServices.IndexerName("FilterText")> _
  Default Public ReadOnly Property FilterText(ByVal Index As Integer) As String
    Get
      ' Out-of-range indexes return "" rather than throwing.
      If Index >= 0 And Index <= marrFilterTextBoxes.GetUpperBound(0) Then
        Return marrFilterTextBoxes(Index).BoxText
      End If
      Return ""
    End Get
  End Property
  Public Sub SetFilterText(ByVal index As Integer, ByVal Text As String)
    If index >= 0 And index <= marrFilterTextBoxes.GetUpperBound(0) Then

      ' The flag brackets the assignment so any Validated raised by the box meanwhile is ignored,
      ' and clearing mfKeyChanged stops a later Validated from rebuilding from code-set text.
      mfFilterChanged = True
      marrFilterTextBoxes(index).BoxText = Text
      mfFilterChanged = False
      mfKeyChanged = False
    End If
  End Sub
  ''' <summary>
  ''' Unlike SetFilterText, mfKeyChanged is left as it is, so a pending keystroke can still trigger
  ''' a rebuild on the next Validated.
  ''' </summary>
  Public Sub SetDataValue(ByVal index As Integer, ByVal Text As String, Optional ByVal p_EraseIfEquals As Boolean = True)
    If index >= 0 And index <= marrFilterTextBoxes.GetUpperBound(0) Then

      mfFilterChanged = True
      marrFilterTextBoxes(index).SetDataValue(Text, p_EraseIfEquals)
      mfFilterChanged = False
    End If

  End Sub
  ''' <summary>
  ''' Lets callers rebuild Filter after setting texts from code, since those setters never rebuild
  ''' it themselves.
  ''' </summary>
  Public Sub BuildFilter()
    BuildFilterString()
  End Sub

#End Region
#Region " BTN Properties "
  <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Gold")> _
  Public Property BtnBackColor() As System.Drawing.Color
    Get
      Return CType(Me.FilterButton.BackColor, System.Drawing.Color)
    End Get
    Set(ByVal Value As System.Drawing.Color)
      Me.FilterButton.BackColor = CType(Value, System.Drawing.Color)
    End Set
  End Property
  <System.ComponentModel.DefaultValue(True)> Public Property BtnVisible() As Boolean
    Get
      Return CType(Me.FilterButton.Visible, Boolean)
    End Get
    Set(ByVal Value As Boolean)
      Me.FilterButton.Visible = CType(Value, Boolean)
    End Set
  End Property
  <System.ComponentModel.DefaultValue(False)> Public Property KeySensitive() As Boolean
    Get
      Return mfKeySensitive
    End Get
    Set(ByVal Value As Boolean)
      mfKeySensitive = Value
    End Set
  End Property

#End Region

  Public ReadOnly Property SyntaxError() As Boolean
    Get
      Return Me.mfSyntaxError
    End Get
  End Property

  Private Sub ClearTextBoxes()
    Dim intTB As Integer

    For intTB = 0 To marrFilterTextBoxes.GetUpperBound(0)
      Try
        RemoveHandler marrFilterTextBoxes(intTB).KeyUp, AddressOf OnFilterChanged_TextBox
        RemoveHandler marrFilterTextBoxes(intTB).Validated, AddressOf OnFilterChanged_Event
      Catch
      End Try
      Me.Controls.Remove(marrFilterTextBoxes(intTB))
      If Not marrFilterTextBoxes(intTB) Is Nothing Then marrFilterTextBoxes(intTB).Dispose()
      marrFilterTextBoxes(intTB) = Nothing
    Next intTB
    ReDim marrFilterTextBoxes(-1)
    mstrFilter = ""
    mfSyntaxError = False
    mfKeyChanged = False

  End Sub
  ''' <summary>
  ''' True only when a grid is assigned, has at least one table style, and that first style has at
  ''' least one column; with no grid the local keeps its default False.
  ''' </summary>
  Private Function ValidGrid() As Boolean
    Dim vfValidGrid As Boolean

    If Not mvwDataGrid Is Nothing Then
      If mvwDataGrid.TableStyles.Count <> 0 Then
        vfValidGrid = mvwDataGrid.TableStyles.Item(0).GridColumnStyles.Count > 0
      Else
        vfValidGrid = False
      End If
    End If

    ValidGrid = vfValidGrid

  End Function
  ''' <summary>
  ''' The bar is positioned first so boxes are created against the grid's current size;
  ''' SetupTextboxes clears again, so the explicit clear only matters when the grid is not valid.
  ''' </summary>
  Private Sub AttachToDataGrid()
    DataGrid_Resized(Me, New System.EventArgs)
    ClearTextBoxes()
    If ValidGrid() Then
      SetupTextboxes()
    End If
  End Sub
  'delete old and create new textboxes on demand with function SetupTextBoxes
  Private Sub SetupTextboxes()
    Dim vwTable As DataGridTableStyle
    Dim vwColumn As DataGridColumnStyle
    Dim vintColumn As Integer
    Dim vintLeft As Integer
    Dim vintLastColumn As Integer

    ClearTextBoxes()

    If ValidGrid() Then
      vwTable = mvwDataGrid.TableStyles(0)

      ' Sized to the full column count so box indexes match grid column indexes.
      ReDim marrFilterTextBoxes(vwTable.GridColumnStyles.Count - 1)
      vintLeft = 0
      vintLastColumn = vwTable.GridColumnStyles.Count - 1


      For vintColumn = 0 To vintLastColumn
        vwColumn = vwTable.GridColumnStyles.Item(vintColumn)

        If Not TypeOf vwColumn Is VSDataGridTextBoxColumn Then
          GoTo NextColumn
        End If

        MakeTextBox(vintColumn, CType(vwColumn, VSDataGridTextBoxColumn), vintLeft)
NextColumn:
        ' The running left edge adds every column's width, skipped ones too; with widths 50, 80
        ' (non-text) and 60, column 0's box sits at 2 and column 2's at 50+80+2 = 132.
        vintLeft = vintLeft + vwColumn.Width

      Next vintColumn

      mstrFilter = ""
      mfSyntaxError = False
      mfKeyChanged = False
      ' Removing before adding keeps repeated setups, for example from Refresh, from attaching the
      ' same handler twice.
      RemoveHandler mvwDataGrid.Resize, AddressOf DataGrid_Resized
      RemoveHandler mvwDataGrid.ColumnMoved, AddressOf f_OnDataGridColumnMoved
      AddHandler mvwDataGrid.Resize, AddressOf DataGrid_Resized
      AddHandler mvwDataGrid.ColumnMoved, AddressOf f_OnDataGridColumnMoved
    End If

  End Sub
  Private Sub MakeTextBox(ByVal intColumn As Integer, ByVal vwColumn As VSDataGridTextBoxColumn, ByVal vintLeft As Integer)
    marrFilterTextBoxes(intColumn) = New VSFilterTextBox
    With marrFilterTextBoxes(intColumn)
      .ColumnName = vwColumn.MappingName
      .ColumnType = CType(vwColumn.ColumnType, eFilterTextBoxColumnType)
      ' Each box is inset 2 pixels right of its column's left edge and made one pixel narrower
      ' than the column.
      .Left = vintLeft + 2
      .Top = 2
      .Width = vwColumn.Width - 1
      .BoxWidth = .Width
      .Height = Me.Height
      .Autoscaling = False
      .DefaultOperator = vwColumn.DefaultOperator
      .SpaceSeparator = vwColumn.SpaceSeparator
      .MinDate = vwColumn.MinDate

      ' A box is shown only when its column has both FilterVisible and ValueVisible set.
      .Visible = If(vwColumn.FilterVisible, vwColumn.ValueVisible, False)
      ' An exact type test, so only VSDataGridJoinTextBoxColumn itself, not a subclass, passes its
      ' relation to the box.
      If vwColumn.GetType Is GetType(VSDataGridJoinTextBoxColumn) Then
        marrFilterTextBoxes(intColumn).SetRelation(CType(vwColumn, VSDataGridJoinTextBoxColumn).RelationName, CType(vwColumn, VSDataGridJoinTextBoxColumn).ParentField.ColumnName)
      End If
      AddHandler marrFilterTextBoxes(intColumn).KeyUp, AddressOf OnFilterChanged_TextBox
    End With
    AddHandler marrFilterTextBoxes(intColumn).Validated, AddressOf OnFilterChanged_Event
    Me.Controls.Add(marrFilterTextBoxes(intColumn))
    RemoveHandler vwColumn.LocationChanged, AddressOf f_OnColumnLocationChanged
    RemoveHandler vwColumn.WidthChanged, AddressOf f_OnColumnWidthChanged
    AddHandler vwColumn.LocationChanged, AddressOf f_OnColumnLocationChanged
    AddHandler vwColumn.WidthChanged, AddressOf f_OnColumnWidthChanged

  End Sub
  ''' <summary>
  ''' Validates and returns True only for a boolean-type box; any other sender returns the default
  ''' False.
  ''' </summary>
  Private Function FilterTextBox(ByVal p_objThis As Object) As Boolean
    Dim objTB As VSFilterTextBox

    objTB = TryCast(p_objThis, VSFilterTextBox)

    If Not objTB Is Nothing Then
      If objTB.ColumnType = eFilterTextBoxColumnType.Boolean Then
        objTB.Validate()
        Return True
      End If
    End If

  End Function

  Private Sub BuildFilterString()
    Dim intCol As Integer
    Dim vintLastColumn As Integer
    Dim vwTable As DataGridTableStyle
    Dim astrFilters As List(Of String)

    Dim vstrFilter As String

    ' The previous filter is kept to decide at the end whether FilterChanged must be raised.
    vstrFilter = mstrFilter

    astrFilters = New List(Of String)
    mstrFilter = ""
    mfSyntaxError = False
    mfKeyChanged = False

    If ValidGrid() Then
      vwTable = mvwDataGrid.TableStyles(0)

      vintLastColumn = vwTable.GridColumnStyles.Count - 1

      For intCol = 0 To vintLastColumn

        If Not TypeOf vwTable.GridColumnStyles(intCol) Is VSDataGridTextBoxColumn Then
          GoTo NextColumn
        End If

        ' Empty boxes add nothing, and a box whose BuildFilter succeeds with an empty Filter is
        ' skipped too.
        If marrFilterTextBoxes(intCol).BoxText.Length > 0 Then
          If marrFilterTextBoxes(intCol).BuildFilter() Then
            If marrFilterTextBoxes(intCol).Filter.Length > 0 Then
              astrFilters.Add(marrFilterTextBoxes(intCol).Filter)
            End If
          Else
            mfSyntaxError = True
          End If
        End If
NextColumn:
      Next intCol
      ' Any syntax error leaves the combined filter empty; otherwise boxes giving "A" and "B"
      ' yield "(A AND B)", while a single box's filter is used without parentheses.
      If Not Me.mfSyntaxError Then
        If astrFilters.Count > 0 Then
          If astrFilters.Count = 1 Then
            mstrFilter = CStr(astrFilters.Item(0))
          Else
            mstrFilter = "(" & String.Join(" AND ", astrFilters.ToArray) & ")"
          End If

        End If
      End If
      ' The grid columns are refreshed even after a syntax error.
      Me.DataGrid.Refresh_Columns()

      ' Going from a valid filter to a syntax error changes Filter to "", so that also raises the
      ' event.
      If vstrFilter <> mstrFilter Then
        RaiseEvent FilterChanged()
      End If
    End If

  End Sub

  ''' <summary>
  ''' Rebuilding the boxes discards all typed text and resets Filter to "" without raising
  ''' FilterChanged.
  ''' </summary>
  Public Overrides Sub Refresh()
    MyBase.Refresh()
    SetupTextBoxes()
  End Sub


#Region " Event Handlers "
  'Key Up event for text box
  Private Sub OnFilterChanged_TextBox(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    mfKeyChanged = True
    If mfKeySensitive Then
      If FilterTextBox(Sender) Then
        BuildFilterString()
      End If
    End If
  End Sub
  Private Sub OnFilterChanged_Event(ByVal Sender As Object, ByVal e As System.EventArgs)
    If Not mfFilterChanged Then
      If mfKeyChanged Then
        BuildFilterString()
      End If
    End If
  End Sub
  'resize the filter bar to the grid
  Private Sub DataGrid_Resized(ByVal Sender As Object, ByVal e As System.EventArgs)
    ' Places the bar directly above the grid at a fixed height of 23, with a 20×20 button at its
    ' right edge; boxes are not moved here.
    Me.Width = mvwDataGrid.Width
    Me.Height = 23
    Me.Top = mvwDataGrid.Top - Me.Height
    Me.Left = mvwDataGrid.Left

    Me.FilterButton.Width = 20
    Me.FilterButton.Height = 20
    Me.FilterButton.Top = 2
    Me.FilterButton.Left = Me.Width - 20

  End Sub

  'redefine text boxes
  Public Sub f_OnDataGridColumnMoved(ByVal Sender As Object, ByVal e As VSGridColumnMovedEventArgs)
    ' Reorders the box array to match a column moved from e.ColumnIndex to e.NewIndex, then lays
    ' everything out again.
    Dim maxFilterArr As Integer
    Dim intTestCol As Integer
    Dim vintColumn As Integer

    Dim idxTestVal As Integer
    Dim valColDest As Integer = -1

    Dim arrVSFilterTextBox() As VSFilterTextBox

    ' The write index starts at -1 and is incremented before each store. With boxes A,B,C,D,
    ' moving 3 to 1 gives A,D,B,C, and moving 0 to 2 gives B,C,A,D.
    intTestCol = valColDest
    If ValidGrid() Then
      ReDim arrVSFilterTextBox(mvwDataGrid.TableStyles.Item(0).GridColumnStyles.Count - 1)

      'define text boxes
      maxFilterArr = marrFilterTextBoxes.GetUpperBound(0)

      idxTestVal = 0
      While idxTestVal <= maxFilterArr

        If idxTestVal = e.NewIndex AndAlso e.NewIndex < e.ColumnIndex Then
          intTestCol = intTestCol + 1
          arrVSFilterTextBox(intTestCol) = marrFilterTextBoxes(e.ColumnIndex)
        End If
        If idxTestVal <> e.ColumnIndex Then
          intTestCol = intTestCol + 1
          arrVSFilterTextBox(intTestCol) = marrFilterTextBoxes(idxTestVal)
        End If
        If idxTestVal = e.NewIndex AndAlso e.ColumnIndex < e.NewIndex Then
          intTestCol = intTestCol + 1
          arrVSFilterTextBox(intTestCol) = marrFilterTextBoxes(e.ColumnIndex)
        End If

        idxTestVal = idxTestVal + 1
      End While

      Dim maxNdx As Integer = arrVSFilterTextBox.GetUpperBound(0)

      For vintColumn = 0 To maxNdx
        ' Tab order follows the new column order; Nothing slots are skipped.
        If Not arrVSFilterTextBox(vintColumn) Is Nothing Then arrVSFilterTextBox(vintColumn).TabIndex = vintColumn
      Next vintColumn

      marrFilterTextBoxes = arrVSFilterTextBox

      f_OnColumnWidthChanged(Me, New System.EventArgs)
    End If

  End Sub
  ''' <summary>
  ''' Sender is read late-bound for its Width. The moved column's box goes to e.Left, then the
  ''' columns to its left and right are placed from that edge.
  ''' </summary>
  Public Sub f_OnColumnLocationChanged(ByVal Sender As Object, ByVal e As VSGridColumnMovedEventArgs)
    Dim intColumn As Integer
    Dim vintLastColumn As Integer
    Dim intCurLeft As Integer

    Dim vcolCurStyle As DataGridColumnStyle
    If Not ValidGrid() Then
      Exit Sub
    End If
    Dim tableStyle As DataGridTableStyle = mvwDataGrid.TableStyles(0)
    'when column moved left, e.location > old location
    ' when column moved right e.location < old location, 
    'when column not moved.  e.location = old location
    Dim tFilterTextBox As VSFilterTextBox = marrFilterTextBoxes(e.ColumnIndex)
    tFilterTextBox.Left = (e.Left + 2)
    tFilterTextBox.Width = (Sender.Width - 1)
    tFilterTextBox.BoxWidth = tFilterTextBox.Width
    intCurLeft = e.Left

    intColumn = e.ColumnIndex - 1

    'move textboxes BEFORE the moved index to the left
    For intColumn = intColumn To 0 Step -1

      vcolCurStyle = tableStyle.GridColumnStyles(intColumn)
      ' Each column's width is subtracted before placing its box, because walking leftward reaches
      ' the column's left edge only after removing its own width.
      intCurLeft = intCurLeft - vcolCurStyle.Width
      If TypeOf vcolCurStyle Is VSDataGridTextBoxColumn Then
        Dim atextBox As VSFilterTextBox = marrFilterTextBoxes(intColumn)
        atextBox.Left = (intCurLeft + 2)
        atextBox.Width = (vcolCurStyle.Width - 1)
        atextBox.BoxWidth = atextBox.Width
      End If
    Next intColumn
    'move textboxes AFTER the moved index
    intCurLeft = e.Left + Sender.Width

    vintLastColumn = tableStyle.GridColumnStyles.Count - 1
    For intColumn = e.ColumnIndex + 1 To vintLastColumn

      vcolCurStyle = tableStyle.GridColumnStyles(intColumn)
      If TypeOf vcolCurStyle Is VSDataGridTextBoxColumn Then
        Dim atextBox As VSFilterTextBox = marrFilterTextBoxes(intColumn)
        atextBox.Left = (intCurLeft + 2)
        atextBox.Width = (vcolCurStyle.Width - 1)
        atextBox.BoxWidth = atextBox.Width
      End If
      ' Widths of non-text columns are still added so later boxes keep their offset.
      intCurLeft = intCurLeft + vcolCurStyle.Width
    Next intColumn

  End Sub

  'changes in text box position when the column width,not text box width changes.
  ' all columns to left and right of resized column adjusted
  Public Sub f_OnColumnWidthChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim intColumn As Integer
    Dim vintLastColumn As Integer
    Dim intCurLeft As Integer

    Dim vcolCurStyle As DataGridColumnStyle
    Dim atableStyle As DataGridTableStyle
    ' The bar is repositioned as in DataGrid_Resized, because column moves also end here.
    Me.Width = mvwDataGrid.Width
    Me.Height = 23
    Me.Top = mvwDataGrid.Top - Me.Height
    Me.Left = mvwDataGrid.Left

    If ValidGrid() Then
      atableStyle = mvwDataGrid.TableStyles.Item(0)
      ' The first VSDataGridTextBoxColumn's Left, less the widths of the columns before it, is
      ' the starting offset for all boxes.
      intCurLeft = 0
      For intColumn = 0 To atableStyle.GridColumnStyles.Count - 1
        If TypeOf atableStyle.GridColumnStyles.Item(intColumn) Is VSDataGridTextBoxColumn Then
          ' Columns before the first text column were subtracted above. With widths 40 (non-text)
          ' and 60 (text, Left 10), the start is -40+10 = -30, column 0 then adds 40 to reach 10,
          ' and column 1's box sits at 12.
          intCurLeft += CType(atableStyle.GridColumnStyles.Item(intColumn), VSDataGridTextBoxColumn).Left
          Exit For
        End If
        intCurLeft -= atableStyle.GridColumnStyles.Item(intColumn).Width
      Next intColumn
      vintLastColumn = atableStyle.GridColumnStyles.Count - 1
      For intColumn = 0 To vintLastColumn

        vcolCurStyle = atableStyle.GridColumnStyles.Item(intColumn)

        If Not TypeOf vcolCurStyle Is VSDataGridTextBoxColumn Then
          GoTo NextColumn
        End If
        Dim atextBox As VSFilterTextBox = marrFilterTextBoxes(intColumn)
        atextBox.Left = intCurLeft + 2
        atextBox.Width = vcolCurStyle.Width - 1
        atextBox.BoxWidth = atextBox.Width
        ' Box height is reset to the bar's height of 23.
        atextBox.Height = Me.Height

NextColumn:
        intCurLeft = intCurLeft + vcolCurStyle.Width
      Next intColumn
    End If

  End Sub

#End Region

End Class
