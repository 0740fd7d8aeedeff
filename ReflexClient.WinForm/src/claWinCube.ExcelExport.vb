' Copies the cube's report table into a new workbook in a running or newly started Excel instance
' through late-bound COM calls, showing progress in a wait window run on its own thread. The cube
' is flattened into a string grid, and a ClaExportController built from it supplies the sheet
' coordinates used by every later step. Column and row headers are formatted, cells are coloured
' and number-formatted, then headers and values are written cell by cell, and borders and titles
' are drawn last. Cancellation is checked between phases, and _Phase_Tableur names the current
' step throughout.
Imports ClosedXML
Imports ClosedXML.Excel
Imports ReflexCube
Imports CalreVo.Kernel


Partial Public Class claWinCube
    Private Sub f_Excel_Exporter()
        Dim oApp As Object = Nothing
        Dim oBk As Object = Nothing
        Dim oST As Object = Nothing
        Dim oRange As Object
        Dim sTitle As String

        Dim iLigAxe As Integer = 0
        Dim iColAxe As Integer = 0
        Dim iSubLevel As Integer = 0
        Dim iLig As Integer = 0
        Dim iCol As Integer = 0
        Dim sText As String = ""
        Dim Colorisation(,) As Color
        Dim oColor As Color
        Dim RangeAddress As String
        Dim WhiteColor As Integer = Drawing.Color.White.ToArgb()
        Dim Tableau_Export_Cube(,) As String

        Dim oStyle As VSCubeStyle
        Dim iRowNum As Integer
        Dim bStartedExcel As Boolean = False
        Dim bClosedExcel As Boolean = False
        Dim Excel_Version_Text As String = ""
        Dim Nb_Max_Columns As Integer = 256
        Dim oExportController As ClaExportController

        ' An empty report table exports nothing, and no wait window or Excel instance is involved.
        If _oCube.ReportTable.Rows.Count = 0 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        ' The handle is auto-reset, so the WaitAny below consumes its signal, and a later wait
        ' needs a new signal.
        _frmCube._EventHandle(0) = New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset)
        Dim _InfoFenetre_Thread As New Threading.Thread(AddressOf _frmCube.Cube_Thread_Fenetre_Attente)
        _InfoFenetre_Thread.Start(_oLocal.GetText(Asy.IdRes, "_#0793", "Export %1 du cube", {_nom_tableur}))
        ' Blocks this thread until a handle in _frmCube._EventHandle is signalled, after the
        ' wait-window thread has been started with the localized caption.
        Threading.WaitHandle.WaitAny(_frmCube._EventHandle)

        ' The grid is indexed (row, column): its first nb_levels_col rows hold column headers, its
        ' first nb_levels_row columns hold row headers, and the remaining cells hold values as
        ' text.
        Tableau_Export_Cube = _oCube.Exporter_Excel()
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0955", "Analyse du modèle"), 35)

        ' Complétion des informations d'export
        oExportController = f_Export_Creer_Controller(Tableau_Export_Cube)

        If _frmAttente.ArretDemande Then
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Exit Sub
        End If

        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0956", "Ouverture du programme %1", {_nom_tableur}), 40)
        Try
            _Phase_Tableur = "Start Application"
            ' Attaching to an Excel that is already open is tried first; if none is running, a new
            ' instance is created.
            oApp = GetObject(, "Excel.Application")
        Catch
            Try
                oApp = CreateObject("Excel.Application", "")
            Catch

                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                sTitle = _oLocal.GetText(Asy.IdRes, "_#0552", "Export du modèle")
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0554", "Impossible de lancer le programme '%1'", {_nom_tableur}), MsgBoxStyle.Critical, sTitle)
                Exit Sub
            End Try
            ' bStartedExcel is set only when this method launched Excel, so that instance is the
            ' only one it may quit later.
            bStartedExcel = True
        End Try

        ' This exit comes before the message filter is registered and before the Try block, so it
        ' quits and releases Excel itself rather than relying on the Finally clause.
        If _frmAttente.ArretDemande Then
            bClosedExcel = True
            Try
                If bStartedExcel Then oApp.quit()
            Catch
                'skip
            End Try
            Runtime.InteropServices.Marshal.ReleaseComObject(oApp)
            oApp = Nothing
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            Exit Sub
        End If

        _Phase_Tableur = "Start OLE Message Filter"
        CalreVo.Controls.MessageFilterHost.Register()

        Try
            _Phase_Tableur = "Excel Version"
            ' Val reads the leading number of the version string, so "16.0" gives 16. If this
            ' query fails, Excel_Version_Text stays empty and the limit keeps its default of 256
            ' columns.
            Dim iVersion As Integer = CInt(Val(oApp.Version))
            Excel_Version_Text = ExcelTools.GetVersionText(iVersion)
            Nb_Max_Columns = ExcelTools.GetMaxColumns(iVersion)

        Catch
            ' Skip

        End Try

        ' The check runs outside the Try block, so the filter unregistration and COM release
        ' happen here before returning.
        If oExportController.nb_col_tab_cube > Nb_Max_Columns Then

            CalreVo.Controls.MessageFilterHost.Unregister()
            Runtime.InteropServices.Marshal.ReleaseComObject(oApp)
            oApp = Nothing

            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            sTitle = _oLocal.GetText(Asy.IdRes, "_#0552", "Export du modèle") & " (" & Excel_Version_Text & ")"
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#0553", "Le nombre de colonnes (%1) est trop grand pour une feuille %2 (limitée à %3)", CStr(oExportController.nb_col_tab_cube), _nom_tableur, CStr(Nb_Max_Columns)), MsgBoxStyle.Critical, sTitle)
            Exit Sub

        End If

        Try
            _Phase_Tableur = "Hide Excel"
            ' Hiding Excel and suspending screen updating speed up the many cell calls below. The
            ' Finally clause restores both unless the workbook is discarded in an instance
            ' launched here.
            oApp.Visible = False
            _Phase_Tableur = "ScreenUpdating"
            oApp.ScreenUpdating = False
        Catch
            ' Skip

        End Try
        Try
            _Phase_Tableur = "Add Book"
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0957", "Création d'un classeur"), 42)
            oBk = oApp.Workbooks.Add
            oST = oBk.Worksheets(1)

            ' From here on, every cancellation exit is inside the Try, so Finally closes the
            ' workbook without saving and quits Excel only if it was started here.
            If _frmAttente.ArretDemande Then
                bClosedExcel = True
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If

            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0958", "Création des entêtes de colonne"), 45)
            ' Each visible column-axis item is passed with its index and visible index in the
            ' controller. Every level from FirstLevelndex to 2 is sent to
            ' f_Excel_Exporter_Entete_Colonne, once per sub-level when the level has any,
            ' otherwise once for its group.
            For iColAxe = 0 To _oCube.ColumnAxis.Count - 1
                oExportController.IdxCol = iColAxe

                If Not _oCube.ColumnAxis.Items(iColAxe).Visible Then
                    Continue For
                End If
                oExportController.IdxCol_Visible = _oCube.ColumnAxis.Items(iColAxe).VisibleIndex


                oExportController.NumLevel = 0
                For iLigAxe = _oCube.ColumnAxis.FirstLevelndex To 2
                    oExportController.IdxRow = iLigAxe
                    If _oCube.ColumnAxis.Level(iLigAxe).NbSubLevels > 0 Then
                        For iSubLevel = 0 To _oCube.ColumnAxis.Level(iLigAxe).NbSubLevels - 1
                            f_Excel_Exporter_Entete_Colonne(oST, oExportController, _oCube.ColumnAxis.Items(iColAxe).Group(iLigAxe).SubGroup(iSubLevel))
                        Next
                    Else
                        f_Excel_Exporter_Entete_Colonne(oST, oExportController, _oCube.ColumnAxis.Items(iColAxe).Group(iLigAxe))
                    End If
                Next
            Next

            If _frmAttente.ArretDemande Then
                bClosedExcel = True
                _frmCube.Formulaire_Fermer_Fenetre_Attente()
                Exit Sub
            End If
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0959", "Création des entêtes de ligne"), 47)
            For iLigAxe = 0 To _oCube.RowAxis.Count - 1
                If Not _oCube.RowAxis.Items(iLigAxe).Visible Then
                    Continue For
                End If

                ' Est-ce que la ligne du cube est visible ?
                oExportController.IdxRow_Visible = _oCube.RowAxis.Items(iLigAxe).VisibleIndex

                oExportController.NumLevel = 0
                ' Only the last nb_levels_row of the three row-axis levels are walked. For
                ' nb_levels_row = 2, iColAxe takes 1 then 2 and NumLevel becomes 1 then 2.
                For iColAxe = (3 - oExportController.nb_levels_row) To 2
                    oExportController.NumLevel += 1

                    ' Only groups with a positive span get a header range. It is filled with the
                    ' group's back colour, set to text format so labels are not reinterpreted, and
                    ' given a thin bottom edge (border index 9).
                    If _oCube.RowAxis.Items(iLigAxe).Group(iColAxe).Span > 0 Then
                        _Phase_Tableur = "Formating Row Header Level " & oExportController.NumLevel
                        RangeAddress = f_Excel_GetRangeText_RowHeader_Span_Droit_Bas(oExportController, iLigAxe, iColAxe)
                        oRange = oST.range(RangeAddress)
                        oColor = _oCube.RowAxis.Items(iLigAxe).Group(iColAxe).Box.BackColor
                        ' VB's RGB packs red in the low byte, which is the byte order Excel's
                        ' Interior.Color expects.
                        oRange.interior.color = RGB(oColor.R, oColor.G, oColor.B)
                        oRange.NumberFormat = "@"
                        oRange.borders(9).linestyle = 1
                        oRange.borders(9).weight = 2
                    End If
                Next
            Next

            If _frmAttente.ArretDemande Then
                bClosedExcel = True
                Exit Sub
            End If
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0960", "Colorisation des cellules"), 50)

            _Phase_Tableur = "Data Cells Colorization"

            ' Colorisation des cellules de l'export
            Colorisation = _oCube.ColumnAxis.GetExportColors()
            iCol = 0
            ' Column colours are indexed by sheet column minus one; for example, sheet column 3
            ' reads Colorisation(2, 0). Only non-white entries are painted, each down the full
            ' span from Prem_lig to Dern_lig.
            For iCol = oExportController.Prem_col To oExportController.Dern_col
                oExportController.NumLevel = iCol - 1
                If Colorisation(oExportController.NumLevel, 0).ToArgb <> WhiteColor Then
                    RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig, iCol, oExportController.Dern_lig, iCol)
                    oRange = oST.range(RangeAddress)
                    oRange.interior.color = RGB(Colorisation(oExportController.NumLevel, 0).R, Colorisation(oExportController.NumLevel, 0).G, Colorisation(oExportController.NumLevel, 0).B)
                End If
            Next

            Colorisation = _oCube.RowAxis.GetExportColors()
            iCol = 0
            ' Row colours are applied after the column colours, so a non-white row colour
            ' overwrites a column colour where the two cross. The index is the sheet row minus
            ' Prem_lig_tableau.
            For iLig = oExportController.Prem_lig To oExportController.Dern_lig
                oExportController.NumLevel = iLig - oExportController.Prem_lig_tableau
                If Colorisation(oExportController.NumLevel, 0).ToArgb <> WhiteColor Then
                    RangeAddress = ExcelTools.GetRangeText(iLig, oExportController.Prem_col, iLig, oExportController.Dern_col)
                    oRange = oST.range(RangeAddress)
                    oRange.interior.color = RGB(Colorisation(oExportController.NumLevel, 0).R, Colorisation(oExportController.NumLevel, 0).G, Colorisation(oExportController.NumLevel, 0).B)
                End If
            Next

            If _frmAttente.ArretDemande Then
                bClosedExcel = True
                Exit Sub
            End If
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0961", "Formattage des cellules"), 52)
            ' Formatage des cellules
            _Phase_Tableur = "Data Cell Formating"

            For iCol = oExportController.Prem_col To oExportController.Dern_col
                For iLig = oExportController.Prem_lig To oExportController.Dern_lig
                    ' Cell styles are looked up with zero-based offsets from the data's top-left
                    ' corner. Each cell gets the style's Excel format through NumberFormatLocal,
                    ' so the format string is read in Excel's local conventions, and is
                    ' right-aligned (-4152).
                    oStyle = _oCube.GetCellStyle(iLig - oExportController.Prem_lig, iCol - oExportController.Prem_col)
                    oRange = oST.Cells(iLig, iCol)

                    oRange.NumberFormatLocal = oStyle.Format.ExcelFormat
                    oRange.HorizontalAlignment = -4152
                Next
            Next

            If _frmAttente.ArretDemande Then
                bClosedExcel = True
                Exit Sub
            End If
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0962", "Transfert des entêtes"), 55)

            ' Remplissage des cellules de l'entête de ligne
            _Phase_Tableur = "Row Header Cell Filling"
            ' Grid column c goes to sheet column c + 1 because Excel is 1-based, and grid row r
            ' goes to sheet row r + Prem_lig_tableau. Each header column is autofitted after it is
            ' filled.
            For iCol = 0 To oExportController.nb_levels_row - 1
                For iLig = 0 To oExportController.nb_lig_tab_cube - 1
                    sText = Tableau_Export_Cube(iLig, iCol)
                    oST.Cells(iLig + oExportController.Prem_lig_tableau, iCol + 1).value = sText
                Next
                _Phase_Tableur = "Autofit Column"
                oST.Cells(1, iCol + 1).CurrentRegion.EntireColumn.AutoFit()
            Next

            ' Remplissage des cellules de l'entête de colonne
            For iCol = 0 To oExportController.nb_col_tab_cube - 1
                For iLig = 0 To oExportController.nb_levels_col - 1
                    _Phase_Tableur = "Column Header Cell Filling"
                    sText = Tableau_Export_Cube(iLig, iCol)
                    oST.Cells(iLig + oExportController.Prem_lig_tableau, iCol + 1).value = sText
                Next
            Next

            ' Remplissage des cellules du contenu
            For iCol = oExportController.nb_levels_row To oExportController.nb_col_tab_cube - 1
                If _frmAttente.ArretDemande Then
                    bClosedExcel = True
                    Exit Sub
                End If

                ' Progress runs from 70 to just under 100 across the data columns; for column 5 of
                ' 20, it is 70 + floor(7.5) = 77.
                iRowNum = CInt(70 + Math.Floor(iCol / oExportController.nb_col_tab_cube * 30))
                _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0963", "Transfert de la colonne %1", CStr(iCol)), iRowNum)

                For iLig = oExportController.nb_levels_col To oExportController.nb_lig_tab_cube - 1
                    _Phase_Tableur = "Data Cell Filling : " & Tableau_Export_Cube(iLig, iCol)
                    sText = Tableau_Export_Cube(iLig, iCol)
                    ' Val turns the text into a Double so Excel stores numbers. Val stops at the
                    ' first character it cannot read and returns 0 for empty text.
                    oST.Cells(iLig + oExportController.Prem_lig_tableau, iCol + 1).value = Val(sText)
                Next

                _Phase_Tableur = "Autofit Column"
                oST.Cells(1, iCol + 1).CurrentRegion.EntireColumn.AutoFit()

            Next

            If _frmAttente.ArretDemande Then
                bClosedExcel = True
                Exit Sub
            End If
            _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0964", "Dessin des bordures"), 95)

            ' Dessin des bordures
            _Phase_Tableur = "Borders Drawing"
            ' The position variables are reset, so an error from here on reports row 0, column 0
            ' and empty text.
            iCol = 0
            iLig = 0
            sText = ""
            RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig, oExportController.Prem_col, oExportController.Dern_lig, oExportController.Dern_col)
            oRange = oST.range(RangeAddress)
            ' Inside horizontal lines (index 12, hairline) are drawn only when the range has more
            ' than one row. Inside vertical lines (index 11, thin) are drawn only when it has more
            ' than one column.
            If oExportController.Dern_lig > oExportController.Prem_lig Then
                oRange.borders(12).linestyle = 1
                oRange.borders(12).weight = 1
            End If
            If oExportController.Dern_col > oExportController.Prem_col Then
                oRange.borders(11).linestyle = 1
                oRange.borders(11).weight = 2
            End If

            ' Gauche
            RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig, 1, oExportController.Dern_lig, 1)
            oRange = oST.range(RangeAddress)
            oRange.borders(7).linestyle = 1
            oRange.borders(7).weight = -4138

            ' Droit de l'entête de ligne
            RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig_tableau, oExportController.nb_levels_row, oExportController.Dern_lig, oExportController.nb_levels_row)
            oRange = oST.range(RangeAddress)
            oRange.borders(10).linestyle = 1
            oRange.borders(10).weight = -4138

            ' Droit du tableau
            RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig_tableau, oExportController.nb_col_tab_cube, oExportController.Dern_lig, oExportController.nb_col_tab_cube)
            oRange = oST.range(RangeAddress)
            oRange.borders(10).linestyle = 1
            oRange.borders(10).weight = -4138

            ' Haut du tableau
            RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig_tableau, oExportController.Prem_col, oExportController.Prem_lig_tableau, oExportController.Dern_col)
            oRange = oST.range(RangeAddress)
            oRange.borders(8).linestyle = 1
            oRange.borders(8).weight = -4138

            ' Bas de l'entête de colonne
            RangeAddress = ExcelTools.GetRangeText(oExportController.Prem_lig_tableau + oExportController.nb_levels_col - 1, 1, oExportController.Prem_lig_tableau + oExportController.nb_levels_col - 1, oExportController.Dern_col)
            oRange = oST.range(RangeAddress)
            oRange.borders(9).linestyle = 1
            oRange.borders(9).weight = -4138

            ' Bas du tableau
            RangeAddress = ExcelTools.GetRangeText(oExportController.Dern_lig, 1, oExportController.Dern_lig, oExportController.Dern_col)
            oRange = oST.range(RangeAddress)
            oRange.borders(9).linestyle = 1
            oRange.borders(9).weight = -4138

            ' Titres
            _Phase_Tableur = "Titles"
            ' The title is placed over the middle column, rounded up; with 7 columns it goes in
            ' column 4.
            iCol = CInt(Math.Ceiling(oExportController.nb_col_tab_cube / 2))
            oRange = oST.Cells(1, iCol)
            ' Line breaks are replaced by spaces and wrapping is turned off, so each title stays
            ' on one row and can spill across neighbouring cells; the title and axis title are
            ' centred (-4108).
            oRange.value = _oCube.Title.Text.Replace(vbCrLf, " ")
            oRange.Font.Bold = True
            oRange.WrapText = False
            oRange.HorizontalAlignment = -4108

            oRange = oST.Cells(2, iCol)
            oRange.value = _oCube.AxisTitle.Get_FullText()
            oRange.WrapText = False
            oRange.HorizontalAlignment = -4108

            oRange = oST.Cells(3, 1)
            oRange.value = _oCube.SubTitle.Text.Replace(vbCrLf, " ")
            oRange.WrapText = False

        Catch ex As Runtime.InteropServices.COMException
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            ' This HRESULT is the COM "call rejected" code that a busy Excel returns, and it gets
            ' its own message. Any other error is reported with the last row, column, text and
            ' Excel version.
            If ex.ErrorCode = -2147418111 Then
                f_Message_Erreur_Exception_Export(_oLocal.GetText(Asy.IdRes, "_#0759", "Excel est occupé. Veuillez essayer plus tard après avoir fermé l'application Excel."))
            Else
                f_Message_Erreur_Exception_Export(ex, iLig, iCol, sText, Excel_Version_Text)
            End If
            ' Exit Sub inside a Catch still runs the Finally clause, which does the Excel cleanup.
            Exit Sub
        Catch ex As Exception
            _frmCube.Formulaire_Fermer_Fenetre_Attente()
            f_Message_Erreur_Exception_Export(ex, iLig, iCol, sText, Excel_Version_Text)
            Exit Sub
        Finally
            _frmCube.Formulaire_Fermer_Fenetre_Attente()

            Try
                ' bClosedExcel marks a cancelled export, and only then is the workbook discarded
                ' without saving. A finished export leaves the workbook open with Excel visible.
                If bClosedExcel Then
                    oBk.close(False)
                End If
                ' After a cancellation, Excel is quit only if this method started it. An instance
                ' that was already running is made visible again.
                If bClosedExcel AndAlso bStartedExcel Then
                    oApp.quit()
                Else
                    oApp.visible = True
                    oApp.ScreenUpdating = True
                End If
            Catch
                'skip
            End Try

            CalreVo.Controls.MessageFilterHost.Unregister()

            ' COM references are released from sheet to workbook to application, so no reference
            ' to Excel is left held.
            oRange = Nothing
            If Not oST Is Nothing Then
                Runtime.InteropServices.Marshal.ReleaseComObject(oST)
                oST = Nothing
            End If
            If Not oBk Is Nothing Then
                Runtime.InteropServices.Marshal.ReleaseComObject(oBk)
                oBk = Nothing
            End If
            If Not oApp Is Nothing Then
                Runtime.InteropServices.Marshal.ReleaseComObject(oApp)
                oApp = Nothing
            End If
            Cursor.Current = Cursors.Default
        End Try

    End Sub

End Class
