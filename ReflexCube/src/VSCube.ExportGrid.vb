' Exports the cube to a two-dimensional string table and chooses a cell's format or style from its
' row or column header. ExportGrid fills the table in three passes. Column labels go across the
' top, offset right by the depth of the row headers. Row labels go down the left, offset down by
' the depth of the column headers. Values of visible cells fill the remaining block. GetCellFormat
' and GetCellStyle take the row header's style when IsPriorityCalcHeader says the row has
' priority, and the column header's style otherwise.
Option Strict On
Option Explicit On
Option Infer Off


Imports System.Windows.Forms
Imports System.Drawing.Imaging


Imports ReflexClient

Partial Public Class VSCube
    Inherits System.Windows.Forms.UserControl

#Region "Membres privés"
#End Region

#Region "Méthodes privées"

    Private Function ExportGrid(ByVal p_flag_repeter_libelle As Boolean) As String(,)
        Dim Tot_ColCount As Integer
        Dim Tot_RowCount As Integer

        Dim l_Result As String(,)
        Dim l_ColExport, l_RowExport As String(,)
        Dim i As Integer
        Dim j As Integer
        Dim l_VisibleCol, l_VisibleRow As Integer
        Dim l_TargetRow, l_TargetCol As Integer
        Dim l_Value As Decimal
        Dim l_Format As VSCubeFormat

        If _reportTable.Rows.Count = 0 Then
            ' With no report rows, the bounds of -1 give a zero-sized array rather than Nothing.
            Return New String(-1, -1) {}
        End If

        Tot_ColCount = _columnAxis.NbLevels_AndSubLevels
        Tot_RowCount = _rowAxis.NbLevels_AndSubLevels

        ' Example: with 3 visible rows and 2 column header levels, the table has 5 rows.
        l_Result = New String(_rowAxis.VisibleCount + Tot_ColCount - 1, _columnAxis.VisibleCount + Tot_RowCount - 1) {}
        ' Every slot starts as an empty string, so the top-left corner and any labels that are not
        ' filled hold "" instead of Nothing.
        For i = 0 To l_Result.GetUpperBound(0)
            For j = 0 To l_Result.GetUpperBound(1)
                l_Result(i, j) = ""
            Next
        Next

        'Libellés de colonnes
        l_ColExport = _columnAxis.GetExportList(p_flag_repeter_libelle)
        For i = 0 To l_ColExport.GetUpperBound(0)
            For j = 0 To l_ColExport.GetUpperBound(1)
                l_Result(i, j + Tot_RowCount) = l_ColExport(i, j)
            Next
        Next

        'Libellés de lignes
        l_RowExport = _rowAxis.GetExportList(True)
        For i = 0 To l_RowExport.GetUpperBound(0)
            For j = 0 To l_RowExport.GetUpperBound(1)
                ' The row export is transposed: its first index is the header level, which becomes
                ' the output column.
                l_Result(j + Tot_ColCount, i) = l_RowExport(i, j)
            Next
        Next

        'Valeurs des cellules
        l_VisibleCol = -1
        ' All columns are scanned, but only visible ones advance l_VisibleCol, so hidden columns
        ' leave no gap in the output.
        For j = 0 To _columnAxis.Count - 1
            If _columnAxis(j).Visible Then
                l_VisibleCol += 1
                l_VisibleRow = -1
                ' Progress runs from 0 to 30; the 5th of 10 visible columns reports Floor(0.5 *
                ' 30) = 15. A False reply stops the export and returns a partly filled table.
                If Not Me.RaiseProcessingStep(CInt(Math.Floor(l_VisibleCol / _columnAxis.VisibleCount * 30)), "", False) Then Exit For

                For i = 0 To _rowAxis.Count - 1
                    If _rowAxis(i).Visible Then
                        l_VisibleRow += 1
                        l_TargetRow = l_VisibleRow + Tot_ColCount
                        l_TargetCol = l_VisibleCol + Tot_RowCount
                        If j = _columnAxis.RankingColumnIndex Then
                            ' Data for column j sits at field j + 12 of the report row. The
                            ' ranking column is copied as text without conversion.
                            l_Result(l_TargetRow, l_TargetCol) = CStr(_reportTable.Rows(i)(j + 12))
                        Else
                            l_Value = CDec(_reportTable.Rows(i)(j + 12))
                            l_Format = Me.GetCellFormat(i, j)
                            If l_Format IsNot Nothing Then
                                If l_Format.StyleMesure = ReflexClient.Common.eCubeStyleMesure.Pourcentage Then
                                    ' Example: a percentage value of 25 is exported as 0.25.
                                    l_Value = l_Value / 100
                                ElseIf l_Format.StyleMesure = ReflexClient.Common.eCubeStyleMesure.Duree Then
                                    ' Example: a duration value of 720 is exported as 0.5.
                                    l_Value = l_Value / 1440
                                End If
                            End If
                            ' Str always uses a period as the decimal separator and puts a leading
                            ' space before non-negative numbers.
                            l_Result(l_TargetRow, l_TargetCol) = Str(l_Value)
                        End If
                    End If
                Next
            End If
        Next

        Return l_Result
    End Function

    Public Function GetCellFormat(ByVal p_idx_row As Integer, ByVal p_idx_Column As Integer) As VSCubeFormat

        ' Raw axis indices are expected here. If the row has priority but no style, the column
        ' style is not tried and Nothing is returned.
        If Me.IsPriorityCalcHeader(p_idx_row, p_idx_Column) = True Then
            If _rowAxis(p_idx_row).Style IsNot Nothing Then
                Return _rowAxis(p_idx_row).Style.Format
            End If
        ElseIf _columnAxis(p_idx_Column).Style IsNot Nothing Then
            Return _columnAxis(p_idx_Column).Style.Format
        End If

        Return Nothing

    End Function

    ''' <summary>Retourne le style appliqué à une cellule</summary>
    Public Function GetCellStyle(ByVal p_idx_row As Integer, ByVal p_idx_Column As Integer) As VSCubeStyle

        ' Unlike GetCellFormat, this function takes visible positions and maps them to headers
        ' before comparing their real indices.
        Dim cc As VSCubeHeader = _columnAxis.FindHeaderByVisibleIndex(p_idx_Column)
        Dim lg As VSCubeHeader = _rowAxis.FindHeaderByVisibleIndex(p_idx_row)

        Dim l_StyleHeader As VSCubeHeader
        If Me.IsPriorityCalcHeader(lg.Index, cc.Index) = True Then
            l_StyleHeader = lg
        Else
            l_StyleHeader = cc
        End If

        ' This can be Nothing when the chosen header has no style.
        Return l_StyleHeader.Style

    End Function

#End Region


#Region "Notification des clics"

    ''' <summary>Evènement déclenché sur clic sur le fond des cellules de données</summary>
    Public Event BackgroundClick As VSCubeCellClicEventHandler
    ''' <summary>Evènement déclenché sur clic sulle libellés de lignes</summary>
    Public Event RowHeaderClick As VSCubeHeaderClicEventHandler
    ''' <summary>Evènement déclenché sur clic sulle libellés de colonnes</summary>
    Public Event ColumnHeaderClick As VSCubeHeaderClicEventHandler

    ''' <summary>Evènement déclenché sur double clic sulle libellés de lignes</summary>

    Public Event RowHeaderDoubleClick As VSCubeHeaderClicEventHandler

#End Region

End Class
