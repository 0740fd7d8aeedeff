' Extends the WinForms DataGrid with its own multi-row selection, kept as a Boolean array indexed
' by row number, plus designer properties for colors, column moving, header tooltips, print totals
' and grouping, and export messages. The selection array is written by the default indexer,
' Select, SelectRange, UnSelect and UnselectRemovedRow, and each of these raises SelectionChanged
' when it changes or reports the selection. Assigning CurrentRowIndex goes through Select, so
' moving the current row also records it as selected and as the anchor. The constructor creates a
' Graphics object that the grid owns; Dispose releases it, and releases the brush fields only when
' _brushesCreated is set.
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class VSDataGrid
    Inherits DataGrid

    '*** 1 >>>>>      liste des lignes sélectionnées
    Private _selectedRows() As Boolean

    '*** 2 >>>>>      index de la ligne qui vient d'être sélectionnée
    Private _anchorRow As Integer

    '*** 3 >>>>>      couleur du fond([RowSelectionBackColor]) lors de la sélection de ligne
    Private _rowSelectionBackColor As Color

    '*** 4 >>>>>      couleur du texte([RowSelectionForeColor]) lors de la sélection de ligne
    Private _rowSelectionForeColor As Color

    ''' <summary>
    ''' The constructor never assigns any of the seven brush fields; Dispose releases each non-null
    ''' one only while _brushesCreated is True, so code that creates them must also set that flag.
    ''' </summary>
    Private _currentRowBackBrush As Brush

    Private _currentRowForeBrush As Brush

    Private _selectedRowBackBrush As Brush

    Private _alternateBackBrush As Brush

    Private _headerBackBrush As Brush

    Private _alternatingBackBrush As Brush

    Private _foreBrush As Brush

    '*** 12 >>>>>     autorise ou non la sélection multiple
    Private _multiSelect As Boolean

    Private _alternatingRows As Boolean

    '*** 14 >>>>>     autorise ou non le déplacement de colonne
    Private _allowColumnMoving As Boolean

    ''' <summary>
    ''' Created by CreateGraphics in the constructor, returned by the Graphics property, and
    ''' disposed and set to Nothing in Dispose, so the property returns Nothing after disposal.
    ''' </summary>
    Private _graphics As Graphics

    Private _brushesCreated As Boolean

    Private _dragPending As Boolean

    Private _dragRectangle As Rectangle

    '*** 19 >>>>>     la taille du rectangle permettant de démarrer le drag and drop
    Private _dragSize As Size

    '*** 20 >>>>>     données en cours du DragDrop
    Private _dragEventArgs As VSGridDragEventArgs

    Private _dragOrigin As Point

    Private _currentColumn As Integer

    Private _currentRow As Integer

    Private _lastTypedChar As Char

    ''' <summary>
    ''' ExportFolder, ProgressFormat, OutputPath and FileBusyMessage back ExportStartStepMessage,
    ''' ExportLinesStepMessage, ExportWriteStepMessage and ExportBusyMessage, so the field names do
    ''' not match the public property names.
    ''' </summary>
    Private ExportFolder As String

    Private ProgressFormat As String

    Private OutputPath As String

    Private FileBusyMessage As String

    '*** 29 >>>>>     indique s'il faut exporter les colonnes-headers
    Private _exportColumnHeaders As Boolean

    '*** 30 >>>>>     indique le nombre de lignes à parcourir pour l'AutoFitColumn
    Private MaxAutoFitWidth As Integer

    '*** 31 >>>>>     indique s'il faut utiliser le tooltip des entetes de colonnes
    Private _showColumnHeaderToolTip As Boolean

    '*** 32 >>>>>     ToolTip de la datagrid
    Private _headerToolTip As ToolTip

    Private _toolTipColumnIndex As Integer

    Private _tableStyle As DataGridTableStyle

    Private _dataTable As DataTable

    '*** 36 >>>>>     Arguments d'impression
    Private PrintArgs As PrintPageEventArgs

    Private ColumnStartX As Integer

    Private _printColumnIndex As Integer

    ''' <summary>
    ''' Exposed read-only as CurrentYPrint, next to StartYPrint, which is backed by _startYPrint.
    ''' </summary>
    Private RowY As Integer

    '*** 40 >>>>>     Contient la position Y de depart de page 
    Private _startYPrint As Integer

    Private _nextRowToPrint As Integer

    Private _currentPage As Integer

    Private _printBounds As Rectangle

    Private _printInProgress As Boolean

    Private CellValues() As Double

    Private _columnPositions() As Double

    '*** 47 >>>>>     Contient l'indicateur du total général
    Private _reportSumPrinted As Boolean

    '*** 48 >>>>>     Contient l'indicateur du total par rupture
    Private _breakSumPrinted As Boolean

    '*** 49 >>>>>     Contient le libellé du total général
    Private HeaderText As String

    '*** 50 >>>>>     Contient le libellé du sous-total
    Private _breakSumText As String

    '*** 51 >>>>>     Contient le nom de la colonne de rupture
    Private _breakMappingName As String

    Private _breakValue As String

    Private _previousGroupValue As String

    '*** 54 >>>>>     Contient l'indicateur de rupture
    Private _groupingDisabled As Boolean

    Private _groupChanged As Boolean

    Private CurrentStep As String


    '*** 57 >>>>>     Evènement pour notifier l'utilisateur des actions en cours
    Public Event ProcessingStep As VSProcessingStepEventHandler

    ''' <summary>
    ''' Sets every field to a default, then allocates the tooltip and the Graphics object, sets row
    ''' and column sizes and loads the export message texts from resources.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' -1 means there is no anchor row. Select sets the anchor to the row it selects, and
        ' UnSelect resets it to -1.
        Me._anchorRow = -1

        Me._multiSelect = True
        Me._alternatingRows = False
        Me._allowColumnMoving = False

        Me._brushesCreated = False
        Me._dragPending = False
        Me._dragRectangle = Rectangle.Empty

        ' The drag threshold comes from the system setting rather than a fixed size.
        Me._dragSize = SystemInformation.DragSize
        Me._dragEventArgs = Nothing
        Me.ExportFolder = ""

        Me.ProgressFormat = ""
        Me.OutputPath = ""
        Me.FileBusyMessage = ""

        Me._exportColumnHeaders = True
        Me.MaxAutoFitWidth = -1
        Me._showColumnHeaderToolTip = False

        '*** Initialisation du tooltip
        Me._headerToolTip = New System.Windows.Forms.ToolTip
        Me._toolTipColumnIndex = -1
        Me.ColumnStartX = 0

        Me._printColumnIndex = 0
        Me.RowY = 0
        Me._startYPrint = 0

        Me._nextRowToPrint = 0

        Me._currentPage = 0
        Me._printInProgress = False

        Me._reportSumPrinted = False
        Me._breakSumPrinted = False
        Me.HeaderText = ""

        Me._breakSumText = ""
        Me._breakMappingName = ""
        Me._breakValue = ""

        Me._previousGroupValue = ""
        Me._groupingDisabled = False
        Me._groupChanged = False

        Me.CurrentStep = ""
        ' With a zero-length array, GetUpperBound(0) is -1, so the default indexer treats every
        ' index as out of range until EnsureRowCapacity has been called for a row.
        Me._selectedRows = New Boolean() {}
        Me._rowSelectionBackColor = Color.White

        Me._rowSelectionForeColor = Color.LightBlue
        Me._graphics = Me.CreateGraphics()
        ' These row-height and column-width settings are the base DataGrid defaults used before
        ' any table style applies its own values.
        Me.PreferredRowHeight = 15

        Me.PreferredColumnWidth = 50
        ' These assignments replace the empty strings set above. The start and write messages
        ' share one resource value, and the lines and busy messages share another.
        Me.ExportFolder = VSDataGridResources.ContexteToString
        Me.OutputPath = VSDataGridResources.ContexteToString

        Me.ProgressFormat = VSDataGridResources.ContexteExportCsvText
        Me.FileBusyMessage = VSDataGridResources.ContexteExportCsvText
        Me.SetLastColumn(-1)
    End Sub

    ''' <summary>
    ''' Runs only the managed cleanup when disposing is True. The base Dispose always runs last,
    ''' whatever the flag.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me._graphics Is Nothing Then
                Me._graphics.Dispose()
                Me._graphics = Nothing
            End If
            ' Any exception from disposing a brush is swallowed, so the base Dispose is still
            ' reached.
            Try
                If Me._brushesCreated Then
                    If Not Me._currentRowBackBrush Is Nothing Then
                        Me._currentRowBackBrush.Dispose()
                    End If
                    If Not Me._currentRowForeBrush Is Nothing Then
                        Me._currentRowForeBrush.Dispose()
                    End If
                    If Not Me._selectedRowBackBrush Is Nothing Then
                        Me._selectedRowBackBrush.Dispose()
                    End If
                    If Not Me._alternateBackBrush Is Nothing Then
                        Me._alternateBackBrush.Dispose()
                    End If
                    If Not Me._headerBackBrush Is Nothing Then
                        Me._headerBackBrush.Dispose()
                    End If
                    If Not Me._alternatingBackBrush Is Nothing Then
                        Me._alternatingBackBrush.Dispose()
                    End If
                    If Not Me._foreBrush Is Nothing Then
                        Me._foreBrush.Dispose()
                    End If
                End If
            Catch
            End Try
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Propriétés de style et de couleur"

