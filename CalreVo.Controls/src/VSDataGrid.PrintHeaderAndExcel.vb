' Draws total rows onto a printed grid page and exports the grid to Excel through late-bound COM.
' Both print routines draw a one-line label at RowY, then walk the table style's columns left to
' right. Each text column is placed after the previous one and clipped at _printBounds.Right, only
' SumVisible columns get a value, and RowY is advanced so later rows start below. They rely on
' PrintArgs, ColumnStartX, RowY and _printBounds being set by the rest of the class before they
' are called. ExportExcel and ExportExcelData both run ExportWorkbook, which attaches to or starts
' Excel, fills a sheet named Export according to the mode, and in Finally chooses whether to leave
' Excel showing or close it and release every COM reference.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing


Partial Public Class VSDataGrid
    Inherits System.Windows.Forms.DataGrid

#Region "Variables"

    'impression

#End Region

#Region "Impression"

    ''' <summary>
    ''' Prints a header total row: HeaderText on its own line when it is not empty, then, one line
    ''' lower, the value held in CellValues for each SumVisible text column. RowY moves down by the
    ''' height used.
    ''' </summary>
    Private Sub PrintHeader2()

        Dim brush As SolidBrush
        Dim cellBounds As Rectangle
        Dim rowHeight As Integer
        Dim lastColumn As Integer
        Dim columnIndex As Integer
        Dim format As New StringFormat
        Dim column As VSDataGridTextBoxColumn

        brush = New SolidBrush(Color.Black)
        cellBounds = New Rectangle
        rowHeight = 0

        ' The separator is drawn before anything changes RowY, so it sits above the row.
        DrawRowSeparator()

        If HeaderText.Length > 0 Then

            cellBounds.X = ColumnStartX
            cellBounds.Y = RowY
            cellBounds.Width = _printBounds.Width
            ' The line height comes from CaptionFont even though the text is drawn with
            ' HeaderFont, so the two fonts must stay compatible in size or the text is clipped.
            cellBounds.Height = CInt(CaptionFont.GetHeight(PrintArgs.Graphics))

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Near
            format.Trimming = StringTrimming.EllipsisCharacter
            ' NoWrap with EllipsisCharacter keeps a long header on a single line of the measured
            ' height, cut with an ellipsis, rather than spilling onto the column row.
            format.FormatFlags = StringFormatFlags.NoWrap

            PrintArgs.Graphics.DrawString(HeaderText, HeaderFont, brush, cellBounds, format)

            rowHeight = cellBounds.Height

        End If

        cellBounds.X = ColumnStartX
        ' Column cells start below the header line when one was drawn; with an empty HeaderText,
        ' rowHeight is 0 and they start at RowY.
        cellBounds.Y = RowY + rowHeight
        ' A zero width makes the first text column start exactly at ColumnStartX, because each
        ' pass adds the previous width to X.
        cellBounds.Width = 0
        cellBounds.Height = 0

        lastColumn = _tableStyle.GridColumnStyles.Count - 1

        For columnIndex = 0 To lastColumn

            ' Columns that are not text columns are skipped and take no horizontal space.
            If GetTextColumnAt(columnIndex) IsNot Nothing Then

                cellBounds.X = cellBounds.X + cellBounds.Width

                ' Example: with Right = 500, a column at X = 450 and width 100 is cut to width 50.
                ' The next column then starts at X = 500, which is not past Right, so it gets
                ' width 0, and the loop stops at the column after that.
                If cellBounds.X > _printBounds.Right Then
                    Exit For
                End If

                cellBounds.Width = _tableStyle.GridColumnStyles(columnIndex).Width

                If cellBounds.X + cellBounds.Width > _printBounds.Right Then
                    cellBounds.Width = _printBounds.Right - cellBounds.X
                End If

                If TypeOf _tableStyle.GridColumnStyles(columnIndex) Is VSDataGridTextBoxColumn Then

                    column = CType(_tableStyle.GridColumnStyles(columnIndex), VSDataGridTextBoxColumn)

                    If column.SumVisible Then
                        column.PrintCell(PrintArgs.Graphics, cellBounds, CellValues(columnIndex), 0)
                    End If

                    If cellBounds.Height > rowHeight Then
                        rowHeight = cellBounds.Height
                    End If

                End If

            End If

        Next

        RowY += rowHeight

        ' Disposal errors are ignored so the print pass continues.
        Try
            brush.Dispose()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Prints the group total row: BreakSumText and the value of the group that ends, then each
    ''' summed column's group total, which then starts again from 0. RowY moves down by the
    ''' height used.
    ''' </summary>
    Private Sub PrintGroupValue()

        Dim brush As New SolidBrush(Color.Black)
        ' The label spans the full print width; the column cells are laid out separately below.
        Dim cellBounds As New Rectangle(ColumnStartX, 0, _printBounds.Width, 0)
        Dim rowHeight As Integer
        Dim format As New StringFormat
        Dim column As VSDataGridTextBoxColumn

        DrawRowSeparator()

        cellBounds.Y = RowY
        cellBounds.Height = CInt(CaptionFont.GetHeight(PrintArgs.Graphics))
        format.Alignment = StringAlignment.Near
        format.LineAlignment = StringAlignment.Near
        format.Trimming = StringTrimming.EllipsisCharacter
        format.FormatFlags = StringFormatFlags.NoWrap
        PrintArgs.Graphics.DrawString(_breakSumText & " " & _previousGroupValue, HeaderFont, brush, cellBounds, format)
        rowHeight = cellBounds.Height

        ' The column cells restart at ColumnStartX and use the same RowY as the label line, not a
        ' position below it.
        cellBounds = New Rectangle(ColumnStartX, RowY, 0, 0)
        For columnIndex As Integer = 0 To _tableStyle.GridColumnStyles.Count - 1
            column = GetTextColumnAt(columnIndex)
            If column IsNot Nothing Then
                cellBounds.X = cellBounds.X + cellBounds.Width
                If cellBounds.X > _printBounds.Right Then
                    Exit For
                End If
                cellBounds.Width = column.Width
                If cellBounds.X + cellBounds.Width > _printBounds.Right Then
                    cellBounds.Width = _printBounds.Right - cellBounds.X
                End If
                If column.SumVisible Then
                    ' _columnPositions holds the running total for each column, indexed like
                    ' GridColumnStyles.
                    column.PrintCell(PrintArgs.Graphics, cellBounds, _columnPositions(columnIndex), 0)
                End If
                If cellBounds.Height > rowHeight Then
                    rowHeight = cellBounds.Height
                End If
                ' The reset applies to every text column, including those whose total is not
                ' shown, so each group starts from zero.
                _columnPositions(columnIndex) = 0
            End If
        Next

        RowY += rowHeight
        brush.Dispose()

    End Sub

