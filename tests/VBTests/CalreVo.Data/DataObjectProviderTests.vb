Imports CalreVo.Data

''' <summary>
''' The provider picks its concrete classes from the engine of the connection it created. The later
''' New* calls take no engine argument, so they follow that connection.
''' </summary>
Public Class DataObjectProviderTests

    <Fact>
    Public Sub SqlServerEngineGivesTheSqlClasses()
        Dim provider As New claDataObjectProvider()
        Dim connection = provider.NewDataConnection(eDataEngine.SQLServer)

        Assert.IsType(Of claSQLConnection)(connection)
        Assert.Equal(eDataEngine.SQLServer, connection.DataEngine)
        Assert.IsType(Of claSQLCommand)(provider.NewDataCommand())
        Assert.IsType(Of claSQLReader)(provider.NewDataReader())
        Assert.IsType(Of claSQLAdapter)(provider.NewDataAdapter())
        Assert.IsType(Of claSQLFillAdapter)(provider.NewFillAdapter())
    End Sub

    <Fact>
    Public Sub OracleEngineLoadsTheOdpDriverAssembly()
        ' Both the ODP driver name and an empty name must give claOraConnection, loaded from its
        ' own assembly. DriverName keeps whatever string was passed.
        For Each driver In {claDataObjectProvider.ctOracleDriver_ODP, ""}
            Dim provider As New claDataObjectProvider()
            Dim connection = provider.NewDataConnection(eDataEngine.Oracle, driver)

            Assert.Equal("claOraConnection", connection.GetType().Name)
            Assert.Equal("CalreVo.Data.odp", connection.GetType().Assembly.GetName().Name)
            Assert.Equal(eDataEngine.Oracle, connection.DataEngine)
            Assert.Equal(driver, connection.DriverName)
        Next
    End Sub

    <Fact>
    Public Sub OracleDriverObjectsNeedAnOpenConnection()
        Dim provider As New claDataObjectProvider()
        Dim connection = provider.NewDataConnection(eDataEngine.Oracle, claDataObjectProvider.ctOracleDriver_ODP)
        ' Nothing listens on port 1 of the local host. Open therefore fails with ORA-12541 and the
        ' connection stays not ready.
        connection.DataSourceName = "localhost:1/XE"

        Assert.False(connection.Open())
        Assert.Contains("ORA-12541", connection.ErrorMsg)
        Assert.False(connection.IsReady())
        ' For Oracle, asking for a command on a connection that is not ready throws. The SQL
        ' Server test, by contrast, got its classes without opening anything.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() provider.NewDataCommand())
        Assert.Contains("not ready", ex.Message)
    End Sub

    <Fact>
    Public Sub GenericAdapterWritesThroughTheTableKey()
        Dim provider As New claDataObjectProvider()
        provider.NewDataConnection(eDataEngine.SQLServer)
        Dim table As New DataTable("clients")
        table.Columns.Add("id", GetType(Integer))
        table.Columns.Add("nom", GetType(String))
        table.Columns.Add("ville", GetType(String))
        table.PrimaryKey = {table.Columns("id")}

        ' The generic adapter derives its four statements from the table. Insert lists every
        ' column, Update sets the non-key columns, and Update and Delete filter on the primary key
        ' id. Each parameter is the column name prefixed with @.
        Dim adapter = provider.NewGenericDataAdapter(table)

        Assert.Equal("SELECT * FROM clients", adapter.SelectText)
        Assert.Equal("INSERT INTO clients (id, nom, ville) VALUES (@id, @nom, @ville)", adapter.InsertText)
        Assert.Equal("UPDATE clients SET nom = @nom, ville = @ville WHERE id = @id", adapter.UpdateText)
        Assert.Equal("DELETE FROM clients WHERE id = @id", adapter.DeleteText)
    End Sub

End Class
