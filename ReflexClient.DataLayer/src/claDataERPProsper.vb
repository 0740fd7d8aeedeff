''' <summary>
''' Reads a data source and database name from a registry helper, opens a SQL Server connection with
''' credentials from application settings, fills a parameter dataset through an adapter and then
''' closes the connection. Fill_Liste_Commercial drives that sequence, and each step returns False
''' on failure so later steps are skipped. Only the Commercial schema table is reported as
''' importable. The version and company initialisation overrides always succeed, and the company one
''' just stores the code given.
''' </summary>
Public Class claDataERPProsper
    Inherits claDataERPAbstract

    Private _oDataConnection As CalreVo.Data.claDataConnection
    Private _oFactory As New CalreVo.Data.claDataObjectProvider

#Region "Create / Open / Close connection"

    ''' <summary>
    ''' Passes the environment id to the base class, then sets the inherited _keyFilterDisabled flag
    ''' to True for every instance.
    ''' </summary>
    Public Sub New(ByVal p_Id_Env As Integer)
        MyBase.New(p_Id_Env)
        _keyFilterDisabled = True
    End Sub

    ''' <summary>
    ''' The Do loop runs at most once and acts as a block that Exit Do leaves early. A factory that
    ''' returns Nothing yields False without setting _ErrorMsg.
    ''' </summary>
    Private Function OpenConnection(ByVal p_DataSource As String, ByVal p_DataBase As String) As Boolean
        Dim bRet As Boolean

        Do
            ReOpenConnection()
            _oDataConnection = _oFactory.NewDataConnection(CalreVo.Data.eDataEngine.SQLServer)
            If _oDataConnection Is Nothing Then
                bRet = False
                Exit Do
            End If
            With _oDataConnection
                .DataSourceName = p_DataSource
                .DataBaseName = p_DataBase
                .UserId = My.Settings.ProsperUserId
                .UserPassword = My.Settings.ProsperPassword
            End With

            Try
                ' Open can fail either by returning False or by throwing, and both paths store an
                ' error message in _ErrorMsg before returning False.
                If _oDataConnection.Open() = False Then
                    _ErrorMsg = _oDataConnection.ErrorMsg
                    bRet = False
                    Exit Do
                End If
            Catch ex As Exception
                _ErrorMsg = ex.Message
                bRet = False
                Exit Do
            End Try

            bRet = True
            Exit Do
        Loop

        OpenConnection = bRet
    End Function

    ' Rouvrir la connexion à l'ERP si elle a été fermée
    Private Sub ReOpenConnection()
        ' Acts only when a connection object exists and is not ready, and the result of Open is
        ' ignored.
        If _oDataConnection IsNot Nothing AndAlso Not _oDataConnection.IsReady() Then
            _oDataConnection.Open()
        End If
    End Sub

    Private Sub CloseConnection()
        If _oDataConnection IsNot Nothing Then
            _oDataConnection.Close()
        End If
    End Sub

    Private Function FillDataSetFromERP(ByVal p_DsParam As ReflexClient.Common.dsParamERP0) As Boolean
        Dim bRet As Boolean
        Dim oAdapter As CalreVo.Data.claDataAdapter = _oFactory.NewDataAdapter()

        ReOpenConnection()
        With oAdapter
            .SelectText = ""
            .SelectText &= ""
            .AddTableMappings("")
            If Not .Fill(p_DsParam) Then
                f_Catch_Error(.ErrorMsg, .SelectText, "f_Fill_DataSetFromERP", "")
                bRet = False
            Else
                bRet = True
            End If
        End With

        FillDataSetFromERP = bRet
    End Function

    ''' <summary>
    ''' Both values come back through ByRef and default to an empty string when the key is absent,
    ''' so a missing key fails the same way as a blank one.
    ''' </summary>
    Private Function GetConnectionStringFromRegistre(ByRef p_DataSource As String, ByRef p_DataBase As String) As Boolean
        p_DataSource = _oRegistre.ReadKey("DataSource", "")
        p_DataBase = _oRegistre.ReadKey("DataBase", "")

        If String.IsNullOrEmpty(p_DataSource) OrElse String.IsNullOrEmpty(p_DataBase) Then
            _ErrorMsg = "Informations de base de données incorrectes !"
            Return False
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Only eSchemaTable.Commercial returns True.
    ''' </summary>
    Public Overrides Function Test_Table_Importable(p_Id_Table As eSchemaTable) As Boolean
        Dim bRet As Boolean

        Select Case p_Id_Table
            Case eSchemaTable.Commercial
                bRet = True
            Case Else
                bRet = False
        End Select

        Return bRet 'Valeur de retour
    End Function


    Public Overrides Function Fill_Liste_Commercial(ds As Common.dsParamERP0) As Boolean
        Dim bRet As Boolean
        Dim sDataSource As String = ""
        Dim sDatabase As String = ""

        ' Returns before any connection exists when the registry values are missing or opening
        ' fails.
        If Not GetConnectionStringFromRegistre(sDataSource, sDatabase) Then Return False
        If Not OpenConnection(sDataSource, sDatabase) Then Return False
        ' The connection is closed whether the fill succeeds or fails.
        If FillDataSetFromERP(ds) Then
            CloseConnection()
            bRet = True
        Else
            CloseConnection()
            bRet = False
        End If

        Return bRet
    End Function

    Public Overrides Function Init_Version_ERP(p_TypeCube As eTypeCube) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns 0 and never assigns the ByRef bounds, so the caller's values are left unchanged.
    ''' </summary>
    Public Overrides Function ControleVersionBaseERP(p_Version_ERP As String, ByRef p_Version_Minimale As String, ByRef p_Version_Maximale As String) As Integer
        Return 0
    End Function

    Public Overrides Function Init_Societe_ERP(p_Cod_Societe_ERP As String) As Boolean
        ' Stores the code in the inherited _societeCode without checking it.
        _societeCode = p_Cod_Societe_ERP
        Return True
    End Function


End Class