#End Region

#Region "Export Excel"

    Public Sub ExportExcel()

        ' Mode 0 formats the grid into a visible workbook that is left open for the user, with no
        ' file name.
        ExportWorkbook(0, "")

    End Sub

    Public Function ExportExcelData(ByVal p_Fichier As String) As Boolean

        ' Mode 1 writes the data and saves it to p_Fichier; the result is True on success, and
        ' also when a step is cancelled.
        Return ExportWorkbook(1, p_Fichier)

    End Function

    Private Function ExportWorkbook(ByVal p_Export As Byte, ByVal p_FichierExcel As String) As Boolean

        Dim oApp As Object = Nothing
        Dim oBooks As Object = Nothing
        Dim oSheets As Object = Nothing

        Dim c_Titre As String = "Erreur export Excel"
        Dim c_AppExcelExiste As Boolean = False
        Dim c_blnWorkShets As Boolean = False
        Dim c_Fichier As Boolean = False
        Dim c_SansProbleme As Boolean = False
        Dim c_Succes As Boolean = False

        CurrentStep = "Application Excel : Création de la feuille de calcul"

        ' A False return from RaiseProcessingStep is treated as a cancel: the function returns
        ' True before Excel is touched, so there is nothing to clean up.
        If RaiseProcessingStep(5, ExportFolder) = False Then

            c_Fichier = True
            ExportWorkbook = True
            Exit Function

        End If

        '--------------------
        'Alimentation des données
        '--------------------
        If TryLoadTable() = False Then

            ExportWorkbook = False
            Exit Function

        End If

        ' This check runs before Excel is reached, so a refusal needs no COM cleanup.
        If _tableStyle.GridColumnStyles.Count > 256 Then

            MsgBox("Le nombre de colonnes ne doit pas dépasser 256", vbCritical + vbOKOnly, c_Titre)
            ExportWorkbook = False
            Exit Function

        End If

        'Affichage sablier
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        '------------------------------------------------------
        'Pointer sur l'application Excel si elle est ouverte
        'et crée l'application sinon
        '------------------------------------------------------
        CurrentStep = "Entrée dans la transaction avec Excel"

        'Si excel ouvert pointe dessus 
        Try
            ' GetObject reuses a running Excel; only when that fails is a new instance created and
            ' flagged in c_AppExcelExiste, so that only an instance started here is ever quit.
            oApp = GetObject(, "Excel.Application")

        Catch

            Try

                oApp = CreateObject("Excel.Application")
                'Une instance de "Excel.Application" a été créée
                c_AppExcelExiste = True

            Catch

                oApp = Nothing
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("Erreur à l'ouverture de la feuille de calcul Excel", vbCritical + vbOKOnly, c_Titre)
                ExportWorkbook = False
                Exit Function

            End Try

        End Try

        '------------------------
        ' Création d'un classeur
        '------------------------
        CurrentStep = "Création d'un classeur Excel"

        ' Unregister is in Finally, so every path that reaches this point undoes the registration.
        MessageFilterHost.Register()

        Try

            'Pas de visualisation pendant la création du classeur
            CurrentStep = "PointerSurApplicationExcel.Visible = False"
            ' CurrentStep is set before each COM call so the error message names the step that
            ' failed.
            oApp.Visible = False

            CurrentStep = "PointerSurApplicationExcel.ScreenUpdating = False"
            oApp.ScreenUpdating = False

            'Ajout d'un nouveau classeur
            CurrentStep = "PointerSurApplicationExcel.Workbooks"
            oBooks = oApp.Workbooks.Add()

            'Pointeur sur la feuille 1
            oSheets = oBooks.Sheets(1)
            'Renommage de la feuille 1
            oSheets.Name = "Export"

            Select Case p_Export

                'Exportation de la grille Excel
                Case 0

                    ' On failure or cancel, c_Fichier makes Finally close the workbook unsaved;
                    ' the function still returns True because Exit Function keeps the value
                    ' already assigned.
                    If ApplyExcelSheetStyle(oSheets) = False Then

                        c_Fichier = True
                        ExportWorkbook = True
                        Exit Function

                    End If

                    ' This flag tells Finally to leave Excel and the workbook visible instead of
                    ' closing them.
                    c_blnWorkShets = True

                Case 1

                    If WriteExcelData(oSheets) = False Then

                        c_Fichier = True
                        ExportWorkbook = True
                        Exit Function

                    End If

                    c_SansProbleme = True

            End Select

            ' In mode 0, c_SansProbleme stays False, so no file is saved.
            If c_SansProbleme AndAlso Not String.IsNullOrEmpty(p_FichierExcel) Then

                CurrentStep = "Nom du classeur"

                If RaiseProcessingStep(95, OutputPath) = False Then

                    c_Fichier = True
                    ExportWorkbook = True
                    Exit Function

                End If

                ' If the existing file cannot be deleted, the general handler reports it and the
                ' result is False.
                If System.IO.File.Exists(p_FichierExcel) Then

                    System.IO.File.Delete(p_FichierExcel)

                End If

                ' After saving, Finally still closes the workbook without saving again, so only
                ' this SaveAs writes the file.
                oBooks.SaveAs(p_FichierExcel)

            End If

            c_Succes = True

        Catch ComExcept As System.Runtime.InteropServices.COMException

            ' One specific COM error code shows the configurable FileBusyMessage when that text is
            ' set; every other COM error shows the step and the message.
            If ComExcept.ErrorCode = -2147418111 AndAlso Not String.IsNullOrWhiteSpace(FileBusyMessage) Then
                MsgBox(FileBusyMessage, vbCritical + vbOKOnly, c_Titre)
            Else
                MsgBox("ERREUR EXCEL" & vbCrLf & CurrentStep & vbCrLf & vbCrLf & ComExcept.Message, vbCritical + vbOKOnly, c_Titre)
            End If

        Catch Except As System.Exception

            MsgBox("ERREUR EXCEL" & vbCrLf & CurrentStep & vbCrLf & vbCrLf & Except.Message, vbCritical + vbOKOnly, c_Titre)

        Finally

            ' Cleanup errors are swallowed so that the message filter and the COM references are
            ' still released afterwards.
            Try

                If c_Fichier Then

                    oBooks.Close(False)

                    If c_AppExcelExiste Then
                        oApp.Quit()
                    Else
                        oApp.Visible = True
                        oApp.ScreenUpdating = True
                    End If

                ElseIf c_blnWorkShets Then

                    CurrentStep = "Nb feuilles du classeur = 3"
                    oApp.Visible = True
                    oApp.ScreenUpdating = True

                    ' Clears a pending copy selection left by the sheet styling before Excel is
                    ' handed to the user.
                    If oApp.CutCopyMode = 2 Then
                        oApp.CutCopyMode = 0
                    End If

                Else

                    ' The error and data-export path closes any workbook it added, then either
                    ' quits an instance started here or restores the display of one that was
                    ' already running.
                    If oBooks IsNot Nothing Then
                        oBooks.Close(False)
                    End If

                    If c_AppExcelExiste Then
                        oApp.Quit()
                    Else
                        oApp.Visible = True
                        oApp.ScreenUpdating = True
                    End If

                End If

            Catch

            End Try

            MessageFilterHost.Unregister()

            'Libération de la mémoire
            ' Only COM objects have a reference count to release; an application found among the
            ' program's own classes is simply dropped.
            If Not (oSheets Is Nothing) Then
                If Marshal.IsComObject(oSheets) Then Marshal.ReleaseComObject(oSheets)
                oSheets = Nothing
            End If

            If Not (oBooks Is Nothing) Then
                If Marshal.IsComObject(oBooks) Then Marshal.ReleaseComObject(oBooks)
                oBooks = Nothing
            End If

            If Not (oApp Is Nothing) Then
                If Marshal.IsComObject(oApp) Then Marshal.ReleaseComObject(oApp)
                oApp = Nothing
            End If

            'Affichage normal
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End Try

        ' Reached only when no Exit Function ran inside the Try; c_Succes is True only if every
        ' step finished without an exception.
        ExportWorkbook = c_Succes

    End Function

#End Region

End Class
