Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Imports ReflexClient

Partial Public Class VSCube
    Inherits Windows.Forms.UserControl

#Region " Variabili "

#End Region

#Region " Funzioni "

    ''' <summary>
    ''' Checks the configuration against the cube table in a fixed order and stops at the first
    ''' problem, showing a message and returning False. The checks are: a cube table exists and has
    ''' rows, and level 2 is named on both axes. Level 0 is used only together with level 1. Every
    ''' named field and display field is a column of the cube table, and so is the Key.Code of every
    ''' non-calculated measure.
    ''' </summary>
    Private Function ValidateSettings() As Boolean
        ' With no cube table the method fails without touching any state flag.
        If _dataTable Is Nothing Then
            MsgBox("")
            Return (False)
        End If

        ' An empty table gets no message. The flags are set as a finished build with IsValid False
        ' (read through NoDraw) and BuildState 2 (read through ErrorNumber), so callers can tell
        ' an empty cube from a bad configuration.
        If _dataTable.Rows.Count = 0 Then
            IsBuilt = True
            HasChanges = True
            IsValid = False
            IsSorted = False
            IsFiltered = False
            BuildState = 2
            Return (False)
        End If

        ' Level 2 is the only mandatory level, so the accepted layouts are {2}, {1, 2} and {0, 1,
        ' 2}. For example, levels 1 and 2 pass, while levels 0 and 2 without 1 are rejected below.
        If (ColumnLevels(2).FieldName.Length = 0) Then
            MsgBox(My.Resources.Strings.General_Columns_01)
            Return (False)
        End If
        If (Not _axisLevels(2).FieldName.Length > 0) Then
            MsgBox(My.Resources.Strings.General_Rows_01)
            Return (False)
        End If
        If (ColumnLevels(0).FieldName.Length > 0 And ColumnLevels(1).FieldName.Length = 0) Then
            MsgBox(My.Resources.Strings.General_AxisLevel_01)
            Return (False)
        End If
        If (_axisLevels(0).FieldName.Length > 0 And _axisLevels(1).FieldName.Length = 0) Then
            MsgBox(My.Resources.Strings.General_AxisLevel_02)
            Return (False)
        End If
        ' Empty names are skipped. Any non-empty field or display field name missing from the cube
        ' table stops validation, and the message includes that name.
        For y As Integer = 0 To 2
            If (ColumnLevels(y).FieldName.Length > 0) Then
                If (Not _dataTable.Columns.Contains(ColumnLevels(y).FieldName)) Then
                    MsgBox("" & ColumnLevels(y).FieldName & "")
                    Return (False)
                End If
            End If
            If (ColumnLevels(y).DisplayFieldName.Length > 0) Then
                If (Not _dataTable.Columns.Contains(ColumnLevels(y).DisplayFieldName)) Then
                    MsgBox("" & ColumnLevels(y).DisplayFieldName & "")
                    Return (False)
                End If
            End If
            If (_axisLevels(y).FieldName.Length > 0) Then
                If (Not _dataTable.Columns.Contains(_axisLevels(y).FieldName)) Then
                    MsgBox("" & _axisLevels(y).FieldName & "")
                    Return (False)
                End If
            End If
            If (_axisLevels(y).DisplayFieldName.Length > 0) Then
                If (Not _dataTable.Columns.Contains(_axisLevels(y).DisplayFieldName)) Then
                    MsgBox("" & _axisLevels(y).DisplayFieldName & "")
                    Return (False)
                End If
            End If
        Next
        ' Measures flagged IsCalc are not looked up. Every other measure needs a cube column named
        ' by its Key.Code.
        For i As Integer = 0 To _measures.Count - 1
            If (Not _measures(i).IsCalc) Then
                If (Not _dataTable.Columns.Contains(_measures(i).Key.Code)) Then
                    MsgBox("" & _measures(i).Key.Code & "")
                    Return (False)
                End If
            End If
        Next
        Return (True)

    End Function

    ''' <summary>
    ''' Checks the row levels' sort setup against BuildTable. When levels 0 and 1 are named and have
    ''' a sort column, they also need a DefaultKey code, or the method fails. A sort column absent
    ''' from BuildTable only resets that level's sort state. Since Clear leaves BuildTable empty,
    ''' calling this before BuildTable has its columns resets every configured sort.
    ''' </summary>
    Private Function ValidateSorting() As Boolean
        If (_axisLevels(0).FieldName.Length > 0) Then
            If (_axisLevels(0).SortDataColumnKey.Length > 0) Then
                If (_axisLevels(0).DefaultKey.Code.Length = 0) Then
                    MsgBox("")
                    Return (False)
                End If
                If (Not BuildTable.Columns.Contains(_axisLevels(0).SortDataColumnKey)) Then
                    Me._axisLevels(0).InitializeSortState()
                End If
            End If
        End If
        If (_axisLevels(1).FieldName.Length > 0 AndAlso _axisLevels(1).SortDataColumnKey.Length > 0) Then
            If (_axisLevels(1).DefaultKey.Code.Length = 0) Then
                MsgBox("")
                Return (False)
            End If
            If (Not BuildTable.Columns.Contains(_axisLevels(1).SortDataColumnKey)) Then
                Me._axisLevels(1).InitializeSortState()
            End If
        End If
        ' Level 2 skips the field-name and default-key conditions applied to levels 0 and 1.
        If (_axisLevels(2).SortDataColumnKey.Length > 0) Then
            If (Not BuildTable.Columns.Contains(_axisLevels(2).SortDataColumnKey)) Then
                Me._axisLevels(2).InitializeSortState()
            End If
        End If
        Return (True)

    End Function

    Private Sub ReservedNoOp(ByVal value As String)

    End Sub

    ''' <summary>
    ''' Restores every setting to its default and empties calculated columns and measures. It
    ''' replaces BuildTable and the report table with empty tables and rebuilds both axes and all
    ''' six levels. The cube table itself is kept. InitializeControl calls this, so these are also
    ''' the construction defaults.
    ''' </summary>
    Public Sub Clear()
        _baseFilter = ""
        FilterText = ""
        SortText = ""
        _sortExpression = ""
        BaseDate.BaseYearDate = Today
        _dateFieldName = My.Resources.Strings.General_Value_05
        BackgroundColor = Color.FromArgb(&HFFFFDC75)
        TextColor = Color.Black
        _score = New VSCubeScore
        DefaultDimension = Common.eCubeDimension.None
        IsLoaded = False
        IsDirty = False
        _highlightType = Common.eCubeHighlightType.Normal
        _dimension = Common.eCubeDimension.None
        SelectedKey = ""
        FocusDimension = Common.eCubeDimension.None
        SavedWidth = 0
        SavedHeight = 0
        MainTitle = New VSCubeTitle
        ColumnTitle = New VSCubeTitle
        LabelTitle = New VSCubeTitle
        DataTitle = New VSCubeTitle
        Me.Font = New Font(My.Resources.Strings.General_DefaultFont, 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        _cellWidth = 80
        HeaderPadding = 6
        ' HeaderPadding and Precision are read back through OffsetX and OffsetY.
        Precision = 8
        MaxRowCount = 20000
        BaseDate.Clear()
        _calcs.Clear()
        _measures.Clear()
        BuildTable = New DataTable
        _reportTable = New DataTable
        _rowAxis = New VSCubeAxis(Me, Common.eCubeDimension.Row)
        _columnAxis = New VSCubeAxis(Me, Common.eCubeDimension.Column)
        ' The level objects must exist before SetDefaultFont and the style colors below, which
        ' write into each level's Style.
        For i As Integer = 0 To 2
            ColumnLevels(i) = New VSCubeAxisLevel(Me, Common.eCubeDimension.Column, i)
            _axisLevels(i) = New VSCubeAxisLevel(Me, Common.eCubeDimension.Row, i)
        Next

        Me.SetDefaultFont(Me.Font)

        ColumnLevels(0).Style.BackColor = Color.FromArgb(&HFFFDEEC5)
        ColumnLevels(1).Style.BackColor = Color.FromArgb(&HFFFEFFB3)
        ColumnLevels(2).Style.BackColor = Color.FromArgb(&HFFFFFFD1)
        _axisLevels(0).Style.BackColor = Color.FromArgb(&HFF98CDFF)
        _axisLevels(1).Style.BackColor = Color.FromArgb(&HFFAAE6FF)
        _axisLevels(2).Style.BackColor = Color.FromArgb(&HFFB5F5FF)
        ColumnLevels(2).SetLevelMode(5)

        Me.ClearSelection()

        ' Every flag ends False here, unlike the empty-table path of ValidateSettings, which sets
        ' IsBuilt and HasChanges True.
        IsBuilt = False
        HasChanges = False
        IsValid = False
        IsSorted = False
        IsFiltered = False
        IsExpanded = False
    End Sub

    ''' <summary>
    ''' Only the three row levels are reset; column levels keep their sort state.
    ''' </summary>
    Public Sub ClearSort()
        For i As Integer = 0 To 2
            _axisLevels(i).InitializeSortState()
        Next
    End Sub

    ''' <summary>
    ''' Applies the font to the control, the main and column titles and all six level styles;
    ''' LabelTitle and DataTitle are not changed. The cell height is then derived from the font: a
    ''' font height of 13 gives 18, replacing any value set through CellHeight. Titles and levels
    ''' must already exist, which Clear ensures.
    ''' </summary>
    Public Sub SetDefaultFont(ByVal Value As Font)
        Me.Font = Value
        Me.MainTitle.TextFont = Value
        Me.ColumnTitle.TextFont = Value
        For i As Integer = 0 To 2
            Me._axisLevels(i).Style.Font = Value
            Me.ColumnLevels(i).Style.Font = Value
        Next
        Me._cellHeight = (Me.Font.Height + 5)

    End Sub

#End Region

End Class
