''' <summary>
''' Default texts of the VSDataGrid export messages. Their resource exists nowhere, so each is
''' the plainest text there is: an empty one, as the properties of the grid start.
''' </summary>
Friend NotInheritable Class VSDataGridResources

    Friend Shared ReadOnly Property ContexteToString As String = ""

    Friend Shared ReadOnly Property ContexteExportCsvText As String = ""

End Class
