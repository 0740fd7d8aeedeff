Imports Oracle.DataAccess.Client

''' <summary>
''' Classe de gestion des Commandes Oracle
''' </summary>
''' <remarks></remarks>
Public Class claOraCommand
    Inherits claDataCommand

#Region "Private Var"

    Private _oOracleCommand As OracleCommand

#End Region

#Region "Properties"

    Public Overrides Property CommandText() As String
        Get
            Return _oOracleCommand.CommandText
        End Get
        Set(ByVal Value As String)
            _oOracleCommand.CommandText = Value.Replace("@", ":")
        End Set
    End Property

#End Region


#Region "Functions"

    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="Connection">Objet connexion à utiliser avec la commande</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Connection As claOraConnection)
        MyBase.New(Connection)

        _oOracleCommand = New OracleCommand
        _oOracleCommand.Connection = Connection.OracleConnection
        _oOracleCommand.CommandTimeout = 900
        _oOracleCommand.BindByName = True
        _Connection = Connection
    End Sub

    ''' <summary>
    ''' Permet d'ajouter des parametres à la commande
    ''' </summary>
    ''' <param name="Name">Nom du parametre</param>
    ''' <param name="Column">Colonne de la table associée</param>
    ''' <param name="Type">Type de données</param>
    ''' <remarks></remarks>
    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim oParam As OracleParameter

        oParam = New OracleParameter

        oParam.ParameterName = Name.Trim.ToLower.Replace("@", "")
        oParam.OracleDbType = claOraConnection.OracleDataType(Type)
        oParam.SourceColumn = Column.Trim
        oParam.SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)

        ' Sizes are set here: 256 for NVarchar2, 4000 for NClob.
        CType(_Connection, claOraConnection).Set_size_Parameter(oParam)

        _oOracleCommand.Parameters.Add(oParam)

        _ValParameters.Add(Name.Trim.ToLower, "")

    End Sub

    ''' <summary>
    ''' Execute une commande et nous retourne la première information écrite
    ''' </summary>
    ''' <returns>True si la commande a pu s'executer, False en cas de problème</returns>
    ''' <remarks></remarks>
    Public Overrides Function ExecuteScalar() As Boolean
        Dim selParam As IDictionaryEnumerator

        _ErrorMsg = ""

        ' Reset before running, so a failure leaves Nothing and -1 rather than values from a
        ' previous run.
        _Result = Nothing
        _RowCount = -1

        'Association de la transaction si elle existe
        If _Connection.TransactionStarted Then
            ' The transaction is read at each execution, not at construction.
            _oOracleCommand.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            _oOracleCommand.Transaction = Nothing
        End If

        'Ajout des parametres de requete
        If _ValParameters.Count > 0 Then
            selParam = _ValParameters.GetEnumerator
            While selParam.MoveNext
                ' Lookup outside the Try: a key without a matching parameter throws to the caller.
                _oOracleCommand.Parameters.Item(selParam.Key.Replace("@", "")).value = selParam.Value
            End While
        End If

        'Execution de la requete
        Try
            ' Nothing when the query returns no row, DBNull when the first column is null.
            _Result = _oOracleCommand.ExecuteScalar

            ExecuteScalar = True
        Catch oEx As OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(oEx)
            ExecuteScalar = False
        Catch Ex As Exception
            _ErrorMsg = Ex.Message
            ExecuteScalar = False
        End Try

    End Function

    ''' <summary>
    ''' Execute une requete SQL
    ''' </summary>
    ''' <returns>True si la requete c'est bien passée, False en cas de problème</returns>
    ''' <remarks></remarks>
    Public Overrides Function ExecuteNonQuery() As Boolean
        Dim selParam As IDictionaryEnumerator
        Dim Key As String

        _ErrorMsg = ""

        _Result = Nothing
        _RowCount = -1
        'Association de la transaction si elle existe
        If _Connection.TransactionStarted Then
            _oOracleCommand.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            _oOracleCommand.Transaction = Nothing
        End If

        'Ajout des parametres de requete
        If _ValParameters.Count > 0 Then
            selParam = _ValParameters.GetEnumerator
            While selParam.MoveNext
                Key = selParam.Key.Replace("@", "")
                If TypeOf selParam.Value Is String AndAlso Not IsDBNull(selParam.Value) Then
                    ' An empty string is sent as a single space; other values, DBNull included, go
                    ' unchanged.
                    If selParam.Value.ToString.Length = 0 Then _oOracleCommand.Parameters.Item(Key).value = " " Else _oOracleCommand.Parameters.Item(Key).value = selParam.Value
                Else
                    _oOracleCommand.Parameters.Item(Key).value = selParam.Value
                End If


                Select Case CType(_Connection, claOraConnection).DataContext
                    Case eDataContext.DDBB
                        ' Xml context only: after the space substitution, each "€" in a string
                        ' value becomes Chr(199), which depends on the current ANSI code page.
                        If TypeOf _oOracleCommand.Parameters.Item(Key).value Is String AndAlso Not IsDBNull(_oOracleCommand.Parameters.Item(Key).value) Then _oOracleCommand.Parameters.Item(Key).value = _oOracleCommand.Parameters.Item(Key).value.ToString.Replace("€", Chr(199))
                End Select

            End While
        End If


        'Execution de la requete
        Try
            ' Affected row count; stays -1 if the statement fails.
            _RowCount = _oOracleCommand.ExecuteNonQuery

            ExecuteNonQuery = True
        Catch oEx As OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(oEx)
            ExecuteNonQuery = False
        Catch Ex As Exception
            _ErrorMsg = Ex.Message
            ExecuteNonQuery = False
        End Try

    End Function

#End Region

End Class
