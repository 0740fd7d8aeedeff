' Exports the grid's data to Excel through late-bound COM automation. Option Strict is off because
' every Excel call is made on Object variables and resolved at run time. ExportGrid reports each
' stage through CurrentStep and RaiseProcessingStep, and treats a False reply from the progress
' handler as a cancel. It loads the data with TryLoadTable, then either fills a sheet with
' ExportToExcel and shows Excel, or saves the sheet to a file. Its Finally block closes or shows
' Excel to match the outcome, then releases every COM reference it still holds.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System
Imports System.Drawing
Imports Microsoft.VisualBasic

Partial Public Class VSDataGrid
    Inherits DataGrid

#Region "Export"

    ''' <summary>
    ''' Returns True on success or on a cancel. Returns False when the table fails to load, Excel
    ''' cannot start, or an Excel call throws.
    ''' </summary>
    Private Function ExportGrid(exportMode As Byte, fileName As String) As Boolean
        Dim excelApp As Object = Nothing
        Dim workbooks As Object = Nothing
        Dim sheet As Object = Nothing
        Dim headerRow As Object = Nothing
        Dim title As String = "Microsoft Excel"
        Dim appCreated As Boolean = False
        Dim openResult As Boolean = False
        Dim saveToFile As Boolean = False
        Dim succeeded As Boolean = False
        Dim cancelled As Boolean = False
        Dim headerStyles As Object() = Nothing
        ' CurrentStep is set before each stage so that the error message in the Catch can name the
        ' stage that failed.
        CurrentStep = "Checking excel permissions"
        ' A False reply here is a cancel. It returns True, the same as a success.
        If RaiseProcessingStep(5, ExportFolder) = False Then
            cancelled = True
            ExportGrid = True
        Else
            If TryLoadTable() = False Then
                ExportGrid = False
            Else
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                CurrentStep = "Launching Office application"
                Try
                    ' When no Excel COM server can be created, the function exits before the
                    ' Try/Finally, because it holds no references yet.
                    excelApp = CreateObject("Excel.Application")
                    appCreated = True
                Catch ex As Exception
                    excelApp = Nothing
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox("Please ensure Excel is installed on this computer", MsgBoxStyle.Critical, title)
                    ExportGrid = False
                    Exit Function
                End Try
                Try
                    CurrentStep = "Creating new workbook"
                    workbooks = excelApp.Workbooks("Book")
                    CurrentStep = "Adding worksheet"
                    ReDim headerStyles(0)
                    headerStyles(0) = excelApp.Styles("Heading")
                    headerStyles(0).Value = "Heading"
                    headerStyles(0).Visible = True
                    sheet = workbooks.Add("Main worksheet", "Worksheet", 0, headerStyles)
                    headerRow = sheet.Rows.Item(0)
                    headerRow.Value = "True"
                    sheet.Activate()
                    ' Any mode other than 0 or 1 leaves both openResult and saveToFile False.
                    ' Finally then closes the sheet, and the function returns True.
                    Select Case exportMode
                        Case 0
                            ' This Exit Function still runs Finally. There, cancelled = True
                            ' closes the sheet and the workbooks and quits Excel.
                            If ExportToExcel(excelApp, sheet, headerRow) = False Then
                                cancelled = True
                                ExportGrid = True
                                Exit Function
                            End If
                            openResult = True
                        Case 1
                            saveToFile = True
                    End Select
                    ' Saving needs mode 1 and a non-empty file name. Mode 1 with an empty name
                    ' succeeds without writing anything.
                    If saveToFile = True And String.IsNullOrEmpty(fileName) = False Then
                        CurrentStep = "Exporting to file"
                        If RaiseProcessingStep(95, OutputPath) = False Then
                            cancelled = True
                            ExportGrid = True
                            Exit Function
                        End If
                        ' Any existing file is deleted first, so SaveAs never meets an existing
                        ' target.
                        If System.IO.File.Exists(fileName) = True Then
                            System.IO.File.Delete(fileName)
                        End If
                        sheet.SaveAs(fileName)
                    End If
                    succeeded = True
                Catch ex As Exception
                    MsgBox("Error encountered whilst performing Excel operation: " & CurrentStep, MsgBoxStyle.Critical, title)
                Finally
                    Try
                        ' The Finally block has three outcomes: a cancel closes everything,
                        ' openResult leaves Excel open, and anything else closes the sheet and
                        ' quits an app this call created. The empty Catch swallows any error here,
                        ' so the releases below always run.
                        If cancelled = True Then
                            sheet.Close()
                            If appCreated = True Then
                                workbooks.Close()
                                excelApp.Quit()
                            Else
                                sheet.Parent.Application.Workbooks.Close(True)
                                sheet.Quit()
                            End If
                        ElseIf openResult = True Then
                            CurrentStep = "Opening file"
                            ' Excel stays visible for the user, while the references below are
                            ' still released.
                            excelApp.Visible = True
                        Else
                            sheet.Close()
                            If appCreated = True Then
                                workbooks.Close()
                                excelApp.Quit()
                            End If
                        End If
                    Catch
                    End Try
                    ' Objects are released in reverse order of creation: row, sheet, styles,
                    ' workbooks, then the application.
                    If Not (headerRow Is Nothing) Then
                        Runtime.InteropServices.Marshal.ReleaseComObject(headerRow)
                        headerRow = Nothing
                    End If
                    If Not (sheet Is Nothing) Then
                        Runtime.InteropServices.Marshal.ReleaseComObject(sheet)
                        sheet = Nothing
                    End If
                    ' headerStyles is still Nothing when the failure happened before the ReDim, so
                    ' it is checked before its element is read.
                    If Not (headerStyles Is Nothing) AndAlso Not (headerStyles(0) Is Nothing) Then
                        Runtime.InteropServices.Marshal.ReleaseComObject(headerStyles(0))
                        headerStyles(0) = Nothing
                    End If
                    If Not (workbooks Is Nothing) Then
                        Runtime.InteropServices.Marshal.ReleaseComObject(workbooks)
                        workbooks = Nothing
                    End If
                    If Not (excelApp Is Nothing) Then
                        Runtime.InteropServices.Marshal.ReleaseComObject(excelApp)
                        excelApp = Nothing
                    End If
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                End Try
                ' succeeded stays False when the Catch ran, so an Excel error returns False after
                ' its message box.
                ExportGrid = succeeded
            End If
        End If
    End Function

#End Region

End Class