#Region " 6 >>>>> Définit les couleurs utilisée pour la sélection de ligne " ' Ok

    <Category("Couleurs")> _
    <Description("Indique la couleur d'arrière-plan des lignes sélectionnées.")> _
     <DefaultValue(GetType(System.Drawing.Color), "White")> _
    Public Property RowSelectionBackColor() As System.Drawing.Color
        Get
            Return Me._rowSelectionBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._rowSelectionBackColor = Value
        End Set
    End Property

    <Category("Couleurs")> _
    <Description("Indique la couleur du texte dans les lignes sélectionnées.")> _
        <DefaultValue(GetType(System.Drawing.Color), "LightBlue")> _
    Public Property RowSelectionForeColor() As Color
        Get
            Return Me._rowSelectionForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._rowSelectionForeColor = Value
        End Set
    End Property

#End Region

    <Category("Couleurs")> _
    <Description("Utilise la couleur de fond alternée.")> _
    <DefaultValue(False)> _
    Public Property UseAlternateColor() As Boolean
        Get
            Return Me._alternatingRows
        End Get
        Set(ByVal Value As Boolean)
            Me._alternatingRows = Value
        End Set
    End Property

#End Region

#Region "Propriétés non Browsable"

#Region " 2 >>>>> Remplace\ajoute RowSelection" ' Ok

    ''' <summary>
    ''' Default indexer over the selection array. Reading an index outside 0..upper bound returns
    ''' False instead of throwing, and writing to one does nothing.
    ''' </summary>
    <Browsable(False)> _
    Default Public Property MultiRowSelection(ByVal Index As Integer) As Boolean
        Get
            ' For example, with a 10-element array (upper bound 9), index 9 returns its stored
            ' flag, while index 10 or -1 returns False.
            If Index > -1 And Index <= Me._selectedRows.GetUpperBound(0) Then
                Return Me._selectedRows(Index)
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Only an in-range write raises SelectionChanged. An out-of-range write is dropped
            ' silently and raises no event.
            If Index > -1 And Index <= Me._selectedRows.GetUpperBound(0) Then
                Me._selectedRows(Index) = Value

                RaiseEvent SelectionChanged()
            End If
        End Set
    End Property

