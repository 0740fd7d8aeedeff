' Exports the cube's report to a spreadsheet workbook built with ClosedXML and saved to a path the
' user picks. f_Fichier_Exporter drives the whole export: it asks for a file name and opens a wait
' window on another thread. It then pulls a two-dimensional string table from the cube, styles
' header and data areas, writes header and data values, formats column header groups, draws
' borders, writes titles and saves the file. ClaExportController holds the sheet coordinates,
' level counts and current indices, which the exporter, f_Fichier_Exporter_Entete_Colonne and the
' range-text helpers share. Between stages the wait window's stop request is checked so the user
' can abort, and _Phase_Tableur records the stage being run.
Imports ClosedXML.Excel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexCube
Imports CalreVo.Kernel
Imports CalreVo.Kernel.ExcelTools
Imports CalreVo.Kernel.FileTools

Partial Public Class claWinCube

#Region "Création Fichier Tableur"

    ''' <summary>
    ''' Builds the whole workbook in one Try block and saves it in a second one. The flag
    ''' b_Classeur_Pret decides whether the first block's Finally disposes the workbook or leaves it
    ''' for saving.
    ''' </summary>
    Private Sub f_Fichier_Exporter()
        Dim objWorkbook As XLWorkbook = Nothing
        Dim objWorksheet As IXLWorksheet = Nothing
        Dim x_fichier As String
        Dim x_res As DialogResult

        Dim dlg As New SaveFileDialog()
        Dim b_confirm As Boolean
        Dim b_Classeur_Pret As Boolean = False

        Dim tblObjTableur(,) As String
        Dim o_Style As VSCubeStyle
        Dim x_Pourcent As Integer
        Dim o_Controller As ClaExportController
        Dim idxRow As Integer = 0
        Dim idxCol As Integer = 0
        Dim idxLevel As Integer = 0
        Dim idxRowCube As Integer = 0
        Dim idxColCube As Integer = 0
        Dim Valeur_Aff As String = ""
        Dim tblColor(,) As System.Drawing.Color
        Dim NumFormat As String
        Dim FormulaGeneration As Object

        ' The ARGB value of white is cached so the coloring loops can skip entries whose export
        ' color is plain white, leaving those cells unfilled.
        Dim _White As Integer = System.Drawing.Color.White.ToArgb

        'Vérifications préliminaires avant exports
        If _oCube.ReportTable.Rows.Count = 0 Then
            ' An empty report ends the export before any dialog or wait window appears.
            Exit Sub
        End If

        'Valeurs par défaut de la boite de dialogue
        'Liste des types 
        With dlg
            .Title = _oLocal.GetText(Asy.IdRes, "_#1727", "Exporter dans un fichier")
            ' The proposed name is the document name passed through Convert_String_to_FileName,
            ' followed by the extension of the currently selected export type.
            .FileName = Convert_String_to_FileName(_oDoc.Nom_Doc) & "." & _dicTypeExportFichier.SelectedItem.Extension
            .DefaultExt = _dicTypeExportFichier.SelectedItem.Extension
            ' The filter lists the selected export type first and "all files" second; FilterIndex
            ' 1 preselects the export type.
            .Filter = _dicTypeExportFichier.SelectedItem.Description & "|*." & _dicTypeExportFichier.SelectedItem.Extension & "|" & _oLocal.GetText(Asy.IdRes, "_#0924", "Tous les fichiers") & " (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True

            x_res = .ShowDialog()
            ' A cancelled dialog leaves the method before the wait thread is started, so nothing
            ' needs closing.
            If x_res <> DialogResult.OK Then
                Exit Sub
            End If
            x_fichier = .FileName

        End With

        Cursor.Current = Cursors.WaitCursor

        ' A fresh auto-reset event is stored in the form's handle array, and WaitAny below blocks
        ' this thread until a handle in that array is signaled. The export therefore only
        ' continues once the wait-window thread is up, and the auto-reset event consumes the
        ' signal.
        _frmCube._EventHandle(0) = New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset)
        Dim AttenteThread As New System.Threading.Thread(AddressOf _frmCube.Cube_Thread_Fenetre_Attente)
        AttenteThread.Start(_oLocal.GetText(Asy.IdRes, "_#1727", "Exporter dans un fichier"))
        System.Threading.WaitHandle.WaitAny(_frmCube._EventHandle)

        ' The cube returns a string array indexed (row, column): header rows come first and header
        ' columns come first, followed by the data values, as the filling loops below read it.
        tblObjTableur = _oCube.Exporter_Excel()

        ' Invoke marshals each progress update onto the wait window's own thread, because that
        ' window was created by the separate thread started above.
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0955", "Analyse du modèle"), 35)
        o_Controller = f_Export_Creer_Controller(tblObjTableur)

        ' Stop requests are honored only between stages. Here no workbook exists yet, so closing
        ' the wait window is all that is needed.
        If _frmAttente.ArretDemande = True Then
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Exit Sub
        End If

        Try

            _Phase_Tableur = "Add Book"

            objWorkbook = New XLWorkbook()
            objWorksheet = objWorkbook.Worksheets.Add("Export")

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0959", "Création des entêtes de ligne"), 47)

            'Remplissage des en-têtes de lignes

            For idxRow = 0 To _oCube.RowAxis.Count - 1
                If _oCube.RowAxis.Items(idxRow).Visible = True Then
                    o_Controller.IdxRow_Visible = _oCube.RowAxis.Items(idxRow).VisibleIndex
                    o_Controller.NumLevel = 0
                    ' Walks the last nb_levels_row group indices, ending at 2, while NumLevel
                    ' counts from 1. For example, nb_levels_row = 2 visits groups 1 and 2 as
                    ' levels 1 and 2. Groups with a span of 0 get no formatting.
                    For IdxLevel = 3 - o_Controller.nb_levels_row To 2
                        o_Controller.NumLevel += 1
                        If Me._oCube.RowAxis.Items(idxRow).Group(IdxLevel).Span > 0 Then
                            _Phase_Tableur = "Formating Row Header Level " & o_Controller.NumLevel
                            'Calcul du range
                            NumFormat = f_Excel_GetRangeText_RowHeader_Span_Droit_Bas(o_Controller, idxRow, IdxLevel)
                            'formatage de toute les cellules du range
                            With objWorksheet.Range(NumFormat)
                                .Style.Fill.SetBackgroundColor(XLColor.FromColor(Me._oCube.RowAxis.Items(idxRow).Group(IdxLevel).Box.BackColor))
                                .Style.NumberFormat.SetFormat("@")
                                .Style.Border.SetBottomBorder(XLBorderStyleValues.Thin)
                            End With
                        End If
                    Next
                End If
            Next


            If _frmAttente.ArretDemande = True Then
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0960", "Colorisation des cellules"), 50)

            'Colorisation des Cellules

            _Phase_Tableur = "Data Cells Colorization"

            'Écriture des couleurs des cellules 
            tblColor = Me._oCube.ColumnAxis.GetExportColors

            idxColCube = 0
            ' Column colors are looked up at index column − 1, so sheet column 1 uses color entry
            ' 0. Each non-white entry fills that column over the data rows Prem_lig to Dern_lig.
            For idxColCube = o_Controller.Prem_col To o_Controller.Dern_col
                o_Controller.NumLevel = idxColCube - 1

                If tblColor(o_Controller.NumLevel, 0).ToArgb <> _White Then
                    NumFormat = GetRangeText(o_Controller.Prem_lig, idxColCube, o_Controller.Dern_lig, idxColCube)
                    With objWorksheet.Range(NumFormat)
                        .Style.Fill.SetBackgroundColor(XLColor.FromColor(tblColor(o_Controller.NumLevel, 0)))
                    End With
                End If

            Next

            ' Row colors are applied after the column colors, so where both are non-white the row
            ' color wins. The index is counted from Prem_lig_tableau: with Prem_lig_tableau = 5,
            ' sheet row 8 uses entry 3.
            tblColor = Me._oCube.RowAxis.GetExportColors

            idxColCube = 0
            For idxRowCube = o_Controller.Prem_lig To o_Controller.Dern_lig

                o_Controller.NumLevel = idxRowCube - o_Controller.Prem_lig_tableau

                If tblColor(o_Controller.NumLevel, 0).ToArgb <> _White Then
                    NumFormat = GetRangeText(idxRowCube, o_Controller.Prem_col, idxRowCube, o_Controller.Dern_col)
                    With objWorksheet.Range(NumFormat)
                        .Style.Fill.SetBackgroundColor(XLColor.FromColor(tblColor(o_Controller.NumLevel, 0)))
                    End With
                End If

            Next

            If _frmAttente.ArretDemande = True Then
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0961", "Formattage des cellules"), 52)

            _Phase_Tableur = "Data Cell Formating"
            For idxColCube = o_Controller.Prem_col To o_Controller.Dern_col
                For idxRowCube = o_Controller.Prem_lig To o_Controller.Dern_lig


                    ' GetCellStyle receives zero-based coordinates relative to the data area's
                    ' top-left corner. Its ExcelInvariantFormat becomes the cell's number format,
                    ' and every data cell is right-aligned.
                    o_Style = Me._oCube.GetCellStyle(idxRowCube - o_Controller.Prem_lig, idxColCube - o_Controller.Prem_col)
                    'Format des colonnes 
                    With objWorksheet.Cell(idxRowCube, idxColCube)
                        .Style.NumberFormat.SetFormat(o_Style.Format.ExcelInvariantFormat)
                        .Style.Alignment.SetHorizontal(XLAlignmentHorizontalValues.Right)
                    End With
                Next
            Next


            If _frmAttente.ArretDemande = True Then
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0962", "Transfert des entêtes"), 55)

            'Remplissage des en-têtes de lignes
            _Phase_Tableur = "Row Header Cell Filling"
            'Transfert des données
            For idxColCube = 0 To o_Controller.nb_levels_row - 1
                ' Row header text comes from the first nb_levels_row array columns. Array cell (r,
                ' c) lands on sheet cell (r + Prem_lig_tableau, c + 1), and each header column is
                ' autofitted once it is filled.
                For idxRowCube = 0 To o_Controller.nb_lig_tab_cube - 1
                    Valeur_Aff = tblObjTableur(idxRowCube, idxColCube)

                    'Valeur de la cellule 
                    objWorksheet.Cell(idxRowCube + o_Controller.Prem_lig_tableau, idxColCube + 1).Value = Valeur_Aff
                Next

                _Phase_Tableur = "Autofit Column"
                objWorksheet.Cell(1, idxColCube + 1).WorksheetColumn.AdjustToContents()

            Next

            'remplissage des entêtes de colonnes 
            _Phase_Tableur = "Column Header Cell Filling"
            ' Column header text comes from the first nb_levels_col array rows across every array
            ' column, with the same offsets. The top-left corner cells written by the row-header
            ' loop are written again with the same array values.
            For idxColCube = 0 To o_Controller.nb_col_tab_cube - 1
                For idxRowCube = 0 To o_Controller.nb_levels_col - 1

                    Valeur_Aff = tblObjTableur(idxRowCube, idxColCube)

                    objWorksheet.Cell(idxRowCube + o_Controller.Prem_lig_tableau, idxColCube + 1).Value = Valeur_Aff

                Next
            Next

            ' Autofits the height of the column header rows, that is, sheet rows Prem_lig_tableau
            ' to Prem_lig − 1.
            For idxRowCube = o_Controller.Prem_lig_tableau To o_Controller.Prem_lig - 1
                objWorksheet.Cell(idxRowCube, 1).WorksheetRow.AdjustToContents()
            Next
            '****** Génération du contenu du tableau Excel ******
            For idxColCube = o_Controller.nb_levels_row To o_Controller.nb_col_tab_cube - 1

                ' The stop request is checked before each data column, so an abort takes effect
                ' within one column.
                If _frmAttente.ArretDemande = True Then
                    _frmCube.Formulaire_Fermer_Fenetre_Attente()
                    Exit Sub
                End If
                ' Progress runs from 60 to 80 across the columns. For example, column 5 of 10
                ' gives 60 + Int(0.5 × 20) = 70.
                x_Pourcent = 60 + Int((idxColCube / o_Controller.nb_col_tab_cube) * 20)
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0963", "Transfert de la colonne %1", idxColCube), x_Pourcent)

                For idxRowCube = o_Controller.nb_levels_col To o_Controller.nb_lig_tab_cube - 1

                    _Phase_Tableur = "Data Cell Filling : " & tblObjTableur(idxRowCube, idxColCube)

                    Valeur_Aff = tblObjTableur(idxRowCube, idxColCube)
                    ' Val reads the leading numeric part of the text with a period as the decimal
                    ' separator, so every data cell receives a Double. For example, "12.5" gives
                    ' 12.5, "1,5" gives 1 and "abc" gives 0.
                    FormulaGeneration = Val(Valeur_Aff)

                    objWorksheet.Cell(idxRowCube + o_Controller.Prem_lig_tableau, idxColCube + 1).SetValue(FormulaGeneration)

                Next

                _Phase_Tableur = "Autofit Column"
                ' The column width is fitted only to rows Prem_lig_tableau − 1 through
                ' Dern_lig_autofit, so cells outside that band do not affect the width.
                objWorksheet.Cell(1, idxColCube + 1).WorksheetColumn.AdjustToContents(o_Controller.Prem_lig_tableau - 1, o_Controller.Dern_lig_autofit)

            Next

            If _frmAttente.ArretDemande = True Then
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0958", "Création des entêtes de colonne"), 45)

            ' Formats the column header groups of each visible column item for every group level
            ' from FirstLevelndex to 2. A level with sub-levels calls the helper once per
            ' sub-group; otherwise it calls the helper once for the group. NumLevel restarts at 0
            ' for each column and is advanced by the helper.
            For IdxCol = 0 To Me._oCube.ColumnAxis.Count - 1
                o_Controller.IdxCol = IdxCol
                'Ne sont traitées ici que les valeurs visibles
                If Me._oCube.ColumnAxis.Items(IdxCol).Visible = True Then

                    o_Controller.IdxCol_Visible = Me._oCube.ColumnAxis.Items(IdxCol).VisibleIndex

                    o_Controller.NumLevel = 0

                    For IdxRow = _oCube.ColumnAxis.FirstLevelndex To 2

                        o_Controller.IdxRow = IdxRow
                        If Me._oCube.ColumnAxis.Level(IdxRow).NbSubLevels > 0 Then
                            For IdxLevel = 0 To Me._oCube.ColumnAxis.Level(IdxRow).NbSubLevels - 1

                                f_Fichier_Exporter_Entete_Colonne(objWorksheet, o_Controller, Me._oCube.ColumnAxis.Items(IdxCol).Group(IdxRow).SubGroup(IdxLevel))

                            Next
                        Else
                            f_Fichier_Exporter_Entete_Colonne(objWorksheet, o_Controller, Me._oCube.ColumnAxis.Items(IdxCol).Group(IdxRow))

                        End If
                    Next

                End If
            Next

            If _frmAttente.ArretDemande = True Then
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0964", "Dessin des bordures"), 85)

            _Phase_Tableur = "Borders Drawing"

            'Dessin du quadrillage
            idxColCube = 0
            idxRowCube = 0
            Valeur_Aff = ""
            ' Hairline inside borders are drawn only when the data area spans more than one row.
            If o_Controller.Dern_lig > o_Controller.Prem_lig Then


                NumFormat = GetRangeText(o_Controller.Prem_lig, o_Controller.Prem_col, o_Controller.Dern_lig, o_Controller.Dern_col)
                With objWorksheet.Range(NumFormat)
                    .Style.Border.SetInsideBorder(XLBorderStyleValues.Hair)
                End With


            End If

            ' Thin right borders separate the data columns. The last data column is skipped here
            ' because the outer frame below gives it a border.
            If o_Controller.Dern_col > o_Controller.Prem_col Then

                For idxColCube = o_Controller.Prem_col To o_Controller.Dern_col - 1
                    NumFormat = GetRangeText(o_Controller.Prem_lig, idxColCube, o_Controller.Dern_lig, idxColCube)
                    With objWorksheet.Range(NumFormat)
                        .Style.Border.SetRightBorder(XLBorderStyleValues.Thin)
                    End With
                Next
            End If

            idxColCube = 0


            'Déssin des bordures extérieures en plus afin que ce soit toujours un rectangle noir autour
            NumFormat = GetRangeText(o_Controller.Prem_lig, 1, o_Controller.Dern_lig, 1)
            With objWorksheet.Range(NumFormat)
                .Style.Border.SetLeftBorder(XLBorderStyleValues.Medium)
            End With
            NumFormat = GetRangeText(o_Controller.Prem_lig_tableau, o_Controller.nb_levels_row, o_Controller.Dern_lig, o_Controller.nb_levels_row)
            With objWorksheet.Range(NumFormat)
                .Style.Border.SetRightBorder(XLBorderStyleValues.Medium)
            End With
            NumFormat = GetRangeText(o_Controller.Prem_lig_tableau, o_Controller.nb_col_tab_cube, o_Controller.Dern_lig, o_Controller.nb_col_tab_cube)
            With objWorksheet.Range(NumFormat)
                .Style.Border.SetRightBorder(XLBorderStyleValues.Medium)
            End With
            NumFormat = GetRangeText(o_Controller.Prem_lig_tableau, o_Controller.Prem_col, o_Controller.Prem_lig_tableau, o_Controller.Dern_col)
            With objWorksheet.Range(NumFormat)
                .Style.Border.SetTopBorder(XLBorderStyleValues.Medium)
            End With
            ' The last column-header row is Prem_lig_tableau + nb_levels_col − 1. For example, a
            ' table starting at row 5 with 2 column levels puts this border under row 6.
            NumFormat = GetRangeText(o_Controller.Prem_lig_tableau + o_Controller.nb_levels_col - 1, 1, o_Controller.Prem_lig_tableau + o_Controller.nb_levels_col - 1, o_Controller.Dern_col)
            With objWorksheet.Range(NumFormat)
                .Style.Border.SetBottomBorder(XLBorderStyleValues.Medium)
            End With
            NumFormat = GetRangeText(o_Controller.Dern_lig, 1, o_Controller.Dern_lig, o_Controller.Dern_col)
            With objWorksheet.Range(NumFormat)
                .Style.Border.SetBottomBorder(XLBorderStyleValues.Medium)
            End With


            _Phase_Tableur = "Titles"

            ' Centers the title over the table's middle column. Integer "/" yields a Double here,
            ' so 7 columns give Ceiling(3.5) = 4 and 6 columns give 3.
            idxColCube = CInt(Math.Ceiling(o_Controller.nb_col_tab_cube / 2))
            With objWorksheet.Cell(1, idxColCube)
                ' Line breaks become spaces and wrapping is turned off so each title stays on one
                ' line.
                .Value = _oCube.Title.Text.Replace(vbCrLf, " ")
                .Style.Font.SetBold()
                .Style.Alignment.SetWrapText(False)
                .Style.Alignment.SetHorizontal(XLAlignmentHorizontalValues.Center)
            End With
            With objWorksheet.Cell(2, idxColCube)
                .Value = _oCube.AxisTitle.Get_FullText
                .Style.Alignment.SetWrapText(False)
                .Style.Alignment.SetHorizontal(XLAlignmentHorizontalValues.Center)
            End With

            ''Titre
            With objWorksheet.Cell(3, 1)
                .Value = _oCube.SubTitle.Text.Replace(vbCrLf, " ")
                .Style.Alignment.SetWrapText(False)
            End With

            ' Marks the workbook as complete so the Finally below keeps it for saving. Any Exit
            ' Sub or exception before this point makes the Finally dispose the partial workbook.
            b_Classeur_Pret = True

        Catch ex As Exception

            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Cursor.Current = Cursors.Default

            ' The error report receives the loop indices and the last value read, which locate the
            ' cell being processed when the failure occurred.
            f_Message_Erreur_Exception_Export(ex, idxRowCube, idxColCube, Valeur_Aff, "")
            Exit Sub

        Finally
            If Not b_Classeur_Pret AndAlso objWorkbook IsNot Nothing Then objWorkbook.Dispose()
        End Try

        Try
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#1728", "Ecriture du fichier"), 90)

            _Phase_Tableur = "Save File"
            ' An existing file at the chosen path is deleted before SaveAs writes the new one.
            If System.IO.File.Exists(x_fichier) Then System.IO.File.Delete(x_fichier)
            objWorkbook.SaveAs(x_fichier)
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Cursor.Current = Cursors.Default
            ' DoEvents lets the UI repaint after the wait window closes and before any message box
            ' appears.
            Application.DoEvents()

            If b_confirm Then
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1729", "Le fichier d'export a été créé avec succès."), "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Cursor.Current = Cursors.Default

            MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1032", "Echec à l'enregistrement du fichier") & " :" & vbCrLf & ex.Message, "ReflexClient", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        Finally
            ' The workbook is disposed after the save attempt whether or not the save succeeded.
            objWorkbook.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Formats one column header group. ClaExportController is a class, so x_Ctrl refers to the
    ''' same object as p_Controller, and the NumLevel increment is visible to the caller and to the
    ''' range helpers. The increment happens before the span test, so a group with a span of 0 still
    ''' uses up one level.
    ''' </summary>
    Private Sub f_Fichier_Exporter_Entete_Colonne(ByRef p_WorkSheet As IXLWorksheet, ByRef p_Controller As ClaExportController, ByVal p_Group As VSCubeHeaderGroup)
        Dim x_Ctrl As ClaExportController
        Dim x_Range As String
        Dim o_Range As IXLRange

        x_Ctrl = p_Controller
        x_Ctrl.NumLevel += 1

        If p_Group.Span = 0 Then Exit Sub

        _Phase_Tableur = "Formating Column Header Level " & p_Controller.NumLevel
        'Décale d'un rang si col de en-tete de ligne 
        x_Range = f_Excel_GetRangeText_ColumnHeader_Span_Droit_Bas(p_Controller, p_Group)
        ' The range from the Span_Droit_Bas helper receives the group's background color, text
        ' number format "@", top vertical alignment and a thin right border.
        o_Range = p_WorkSheet.Range(x_Range)
        'couleur de fond, numformat, alignement et bordure droite 
        o_Range.Style.Fill.SetBackgroundColor(XLColor.FromColor(p_Group.Box.BackColor))
        o_Range.Style.NumberFormat.SetFormat("@")
        o_Range.Style.Alignment.SetVertical(XLAlignmentVerticalValues.Top)
        o_Range.Style.Border.SetRightBorder(XLBorderStyleValues.Thin)

        x_Range = f_Excel_GetRangeText_ColumnHeader_Span_Droit(p_Controller, p_Group)

        ' The range from the Span_Droit helper is centered and merged into a single cell. A Bottom
        ' flag in the box's BorderVisible adds a thin top border to it.
        o_Range = p_WorkSheet.Range(x_Range)
        o_Range.Style.Alignment.SetHorizontal(XLAlignmentHorizontalValues.Center)
        'Merge
        o_Range.Merge()
        If p_Group.Box.BorderVisible.HasFlag(eCubeSide.Bottom) = True Then
            o_Range.Style.Border.SetTopBorder(XLBorderStyleValues.Thin)
        End If


    End Sub


#End Region

    ''' <summary>
    ''' Shared mutable state for one export. Prem_/Dern_ values are used directly as one-based sheet
    ''' rows and columns, while nb_ values are counts taken over the exported string array. NumLevel
    ''' serves as the header level counter and also as the color index in the coloring loops.
    ''' </summary>
    Public Class ClaExportController
        Public Property NumLevel As Integer = 0
        Public Property IdxRow As Integer = 0
        Public Property IdxCol As Integer = 0
        Public Property IdxRow_Visible As Integer = 0
        Public Property IdxCol_Visible As Integer = 0
        Public Property nb_lig_tab_cube As Integer = 0
        Public Property nb_col_tab_cube As Integer = 0
        Public Property nb_levels_row As Integer = 0
        Public Property nb_levels_col As Integer = 0
        ''' <summary>
        ''' Sheet row that receives array row 0; every header and data row is written at array row +
        ''' Prem_lig_tableau.
        ''' </summary>
        Public Property Prem_lig_tableau As Integer = 0
        Public Property Prem_lig As Integer = 0
        Public Property Dern_lig As Integer = 0
        Public Property Dern_lig_autofit As Integer = 0
        Public Property Prem_col As Integer = 0
        Public Property Dern_col As Integer = 0
    End Class

    Partial Public Class ClaExportooStyle

        ''' <summary>
        ''' Four style slots typed as Object, each Nothing until assigned.
        ''' </summary>
        Public Property Line_Fin As Object = Nothing
        Public Property Line_Medium As Object = Nothing
        Public Property TableBorder_Quadrillage As Object = Nothing
        Public Property TableBorder_Gauche_M_Bas_F As Object = Nothing


    End Class

End Class
