Imports ReflexClient.Common

Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region " Dessin "

    ''' <summary>
    ''' Dessine le cube construit : titres, coin des axes et flèches de tri des niveaux de lignes,
    ''' en-têtes des deux axes, puis les cellules de données.
    ''' </summary>
    Private Sub DrawCube(ByVal g As Graphics)
        ' The origin stays at (0,0) because Print moves the page by transforming g, so every
        ' drawing call works in cube coordinates.
        Dim origin As New Point(0, 0)
        Dim corner As VSCubeBox

        ' Titles are drawn before the built check, so an unbuilt or modified cube still shows its
        ' titles. Everything below needs laid-out axes, and HitTest skips the same cases.
        DrawTitles(g, origin)
        If Not IsBuilt OrElse HasChanges Then Exit Sub

        corner = New VSCubeBox
        ' The corner box fills the rectangle where the two header areas meet: the row axis's
        ' width, placed at the column axis's top, as tall as the column axis.
        corner.Rect = New Rectangle(_rowAxis.X, _columnAxis.Y, _rowAxis.Width, _columnAxis.Height)
        corner.Draw(g)
        DrawSortArrows(g, origin, 0)

        ' The corner and sort arrows come before the axis headers, so the headers paint over
        ' anything that overlaps them.
        _columnAxis.DrawHeaders(g)
        _rowAxis.DrawHeaders(g)
        DrawAxisLabels(g, origin)
    End Sub

    ''' <summary>
    ''' Imprime la page p_Page (à partir de 1) du cube construit sur g, déjà mis à l'échelle p_Echelle :
    ''' le cube est découpé en bandes de la hauteur de la zone imprimable de la page, et aussi en
    ''' colonnes de sa largeur quand p_Decouper_Largeur. Renvoie True s'il reste des pages à imprimer.
    ''' </summary>
    Public Function Print(ByVal g As Graphics, ByVal p_PageSettings As System.Drawing.Printing.PageSettings,
                          ByVal p_Page As Integer, ByVal p_Echelle As Single, ByVal p_Decouper_Largeur As Boolean) As Boolean
        ' A zero or negative scale falls back to 1, so the divisions below never use a zero or
        ' negative divisor.
        If p_Echelle <= 0 Then p_Echelle = 1.0!
        Dim marges As System.Drawing.Printing.Margins = p_PageSettings.Margins
        ' The printable size is converted to cube units. For example, a width of 850 with margins
        ' of 100 each at scale 0.5 gives (850 - 200) / 0.5 = 1300. Math.Max keeps the tile at
        ' least 1 so the Ceiling divisions stay finite.
        Dim largeur As Integer = Math.Max(1, CInt((p_PageSettings.Bounds.Width - marges.Left - marges.Right) / p_Echelle))
        Dim hauteur As Integer = Math.Max(1, CInt((p_PageSettings.Bounds.Height - marges.Top - marges.Bottom) / p_Echelle))

        ' Without splitting there is one column, and anything wider than a page is clipped. With
        ' splitting, a cube 2600 wide on 1300-wide pages gives 2 columns.
        Dim nbColonnes As Integer = If(p_Decouper_Largeur, Math.Max(1, CInt(Math.Ceiling(CubeWidth / largeur))), 1)
        Dim nbBandes As Integer = Math.Max(1, CInt(Math.Ceiling(CubeHeight / hauteur)))
        ' Pages run across the columns of a band before moving down; a page of 0 or less counts as
        ' the first. With 2 columns, page 4 gives index 3, which is band 1, column 1.
        Dim index As Integer = Math.Max(0, p_Page - 1)
        Dim bande As Integer = index \ nbColonnes
        Dim colonne As Integer = index Mod nbColonnes

        ' The saved state is restored after drawing, so the translation and clip never carry over
        ' to the caller's later use of g.
        Dim etat As Drawing2D.GraphicsState = g.Save()
        ' The shift puts the tile's top-left at the page margin. The margins are divided by the
        ' scale because g is already scaled.
        g.TranslateTransform(marges.Left / p_Echelle - colonne * largeur, marges.Top / p_Echelle - bande * hauteur)
        ' The clip is given in cube coordinates under the new transform and keeps the neighbouring
        ' tiles off this page.
        g.SetClip(New Rectangle(colonne * largeur, bande * hauteur, largeur, hauteur))
        DrawCube(g)
        g.Restore(etat)

        ' With 2 columns and 3 bands there are 6 pages. Page 6 gives index 5, and 6 < 6 is False,
        ' so printing stops.
        Return index + 1 < nbColonnes * nbBandes
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent BeforePaint(Me, e)
        ' The layout is rebuilt only when the cube is built, not valid and not sorted; the other
        ' cases reuse the existing Buffer.
        If IsBuilt AndAlso Not IsValid AndAlso Not IsSorted Then
            LayoutControl()
        End If
        ' The prebuilt Buffer image is copied first. The selection boxes are then drawn on top on
        ' every paint, so selecting never redraws the buffer.
        e.Graphics.DrawImage(Buffer, 0, 0)
        If _headerBox IsNot Nothing Then _headerBox.Draw(e.Graphics)
        If _rowHeader IsNot Nothing Then _rowHeader.LastBox.Draw(e.Graphics)
        If _columnHeader IsNot Nothing Then _columnHeader.LastBox.Draw(e.Graphics)
        If _selectedCell IsNot Nothing Then _selectedCell.Draw(e.Graphics)
        RaiseEvent AfterPaint(Me, e)
    End Sub

#End Region

#Region " Souris "

    ''' <summary>
    ''' Zone du cube sous le point : boîte d'en-tête de ligne (à gauche de l'axe-colonnes), boîte
    ''' d'en-tête de colonne (au-dessus de l'axe-lignes) ou cellule de données.
    ''' </summary>
    Friend Function HitTest(ByVal x As Integer, ByVal y As Integer) As VSCubeHittedCell
        ' Area starts as None, and every branch that finds nothing leaves it there, so callers
        ' only need to branch on Area.
        Dim hit As New VSCubeHittedCell
        hit.Area = eCubeArea.None

        ' This is the same condition under which DrawCube skips the axes, so a click can never hit
        ' a layout that is not on screen.
        If Not IsBuilt OrElse HasChanges Then Return hit

        ' The point is sorted into three regions by the column axis's X and the row axis's Y. Left
        ' of the column axis are row headers, but only at or below the row axis, so the top-left
        ' corner stays None. Above the row axis are column headers, and the rest is data.
        If x < _columnAxis.X Then
            If y >= _rowAxis.Y Then
                hit.HeaderBox = _rowAxis.FindHeaderBox(x, y)
                If hit.HeaderBox IsNot Nothing Then
                    hit.Area = eCubeArea.RowHeader
                    hit.RowHeader = hit.HeaderBox.Header
                    hit.Rect = hit.HeaderBox.Rect
                End If
            End If
        ElseIf y < _rowAxis.Y Then
            hit.HeaderBox = _columnAxis.FindHeaderBox(x, y)
            If hit.HeaderBox IsNot Nothing Then
                hit.Area = eCubeArea.ColumnHeader
                hit.ColumnHeader = hit.HeaderBox.Header
                hit.Rect = hit.HeaderBox.Rect
            End If
        Else
            ' A data hit needs both a column found from x and a row found from y. A point past the
            ' last row or column keeps Area None.
            hit.ColumnHeader = _columnAxis.FindHeaderByPosition(x)
            hit.RowHeader = _rowAxis.FindHeaderByPosition(y)
            If hit.ColumnHeader IsNot Nothing AndAlso hit.RowHeader IsNot Nothing Then
                hit.Area = eCubeArea.Datacell
                ' Header X and Y are measured from their axis, so the axis origins are added to
                ' get control coordinates.
                hit.Rect = New Rectangle(_columnAxis.X + hit.ColumnHeader.X, _rowAxis.Y + hit.RowHeader.Y, hit.ColumnHeader.Width, hit.RowHeader.Height)
            End If
        End If

        Return hit
    End Function

    ''' <summary>Cellule de données touchée, avec sa valeur, son format et son style.</summary>
    Private Function GetHitCell(ByVal hit As VSCubeHittedCell) As VSCubeCell
        ' The cell starts as a clone of _firstCell and then receives its own headers, rectangle,
        ' text and styles.
        Dim cell As VSCubeCell = CType(_firstCell.Clone(), VSCubeCell)
        ' The report row is chosen by the row header's Index, and the value by the column header's
        ' data column key.
        Dim row As DataRow = _reportTable.Rows(hit.RowHeader.Index)
        Dim value As Object = row(hit.ColumnHeader.GetDataColumnKey())

        cell.RowHeader = hit.RowHeader
        cell.ColumnHeader = hit.ColumnHeader
        cell.Rect = hit.Rect
        cell.Text = If(IsDBNull(value), "", CStr(value))
        ' The header style is applied before the cell style, so a cell style set later can
        ' override it.
        ApplyHeaderStyle(cell, hit.RowHeader.Index, hit.ColumnHeader.Index)
        ApplyCellStyle(cell, hit.RowHeader.Index, hit.ColumnHeader.Index)
        Return cell
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        If Not IsBuilt Then Exit Sub

        ' The previous selection is cleared first, so at most one header box or one cell is
        ' selected after a click.
        ClearSelection()
        ' The hit is stored in _hitCell, which OnMouseMove compares new hits against.
        _hitCell = HitTest(e.X, e.Y)

        Select Case _hitCell.Area
            Case eCubeArea.ColumnHeader
                ' One args object is shared by the general ColumnHeaderClick, raised first, and
                ' then by either the right-button event or the other-button event.
                Dim args As New VSCubeHeaderClicEventArgs(_hitCell.HeaderBox, e.Button, e.X, e.Y)
                SelectHeaderBox(_hitCell.HeaderBox)
                RaiseEvent ColumnHeaderClick(Me, args)
                If e.Button = MouseButtons.Right Then
                    RaiseEvent RightMouseClickOnColumnsHeader(Me, args)
                Else
                    RaiseEvent MouseClickOnColumnsHeader(Me, args)
                End If

            Case eCubeArea.RowHeader
                ' Row headers follow the same order as column headers: select, general event, then
                ' the button-specific event.
                Dim args As New VSCubeHeaderClicEventArgs(_hitCell.HeaderBox, e.Button, e.X, e.Y)
                SelectHeaderBox(_hitCell.HeaderBox)
                RaiseEvent RowHeaderClick(Me, args)
                If e.Button = MouseButtons.Right Then
                    RaiseEvent RightMouseClickOnRowsHeader(Me, args)
                Else
                    RaiseEvent MouseClickOnRowsHeader(Me, args)
                End If

            Case eCubeArea.Datacell
                ' SelectCell builds and selects the cell, and both CellClick and CellClic receive
                ' the same args.
                Dim args As New VSCubeCellClicEventArgs(SelectCell(_hitCell), e.Button, e.X, e.Y)
                RaiseEvent CellClick(Me, args)
                RaiseEvent CellClic(Me, args)

            Case Else
                ' Nothing new is selected here, so the whole control is invalidated to erase what
                ' ClearSelection removed.
                Me.Invalidate()
                RaiseEvent BackgroundClick(Me, New VSCubeCellClicEventArgs(Nothing, e.Button, e.X, e.Y))
        End Select
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If Not IsBuilt Then Exit Sub

        ' A double click neither clears nor changes the selection. For data cells, GetHitCell
        ' builds the cell without selecting it.
        _hitCell = HitTest(e.X, e.Y)
        Select Case _hitCell.Area
            Case eCubeArea.ColumnHeader
                RaiseEvent ColumnHeaderDoubleClick(Me, New VSCubeHeaderClicEventArgs(_hitCell.HeaderBox, e.Button, e.X, e.Y))
            Case eCubeArea.RowHeader
                RaiseEvent RowHeaderDoubleClick(Me, New VSCubeHeaderClicEventArgs(_hitCell.HeaderBox, e.Button, e.X, e.Y))
            Case eCubeArea.Datacell
                RaiseEvent CellDoubleClick(Me, New VSCubeCellClicEventArgs(GetHitCell(_hitCell), e.Button, e.X, e.Y))
        End Select
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not IsBuilt Then Exit Sub

        Dim hit As VSCubeHittedCell = HitTest(e.X, e.Y)
        ' The tooltip is reset only when the hit differs from the stored one by Equals, so moving
        ' within one area does not reset it on every move.
        If hit.Equals(_hitCell) Then Exit Sub
        _hitCell = hit
        If hit.HeaderBox IsNot Nothing Then
            _toolTip.SetToolTip(Me, hit.HeaderBox.ToolTipText)
        Else
            ' Outside header boxes, including over data cells, the tooltip text is emptied.
            _toolTip.SetToolTip(Me, "")
        End If
    End Sub

    Private Sub SelectHeaderBox(ByVal p_Box As VSCubeHeaderBox)
        _headerBox = p_Box
        ' Only the box's selection rectangle is invalidated; OnPaint redraws _headerBox there.
        _headerBox.Selected = True
        Me.Invalidate(_headerBox.SelectionRect)
    End Sub

    ''' <summary>Sélectionne la cellule touchée et les dernières boîtes de ses deux en-têtes.</summary>
    Private Function SelectCell(ByVal hit As VSCubeHittedCell) As VSCubeCell
        ' _selectedCell, _rowHeader and _columnHeader are the fields OnPaint draws on top of the
        ' buffer. The last box of each header is selected alongside the cell.
        _selectedCell = GetHitCell(hit)
        _selectedCell.Selected = True
        Me.Invalidate(_selectedCell.SelectionRect)

        _rowHeader = hit.RowHeader
        _rowHeader.LastBox.Selected = True
        Me.Invalidate(_rowHeader.LastBox.SelectionRect)
        _columnHeader = hit.ColumnHeader
        _columnHeader.LastBox.Selected = True
        Me.Invalidate(_columnHeader.LastBox.SelectionRect)

        Return _selectedCell
    End Function

#End Region

End Class