#End Region

    <Browsable(False)> _
    Public Shadows Property CurrentRowIndex() As Integer
        Get
            Return MyBase.CurrentRowIndex
        End Get
        Set(ByVal Value As Integer)
            ' Assigning through Select, instead of setting the base property directly, also marks
            ' the row selected (when multi-select is on), moves the anchor and raises
            ' SelectionChanged.
            Me.Select(Value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property StartYPrint() As Integer
        Get
            Return Me._startYPrint
        End Get
        Set(ByVal Value As Integer)
            Me._startYPrint = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property CurrentYPrint() As Integer
        Get
            ' Reports the Y position that the printing code has reached, not the starting Y
            ' position set through StartYPrint.
            Return Me.RowY
        End Get
    End Property

#End Region

#Region "Propriétés Browsables"

#Region " 12 >>>>> Remplace\ajoute AllowMultiRowSelection" ' Ok

    <Category("Comportement")> _
     <Description("Autorise ou non la sélection de plusieurs lignes.")> _
     <DefaultValue(True)> _
    Public Property RowSelectionEnabled() As Boolean
        Get
            Return Me._multiSelect
        End Get
        Set(ByVal Value As Boolean)
            Me._multiSelect = Value
        End Set
    End Property

#End Region

    <Category("Comportement")> _
    <Description("Autorise ou non le déplacement de colonnes.")> _
    <DefaultValue(False)> _
    Public Property AllowColumnMoving() As Boolean
        Get
            Return Me._allowColumnMoving
        End Get
        Set(ByVal Value As Boolean)
            Me._allowColumnMoving = Value
        End Set
    End Property
    <Category("Comportement")> _
     <Description("Active le tooltip des entetes de colonnes.")> _
     <DefaultValue(False)> _
    Public Property ShowColumnHeaderToolTip() As Boolean
        Get
            Return Me._showColumnHeaderToolTip
        End Get
        Set(ByVal Value As Boolean)
            Me._showColumnHeaderToolTip = Value
        End Set
    End Property

#Region "Propriétés de configuration de l'impression"

#Region " 22 >>>>> Gestion de la rupture (une seule colonne)" ' Ok

#Region " 24 >>>>> Gestion du total (par rupture et général)" ' Ok

    <Category("Impression")> _
        <Description("Imprime les totaux.")> _
        <DefaultValue(False)> _
    Public Property ReportSumPrinted() As Boolean
        Get
            Return Me._reportSumPrinted
        End Get
        Set(ByVal Value As Boolean)
            Me._reportSumPrinted = Value
        End Set
    End Property

    <Category("Impression")> _
        <Description("Imprime les sous-totaux par rupture.")> _
        <DefaultValue(False)> _
    Public Property BreakSumPrinted() As Boolean
        Get
            Return Me._breakSumPrinted
        End Get
        Set(ByVal Value As Boolean)
            Me._breakSumPrinted = Value
        End Set
    End Property

    <Category("Impression")> _
    <Description("MappingName de la colonne de rupture.")> _
    <DefaultValue("")> _
    Public Property BreakMappingName() As String
        Get
            Return Me._breakMappingName
        End Get
        Set(ByVal Value As String)
            Me._breakMappingName = Value
            ' A non-empty mapping name sets _groupingDisabled to True, and an empty one sets it to
            ' False. Assigning Nothing throws, because Length is read on the value.
            Me._groupingDisabled = Me._breakMappingName.Length > 0
        End Set
    End Property

    <Category("Impression")> _
    <Description("Libellé des sous-totaux de rupture.")> _
    <DefaultValue("")> _
    Public Property BreakSumText() As String
        Get
            Return Me._breakSumText
        End Get
        Set(ByVal Value As String)
            Me._breakSumText = Value
        End Set
    End Property

#End Region

    <Category("Impression")> _
    <Description("Libellé du total général.")> _
    <DefaultValue("")> _
    Public Property ReportSumText() As String
        Get
            ' The total's label is stored in the HeaderText field.
            Return Me.HeaderText
        End Get
        Set(ByVal Value As String)
            Me.HeaderText = Value
        End Set
    End Property

#End Region

#End Region

#End Region

#Region " Méthodes d'affichage"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property Graphics() As Graphics
        Get
            Return _graphics
        End Get
    End Property

#End Region

#Region "Propriétés de communication Export"

    <Browsable(False)> _
    Public Property ExportStartStepMessage() As String
        Get
            Return Me.ExportFolder
        End Get
        Set(ByVal Value As String)
            Me.ExportFolder = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ExportWriteStepMessage() As String
        Get
            Return Me.OutputPath
        End Get
        Set(ByVal Value As String)
            Me.OutputPath = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ExportLinesStepMessage() As String
        Get
            Return Me.ProgressFormat
        End Get
        Set(ByVal Value As String)
            Me.ProgressFormat = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ExportBusyMessage() As String
        Get
            Return Me.FileBusyMessage
        End Get
        Set(ByVal Value As String)
            Me.FileBusyMessage = Value
        End Set
    End Property

    <Browsable(False)> _
      Public Property ExportColumnHeaders() As Boolean
        Get
            Return Me._exportColumnHeaders
        End Get
        Set(ByVal Value As Boolean)
            Me._exportColumnHeaders = Value
        End Set
    End Property

    <Category("Export")> _
       <Description("Nombre de lignes max pour le calcul largeur colonnes (-1=toutes;0=pas de calcul).")> _
       <DefaultValue(-1)> _
       Public Property ExportAutoFitRows() As Integer
        Get
            Return Me.MaxAutoFitWidth
        End Get
        Set(ByVal Value As Integer)
            ' Values below -1 are ignored, so the setting keeps its previous value. For example,
            ' assigning -5 after 20 leaves 20, while -1 and 0 are accepted.
            If Value >= -1 Then
                Me.MaxAutoFitWidth = Value
            End If
        End Set
    End Property

    <Browsable(False)> _
     Public ReadOnly Property AllRowsHeight() As Integer
        Get
            ' Requires at least one table style. Three extra rows are added to the row count. For
            ' example, a row height of 15 with GetRowCount returning 10 gives 15 * 13 = 195.
            Return TableStyles(0).PreferredRowHeight * (Me.GetRowCount() + 3)
        End Get
    End Property

    <Browsable(False)> _
     Public ReadOnly Property AllColumnsWidth() As Integer
        Get
            ' Needs at least one table style: the row header plus every column style's width.
            Dim l_Width As Integer = Me.RowHeaderWidth
            For Each l_Style As DataGridColumnStyle In TableStyles(0).GridColumnStyles
                l_Width += l_Style.Width
            Next
            Return l_Width
        End Get
    End Property


#End Region

#Region " Propriété imposée par l'héritage"

#Region " 87 >>>>> Mise à jour des rangs sélectionnés" ' Ok

    '------ 88 >>>>> Sélectionne des lignes
    Public Overloads Sub [Select](ByVal Row As Integer)
        ' Each supported DataSource type is checked in turn. A row past the last index of the
        ' DataView, DataTable or current DataSet table leaves silently, with no selection change
        ' and no event.
        Dim sourceView As DataView = TryCast(Me.DataSource, DataView)
        If Not sourceView Is Nothing Then
            ' For example, with a 5-row DataView, Row = 5 gives 4 < 5, so the method exits. Row =
            ' 4 passes this check.
            If sourceView.Count - 1 < Row Then
                Exit Sub
            End If
        End If
        Dim sourceTable As DataTable = TryCast(Me.DataSource, DataTable)
        If Not sourceTable Is Nothing AndAlso sourceTable.Rows.Count - 1 < Row Then
            Exit Sub
        End If
        Dim sourceSet As DataSet = TryCast(Me.DataSource, DataSet)
        If Not sourceSet Is Nothing Then
            Dim tableName As String = Me.GetCurrentTableName()
            ' An empty current table name also exits, so a DataSet source selects nothing until
            ' GetCurrentTableName returns a name.
            If tableName.Length = 0 OrElse CType(Me.DataSource, DataSet).Tables(tableName).Rows.Count - 1 < Row Then
                Exit Sub
            End If
        End If
        ' If setting the base current row throws, the method exits before touching the selection
        ' array, the anchor or the event.
        Try
            MyBase.CurrentRowIndex = Row
        Catch
            Exit Sub
        End Try
        ' The row is marked in the selection array only when multi-select is enabled. The anchor
        ' and SelectionChanged are updated in both cases.
        If Me._multiSelect Then
            Me.EnsureRowCapacity(Row)
            Me._selectedRows(Row) = True
        End If
        Me._anchorRow = Row
        RaiseEvent SelectionChanged()
    End Sub

    '------ 89 >>>>> Sélection entre deux index de lignes
    Public Sub [SelectRange](ByVal StartRow As Integer, ByVal EndRow As Integer)
        Dim changed As Boolean = False
        ' Negative bounds, or multi-select being off, end the method before any change and without
        ' raising SelectionChanged.
        If StartRow < 0 Or EndRow < 0 Or Not Me._multiSelect Then
            Exit Sub
        End If
        ' A reversed range collapses to the start row. For example, SelectRange(7, 3) selects only
        ' row 7 and does not select rows 3 to 7.
        If EndRow < StartRow Then
            EndRow = StartRow
        End If
        ' Called for the highest index before the loop, because the loop indexes the array up to
        ' EndRow. The anchor and the current row are left unchanged.
        Me.EnsureRowCapacity(EndRow)
        Dim rowIndex As Integer = StartRow
        Do While rowIndex <= EndRow
            If Not Me._selectedRows(rowIndex) Then
                Me._selectedRows(rowIndex) = True
                changed = True
            End If
            rowIndex += 1
        Loop
        ' The grid is redrawn only when at least one row went from unselected to selected.
        ' SelectionChanged is raised whenever the guards above were passed.
        If changed Then
            Me.Invalidate()
        End If
        RaiseEvent SelectionChanged()
    End Sub

    '------ 90 >>>>>Désélectionne une ligne
    Public Sub UnSelect(ByVal Row As Integer)
        Dim changed As Boolean = False
        ' No range check is made on Row here. Capacity for it is requested before the array is
        ' read.
        Me.EnsureRowCapacity(Row)
        Dim wasSelected As Boolean = Me._selectedRows(Row)
        If wasSelected Then
            Me._selectedRows(Row) = False
            changed = True
        End If
        ' The anchor is cleared even when the row was not selected.
        Me._anchorRow = -1
        If changed Then
            Me.Invalidate()
        End If
        RaiseEvent SelectionChanged()
    End Sub

    Public Sub UnselectRemovedRow(ByVal RowIndex As Integer)
        Dim lastIndex As Integer
        ' Clears the removed row's flag, then moves every selected flag above it down by one, up
        ' to the index returned by GetSelection_LastRowIndex, so the flags follow the rows that
        ' shifted up.
        Me.GetSelection_FirstRowIndex()
        lastIndex = Me.GetSelection_LastRowIndex()
        Me.EnsureRowCapacity(RowIndex)
        If Me._selectedRows(RowIndex) Then
            Me._selectedRows(RowIndex) = False
        End If
        ' For example, with rows {2, 5, 6} selected and row 3 removed, lastIndex is 6. Row 5 moves
        ' to 4 and row 6 moves to 5, giving {2, 4, 5}. When RowIndex is not below lastIndex,
        ' nothing is shifted.
        If RowIndex < lastIndex Then
            For rowPosition As Integer = RowIndex + 1 To lastIndex
                If Me._selectedRows(rowPosition) Then
                    Me._selectedRows(rowPosition) = False
                    Me._selectedRows(rowPosition - 1) = True
                End If
            Next
        End If
        ' The grid is redrawn and SelectionChanged is raised even when no flag changed.
        Me.Invalidate()
        RaiseEvent SelectionChanged()
    End Sub

#End Region

#End Region

End Class
