Imports Oracle.DataAccess.Client

''' <summary>
''' Classe de connexion à Oracle 
''' </summary>
''' <remarks></remarks>
Public Class claOraConnection
    Inherits claDataConnection

#Region "Private Var"

    Private _oOracleConnection As OracleConnection
    Private _oOracleTransaction As OracleTransaction

#End Region

    ''' <summary>
    ''' Indexed by the integer value of eDataType in AddParameter, so entries must stay in the same
    ''' order as that enum; a value outside 0 to 11 throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared OracleDataType As OracleDbType() = { _
          OracleDbType.NVarchar2, _
          OracleDbType.Date, _
          OracleDbType.Decimal, _
          OracleDbType.Decimal, _
          OracleDbType.Decimal, _
          OracleDbType.Decimal, _
          OracleDbType.Decimal, _
          OracleDbType.Decimal, _
          OracleDbType.Decimal, _
          OracleDbType.NClob, _
          OracleDbType.Blob, _
          OracleDbType.IntervalDS}


#Region "Properties"


    Public ReadOnly Property OracleConnection() As OracleConnection
        Get
            Return _oOracleConnection
        End Get
    End Property

    Public ReadOnly Property OracleTransaction() As OracleTransaction
        Get
            Return _oOracleTransaction
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        _DataEngine = eDataEngine.Oracle
        _UserId = "sa"
        _UserPassword = ""
        _DataSourceName = ""
        _DataBaseName = ""
    End Sub

    ''' <summary>
    ''' Ouverture de la connexion Oracle
    ''' </summary>
    ''' <returns>True si la connexion a réussi, False si l'ouverture à échoué</returns>
    ''' <remarks></remarks>
    Public Overrides Function Open() As Boolean

        ' A previous connection that is not closed is closed before being replaced, so calling
        ' Open again never leaves it open.
        If _oOracleConnection IsNot Nothing Then
            If _oOracleConnection.State <> ConnectionState.Closed Then
                _oOracleConnection.Close()
            End If
        End If

        _oOracleConnection = New OracleConnection
        ' The new connection starts without a transaction, whatever state the old one had.
        _TransactionStarted = False

        ' Zero means unset: 15 seconds is written back to _TimeOut, so the connection string below
        ' reads Connection Timeout=15.
        If _TimeOut = 0 Then
            _TimeOut = 15
        End If

        _oOracleConnection.ConnectionString = "Data Source=" & _
            _DataSourceName & ";User ID=" & _
            _UserId & ";Password=" & _
            _UserPassword & ";Connection Timeout=" & _
            _TimeOut.ToString

        Try
            _oOracleConnection.Open()
            Open = True
        Catch SqlError As OracleException
            ' The message is stored before Close sets the connection to Nothing, so IsReady
            ' returns False after a failed Open.
            _ErrorMsg = SetErrorMsg(SqlError)
            Close()
            Open = False
        Catch Ex As Exception
            _ErrorMsg = Ex.Message
            Close()
            Open = False
        End Try

    End Function

    ''' <summary>
    ''' Fermeture de la connexion
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Close()
        'Pas tres propre .
        If _oOracleConnection IsNot Nothing Then
            ' Any exception while closing is swallowed; the field then stays set because the
            ' assignment below is skipped.
            Try
                If _oOracleConnection.State = ConnectionState.Open Then
                    _oOracleConnection.Close()
                    ' Each close of an open connection blocks the calling thread for one second.
                    System.Threading.Thread.Sleep(1000)
                End If

                _oOracleConnection = Nothing
            Catch

            End Try
        End If

        _TransactionStarted = False
    End Sub

    ''' <summary>
    ''' Retourne True si la connexion est active et prête
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsReady() As Boolean
        If _oOracleConnection Is Nothing Then
            Return False
        Else
            Return (_oOracleConnection.State = ConnectionState.Open)
        End If
    End Function

    ''' <summary>
    ''' Démarre une transaction Oracle
    ''' </summary>
    ''' <returns>True si la transaction a pu démarrer, sinon False</returns>
    ''' <remarks></remarks>
    Public Overrides Function BeginTransaction() As Boolean

        If _TransactionStarted Then
            _ErrorMsg = "Internal Error - Try to Start a Transaction Already Running"
            Return False
        End If

        Try
            ' Needs an opened connection: before Open the field is Nothing, the resulting
            ' exception is caught below and the method returns False.
            _oOracleTransaction = _oOracleConnection.BeginTransaction()
            _TransactionStarted = True
            BeginTransaction = True
        Catch SqlError As OracleException
            _ErrorMsg = SetErrorMsg(SqlError)
            BeginTransaction = False
        Catch Ex As Exception
            _ErrorMsg = Ex.Message
            BeginTransaction = False
        End Try

    End Function

    ''' <summary>
    ''' Valide une transaction Oracle
    ''' </summary>
    ''' <returns>True si la transaction a été valider, False en cas de problème</returns>
    ''' <remarks></remarks>
    Public Overrides Function Commit() As Boolean
        If Not _TransactionStarted Then
            _ErrorMsg = "Internal Error - Try to Commit a Transaction not Running"
            Return False
        End If

        Try
            _oOracleTransaction.Commit()
            _TransactionStarted = False
            Commit = True
        Catch SqlError As OracleException
            _ErrorMsg = SetErrorMsg(SqlError)
            ' On a failed commit a rollback is attempted; if that rollback throws, the exception
            ' leaves Commit and _TransactionStarted stays True.
            _oOracleTransaction.Rollback()
            _TransactionStarted = False
            Commit = False
        Catch Ex As Exception
            _ErrorMsg = Ex.Message
            _oOracleTransaction.Rollback()
            _TransactionStarted = False
            Commit = False
        End Try

    End Function

    ''' <summary>
    ''' Annule une transaction Oracle
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Rollback()
        ' Without a running transaction this does nothing and reports no error.
        If _TransactionStarted Then
            _oOracleTransaction.Rollback()
            _TransactionStarted = False
        End If
    End Sub

    ''' <summary>
    ''' Formatage du texte erreur Oracle
    ''' </summary>
    ''' <param name="e">erreur Oracle à formater</param>
    ''' <returns>Texte du message d'erreur</returns>
    ''' <remarks></remarks>
    Public Function SetErrorMsg(ByVal e As OracleException) As String
        Dim Msg As String

        Msg = e.Message & ControlChars.NewLine & _
            "Code    : " & e.ErrorCode

        ' Also records the code on the connection, even when a reader or command calls this for
        ' its own error.
        _ErrorCode = e.ErrorCode

        Return Msg

    End Function

    ''' <summary> Modifie la taille d'un parametre </summary>
    ''' <param name="p_OracleParam"></param>
    ''' <remarks></remarks>
    Public Sub Set_size_Parameter(ByRef p_OracleParam As OracleParameter)

        ' claOraCommand.AddParameter calls this, claOraReader.AddParameter does not, so reader
        ' parameters keep the provider default size. Other types are left unchanged.
        Select Case p_OracleParam.OracleDbType
            Case OracleDbType.NVarchar2
                p_OracleParam.Size = 256
            Case OracleDbType.NClob
                p_OracleParam.Size = 4000
            Case Else

        End Select
    End Sub

#End Region

End Class
