''' <summary>One entry of a VSDataGridViewColumn code list.</summary>
Public Class VSDataGridViewItemDataSource

    Public Property Code As String

End Class
