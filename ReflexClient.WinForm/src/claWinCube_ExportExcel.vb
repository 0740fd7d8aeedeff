' Computes the text of the Excel ranges covered by cube header groups, using the controller's
' start offsets, current visible indexes and level together with each group's span.
Imports CalreVo.Kernel
Imports ClosedXML.Excel


Partial Public Class claWinCube


#Region "Export EXCEL des cube "
    '---------------------------------------------------------
    'Retourne le range des ColumnHeader - SpanDroit pour un cube
    ' sur l'axe X
    '---------------------------------------------------------
#End Region

    Private Function f_Excel_GetRangeText_ColumnHeader_Span_Droit(ByRef p_Controller As ClaExportController, ByVal p_Group As ReflexCube.VSCubeHeaderGroup) As String

        ' Spans one row, NumLevel + Prem_lig_tableau - 1; with Prem_col 1, IdxCol_Visible 0 and
        ' Span 3, the columns run from 1 to 3.
        Return ExcelTools.GetRangeText(p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible, p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible + p_Group.Span - 1)

    End Function

    Private Function f_Excel_GetRangeText_RowHeader_Span_Droit_Bas(ByRef p_Controller As ClaExportController, ByVal p_IdxRow As Integer, ByVal p_IdxCol As Integer) As String

        ' The rows cover the row group's span from the current visible row. The columns run from
        ' NumLevel to NumLevel + 2 - p_IdxCol, so with NumLevel 1 and p_IdxCol 0 they run from 1
        ' to 3.
        Return ExcelTools.GetRangeText(p_Controller.Prem_lig + p_Controller.IdxRow_Visible, p_Controller.NumLevel, p_Controller.Prem_lig + p_Controller.IdxRow_Visible + _oCube.RowAxis.Items(p_IdxRow).Group(p_IdxCol).Span - 1, p_Controller.NumLevel + 2 - p_IdxCol)

    End Function
End Class
