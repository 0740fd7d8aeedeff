Namespace Global.CalreVo.Controls

    ''' <summary>
    ''' Barre des totaux sous un VSDataGrid (frmListe) : pour chaque colonne VSDataGridTextBoxColumn
    ''' dont SumVisible est vrai, la somme des lignes affichées, dessinée sous la colonne avec le
    ''' format de la colonne (SumLeftText / SumRightText autour). Calculate refait les sommes ; la
    ''' barre se redessine quand la grille est redessinée (colonnes déplacées ou élargies).
    ''' </summary>
    Public Class VSDataGridSumBar
        Inherits System.Windows.Forms.Panel

        ''' <summary>
        ''' Changed only through the DataGrid property, which moves the Paint handler from the old
        ''' grid to the new one.
        ''' </summary>
        Private _DataGrid As VSDataGrid
        ''' <summary>
        ''' One total per summed column, keyed by its column style. Calculate fills it, a grid
        ''' change empties it, and Sum and OnPaint read it. Keys are always VSDataGridTextBoxColumn,
        ''' which the cast in OnPaint relies on.
        ''' </summary>
        Private ReadOnly _Sommes As New Dictionary(Of DataGridColumnStyle, Decimal)

        Public Sub New()
            ' The bar is invalidated on every grid repaint, so double buffering keeps those
            ' frequent redraws from flickering.
            Me.DoubleBuffered = True
            Me.Height = 23
        End Sub

        <System.ComponentModel.DefaultValue(GetType(VSDataGrid), Nothing)>
        Public Property DataGrid() As VSDataGrid
            Get
                Return _DataGrid
            End Get
            Set(ByVal value As VSDataGrid)
                ' Detaching from the previous grid first stops that grid from invalidating this
                ' bar after it is replaced.
                If _DataGrid IsNot Nothing Then RemoveHandler _DataGrid.Paint, AddressOf Grille_Paint
                _DataGrid = value
                ' Totals from the previous grid are dropped, so Calculate must run again before
                ' the new grid shows any sums.
                _Sommes.Clear()
                If _DataGrid IsNot Nothing Then AddHandler _DataGrid.Paint, AddressOf Grille_Paint
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>Somme d'une colonne (0 si elle n'est pas totalisée).</summary>
        Public ReadOnly Property Sum(ByVal p_MappingName As String) As Decimal
            Get
                For Each kv As KeyValuePair(Of DataGridColumnStyle, Decimal) In _Sommes
                    ' Linear scan where the first mapping name that matches, ignoring case, wins.
                    ' Names of columns that are unsummed or unknown fall through to 0.
                    If String.Equals(kv.Key.MappingName, p_MappingName, StringComparison.OrdinalIgnoreCase) Then Return kv.Value
                Next
                Return 0D
            End Get
        End Property

        ''' <summary>Refait les sommes des colonnes totalisées sur les lignes affichées par la grille.</summary>
        Public Sub Calculate()
            _Sommes.Clear()
            ' With no grid, table style or data source, the bar is still invalidated so earlier
            ' totals disappear.
            If _DataGrid Is Nothing OrElse _DataGrid.TableStyles.Count = 0 OrElse _DataGrid.DataSource Is Nothing Then
                Me.Invalidate() : Exit Sub
            End If
            ' The CurrencyManager lists the rows in the grid's current view, so only the rows the
            ' grid shows are summed.
            Dim cm As CurrencyManager = TryCast(_DataGrid.BindingContext(_DataGrid.DataSource, _DataGrid.DataMember), CurrencyManager)
            If cm Is Nothing Then Me.Invalidate() : Exit Sub
            ' Only the first table style is read.
            For Each style As DataGridColumnStyle In _DataGrid.TableStyles(0).GridColumnStyles
                Dim col As VSDataGridTextBoxColumn = TryCast(style, VSDataGridTextBoxColumn)
                If col Is Nothing OrElse Not col.SumVisible Then Continue For
                Dim total As Decimal = 0D
                For i As Integer = 0 To cm.Count - 1
                    Dim ligne As DataRowView = TryCast(cm.List(i), DataRowView)
                    ' Items that are not DataRowView, or whose table lacks the column, add
                    ' nothing.
                    If ligne Is Nothing OrElse Not ligne.Row.Table.Columns.Contains(col.MappingName) Then Continue For
                    Dim v As Object = ligne(col.MappingName)
                    ' DBNull and non-numeric values are skipped: values 2, DBNull, "x" and 3.5
                    ' give 5.5.
                    If Not IsDBNull(v) AndAlso IsNumeric(v) Then total += CDec(v)
                Next
                _Sommes(col) = total
            Next
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Any grid repaint, including after a column is resized or moved, redraws the bar so
        ''' totals stay under their columns.
        ''' </summary>
        Private Sub Grille_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each kv As KeyValuePair(Of DataGridColumnStyle, Decimal) In _Sommes
                Dim col As VSDataGridTextBoxColumn = CType(kv.Key, VSDataGridTextBoxColumn)
                ' Zero-width columns are not drawn.
                If col.Width <= 0 Then Continue For
                ' The zone starts at the column's Left, 4 px in from top and bottom: with Height
                ' 23 it is 15 px high.
                Dim zone As New Rectangle(col.Left, 4, col.Width, Me.Height - 8)
                ' Clipping keeps the total and the side texts within the column's width.
                e.Graphics.SetClip(zone)
                col.PrintCell(e.Graphics, zone, kv.Value, 0)
                If col.SumLeftText <> "" Then TextRenderer.DrawText(e.Graphics, col.SumLeftText, Me.Font, zone, Me.ForeColor, TextFormatFlags.Left)
                If col.SumRightText <> "" Then TextRenderer.DrawText(e.Graphics, col.SumRightText, Me.Font, zone, Me.ForeColor, TextFormatFlags.Right)
                e.Graphics.ResetClip()
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Assigning Nothing runs the setter, which removes the Paint handler from the grid.
            If disposing Then Me.DataGrid = Nothing
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
