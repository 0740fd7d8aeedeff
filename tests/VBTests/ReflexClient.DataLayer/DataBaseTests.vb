Imports System.Reflection
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Public Class DataBaseTests

    ' Connection row of a base on this machine: no SQL Server answers there.
    Private Shared Function LigneBase(ByVal p_Moteur As String, ByVal p_NomBase As String) As dsBase0.crmx_baseRow
        ' The row comes from a fresh dsBase0 and is never added to its table; only its column
        ' values are read.
        Dim ds As New dsBase0
        Dim row = ds.crmx_base.Newcrmx_baseRow()
        row("type_moteur") = p_Moteur
        row("datasourcename") = "localhost"
        row("databasename") = p_NomBase
        row("login") = "reflexclient"
        row("password") = "secret"
        Return row
    End Function

    ''' <summary>
    ''' Builds a server base for localhost from properties rather than from a row, with a one-second
    ''' timeout so the failed connection returns quickly.
    ''' </summary>
    Private Shared Function BaseSansServeur(ByVal p_NomBase As String) As claDataBaseServeur
        Dim oBase As New claDataBaseServeur With {.Srv_Host = "localhost", .Srv_DataBaseName = p_NomBase,
                                                  .Srv_Login = "reflex", .Srv_Password = "reflex", .Srv_Connection_TimeOut = 1}
        ' Initialize must return False here; if a SQL Server answered on this machine, every test
        ' using this helper would fail at this line.
        Assert.False(oBase.Initialize())
        Return oBase
    End Function

    <Fact>
    Public Sub ABaseOpensFromItsConnectionRowAndReportsTheMissingServer()
        Dim oBase As New claDataBaseMaster

        ' The engine "sql" is accepted, so a connection object is built from the row before the
        ' connection attempt fails.
        Assert.False(oBase.Initialize(LigneBase("sql", "crm_1")))

        Assert.NotEqual("", oBase.ErrorMsg)
        Assert.False(oBase.Base_est_connectee)
        With oBase.Connection
            ' The bare host "localhost" comes back with ",1433", the default SQL Server port,
            ' while the database, login and password pass through unchanged.
            Assert.Equal("localhost,1433", .DataSourceName)
            Assert.Equal("crm_1", .DataBaseName)
            Assert.Equal("reflexclient", .UserId)
            Assert.Equal("secret", .UserPassword)
            ' The row gives no timeout, yet the connection's timeout is expected to be 10.
            Assert.Equal(10, .TimeOut)
        End With
    End Sub

    <Fact>
    Public Sub ANamedInstanceOrAGivenPortKeepsItsDataSource()
        For Each sSource In {"localhost\SQLEXPRESS", "127.0.0.1,1"}
            Dim oRow = LigneBase("sql", "crm_1")
            oRow("datasourcename") = sSource
            Dim oBase As New claDataBaseMaster

            Assert.False(oBase.Initialize(oRow))

            Assert.Equal(sSource, oBase.Connection.DataSourceName)
        Next
    End Sub

    <Fact>
    Public Sub AnUnknownEngineOpensNothing()
        Dim oBase As New claDataBaseMaster

        ' "MSSQL" is not an engine name Initialize accepts, so no connection is created and the
        ' error message quotes the engine name.
        Assert.False(oBase.Initialize(LigneBase("MSSQL", "crm_1")))

        Assert.Null(oBase.Connection)
        Assert.Contains("MSSQL", oBase.ErrorMsg)
    End Sub

    <Fact>
    Public Sub TheServerBaseOpensFromItsOwnSettings()
        ' The port is added to the host as for a base opened from a connection row.
        Dim oBase = BaseSansServeur("ReflexServeur")

        Assert.NotEqual("", oBase.ErrorMsg)
        Assert.Equal("localhost,1433", oBase.Connection.DataSourceName)
        Assert.Equal("ReflexServeur", oBase.Connection.DataBaseName)
        Assert.Equal("reflex", oBase.Connection.UserId)
    End Sub

    <Fact>
    Public Sub TheServerBaseRegistryCallsItsProcedure()
        Dim oBase = BaseSansServeur("ReflexServeur")
        ' CreateRegistryCommands is not public, so it is invoked by reflection to make the
        ' registry command exist before ReadBaseRegistry runs.
        GetType(claDataBaseServeur).GetMethod("CreateRegistryCommands", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBase, Nothing)

        Dim ex = Assert.ThrowsAny(Of Exception)(Function() oBase.ReadBaseRegistry(4, "Name", ""))
        ' With no server the call throws, and the exception message must carry the command text:
        ' the procedure and its two parameters.
        Assert.Contains("exec sp_base_registre @p1, @p2", ex.Message)
    End Sub

    <Fact>
    Public Sub ANewServerBaseRowIsInitialised()
        Dim oRow = New dsBase0().crmx_base.Newcrmx_baseRow()

        Call New claDataBaseServeur().Init_Row_Base(oRow)

        Assert.Equal(0, oRow.num_version_rfx)
    End Sub

    <Fact>
    Public Sub TheRegistryReadsItsDefaultAndWritesThroughItsCommands()
        Dim oRegistre As New claDataRegistre(BaseSansServeur("crm_1").Connection)

        ' A failed ReadKey gives back its default "-1" and records the failure in ErrorMsg instead
        ' of throwing; WriteKey below throws with its query text and also records ErrorMsg.
        Assert.Equal("-1", oRegistre.ReadKey("Id_Base", "-1"))
        Assert.Contains("ReadKey", oRegistre.ErrorMsg)

        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() oRegistre.WriteKey("Id_Base", "4"))
        Assert.Contains("select valeur from crms_registre where cle = @cle", ex.Message)
        Assert.Contains("WriteKey", oRegistre.ErrorMsg)
    End Sub

    <Fact>
    Public Sub ALocalLockIsRefusedAndReadWithoutAServer()
        Dim oLock As New claDataLock(0, BaseSansServeur("crm_1"))

        ' A lock that cannot be made gives -1 as a Short and names its lock type in ErrorMsg;
        ' reading and deleting it then both give False.
        Assert.Equal(-1S, oLock.Creation_Lock_Local(claDataLock.eTypeLock.SYNC, claDataLock.eApplicationLock.ReflexClient, 3S))
        Assert.Contains("SYNC", oLock.ErrorMsg)
        Assert.False(oLock.Lecture_Lock_Local(claDataLock.eTypeLock.SYNC))
        Assert.False(oLock.Suppression_Lock_Local(claDataLock.eTypeLock.SYNC))
    End Sub

    <Fact>
    Public Sub AServerLockIsRefusedAndReadWithoutAServer()
        Dim oLock As New claDataLock(0, BaseSansServeur("ReflexServeur"))

        ' The server lock follows the same rule as the local one: -1, the type named in ErrorMsg,
        ' then False for reading and deleting.
        Assert.Equal(-1S, oLock.Creation_Lock_Serveur(claDataLock.eTypeLock.ACCES_CRM, 2S, 3S, "CRM"))
        Assert.Contains("ACCES_CRM", oLock.ErrorMsg)
        Assert.False(oLock.Lecture_Lock_Serveur(claDataLock.eTypeLock.ACCES_CRM))
        Assert.False(oLock.Suppression_Lock_Serveur(claDataLock.eTypeLock.ACCES_CRM))
    End Sub

    <Fact>
    Public Sub TheHighestErpMeasureNumberIsSearchedByItsSuffix()
        Dim oErp As New claDataERPFichier(3)
        ' ToDataBaseInfo turns the row into connection information, and the timeout is cut to one
        ' second so Initialize_Cube fails quickly.
        Dim oInfo = LigneBase("sql", "crm_1").ToDataBaseInfo()
        oInfo.ConnectionTimeOut = 1
        Assert.False(oErp.Initialize_Cube(oInfo))

        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() oErp.GetNumeroMesureERP_Max("CA"))
        ' The 3 given to the constructor becomes the table prefix "3_voe", and the code "CA"
        ' becomes the LIKE pattern 'CA%'.
        Assert.Contains("from 3_voe where code like 'CA%'", ex.Message)
    End Sub

    <Fact>
    Public Sub TheProsperLoginIsReadFromTheSettings()
        ' The ERP base is opened with the login of the part's settings.
        Dim oErp As New claDataERPProsper(1)
        AvecReglages(GetType(claDataERPProsper), Sub() GetType(claDataERPProsper).GetMethod("OpenConnection", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oErp, {"127.0.0.1,1", "prosper"}),
                     "ProsperUserId", "prosper_essai", "ProsperPassword", "secret_prosper")

        ' _oDataConnection is read back by reflection; its user id and password must be the values
        ' paired with ProsperUserId and ProsperPassword, neither of which is among
        ' OpenConnection's arguments.
        Dim oConnexion = CType(GetType(claDataERPProsper).GetField("_oDataConnection", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oErp), CalreVo.Data.claDataConnection)
        Assert.Equal({"prosper_essai", "secret_prosper"}, {oConnexion.UserId, oConnexion.UserPassword})
    End Sub

End Class
