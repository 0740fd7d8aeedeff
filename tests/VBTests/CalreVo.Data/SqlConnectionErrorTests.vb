Imports CalreVo.Data

Public Class SqlConnectionErrorTests

    ' Port 1 of this machine: nothing listens there.
    Private Shared Function ClosedServer() As claSQLConnection
        ' Loopback port 1 has no listener, and the two-second timeout keeps the failed attempt
        ' short.
        Return New claSQLConnection With {.DataSourceName = "127.0.0.1,1", .DataBaseName = "reflex", .TimeOut = 2}
    End Function

    <Fact>
    Public Sub OpenOnAMissingServerFailsThroughTheErrorMembers()
        Dim connection = ClosedServer()

        ' A failed Open returns False instead of throwing. The reason is kept in ErrorMsg and a
        ' non-zero ErrorCode, and State stays empty.
        Assert.False(connection.Open())

        Assert.False(connection.IsReady())
        Assert.NotEqual("", connection.ErrorMsg)
        Assert.NotEqual("0", connection.ErrorCode)
        Assert.Equal("", connection.State)
    End Sub

    <Fact>
    Public Sub CommandsOnAFailedConnectionReportTheirError()
        Dim connection = ClosedServer()
        connection.Open()
        Dim provider As New claDataObjectProvider(connection)
        Dim command = provider.NewDataCommand()
        command.CommandText = "DELETE FROM sys_registre WHERE chapitre = @chapitre"
        command.AddParameter("@chapitre", "chapitre", eDataType.String)
        command.Parameters("@chapitre") = "general"
        Dim reader = provider.NewDataReader()
        reader.CommandText = "SELECT 1"

        ' A command and a reader built on the failed connection also return False rather than
        ' throw. Each sets ErrorMsg, and RowCount stays -1.
        Assert.False(command.ExecuteNonQuery())
        Assert.NotEqual("", command.ErrorMsg)
        Assert.Equal(-1, command.RowCount)
        Assert.False(reader.ExecuteReader())
        Assert.NotEqual("", reader.ErrorMsg)
    End Sub

End Class
