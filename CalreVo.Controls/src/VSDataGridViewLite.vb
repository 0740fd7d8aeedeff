' Adds typed-letter search, row-range mouse selection, page printing with group subtotals and
' grand totals, and Excel export through late-bound automation to the grid. Printing is driven by
' a caller's print handler calling PrintPage or PrintFrame once per page. The next row to print,
' the page number, the running sums and the current group value live in fields between those
' calls, and they are reset once the last row has been drawn. Printing and export both walk
' columns in on-screen order through the table that GetDisplayIndexTable builds, skipping hidden
' columns. The mouse overrides keep an anchor row and an end row, which f_SpaceHandler uses to
' grow or shrink a Shift or drag selection.
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class VSDataGridViewLite
    Inherits DataGridView

#Region "Declarations"
    ''' <summary>
    ''' Column whose cells letter search reads; -1 turns the search off. Clicks set it, and entering
    ''' the control or clicking the background clears it.
    ''' </summary>
    Private m_SearchColumnIndex As Integer
    ''' <summary>
    ''' Row of the last letter-search match. The next press of the same character searches from the
    ''' row after it, and -1 means the search starts at row 0.
    ''' </summary>
    Private m_SearchRowIndex As Integer
    ''' <summary>
    ''' Character of the current search progression; typing a different character restarts the
    ''' search from the top.
    ''' </summary>
    Private m_SearchLetter As Char
    ''' <summary>
    ''' Event args of the page being drawn, kept so every drawing helper uses the same Graphics and
    ''' MarginBounds. They are only meaningful while f_DrawCurrentPage runs.
    ''' </summary>
    Private m_PrintEventArgs As PrintPageEventArgs
    ''' <summary>
    ''' Left edge of the printed table; the header, every row and both sum lines start here.
    ''' </summary>
    Private m_PrintLeft As Integer = 0
    ''' <summary>
    ''' Right end of the horizontal rules. f_DrawTitle sets it to the right edge of the last header
    ''' column it drew, clamped to the right margin, so it must run before any rule on the page.
    ''' </summary>
    Private m_PrintRight As Integer = 0
    ''' <summary>
    ''' Vertical drawing cursor. Every drawing helper draws at it and then moves it down by the
    ''' height it used, so the helpers must be called in top-to-bottom order.
    ''' </summary>
    Private m_PrintTop As Integer = 0
    ''' <summary>
    ''' First grid row of the next page. 0 marks the start of a print job, which makes
    ''' f_DrawCurrentPage zero the sums and read the first group value.
    ''' </summary>
    Private m_PrintRowIndex As Integer = 0
    ''' <summary>
    ''' Counts full pages for the page label; it is reset with m_PrintRowIndex after the last page.
    ''' </summary>
    Private m_PageNumber As Integer = 0
    Private m_Printing As Boolean = False
    ''' <summary>
    ''' Grand totals and group subtotals, both indexed by display position rather than by column
    ''' index, and sized to the column count on the first page of a job.
    ''' </summary>
    Private m_ReportSums() As Double
    Private m_BreakSums() As Double
    Private m_ReportSumPrinted As Boolean = False
    Private m_BreakSumPrinted As Boolean = False
    Private m_ReportSumText As String = ""
    Private m_BreakSumText As String = ""
    Private m_BreakMappingName As String = ""
    ''' <summary>
    ''' Break-column value of the group being printed; each following row is compared with it to
    ''' detect a group change.
    ''' </summary>
    Private m_BreakValue As Object
    ''' <summary>
    ''' Value of the group that just ended, used only in the subtotal label.
    ''' </summary>
    Private m_LastBreakValue As Object
    ''' <summary>
    ''' Recomputed on every page from BreakMappingName and the type of that column.
    ''' </summary>
    Private m_BreakEnabled As Boolean = False
    ''' <summary>
    ''' True when the current page ended on a group change; cleared at the start of each page.
    ''' </summary>
    Private m_BreakReached As Boolean = False
    ''' <summary>
    ''' Anchor row of a mouse range selection. -1 means there is none, so the next Shift-click
    ''' starts a new range.
    ''' </summary>
    Private m_SelectionStartIndex As Integer = -1
    ''' <summary>
    ''' Row where the range last ended. f_SpaceHandler compares it with the new end so that only the
    ''' rows that differ are selected or cleared.
    ''' </summary>
    Private m_SelectionEndIndex As Integer = -1
    Private m_Title As String = ""
    Private m_TitleFont As Font
    ''' <summary>
    ''' Maps display position to column index; rebuilt before each page and each export so reordered
    ''' columns print and export in their on-screen order.
    ''' </summary>
    Private m_DisplayIndexTable() As Integer
#End Region

#Region "PRIVATES : Propriétés"
    ''' <summary>
    ''' Hides the base DoubleClick event with one that carries the cell position. It is raised from
    ''' OnCellDoubleClick, and only for data rows.
    ''' </summary>
    Public Shadows Event DoubleClick As VSCellPositionEventHandler
    Public Event BackgroundDoubleClick()
    ''' <summary>
    ''' Raised with row and column -1 and the mouse coordinates when the right button is clicked
    ''' outside any cell.
    ''' </summary>
    Public Event BackgroundRightClick As VSCellPositionEventHandler
    ''' <summary>
    ''' RightClick and LeftClick are raised from OnCellMouseDown only for single clicks on data rows
    ''' while multi-select with full-row selection is on.
    ''' </summary>
    Public Event RightClick As VSCellPositionEventHandler
    Public Event LeftClick As VSCellPositionEventHandler
    Public Event ColumnHeaderRightClick As VSCellPositionEventHandler

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent, so its assignments are the last ones the constructor
        ' makes.
        InitializeProperties()
    End Sub
#End Region

    ''' <summary>
    ''' Row selection by row, no letter search under way, and a title font for printing.
    ''' </summary>
    Private Sub InitializeProperties()
        ' -1 keeps letter search off until a cell is clicked.
        m_SearchColumnIndex = -1
        m_SearchRowIndex = -1
        ' The title font is derived once from the control's font family at 12 points bold; a later
        ' change to Font does not update it.
        m_TitleFont = New Font(Me.Font.FontFamily, 12.0F, FontStyle.Bold)
        ' The multi-row mouse handling in OnCellMouseDown and OnCellMouseMove only takes over in
        ' full-row mode, so this setting turns it on when MultiSelect is also on.
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.AllowUserToAddRows = False
    End Sub

    ''' <summary>
    ''' Number of columns shown, the ones an export writes.
    ''' </summary>
    Private Function GetVisibleColumnsCount() As Integer
        ' f_ExportPrintHandler uses this count to size the title range. Hidden columns are left
        ' out, the same way the header loops skip them.
        Dim count As Integer = 0
        For Each column As DataGridViewColumn In Me.Columns
            If column.Visible Then count += 1
        Next
        Return count
    End Function

#Region "PUBLICS : Propriétés"
    '///
    '/// Titre du rapport
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("Titre du rapport.")> _
    Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal Value As String)
            ' f_DrawTitle always draws the title, even when it is empty; the display export writes
            ' it to the first cell only when it is not empty.
            m_Title = Value
        End Set
    End Property


    '///
    '/// Fonte du titre du rapport
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("Fonte du titre.")> _
   Public Property TitleFont() As Font
        Get
            Return m_TitleFont
        End Get
        Set(ByVal Value As Font)
            ' Must not be Nothing when printing, because f_DrawTitle reads its height from it.
            m_TitleFont = Value
        End Set
    End Property


    '///
    '/// Imprime les totaux
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("Imprime les totaux.")> _
    Public Property ReportSumPrinted() As Boolean
        Get
            Return m_ReportSumPrinted
        End Get
        Set(ByVal Value As Boolean)
            ' Turns on both the accumulation in f_DrawRow and the grand-total line drawn after the
            ' last row of the job.
            m_ReportSumPrinted = Value
        End Set
    End Property


    '///
    '/// Imprime les sous-totaux par rupture
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("Imprime les sous-totaux par rupture.")> _
    Public Property BreakSumPrinted() As Boolean
        Get
            Return m_BreakSumPrinted
        End Get
        Set(ByVal Value As Boolean)
            ' Turns on accumulation and the subtotal line after each group, plus one more subtotal
            ' for the final group at the end of the job.
            m_BreakSumPrinted = Value
        End Set
    End Property


    '///
    '/// Nom de la colonne support pour les ruptures
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("MappingName de la colonne de rupture.")> _
    Public Property BreakMappingName() As String
        Get
            Return m_BreakMappingName
        End Get
        Set(ByVal Value As String)
            ' Grouping is active only when this names an existing column of text box type. An
            ' empty name, or a name that matches no column, leaves it off.
            m_BreakMappingName = Value
        End Set
    End Property


    '///
    '/// Libellé des sous-totaux de rupture
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("Libellé des sous-totaux de rupture.")> _
    Public Property BreakSumText() As String
        Get
            Return m_BreakSumText
        End Get
        Set(ByVal Value As String)
            ' Printed before the finished group's value, separated by one space; when it is empty,
            ' no label line is drawn.
            m_BreakSumText = Value
        End Set
    End Property


    '///
    '/// Libellé du total général
    '///
    <Category("Impression"), _
    DefaultValue(""), _
    Description("Libellé du total général.")> _
    Public Property ReportSumText() As String
        Get
            Return m_ReportSumText
        End Get
        Set(ByVal Value As String)
            ' Drawn alone on the line above the grand totals; when it is empty, no label line is
            ' drawn.
            m_ReportSumText = Value
        End Set
    End Property
#End Region

#Region "PRIVATES : Méthodes"
    '///
    '/// Réinitialise la recherche par lettre sur la colonne indiquée
    '///
    Private Sub f_UnselectCurrentRow(ByVal p_BeginColumnIndex As Integer)
        ' Moving to another column forgets the last match, so the next search starts from the top
        ' of the new column.
        If p_BeginColumnIndex <> m_SearchColumnIndex Then
            m_SearchRowIndex = -1
            m_SearchColumnIndex = p_BeginColumnIndex
        End If
        ' OnKeyPress never passes a space, so no key press matches this reset value and the next
        ' character always starts a fresh progression.
        m_SearchLetter = " "c
    End Sub

    '///
    '/// Sélectionne la ligne suivant la progression de la lettre saisie
    '/// dans la colonne de recherche
    '///
    Private Sub f_SelectRowFromFirstLetter(ByVal p_Letter As Char)
        'Vérifie qu'une colonne de recherche est définie
        If m_SearchColumnIndex = -1 Then
            ' No column has been clicked since the control got focus, so there is nothing to
            ' search.
            Exit Sub
        End If

        'Bascule la lettre en minuscule
        If Char.IsLetter(p_Letter) Then
            ' Cell text is lowered before comparison, so letters are lowered here to match; digits
            ' and symbols stay unchanged.
            p_Letter = Char.ToLower(p_Letter)
        End If

        'Initialise la progression
        If p_Letter <> m_SearchLetter Then
            ' A new character restarts the progression so that its first match is the topmost one.
            m_SearchRowIndex = -1
            m_SearchLetter = p_Letter
        End If

        ' Stays -1 when no row matches, in which case the selection is left as it is.
        Dim vl_NewRowIndex As Integer = -1

        'Recherche la plage de recherche de lettre
        Dim vl_IndexBegin As Integer
        Dim vl_IndexCurent As Integer
        Dim vl_IndexEnd As Integer

        'Parcours la plage pour rechercher la lettre dans la colonne
        If m_SearchRowIndex < RowCount - 1 Then
            vl_IndexBegin = m_SearchRowIndex + 1
            vl_IndexEnd = RowCount - 1
            For vl_IndexCurent = vl_IndexBegin To vl_IndexEnd
                ' DBNull cells are skipped; other values are read as text, lowered and tested for
                ' the typed character as a prefix.
                If Not IsDBNull(Item(m_SearchColumnIndex, vl_IndexCurent).Value) Then
                    If CStr(Item(m_SearchColumnIndex, vl_IndexCurent).Value).ToLower.StartsWith(p_Letter) Then
                        vl_NewRowIndex = vl_IndexCurent
                        Exit For
                    End If
                End If
            Next vl_IndexCurent
        End If

        'Si rien trouvé, recherche une 2eme répartition sur la 1ere plage
        'de lettre
        If vl_NewRowIndex = -1 AndAlso m_SearchRowIndex > 0 Then
            ' The wrap-around pass covers only the rows before the last match. When that match is
            ' the only one, neither pass finds anything and the same row stays selected.
            vl_IndexEnd = m_SearchRowIndex - 1
            For vl_IndexCurent = 0 To vl_IndexEnd
                If Not IsDBNull(Item(m_SearchColumnIndex, vl_IndexCurent).Value) Then
                    If CStr(Item(m_SearchColumnIndex, vl_IndexCurent).Value).ToLower.StartsWith(p_Letter) Then
                        vl_NewRowIndex = vl_IndexCurent
                        Exit For
                    End If
                End If
            Next vl_IndexCurent
        End If

        'Trace la ligne à sélectionner
        If vl_NewRowIndex > -1 Then
            'Sélection de la ligne
            m_SearchRowIndex = vl_NewRowIndex
            ' Adds the row to the selection without clearing other rows or moving the current
            ' cell.
            Rows(vl_NewRowIndex).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Clears every row from one index to the other, both ends included and in either order; for
    ''' example, (7, 4) clears rows 4 to 7.
    ''' </summary>
    Private Sub f_UnselectAllRowBetween(ByVal p_RowIndex1 As Integer, ByVal p_RowIndex2 As Integer)
        Dim vl_i As Integer
        Dim vl_Row As DataGridViewRow
        If p_RowIndex1 < p_RowIndex2 Then
            For vl_i = p_RowIndex1 To p_RowIndex2
                vl_Row = Rows(vl_i)
                vl_Row.Selected = False
            Next vl_i
        ElseIf p_RowIndex1 = p_RowIndex2 Then
            Rows(p_RowIndex1).Selected = False
        Else
            For vl_i = p_RowIndex2 To p_RowIndex1
                Rows(vl_i).Selected = False
            Next vl_i
        End If
    End Sub

    ''' <summary>
    ''' Selects every row from one index to the other, both ends included and in either order.
    ''' </summary>
    Private Sub f_SelectAllRowBetween(ByVal p_RowIndex1 As Integer, ByVal p_RowIndex2 As Integer)
        Dim vl_i As Integer
        Dim vl_Row As DataGridViewRow
        If p_RowIndex1 < p_RowIndex2 Then
            For vl_i = p_RowIndex1 To p_RowIndex2
                vl_Row = Rows(vl_i)
                vl_Row.Selected = True
            Next vl_i
        ElseIf p_RowIndex1 = p_RowIndex2 Then
            Rows(p_RowIndex1).Selected = True
        Else
            For vl_i = p_RowIndex2 To p_RowIndex1
                Rows(vl_i).Selected = True
            Next vl_i
        End If
    End Sub

    ''' <summary>
    ''' Moves the end of an anchored range from p_MaxIndex to p_NewIndex and touches only the rows
    ''' that change state. For example, with anchor 5, old end 8 and new end 3, rows 3 to 4 are
    ''' selected and rows 6 to 8 are cleared; the anchor itself is left selected.
    ''' </summary>
    Private Sub f_SpaceHandler(ByVal p_NewIndex As Integer, ByVal p_BeginIndex As Integer, ByVal p_MaxIndex As Integer)
        ' The range previously ran downward from the anchor.
        If p_BeginIndex < p_MaxIndex Then
            If p_NewIndex < p_BeginIndex Then
                f_SelectAllRowBetween(p_NewIndex, p_BeginIndex - 1)
                f_UnselectAllRowBetween(p_BeginIndex + 1, p_MaxIndex)
            ElseIf p_NewIndex = p_BeginIndex Then
                f_UnselectAllRowBetween(p_BeginIndex + 1, p_MaxIndex)
            ElseIf p_NewIndex < p_MaxIndex Then
                ' The new end lies inside the old downward range, so only the tail past it is
                ' cleared; for example, anchor 5, old end 8, new end 6 clears rows 7 to 8.
                f_UnselectAllRowBetween(p_NewIndex + 1, p_MaxIndex)
            ElseIf p_NewIndex <> p_MaxIndex Then
                ' Extending further down, so only the rows past the old end are selected.
                f_SelectAllRowBetween(p_MaxIndex + 1, p_NewIndex)
            End If
        ElseIf p_BeginIndex = p_MaxIndex Then
            If p_NewIndex < p_BeginIndex Then
                f_SelectAllRowBetween(p_NewIndex, p_BeginIndex - 1)
            ElseIf p_NewIndex <> p_BeginIndex Then
                f_SelectAllRowBetween(p_MaxIndex + 1, p_NewIndex)
            End If
        Else
            ' The range previously ran upward. Crossing below the anchor selects the new downward
            ' part and clears the old upward part; for example, anchor 5, old end 2, new end 7
            ' selects rows 6 to 7 and clears rows 2 to 4.
            If p_NewIndex > p_BeginIndex Then
                f_SelectAllRowBetween(p_BeginIndex + 1, p_NewIndex)
                f_UnselectAllRowBetween(p_MaxIndex, p_BeginIndex - 1)
            ElseIf p_NewIndex = p_BeginIndex Then
                f_UnselectAllRowBetween(p_BeginIndex - 1, p_MaxIndex)
            ElseIf p_NewIndex < p_MaxIndex Then
                ' Extending further up selects from the new end up to just before the old end.
                f_SelectAllRowBetween(p_NewIndex, p_MaxIndex - 1)
            ElseIf p_NewIndex <> p_MaxIndex Then
                ' Shrinking the upward range clears from the old end up to just before the new
                ' end.
                f_UnselectAllRowBetween(p_MaxIndex, p_NewIndex - 1)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Group-change test: two DBNull values count as equal, one DBNull never equals a non-null, and
    ''' any other pair is compared with late-bound equality.
    ''' </summary>
    Private Function f_CompareValue(ByVal p_Value1 As System.Object, ByVal p_value2 As System.Object) As Boolean
        'Valeur 2 objets
        If p_Value1 Is DBNull.Value And p_value2 Is DBNull.Value Then
            Return (True)
        ElseIf Not (p_Value1 Is DBNull.Value Or p_value2 Is DBNull.Value) Then
            Return (p_Value1 = p_value2)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Reads a formatted number with the current culture; text it cannot read goes through Val.
    ''' </summary>
    Private Function f_ParseSum(ByVal p_Value As Object) As Double
        Dim vl_Result As Double
        If Double.TryParse(Convert.ToString(p_Value), Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture, vl_Result) Then
            Return vl_Result
        End If
        ' Val reads leading digits with a period as the decimal mark whatever the culture; text
        ' with no leading number adds 0.
        Return Val(p_Value)
    End Function

    ''' <summary>
    ''' Draws one page or frame and returns with e.HasMorePages set when rows remain. With
    ''' p_IgnoreNumberOfMaxLines True, rows stop only at the bottom margin or a group change, and
    ''' the page is numbered. With False, the loop also stops after the row whose absolute index is
    ''' p_MaxLines minus 1, counted from row 0 of the grid.
    ''' </summary>
    Private Sub f_DrawCurrentPage(ByVal e As PrintPageEventArgs, ByVal p_PageTopLeftCell As Point, ByVal p_MaxLines As Integer, ByVal p_IgnoreNumberOfMaxLines As Boolean)
        'Récupère le graphique
        m_PrintEventArgs = e

        'Positionne les coordonnées d'impression de la première cellule
        m_PrintLeft = p_PageTopLeftCell.X
        ' The page starts at the given point rather than at the margin corner, which lets
        ' PrintFrame place the table anywhere on the page.
        m_PrintTop = p_PageTopLeftCell.Y

        Me.m_Printing = True
        ' Cleared per page so that a subtotal is drawn only on a page that really ended on a group
        ' change.
        m_BreakReached = False
        ' Rebuilt on every page so the cell lookups in the drawing helpers follow the current
        ' column order.
        GetDisplayIndexTable()

        'Vérifie la colonne de rupture
        m_BreakEnabled = m_BreakMappingName.Length > 0
        ' Grouping needs a text box column. When the name matches no column, both type tests fail,
        ' so grouping is also turned off.
        If m_BreakEnabled AndAlso Not TypeOf Columns(m_BreakMappingName) Is DataGridViewTextBoxColumn AndAlso Not TypeOf Columns(m_BreakMappingName) Is VSDataGridViewLiteTextBoxColumn Then
            m_BreakEnabled = False
        End If

        'Vérifie si on est sur la première page
        If m_PrintRowIndex = 0 Then
            'Initalise les totaux et les sous-totaux
            ReDim m_ReportSums(Me.Columns.Count - 1)
            ' Both arrays are sized to all columns, hidden ones included, because they are indexed
            ' by display position up to the column count.
            ReDim m_BreakSums(Me.Columns.Count - 1)
            For vl_Sums_IndexColumn As Integer = 0 To m_ReportSums.GetUpperBound(0)
                m_ReportSums(vl_Sums_IndexColumn) = 0
                m_BreakSums(vl_Sums_IndexColumn) = 0
            Next vl_Sums_IndexColumn

            'Initialise les valeurs de rupture
            If m_BreakEnabled AndAlso RowCount > 0 Then
                ' The first group's value comes from row 0, so the first change is detected when a
                ' later row differs from it.
                m_BreakValue = Me.Rows(0).Cells(m_BreakMappingName).Value
            Else
                ' When grouping is off, "" stands as the group value and also becomes the final
                ' subtotal label value, so the subtotal then covers the whole job.
                m_BreakValue = ""
            End If
            ' "" stays as the label value until the first group change records a real one.
            m_LastBreakValue = ""
        End If

        'Dessine le titre
        f_DrawTitle(p_IgnoreNumberOfMaxLines)

        'Dessine le cadre des données suivant la grille
        For vl_IndexRow As Integer = m_PrintRowIndex To (RowCount - 1)

            'Dessine la ligne
            f_DrawRow(Me.Rows(vl_IndexRow), vl_IndexRow)

            'Dessine la grille
            If CellBorderStyle <> DataGridViewCellBorderStyle.None Then
                ' With cell borders shown, each printed row gets a rule under it, and the cursor
                ' moves down 3 more units.
                f_DrawGrid()
            End If

            'Vérifie si les nombre de lignes par page est atteint
            If p_IgnoreNumberOfMaxLines = False AndAlso vl_IndexRow = (p_MaxLines - 1) Then
                ' A frame stops here without setting HasMorePages, so the end-of-job totals below
                ' are drawn and the row index resets, even when rows remain.
                Exit For
            End If

            ' Breaks are checked only when another row follows, so the last grid row never sets
            ' HasMorePages.
            If vl_IndexRow < (RowCount - 1) Then
                'Vérifie si on sort sur rupture
                If m_BreakEnabled Then
                    Dim vl_Value As Object
                    ' The next row's value is read now, so the page can end after the last row of
                    ' the current group.
                    vl_Value = Me.Rows(vl_IndexRow + 1).Cells(m_BreakMappingName).Value
                    ' The next row is compared with the current break value, so the page ends
                    ' after the last row of the current group and the next page resumes on the
                    ' first row of the new group. m_LastBreakValue keeps the value that was current
                    ' before this break, for the subtotal label. Every break starts a new page.
                    If Not f_CompareValue(m_BreakValue, vl_Value) Then
                        m_BreakReached = True
                        m_LastBreakValue = m_BreakValue
                        m_BreakValue = vl_Value
                        e.HasMorePages = True
                        m_PrintRowIndex = vl_IndexRow + 1
                        Exit For
                    End If
                End If

                'Vérifie si on sort sur manque de place
                If m_PrintTop > m_PrintEventArgs.MarginBounds.Bottom Then
                    ' The space check runs after a row is drawn, so a page breaks only once the
                    ' cursor has already passed the bottom margin, and the last row on it may
                    ' extend past the margin. A break for space in the middle of a group prints no
                    ' subtotal, and the sums carry on to the next page.
                    e.HasMorePages = True
                    m_PrintRowIndex = vl_IndexRow + 1
                    Exit For
                End If
            End If
        Next vl_IndexRow

        'Doit-on afficher les sous-totaux?
        If m_BreakReached Then
            ' The subtotal of the group that just ended goes on this page, below its last row.
            ' f_DrawBreakSum zeroes each sum it prints, so the next group starts from zero.
            If m_BreakSumPrinted Then
                f_DrawBreakSum()
            End If
        End If

        'Dessine le total
        If Not e.HasMorePages Then
            If m_BreakSumPrinted Then
                ' At the end of the job no change moved the current value into the label field, so
                ' it is copied here for the final group's subtotal.
                m_LastBreakValue = m_BreakValue
                f_DrawBreakSum()
            End If
            If m_ReportSumPrinted Then
                ' Printed after the final subtotal, so the grand total is the last line of the
                ' job.
                f_DrawReportSum()
            End If
            ' Resetting both fields lets the next print job start at row 0 and page 1, and
            ' reinitialise its sums and group value.
            m_PrintRowIndex = 0
            m_PageNumber = 0         'Initialise la page
        End If

        m_Printing = False
    End Sub

    ''' <summary>
    ''' Draws the title, an optional page label, the column headers and the rule under them, in that
    ''' order. It sets m_PrintRight, which every later rule on the page uses.
    ''' </summary>
    Private Sub f_DrawTitle(ByVal p_IgnoreNumberOfMaxLines As Boolean)

        Dim vl_Rect As Rectangle = New Rectangle
        Dim vl_Pen As New Pen(Color.Black)
        Dim vl_StringFormat As New StringFormat
        Dim vl_CheckNextColumn As Boolean
        Dim vl_NumPage As String

        'Dessine le libellé du titre
        vl_Rect.X = m_PrintLeft
        vl_Rect.Y = m_PrintTop
        vl_Rect.Width = m_PrintEventArgs.MarginBounds.Width
        ' The title line is one title-font line high; this height also spaces the header row below
        ' it.
        vl_Rect.Height = CInt(m_TitleFont.GetHeight(m_PrintEventArgs.Graphics))
        vl_StringFormat.Alignment = StringAlignment.Center
        vl_StringFormat.LineAlignment = StringAlignment.Center
        vl_StringFormat.Trimming = StringTrimming.EllipsisCharacter
        vl_StringFormat.FormatFlags = StringFormatFlags.NoWrap
        m_PrintEventArgs.Graphics.DrawString(m_Title, m_TitleFont, Brushes.Black, vl_Rect, vl_StringFormat)

        'Print du tableau sur page entière
        If p_IgnoreNumberOfMaxLines Then
            ' Only full pages are numbered; frames get no page label.
            m_PageNumber += 1
            'Dessine le numéro de page
            vl_NumPage = "Page " & m_PageNumber.ToString
            vl_StringFormat.Alignment = StringAlignment.Far
            ' The page label shares the title's rectangle but is right-aligned and uses the
            ' control's font, so it sits at the right end of the title line.
            m_PrintEventArgs.Graphics.DrawString(vl_NumPage, Me.Font, Brushes.Black, vl_Rect, vl_StringFormat)
            ' Full pages leave three title heights from the title top to the headers; frames leave
            ' one title height plus 3 units.
            m_PrintTop += vl_Rect.Height * 3
        Else
            m_PrintTop += (vl_Rect.Height + 3)
        End If

        'Dessine l'entête colonne
        vl_Rect.X = m_PrintLeft
        vl_Rect.Y = m_PrintTop
        ' Starting at width 0 makes the first visible column begin at the left edge when the loop
        ' adds the previous width.
        vl_Rect.Width = 0
        vl_Rect.Height = ColumnHeadersHeight

        vl_StringFormat.Alignment = StringAlignment.Center
        vl_StringFormat.LineAlignment = StringAlignment.Center
        vl_StringFormat.Trimming = StringTrimming.EllipsisCharacter
        vl_StringFormat.FormatFlags = StringFormatFlags.NoWrap

        For vl_DisplayIndexCpt As Integer = 0 To Me.Columns.Count - 1
            Dim vl_Column As DataGridViewColumn = Columns(m_DisplayIndexTable(vl_DisplayIndexCpt))
            If vl_Column.Visible Then
                'Calcule l'emplacement dans la grille
                vl_Rect.X += vl_Rect.Width
                vl_CheckNextColumn = False
                ' A column whose left edge is already past the right margin is dropped, together
                ' with every column after it; columns are never wrapped onto another page.
                If vl_Rect.X > m_PrintEventArgs.MarginBounds.Right Then
                    Exit For
                End If
                vl_Rect.Width = vl_Column.Width
                If (vl_Rect.X + vl_Rect.Width) > m_PrintEventArgs.MarginBounds.Right Then
                    ' The column that crosses the right margin is clipped to fit and is the last
                    ' one drawn. For example, with the margin at 700 and a column at 650 that is
                    ' 100 wide, it is drawn 50 wide.
                    vl_Rect.Width = m_PrintEventArgs.MarginBounds.Right - vl_Rect.X
                    vl_CheckNextColumn = True
                End If

                'Dessine la cellule titre
                m_PrintEventArgs.Graphics.DrawString(vl_Column.HeaderText, vl_Column.HeaderCell.InheritedStyle.Font, Brushes.Black, vl_Rect, vl_StringFormat)

                'Vérifie si la page est terminée
                If vl_CheckNextColumn Then
                    Exit For
                End If
            End If
        Next vl_DisplayIndexCpt

        m_PrintTop += vl_Rect.Height
        ' After the loop, X is the right edge of the last header drawn. It is clamped to the
        ' margin and becomes m_PrintRight; with no visible column it stays at the left edge.
        vl_Rect.X += vl_Rect.Width

        If vl_Rect.X > m_PrintEventArgs.MarginBounds.Right Then
            vl_Rect.X = m_PrintEventArgs.MarginBounds.Right
        End If

        m_PrintRight = vl_Rect.X

        ' Rule under the headers, which also adds the 3-unit gap before the first row.
        f_DrawGrid()
    End Sub

    ''' <summary>
    ''' Draws a horizontal rule across the table width at the cursor and moves the cursor down 3
    ''' units. It runs under the headers, under each row when borders are shown, and above each sum
    ''' block.
    ''' </summary>
    Private Sub f_DrawGrid()
        'trace le trait bas de l'entête colonne
        m_PrintEventArgs.Graphics.DrawLine(Pens.Black, m_PrintLeft, m_PrintTop, m_PrintRight, m_PrintTop)
        m_PrintTop += 3
    End Sub

    ''' <summary>
    ''' Lays out cells with the same column walk and margin clipping as the headers, so cells line
    ''' up under their headers. Text comes from FormattedValue, so OnCellFormatting has already
    ''' applied each custom column's format.
    ''' </summary>
    Private Sub f_DrawRow(ByVal p_Row As DataGridViewRow, ByVal p_RowIndex As Integer)

        Dim vl_Rect As Rectangle = New Rectangle

        Dim vl_StringFormat As New StringFormat
        vl_StringFormat.Alignment = StringAlignment.Near
        vl_StringFormat.LineAlignment = StringAlignment.Center
        vl_StringFormat.Trimming = StringTrimming.EllipsisCharacter
        vl_StringFormat.FormatFlags = StringFormatFlags.NoWrap

        vl_Rect.X = m_PrintLeft
        vl_Rect.Y = m_PrintTop
        vl_Rect.Width = 0
        vl_Rect.Height = p_Row.Height

        For vl_DisplayIndexCol As Integer = 0 To Me.Columns.Count - 1

            Dim vl_Column As DataGridViewColumn = Columns(m_DisplayIndexTable(vl_DisplayIndexCol))

            If vl_Column.Visible Then
                ' Cells are looked up by column index through the display table, while the loop
                ' counter is the display position.
                Dim vl_CellStyle As DataGridViewCellStyle = p_Row.Cells(m_DisplayIndexTable(vl_DisplayIndexCol)).InheritedStyle
                Dim vl_CellValue As Object = p_Row.Cells(m_DisplayIndexTable(vl_DisplayIndexCol)).FormattedValue

                vl_Rect.X = vl_Rect.X + vl_Rect.Width

                Dim vl_CheckNextColumn As Boolean = False
                If vl_Rect.X > m_PrintEventArgs.MarginBounds.Right Then
                    Exit For
                End If
                vl_Rect.Width = vl_Column.Width
                If (vl_Rect.X + vl_Rect.Width) > m_PrintEventArgs.MarginBounds.Right Then
                    vl_Rect.Width = m_PrintEventArgs.MarginBounds.Right - vl_Rect.X
                    vl_CheckNextColumn = True
                End If

                ' Only this custom column type is added to the sums. Other types are drawn but
                ' never summed.
                If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                    'Dessine la cellule
                    m_PrintEventArgs.Graphics.DrawString(CStr(vl_CellValue), vl_CellStyle.Font, Brushes.Black, vl_Rect, vl_StringFormat)

                    'Ajoute aux totaux
                    If CType(vl_Column, VSDataGridViewLiteTextBoxColumn).SumVisible Then
                        'Ajoute au total general
                        If m_ReportSumPrinted Then
                            ' The total arrays are indexed by display position, not by column
                            ' index. f_DrawBreakSum and f_DrawReportSum read them the same way, so
                            ' both sides must change together. f_ParseSum reads the formatted text
                            ' with the current culture, else Val reads it up to the first character
                            ' it cannot parse; for example "12.5 kg" adds 12.5.
                            m_ReportSums(vl_DisplayIndexCol) += f_ParseSum(vl_CellValue)
                        End If

                        'Ajoute aux sous-totaux
                        If m_BreakSumPrinted Then
                            m_BreakSums(vl_DisplayIndexCol) += f_ParseSum(vl_CellValue)
                        End If
                    End If
                ElseIf TypeOf (vl_Column) Is DataGridViewTextBoxColumn OrElse TypeOf (vl_Column) Is DataGridViewLinkColumn Then
                    ' Built-in text and link columns print their formatted text with the cell's
                    ' inherited font.
                    m_PrintEventArgs.Graphics.DrawString(CStr(vl_CellValue), vl_CellStyle.Font, Brushes.Black, vl_Rect, vl_StringFormat)
                ElseIf TypeOf (vl_Column) Is DataGridViewButtonColumn Then
                    ' A button cell is rendered by drawing a temporary Button to a bitmap. The
                    ' button takes the full column width, even when the column was clipped at the
                    ' margin.
                    Dim vl_Button As New Button
                    vl_Button.Text = vl_CellValue.ToString
                    vl_Button.Size = New System.Drawing.Size(vl_Column.Width, vl_Rect.Height)

                    Dim vl_ButtonBit As New Bitmap(vl_Button.Width, vl_Button.Height)
                    vl_Button.DrawToBitmap(vl_ButtonBit, New Rectangle(0, 0, vl_ButtonBit.Width, vl_ButtonBit.Height))
                    m_PrintEventArgs.Graphics.DrawImage(vl_ButtonBit, New Point(vl_Rect.X, vl_Rect.Y))
                    vl_ButtonBit.Dispose()
                    vl_Button.Dispose()
                ElseIf TypeOf (vl_Column) Is DataGridViewCheckBoxColumn Then
                    Dim vl_CheckBox As New CheckBox
                    Dim vl_CheckBoxBit As Bitmap
                    ' The check box is 14 by 14 units and centred on a white bitmap the size of
                    ' the cell; for example, an 80 by 22 cell puts it at 33, 4.
                    vl_CheckBox.Size = New Size(14, 14)
                    vl_CheckBox.Checked = CBool(vl_CellValue)
                    vl_CheckBoxBit = New Bitmap(vl_Rect.Width, vl_Rect.Height)
                    Dim vl_CheckBoxGraphics As Graphics = Graphics.FromImage(vl_CheckBoxBit)
                    vl_CheckBoxGraphics.FillRectangle(Brushes.White, New Rectangle(0, 0, vl_CheckBoxBit.Width, vl_CheckBoxBit.Height))
                    vl_CheckBoxGraphics.Dispose()
                    vl_CheckBox.DrawToBitmap(vl_CheckBoxBit, New Rectangle(CInt((vl_CheckBoxBit.Width - vl_CheckBox.Width) / 2), CInt((vl_CheckBoxBit.Height - vl_CheckBox.Height) / 2), vl_CheckBox.Width, vl_CheckBox.Height))
                    m_PrintEventArgs.Graphics.DrawImage(vl_CheckBoxBit, New Point(vl_Rect.X, vl_Rect.Y))
                    vl_CheckBoxBit.Dispose()
                    vl_CheckBox.Dispose()
                ElseIf TypeOf (vl_Column) Is DataGridViewComboBoxColumn Then
                    Dim vl_ComboBox As New ComboBox
                    Dim vl_ComboBoxBit As Bitmap
                    ' An empty ComboBox is drawn as the background. The text is then drawn over it
                    ' from 1 unit in and 16 units narrower, so it stays left of the drop-down
                    ' arrow.
                    vl_ComboBox.Size = New Size(vl_Rect.Width, vl_Rect.Height)
                    vl_ComboBoxBit = New Bitmap(vl_ComboBox.Width, vl_ComboBox.Height)
                    vl_ComboBox.DrawToBitmap(vl_ComboBoxBit, New Rectangle(0, 0, vl_ComboBoxBit.Width, vl_ComboBoxBit.Height))
                    m_PrintEventArgs.Graphics.DrawImage(vl_ComboBoxBit, New Point(vl_Rect.X, vl_Rect.Y))
                    vl_ComboBoxBit.Dispose()
                    vl_ComboBox.Dispose()
                    m_PrintEventArgs.Graphics.DrawString(vl_CellValue.ToString, vl_CellStyle.Font, Brushes.Black, New RectangleF(vl_Rect.X + 1, vl_Rect.Y, vl_Rect.Width - 16, vl_Rect.Height), vl_StringFormat)
                ElseIf TypeOf (vl_Column) Is DataGridViewImageColumn Then
                    ' Images are centred at their natural size, not scaled; for example, a 16 by
                    ' 16 image in a 100 by 30 cell is offset 42 across and 7 down. Other column
                    ' types draw nothing but still take their width.
                    If Not vl_CellValue Is Nothing Then
                        If TypeOf (vl_CellValue) Is Image Then
                            Dim vl_ImageSize As Size = CType(vl_CellValue, Image).Size
                            m_PrintEventArgs.Graphics.DrawImage(vl_CellValue, New Rectangle(vl_Rect.X + CInt((vl_Rect.Width - vl_ImageSize.Width) / 2), vl_Rect.Y + CInt((vl_Rect.Height - vl_ImageSize.Height) / 2), CType(vl_CellValue, Image).Width, CType(vl_CellValue, Image).Height))
                        End If
                    End If
                End If

                'Vérifie si la page est terminée
                If vl_CheckNextColumn Then
                    Exit For
                End If
            End If
        Next vl_DisplayIndexCol

        ' The cursor advances by the grid row's own height, so printed row heights follow the
        ' screen.
        m_PrintTop += p_Row.Height
    End Sub

    ''' <summary>
    ''' Draws the rule, the optional group label and then each summed column's subtotal in the same
    ''' column layout as the rows. Every printed subtotal is reset to 0 for the next group.
    ''' </summary>
    Private Sub f_DrawBreakSum()
        Dim vl_StringFormat As New StringFormat
        Dim vl_Brush As SolidBrush
        Dim vl_Rect As Rectangle
        Dim vl_RowHeight As Integer
        Dim vl_Column As DataGridViewColumn

        vl_Brush = New SolidBrush(Color.Black)
        vl_Rect = New Rectangle
        vl_RowHeight = 0
        f_DrawGrid()

        'Dessine la ligne de total du critère de rupture
        If m_BreakSumText.Length > 0 Then
            vl_Rect.X = m_PrintLeft
            vl_Rect.Y = m_PrintTop
            vl_Rect.Width = m_PrintEventArgs.MarginBounds.Width
            ' The label line is one line of the control font high, and only this height advances
            ' the cursor.
            vl_Rect.Height = CInt(Font.GetHeight(m_PrintEventArgs.Graphics))
            vl_StringFormat.Alignment = StringAlignment.Near
            vl_StringFormat.LineAlignment = StringAlignment.Near
            vl_StringFormat.Trimming = StringTrimming.EllipsisCharacter
            vl_StringFormat.FormatFlags = StringFormatFlags.NoWrap
            ' The label is the configured text, a space, then the finished group's value as text.
            m_PrintEventArgs.Graphics.DrawString(m_BreakSumText & " " & m_LastBreakValue.ToString, Me.Font, vl_Brush, vl_Rect, vl_StringFormat)
            vl_RowHeight = vl_Rect.Height
        End If

        'Dessine les sous-totaux des colonnes
        vl_Rect.X = m_PrintLeft
        vl_Rect.Y = m_PrintTop
        vl_Rect.Width = 0
        vl_Rect.Height = 0
        For vl_ColumnIndex As Integer = 0 To Columns.Count - 1
            vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
            If vl_Column.Visible Then
                vl_Rect.X += vl_Rect.Width
                If vl_Rect.X > m_PrintEventArgs.MarginBounds.Right Then
                    Exit For
                End If
                vl_Rect.Width = vl_Column.Width
                If (vl_Rect.X + vl_Rect.Width) > m_PrintEventArgs.MarginBounds.Right Then
                    vl_Rect.Width = m_PrintEventArgs.MarginBounds.Right - vl_Rect.X
                End If

                If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                    If CType(vl_Column, VSDataGridViewLiteTextBoxColumn).SumVisible Then
                        ' CStr uses the current culture's default number text, with no fixed
                        ' number of decimals; for example, 1234.5 prints in the culture's own
                        ' decimal form.
                        m_PrintEventArgs.Graphics.DrawString(CStr(m_BreakSums(vl_ColumnIndex)), Me.Font, Brushes.Black, vl_Rect, vl_StringFormat)
                        m_BreakSums(vl_ColumnIndex) = 0
                    End If

                    If vl_Rect.Height > vl_RowHeight Then
                        vl_RowHeight = vl_Rect.Height
                    End If
                End If
            End If
        Next vl_ColumnIndex

        m_PrintTop += vl_RowHeight
    End Sub

    ''' <summary>
    ''' Same layout as f_DrawBreakSum, but the totals are not reset here; the next job's first page
    ''' rebuilds the arrays.
    ''' </summary>
    Private Sub f_DrawReportSum()
        Dim vl_StringFormat As New StringFormat
        Dim vl_Brush As SolidBrush
        Dim vl_Rect As Rectangle
        Dim vl_RowHeight As Integer
        Dim vl_Column As DataGridViewColumn

        vl_Brush = New SolidBrush(Color.Black)
        vl_Rect = New Rectangle
        vl_RowHeight = 0
        f_DrawGrid()

        'Dessine la ligne de total général
        If m_ReportSumText.Length > 0 Then
            vl_Rect.X = m_PrintLeft
            vl_Rect.Y = m_PrintTop
            vl_Rect.Width = m_PrintEventArgs.MarginBounds.Width
            vl_Rect.Height = CInt(Font.GetHeight(m_PrintEventArgs.Graphics))
            vl_StringFormat.Alignment = StringAlignment.Near
            vl_StringFormat.LineAlignment = StringAlignment.Near
            vl_StringFormat.Trimming = StringTrimming.EllipsisCharacter
            vl_StringFormat.FormatFlags = StringFormatFlags.NoWrap
            m_PrintEventArgs.Graphics.DrawString(m_ReportSumText, Me.Font, vl_Brush, vl_Rect, vl_StringFormat)
            vl_RowHeight = vl_Rect.Height
        End If

        'Dessine les totaux des colonnes
        vl_Rect.X = m_PrintLeft
        vl_Rect.Y = m_PrintTop
        vl_Rect.Width = 0
        vl_Rect.Height = 0
        For vl_ColumnIndex As Integer = 0 To Columns.Count - 1
            vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
            If vl_Column.Visible Then
                vl_Rect.X += vl_Rect.Width
                If vl_Rect.X > m_PrintEventArgs.MarginBounds.Right Then
                    Exit For
                End If
                vl_Rect.Width = vl_Column.Width
                If (vl_Rect.X + vl_Rect.Width) > m_PrintEventArgs.MarginBounds.Right Then
                    vl_Rect.Width = m_PrintEventArgs.MarginBounds.Right - vl_Rect.X
                End If

                If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                    If CType(vl_Column, VSDataGridViewLiteTextBoxColumn).SumVisible Then
                        ' Indexed by display position, matching how f_DrawRow added to it.
                        m_PrintEventArgs.Graphics.DrawString(CStr(m_ReportSums(vl_ColumnIndex)), Me.Font, Brushes.Black, vl_Rect, vl_StringFormat)
                    End If

                    If vl_Rect.Height > vl_RowHeight Then
                        vl_RowHeight = vl_Rect.Height
                    End If
                End If
            End If
        Next vl_ColumnIndex

        m_PrintTop += vl_RowHeight
    End Sub

    ''' <summary>
    ''' Runs one export: mode 0 fills a sheet and leaves Excel shown, mode 1 fills a data sheet,
    ''' saves a copy and closes it. It uses a running Excel instance when there is one, or starts
    ''' one. It returns True only when all Excel steps succeed; every failure shows a message and
    ''' returns False.
    ''' </summary>
    Private Function f_Export(ByVal p_Mode As Byte, ByVal p_Fichier As String) As Boolean
        Dim vl_MsgBoxTitle As String = StringTable.cmj(46001)
        ' Set only when Excel was started here; the cleanup uses it to decide whether to quit that
        ' instance.
        Dim vl_Export_Error As Boolean = False
        Dim vl_Displayed As Boolean = False
        Dim vl_Saved As Boolean = False
        Dim vl_True_Export As Boolean = False
        Dim vl_Excel_Object As Object
        Dim vl_Excel_Workbook As Object
        Dim vl_Excel_Worksheet As Object

        'Test si le contrôle contient moins de 256 en-têtes de colonne
        If Me.Columns.Count > 256 Then
            ' The limit counts every column, hidden ones included, and keeps column letters within
            ' the two-letter range f_Excel_ColumnNumber_2_Letter builds.
            MsgBox("Le contrôle ne peut pas traiter plus de 256 colonnes.", MsgBoxStyle.Critical, vl_MsgBoxTitle)
            Return False
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try
            ' GetObject without a path attaches to an already running Excel and throws when none
            ' is running, which leads to the CreateObject fallback.
            vl_Excel_Object = GetObject(, "Excel.Application")
        Catch ex As Exception
            Try
                vl_Excel_Object = CreateObject("Excel.Application", "")
                vl_Export_Error = True
            Catch Ex_Create_Object As Exception
                vl_Excel_Object = Nothing
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox("Excel n'est pas correctement installé.", MsgBoxStyle.Critical, vl_MsgBoxTitle)
                Return False
            End Try
        End Try


        Try
            ' Excel stays hidden while the sheet is filled. The property named by the StringTable
            ' entry is set False here and True again only in display mode.
            vl_Excel_Object.Visible = False
            CallByName(vl_Excel_Object, StringTable.cmj(45831), CallType.Let, False)
            vl_Excel_Workbook = vl_Excel_Object.Workbooks.Add()
            ' All writes go to the active sheet of a newly added workbook, so the user's open
            ' workbooks are not touched.
            vl_Excel_Worksheet = vl_Excel_Workbook.ActiveSheet(1)
            Select Case p_Mode
                Case 0
                    f_ExportPrintHandler(vl_Excel_Worksheet)
                    vl_Displayed = True
                Case 1
                    f_DataTablePrintHandler(vl_Excel_Worksheet)
                    vl_Saved = True
            End Select
            If vl_Saved Then
                ' An empty or Nothing path saves nothing, yet the export still counts as
                ' successful.
                If Not String.IsNullOrEmpty(p_Fichier) Then
                    If System.IO.File.Exists(p_Fichier) Then
                        ' Any existing file is deleted first, so SaveCopyAs writes a fresh file at
                        ' that path.
                        System.IO.File.Delete(p_Fichier)
                    End If
                    vl_Excel_Workbook.SaveCopyAs(p_Fichier)
                End If
            End If
            If vl_Displayed Then
                CallByName(vl_Excel_Object, StringTable.cmj(45831), CallType.Let, True)
                If vl_Excel_Object.WindowState = 2 Then
                    vl_Excel_Object.WindowState = 0
                End If
            Else
                ' In data mode the workbook is closed without saving, because the saved copy is
                ' already on disk.
                vl_Excel_Workbook.Close(False)
            End If
            vl_True_Export = True
        Catch ExError As Exception
            ' Any error while filling or saving lands here; the message shows Excel's own text and
            ' the function returns False.
            MsgBox("Erreur dans la manipulation des cellules Excel:" & ExError.Message, MsgBoxStyle.Critical, vl_MsgBoxTitle)
        Finally
            Try
                ' Only an instance started here, and not left displayed, is quit. An instance that
                ' was already running is made visible rather than closed.
                If Not vl_Displayed And vl_Export_Error Then
                    vl_Excel_Object.Quit()
                Else
                    vl_Excel_Object.Visible = True
                End If
            Catch ex As Exception
            End Try
            ' Clearing these only drops the references; it does not release the automation objects
            ' itself.
            vl_Excel_Worksheet = Nothing
            vl_Excel_Workbook = Nothing
            vl_Excel_Object = Nothing
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

        Return vl_True_Export
    End Function

    ''' <summary>
    ''' Display layout: an optional title on row 1, headers on row 3, data from row 4. vl_RowsCount
    ''' is the last data row; for example, 10 rows put data on rows 4 to 13. Only cells of text box,
    ''' link, combo box and check box columns are written, and each visible column takes the next
    ''' Excel column.
    ''' </summary>
    Private Sub f_ExportPrintHandler(ByVal p_Excel_Worksheet As Object)
        Dim vl_Cell As Object
        Dim vl_Excel_Range As Object
        Dim vl_Excel_ColumnIndex As Integer = 1
        Dim vl_RangeEnd As Integer
        Dim vl_FirstLine_Column As Integer = 3
        Dim vl_ColumnsCount As Integer
        Dim vl_RowsCount As Integer

        Dim vl_DecimalSeparator As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim vl_GroupSeparator As String = Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator
        Dim vl_Integer_Format As String = "#" & vl_GroupSeparator & StringTable.cmj(48301) & vl_GroupSeparator & StringTable.cmj(48294)

        GetDisplayIndexTable()
        vl_ColumnsCount = GetVisibleColumnsCount()
        vl_RowsCount = RowCount + vl_FirstLine_Column

        Dim vl_BackColor As Color
        Dim vl_Range As String
        Dim vl_Value As Object
        Dim vl_Float_Format As String
        Dim vl_Float_Decimals As String
        Dim vl_Column As DataGridViewColumn
        Dim vl_TextBoxColumn As VSDataGridViewLiteTextBoxColumn

        'Libelle entete personnalisé
        If Not m_Title.Equals("") Then
            CallByName(CallByName(p_Excel_Worksheet, StringTable.cmj(48288), CallType.Get, f_Excel_GetRangeText(1, 1, 1, vl_ColumnsCount)), StringTable.cmj(48314), CallType.Method)
            vl_Cell = p_Excel_Worksheet.Cells(1, 1)

            ' The title goes in the first cell in bold.
            vl_Cell.Value = m_Title
            vl_Cell.Font.Bold = True
            vl_Cell.horizontalAlignment = -4108

            vl_Excel_Range = p_Excel_Worksheet.Range(f_Excel_GetRangeText(1, 1, 1, vl_ColumnsCount))
            For vl_i As Integer = 7 To 10
                CallByName(vl_Excel_Range.Rows(vl_i), StringTable.cmj(48252), CallType.Let, 1)
                vl_Excel_Range.Rows(vl_i).HorizontalAlignment = -4138
            Next vl_i
        End If

        'Construction de l'entete
        vl_Excel_ColumnIndex = 0
        ' Header row: each visible column takes the next Excel column, in display order, so
        ' headers and data share one numbering.
        For vl_ColumnIndex As Integer = 0 To Columns.Count - 1
            vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
            If vl_Column.Visible Then
                vl_Excel_ColumnIndex += 1
                p_Excel_Worksheet.Cells(vl_FirstLine_Column, vl_Excel_ColumnIndex).Value = vl_Column.HeaderText
            End If
        Next vl_ColumnIndex
        ' Number of the last header column; it closes the header and data ranges formatted below.
        vl_RangeEnd = vl_Excel_ColumnIndex

        'Mise en forme de l'entête
        vl_Range = f_Excel_GetRangeText(vl_FirstLine_Column, 1, vl_FirstLine_Column, vl_RangeEnd)
        vl_Excel_Range = p_Excel_Worksheet.Range(vl_Range)
        vl_BackColor = ColumnHeadersDefaultCellStyle.BackColor
        ' RGB packs the grid header's back colour so the sheet header uses the same colour.
        vl_Excel_Range.Interior.Color = RGB(vl_BackColor.R, vl_BackColor.G, vl_BackColor.B)
        vl_Excel_Range.Pattern = StringTable.cmj(48169)
        For vl_ii As Integer = 7 To 11
            CallByName(vl_Excel_Range.Rows(vl_ii), StringTable.cmj(48252), CallType.Let, 1)
            vl_Excel_Range.Rows(vl_ii).HorizontalAlignment = -4138
        Next vl_ii

        'Contruction des données sur chaque ligne
        For vl_RowIndex As Integer = 0 To (RowCount - 1)

            'Construction sur chaque cellule
            vl_Excel_ColumnIndex = 0
            For vl_ColumnIndex As Integer = 0 To Columns.Count - 1
                vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
                If vl_Column.Visible Then
                    ' Raw cell values are written, not formatted text, so numbers and dates stay
                    ' typed and the number formats set below apply to them.
                    vl_Value = Rows(vl_RowIndex).Cells(m_DisplayIndexTable(vl_ColumnIndex)).Value
                    If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                        vl_TextBoxColumn = CType(vl_Column, VSDataGridViewLiteTextBoxColumn)

                        'remplace la date minimale par une chaine vide
                        If (vl_TextBoxColumn.ColumnType = VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.MinTimeSpan) AndAlso (vl_Value = vl_TextBoxColumn.MinDate) Then
                            vl_Value = ""
                        End If

                        vl_Excel_ColumnIndex += 1
                        ' Data row r of the grid goes to sheet row 3 + r + 1, so row 0 lands on
                        ' row 4, just below the headers.
                        p_Excel_Worksheet.Cells((vl_FirstLine_Column + vl_RowIndex + 1), vl_Excel_ColumnIndex).Value = vl_Value
                    ElseIf TypeOf (vl_Column) Is DataGridViewTextBoxColumn OrElse TypeOf (vl_Column) Is DataGridViewLinkColumn _
                                OrElse TypeOf (vl_Column) Is DataGridViewComboBoxColumn OrElse TypeOf (vl_Column) Is DataGridViewCheckBoxColumn Then
                        vl_Excel_ColumnIndex += 1
                        p_Excel_Worksheet.Cells((vl_FirstLine_Column + vl_RowIndex + 1), vl_Excel_ColumnIndex).Value = vl_Value
                    Else
                        ' Button and image columns leave their sheet column empty but still
                        ' advance the counter, which keeps later values under their own headers.
                        vl_Excel_ColumnIndex += 1
                    End If
                End If
            Next vl_ColumnIndex
        Next vl_RowIndex

        'Mise en forme des données
        vl_Range = f_Excel_GetRangeText((vl_FirstLine_Column + 1), 1, vl_RowsCount, vl_RangeEnd)
        vl_Excel_Range = p_Excel_Worksheet.Range(vl_Range)
        For vl_ii As Integer = 7 To 10
            CallByName(vl_Excel_Range.Rows(vl_ii), StringTable.cmj(48252), CallType.Let, 1)
            vl_Excel_Range.Rows(vl_ii).HorizontalAlignment = -4138
        Next vl_ii

        'Mise en forme des bordures
        If Me.BorderStyle <> CType(4, System.Windows.Forms.BorderStyle) Then
            CallByName(vl_Excel_Range.Rows(11), StringTable.cmj(48252), CallType.Let, 1)
            vl_Excel_Range.Rows(11).HorizontalAlignment = 2

            CallByName(vl_Excel_Range.Rows(12), StringTable.cmj(48252), CallType.Let, 1)
            vl_Excel_Range.Rows(12).HorizontalAlignment = 1
        End If

        'Formate les colonnes en nombre et date
        vl_Excel_ColumnIndex = 0
        ' Walks the visible columns again with a fresh counter, so each formatted range is the
        ' same sheet column its values went to.
        For vl_ColumnIndex As Integer = 0 To Me.Columns.Count - 1
            vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
            If vl_Column.Visible Then
                vl_Excel_ColumnIndex += 1
                If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                    vl_TextBoxColumn = CType(vl_Column, VSDataGridViewLiteTextBoxColumn)
                    vl_Range = f_Excel_GetRangeText((vl_FirstLine_Column + 1), vl_Excel_ColumnIndex, vl_RowsCount, vl_Excel_ColumnIndex)
                    vl_Excel_Range = p_Excel_Worksheet.Range(vl_Range)
                    Select Case vl_TextBoxColumn.ColumnType
                        Case VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.Date
                            ' Excel keeps the date format it gives to date values.
                        Case VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.Decimal
                            If vl_TextBoxColumn.DecimalDigits > 0 Then
                                ' The decimal format has three sections: positive, negative and
                                ' zero. With a comma group separator, a period decimal mark and 2
                                ' digits it is #,##0.00;-#,##0.00;.00, so 0 shows as .00.
                                vl_Float_Decimals = vl_DecimalSeparator & StrDup(vl_TextBoxColumn.DecimalDigits, "0")
                                vl_Float_Format = "#" & vl_GroupSeparator & "##0" & vl_Float_Decimals & _
                                                    ";-#" & vl_GroupSeparator & "##0" & vl_Float_Decimals & _
                                                    ";" & vl_Float_Decimals
                                vl_Excel_Range.NumberFormat = vl_Float_Format
                            Else
                                ' Columns with no decimal digits use the integer format, built
                                ' from the same group separator.
                                vl_Excel_Range.NumberFormat = vl_Integer_Format
                            End If
                        Case VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.MinTimeSpan
                            vl_Excel_Range.horizontalAlignment = -4131
                    End Select
                End If

                ' Every visible column is auto-fitted, including columns that received no values.
                p_Excel_Worksheet.Cells(1, vl_Excel_ColumnIndex).EntireColumn.AutoFit()

            End If
        Next vl_ColumnIndex
    End Sub

    ''' <summary>
    ''' Data layout: headers on row 1 and data from row 2, with no title or header colour;
    ''' vl_RowsCount is the last data row, so 10 grid rows end on row 11. Columns are chosen,
    ''' skipped and numbered exactly as in f_ExportPrintHandler.
    ''' </summary>
    Private Sub f_DataTablePrintHandler(ByVal p_Excel_Worksheet As Object)
        Dim vl_Excel_Range As Object
        Dim vl_RowIndex As Integer
        Dim vl_TextBoxColumn As VSDataGridViewLiteTextBoxColumn
        Dim vl_Column As DataGridViewColumn
        Dim vl_Excel_ColumnIndex As Integer = 1
        Dim vl_RangeEnd As Integer
        Dim vl_FirstLine_Column As Integer = 1
        Dim vl_RowsCount As Integer

        Dim vl_DecimalSeparator As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim vl_GroupSeparator As String = Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator
        Dim vl_Integer_Format As String = "#" & vl_GroupSeparator & StringTable.cmj(48145) & vl_GroupSeparator & StringTable.cmj(48618)

        GetDisplayIndexTable()
        ' The header takes row 1, so the last data row is the row count plus one.
        vl_RowsCount = RowCount + vl_FirstLine_Column

        Dim vl_Range As String
        Dim vl_CellValue As Object
        Dim vl_Float_Format As String
        Dim vl_Float_Format1 As String

        'Construction des entetes colonnes
        vl_Excel_ColumnIndex = 0
        For vl_ColumnIndex As Integer = 0 To Columns.Count - 1
            vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
            If vl_Column.Visible Then
                vl_Excel_ColumnIndex += 1
                ' Headers take the first sheet row, one column per visible grid column in display
                ' order.
                p_Excel_Worksheet.Cells(vl_FirstLine_Column, vl_Excel_ColumnIndex).Value = vl_Column.HeaderText
            End If
        Next vl_ColumnIndex
        vl_RangeEnd = vl_Excel_ColumnIndex

        'Mise en forme de l'entête
        vl_Range = f_Excel_GetRangeText(vl_FirstLine_Column, 1, vl_FirstLine_Column, vl_RangeEnd)
        vl_Excel_Range = p_Excel_Worksheet.Cells(vl_Range)
        CallByName(vl_Excel_Range, StringTable.cmj(48626), CallType.Let, StringTable.cmj(48589))

        'Insertion des données
        For vl_RowIndex = 0 To (RowCount - 1)
            vl_Excel_ColumnIndex = 0
            For vl_ColumnIndex As Integer = 0 To Columns.Count - 1
                vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
                If vl_Column.Visible Then
                    vl_CellValue = Rows(vl_RowIndex).Cells(m_DisplayIndexTable(vl_ColumnIndex)).Value
                    If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                        vl_TextBoxColumn = CType(vl_Column, VSDataGridViewLiteTextBoxColumn)

                        'remplace la date minimale par une chaine vide
                        If (vl_TextBoxColumn.ColumnType = VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.MinTimeSpan) AndAlso (vl_CellValue = vl_TextBoxColumn.MinDate) Then
                            vl_CellValue = ""
                        End If

                        vl_Excel_ColumnIndex += 1
                        ' Data row r goes to sheet row r + 2, directly under the header row.
                        p_Excel_Worksheet.Cells((vl_FirstLine_Column + vl_RowIndex + 1), vl_Excel_ColumnIndex).Value = vl_CellValue
                    ElseIf TypeOf (vl_Column) Is DataGridViewTextBoxColumn OrElse TypeOf (vl_Column) Is DataGridViewLinkColumn _
                        OrElse TypeOf (vl_Column) Is DataGridViewComboBoxColumn OrElse TypeOf (vl_Column) Is DataGridViewCheckBoxColumn Then
                        vl_Excel_ColumnIndex += 1
                        p_Excel_Worksheet.Cells((vl_FirstLine_Column + vl_RowIndex + 1), vl_Excel_ColumnIndex).Value = vl_CellValue
                    Else
                        ' Columns of other types stay empty but keep the numbering aligned with
                        ' the headers.
                        vl_Excel_ColumnIndex += 1
                    End If
                End If
            Next vl_ColumnIndex
        Next vl_RowIndex

        'Mise en forme des colonnes
        vl_Excel_ColumnIndex = 0
        ' Second walk over the visible columns to set number formats on each column's data rows.
        For vl_ColumnIndex As Integer = 0 To Me.Columns.Count - 1
            vl_Column = Columns(m_DisplayIndexTable(vl_ColumnIndex))
            If vl_Column.Visible Then
                vl_Excel_ColumnIndex += 1
                If TypeOf (vl_Column) Is VSDataGridViewLiteTextBoxColumn Then
                    vl_TextBoxColumn = CType(vl_Column, VSDataGridViewLiteTextBoxColumn)
                    vl_Range = f_Excel_GetRangeText((vl_FirstLine_Column + 1), vl_Excel_ColumnIndex, vl_RowsCount, vl_Excel_ColumnIndex)
                    vl_Excel_Range = p_Excel_Worksheet.Cells(vl_Range)
                    Select Case vl_TextBoxColumn.ColumnType
                        Case VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.Date
                            ' Excel keeps the date format it gives to date values.
                        Case VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.Decimal
                            If vl_TextBoxColumn.DecimalDigits > 0 Then
                                ' Same three-section format as the display export: positive,
                                ' negative and zero, each with the column's number of decimal
                                ' digits.
                                vl_Float_Format1 = vl_DecimalSeparator & StrDup(vl_TextBoxColumn.DecimalDigits, "0")
                                vl_Float_Format = "#" & vl_GroupSeparator & "##0" & vl_Float_Format1 & _
                                                    ";-#" & vl_GroupSeparator & "##0" & vl_Float_Format1 & _
                                                    ";" & vl_Float_Format1
                                vl_Excel_Range.NumberFormat = vl_Float_Format
                            Else
                                vl_Excel_Range.NumberFormat = vl_Integer_Format
                            End If
                        Case VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.MinTimeSpan
                            CallByName(vl_Excel_Range, StringTable.cmj(48551), CallType.Let, -4131)
                    End Select
                End If
                ' Auto-fits each visible column after its format is set.
                p_Excel_Worksheet.Cells(1, vl_Excel_ColumnIndex).EntireColumn.AutoFit()
            End If
        Next vl_ColumnIndex
    End Sub
#End Region

#Region "PUBLICS : Méthodes"
    ''' <summary>
    ''' Builds range text such as a3:e3 from two row and column pairs, with each column number
    ''' converted to letters.
    ''' </summary>
    Public Shared Function f_Excel_GetRangeText(ByVal p_Cell1_Row As Integer, _
                     ByVal p_Cell1_Column As Integer, _
                     ByVal p_Cell2_Row As Integer, _
                     ByVal p_Cell2_Column As Integer) As String
        f_Excel_GetRangeText = f_Excel_ColumnNumber_2_Letter(p_Cell1_Column) & _
                             p_Cell1_Row.ToString & _
                             ":" & _
                             f_Excel_ColumnNumber_2_Letter(p_Cell2_Column) & _
                             p_Cell2_Row.ToString
    End Function

    ''' <summary>
    ''' Converts a 1-based column number to lowercase letters. 1 to 26 give a to z. Above 26, the
    ''' number minus 1 is split into a first letter Int(n / 26) - 1 and a second letter n Mod 26;
    ''' for example, 28 gives ab and 256 gives iv. Only 1 to 702 are covered, and other values make
    ''' Substring throw.
    ''' </summary>
    Public Shared Function f_Excel_ColumnNumber_2_Letter(ByVal p_ColumnNumber As Integer) As String
        Dim vl_AlphabetList As String = "abcdefghijklmnopqrstuvwxyz"
        Dim vl_RangeText As String
        If p_ColumnNumber <= 26 Then
            vl_RangeText = vl_AlphabetList.Substring(p_ColumnNumber - 1, 1)
        Else
            p_ColumnNumber = p_ColumnNumber - 1
            vl_RangeText = vl_AlphabetList.Substring(CInt(Int(p_ColumnNumber / 26) - 1), 1) & vl_AlphabetList.Substring(p_ColumnNumber Mod 26, 1)
        End If
        f_Excel_ColumnNumber_2_Letter = vl_RangeText
    End Function


    ''' <summary>
    ''' Selects a row from code and makes it both the anchor and the end, so a following Shift-click
    ''' extends from it. Other selected rows stay selected, and indexes out of range are ignored.
    ''' </summary>
    Public Overloads Sub [Select](ByVal p_RowIndex As Integer)
        If p_RowIndex >= 0 AndAlso p_RowIndex < Me.RowCount Then
            Rows(p_RowIndex).Selected = True
            m_SelectionStartIndex = p_RowIndex
            m_SelectionEndIndex = p_RowIndex
        End If
    End Sub

    ''' <summary>
    ''' Clears one row and drops the anchor, so the next Shift-click starts a new range instead of
    ''' extending.
    ''' </summary>
    Public Overloads Sub UnSelect(ByVal p_RowIndex As Integer)
        If p_RowIndex >= 0 AndAlso p_RowIndex < Me.RowCount Then
            Rows(p_RowIndex).Selected = False
            m_SelectionStartIndex = -1
            m_SelectionEndIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Builds the inverse of DisplayIndex: entry p holds the index of the column shown at position
    ''' p. For example, columns with DisplayIndex 2, 0, 1 give 1, 2, 0. Hidden columns have a
    ''' position too, so the table covers every column. The result is also stored for the print and
    ''' export helpers.
    ''' </summary>
    Public Function GetDisplayIndexTable() As Integer()
        Dim vl_ReturnArray() As Integer
        ReDim vl_ReturnArray(Me.Columns.Count - 1)

        Dim vl_DisplayIndexCol As Integer
        For vl_DisplayIndexCol = 0 To Me.Columns.Count - 1
            vl_ReturnArray(Columns(vl_DisplayIndexCol).DisplayIndex) = vl_DisplayIndexCol
        Next vl_DisplayIndexCol

        m_DisplayIndexTable = vl_ReturnArray
        GetDisplayIndexTable = vl_ReturnArray
    End Function

    '///
    '/// Initialise l'impression
    '///
    Public Sub PrintPage(ByVal e As PrintPageEventArgs)
        'Dessine la page
        f_DrawCurrentPage(e, New Point(e.MarginBounds.X, e.MarginBounds.Y), 0, True)
    End Sub

    '///
    '/// Imprime un cadre
    '///
    Public Sub PrintFrame(ByVal e As PrintPageEventArgs, ByVal p_Location As Point, ByVal p_MaxLines As Integer)
        ' Frames have no page label. A p_MaxLines of 0, or one past the last row, never matches a
        ' row index, so only the bottom margin or a group change can stop the frame.
        f_DrawCurrentPage(e, p_Location, p_MaxLines, False)
    End Sub

    '///
    '/// Export Excel
    '///
    Public Sub ExportExcel()
        ' The result is ignored; failures were already shown in a message.
        f_Export(0, "")
    End Sub

    '///
    '/// Export Données
    '///
    Public Function ExportExcelData(ByVal p_Fichier As String) As Boolean
        ' Returns False when Excel is missing, there are more than 256 columns, or any Excel step
        ' fails.
        Return f_Export(1, p_Fichier)
    End Function
#End Region

#Region "PROTECTEDS : Méthodes"

    ''' <summary>
    ''' Takes over row selection only with MultiSelect on, full-row mode, the left or right button
    ''' and a data row; any other case goes straight to the base handler. The base handler still
    ''' runs in every branch, but its place differs: Ctrl on a selected row calls it before clearing
    ''' the row, so that deselection is kept.
    ''' </summary>
    Protected Overrides Sub OnCellMouseDown(ByVal p_EventArgs As DataGridViewCellMouseEventArgs)
        'Multiselect
        If Not MultiSelect OrElse SelectionMode <> DataGridViewSelectionMode.FullRowSelect Then
            MyBase.OnCellMouseDown(p_EventArgs)
            Exit Sub
        End If

        'Multi-selection
        If p_EventArgs.Button <> MouseButtons.Right AndAlso p_EventArgs.Button <> MouseButtons.Left Then
            MyBase.OnCellMouseDown(p_EventArgs)
            Exit Sub
        End If

        'Vérifie qu'on clique bien dans la plage des données et pas en dehors
        If p_EventArgs.RowIndex < 0 OrElse p_EventArgs.RowIndex >= Rows.Count Then
            MyBase.OnCellMouseDown(p_EventArgs)
            Exit Sub
        End If

        ' Every handled click also points letter search at the clicked column; a click in the row
        ' header passes -1, which turns the search off.
        Call f_UnselectCurrentRow(p_EventArgs.ColumnIndex)

        ' Modifiers are compared for exact equality, so Shift together with Ctrl falls through to
        ' the plain-click branch.
        If Control.ModifierKeys = Keys.Shift Then     'Addition une plage
            ' Without an anchor, a Shift-click starts a one-row range.
            If m_SelectionStartIndex = -1 Then
                'Première sélection: multi ligne avec Shift pressé
                Rows(p_EventArgs.RowIndex).Selected = True
                m_SelectionStartIndex = p_EventArgs.RowIndex
                m_SelectionEndIndex = p_EventArgs.RowIndex
            Else
                'Callback multi-lignes Shift pressé
                f_SpaceHandler(p_EventArgs.RowIndex, m_SelectionStartIndex, m_SelectionEndIndex)
                ' The new end is stored after f_SpaceHandler, which needs the old end to know
                ' which rows changed.
                m_SelectionEndIndex = p_EventArgs.RowIndex
            End If
            MyBase.OnCellMouseDown(p_EventArgs)
        ElseIf Control.ModifierKeys = Keys.Control Then
            'Ctrl pressé pour multiselection de lignes
            If Rows(p_EventArgs.RowIndex).Selected Then
                MyBase.OnCellMouseDown(p_EventArgs)
                ' Cleared after the base handler runs, so its selection of the row does not
                ' survive; the anchor is dropped too.
                Rows(p_EventArgs.RowIndex).Selected = False
                m_SelectionStartIndex = -1
                m_SelectionEndIndex = -1
            Else
                ' The Ctrl-clicked row becomes the anchor for a later Shift-click or drag.
                m_SelectionStartIndex = p_EventArgs.RowIndex
                m_SelectionEndIndex = p_EventArgs.RowIndex
                MyBase.OnCellMouseDown(p_EventArgs)
            End If
        Else
            'Selection de ligne
            ClearSelection()
            ' A plain click replaces the selection with the clicked row, makes the clicked cell
            ' current and sets the row as the anchor before the base handler runs.
            If p_EventArgs.ColumnIndex >= 0 Then
                CurrentCell = Rows(p_EventArgs.RowIndex).Cells(p_EventArgs.ColumnIndex)
            End If
            Rows(p_EventArgs.RowIndex).Selected = True
            m_SelectionStartIndex = p_EventArgs.RowIndex
            m_SelectionEndIndex = p_EventArgs.RowIndex
            MyBase.OnCellMouseDown(p_EventArgs)
        End If

        ' Click events fire only for single clicks on rows handled above; a double click reaches
        ' its caller through OnCellDoubleClick instead.
        If p_EventArgs.Clicks = 1 Then
            If p_EventArgs.Button = MouseButtons.Left Then
                RaiseEvent LeftClick(Me, New VSCellPositionEventArgs(p_EventArgs.RowIndex, p_EventArgs.ColumnIndex, p_EventArgs.X, p_EventArgs.Y))
            Else
                RaiseEvent RightClick(Me, New VSCellPositionEventArgs(p_EventArgs.RowIndex, p_EventArgs.ColumnIndex, p_EventArgs.X, p_EventArgs.Y))
            End If
        End If

    End Sub

    ''' <summary>
    ''' While a button is held over a data row, a drag moves the range end from the anchor to the
    ''' row under the mouse. Nothing happens without an anchor, and the base handler always runs
    ''' afterwards.
    ''' </summary>
    Protected Overrides Sub OnCellMouseMove(ByVal p_EventArgs As DataGridViewCellMouseEventArgs)
        'Multiselect
        If MultiSelect AndAlso SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            If p_EventArgs.Button = MouseButtons.Right OrElse p_EventArgs.Button = MouseButtons.Left Then
                If m_SelectionStartIndex <> -1 AndAlso p_EventArgs.RowIndex >= 0 AndAlso p_EventArgs.RowIndex < Rows.Count Then
                    f_SpaceHandler(p_EventArgs.RowIndex, m_SelectionStartIndex, m_SelectionEndIndex)
                    m_SelectionEndIndex = p_EventArgs.RowIndex
                End If
            End If
        End If
        MyBase.OnCellMouseMove(p_EventArgs)
    End Sub

    Protected Overrides Sub OnCellDoubleClick(ByVal p_EventArgs As DataGridViewCellEventArgs)
        MyBase.OnCellDoubleClick(p_EventArgs)

        If p_EventArgs.RowIndex > -1 Then
            ' Row -1, the header, raises nothing; the position carries 0, 0 because this event has
            ' no mouse coordinates.
            RaiseEvent DoubleClick(Me, New VSCellPositionEventArgs(p_EventArgs.RowIndex, p_EventArgs.ColumnIndex, 0, 0))
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal p_EventArgs As System.Windows.Forms.MouseEventArgs)
        ' Hit-testing before the base handler classifies the click by where it landed.
        Dim vl_HitType As DataGridView.HitTestInfo = Me.HitTest(p_EventArgs.X, p_EventArgs.Y)

        MyBase.OnMouseClick(p_EventArgs)
        If vl_HitType.Type = DataGridViewHitTestType.None Then
            ' A background click turns letter search off until a cell is clicked again.
            f_UnselectCurrentRow(-1)
            If p_EventArgs.Button = MouseButtons.Right Then
                RaiseEvent BackgroundRightClick(Me, New VSCellPositionEventArgs(-1, -1, p_EventArgs.X, p_EventArgs.Y))
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal p_EventArgs As System.Windows.Forms.MouseEventArgs)
        Dim vl_e As MouseEventArgs = p_EventArgs
        MyBase.OnMouseDoubleClick(vl_e)
        If p_EventArgs.Button = MouseButtons.Left Then
            ' Only a left double click on the background, outside every cell and header, raises
            ' the background event.
            If Me.HitTest(p_EventArgs.X, p_EventArgs.Y).Type = DataGridViewHitTestType.None Then
                RaiseEvent BackgroundDoubleClick()
            End If
        End If
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        ' Getting focus turns letter search off, so typing does nothing until a cell is clicked.
        m_SearchColumnIndex = -1
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal kpe As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(kpe)

        ' Spaces and control characters are excluded, which keeps the space used as the search
        ' reset value from ever being searched for.
        If Char.IsLetterOrDigit(kpe.KeyChar) OrElse Char.IsPunctuation(kpe.KeyChar) OrElse Char.IsSymbol(kpe.KeyChar) Then
            f_SelectRowFromFirstLetter(kpe.KeyChar)
        End If
    End Sub

    Protected Overrides Sub OnCellFormatting(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        'Formate la cellule si déclaré
        Dim vl_Column As VSDataGridViewLiteTextBoxColumn = TryCast(Columns(e.ColumnIndex), VSDataGridViewLiteTextBoxColumn)
        If Not vl_Column Is Nothing Then
            ' Custom text columns replace the value with their own formatting before the base
            ' handler runs, so CellFormatting handlers and FormattedValue, which printing uses,
            ' see the formatted text.
            e.Value = CType(Columns(e.ColumnIndex), VSDataGridViewLiteTextBoxColumn).FormatCell(e.Value)
        End If

        MyBase.OnCellFormatting(e)
    End Sub

#End Region
End Class
