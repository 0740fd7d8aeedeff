' Writes a table-qualified prefix from m_strTableName1 into the select and group-by text of the
' cube schema's Item field row, leaving things unchanged when no Item row exists.
Partial Public Class claDataCubeExtractor
	Inherits claDataAccess
#Region "Members"
    Private m_dsCube As ReflexClient.Common.dsCubeSchema
    Private m_strTableName1 As String
    Private m_SQLSelect1 As String
#End Region

    Private Sub AddDimension()

        Dim DefaultField As String = ""
        Dim CRColumn As ReflexClient.Common.dsCubeSchema.dtCubeChampRow

        ' A missing Item row yields Nothing, so the block is skipped.
        CRColumn = m_dsCube.dtCubeChamp.FindByFieldName("Item")
        If Not CRColumn Is Nothing Then
            DefaultField = ""
            CRColumn.HS_SQLSelect = DefaultField & ""
            CRColumn.HS_SQLGroupBy = DefaultField & ""
            ' With m_strTableName1 = "Sales", both columns end as "Sales.".
            DefaultField = "" & m_strTableName1 & "."
            CRColumn.HS_SQLSelect = CRColumn.HS_SQLSelect & DefaultField & ""
            CRColumn.HS_SQLGroupBy = CRColumn.HS_SQLGroupBy & DefaultField & ""
            m_SQLSelect1 = m_SQLSelect1 & ""
        End If

    End Sub
End Class
