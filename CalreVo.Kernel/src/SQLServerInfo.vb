Imports System.ServiceProcess

''' <summary>
''' Informations sur le serveur SQL Server installé sur ce poste.
''' </summary>
Public Class SQLServerInfo

    ''' <summary>
    ''' True si un service SQL Server local (instance par défaut MSSQLSERVER ou instance nommée
    ''' MSSQL$nom) est démarré. False s'il n'y en a pas ou si les services ne peuvent être lus.
    ''' </summary>
    Public Shared Function ServiceIsRunning() As Boolean
        Try
            For Each oService As ServiceController In ServiceController.GetServices()
                Dim sNom As String = oService.ServiceName.ToUpperInvariant()
                If (sNom = "MSSQLSERVER" OrElse sNom.StartsWith("MSSQL$")) AndAlso oService.Status = ServiceControllerStatus.Running Then
                    Return True
                End If
            Next
        Catch
        End Try
        Return False
    End Function

End Class
