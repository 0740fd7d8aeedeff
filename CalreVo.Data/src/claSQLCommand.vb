' Wraps a SqlCommand so that callers run SQL through claSQLConnection and get True or False back
' instead of exceptions. The constructor binds the command to the connection's SqlConnection.
' AddParameter declares typed parameters and registers each name in _ValParameters. At the start
' of every run, the execute methods copy those values onto the matching SqlParameters, enlist any
' open transaction and apply the timeout. The outcome is left in _Result, _RowCount and _ErrorMsg.
Option Explicit On
Imports System.Data.SqlClient


Public Class claSQLCommand
    Inherits claDataCommand

    'Classe per SQL che legge i risultati di un comando preparato

    '-------------------- ATTRIBUTES -------------------------
    Private sqlCM As New SqlCommand             'Oggetto comando

    Public Sub New(ByVal Connection As claSQLConnection)
        MyBase.New(Connection)
        'Imposta gli attributi base di Command
        sqlCM.Connection = Connection.SQLConnection
        ' CommandTimeout is in seconds, so a command may run up to 15 minutes before the client
        ' gives up.
        _TimeOut = 900
        _Connection = Connection
    End Sub

    '-------------------- PROPERTIES -------------------------
    Public Overrides Property CommandText() As String
        Get
            Return sqlCM.CommandText
        End Get
        Set(ByVal value As String)
            sqlCM.CommandText = value
        End Set
    End Property

    Public Overrides Function ExecuteScalar() As Boolean

        Dim selParam As IDictionaryEnumerator
        Dim sqlEx As SqlException
        Dim ex As Exception

        ' Reset before every run, so a failed call never shows values from an earlier one;
        ' _RowCount stays -1 unless a non-query succeeds.
        _ErrorMsg = ""
        _Result = Nothing
        _RowCount = -1

        ' SqlCommand refuses to run on a connection with a pending local transaction unless that
        ' transaction is assigned to it, so it is re-read on each call; clearing it otherwise
        ' drops one left from an earlier call.
        If _Connection.TransactionStarted Then
            sqlCM.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
        Else
            sqlCM.Transaction = Nothing
        End If

        sqlCM.CommandTimeout = _TimeOut

        'Assegna i valori dei parametri
        If _ValParameters.Count > 0 Then
            ' Each key is looked up by name in the command's parameter collection, so it must have
            ' been declared through AddParameter.
            selParam = _ValParameters.GetEnumerator
            While selParam.MoveNext
                sqlCM.Parameters(selParam.Key).Value = selParam.Value
            End While
        End If


        ' A SqlException is turned into text by the connection's SetErrorMsg, and any other
        ' exception keeps its own message; neither is rethrown, so callers must check the Boolean
        ' result.
        Try
            _Result = sqlCM.ExecuteScalar()
            ExecuteScalar = True
        Catch sqlEx
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(sqlEx)
            ExecuteScalar = False
        Catch ex
            _ErrorMsg = ex.Message
            ExecuteScalar = False
        End Try

    End Function

    Public Overrides Function ExecuteNonQuery() As Boolean

        Dim selParam As IDictionaryEnumerator

        _ErrorMsg = ""
        _Result = Nothing
        _RowCount = -1

        If _Connection.TransactionStarted Then
            sqlCM.Transaction = CType(_Connection, claSQLConnection).SQLTransaction
        Else
            sqlCM.Transaction = Nothing
        End If

        sqlCM.CommandTimeout = _TimeOut

        'Assegna i valori dei parametri
        If _ValParameters.Count > 0 Then
            selParam = _ValParameters.GetEnumerator
            While selParam.MoveNext
                sqlCM.Parameters(selParam.Key).Value = selParam.Value
            End While
        End If

        Try
            ' Receives the rows affected by INSERT, UPDATE or DELETE; for other statements ADO.NET
            ' reports -1.
            _RowCount = sqlCM.ExecuteNonQuery()
            ExecuteNonQuery = True
        Catch sqlEx As SqlException
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(sqlEx)
            ExecuteNonQuery = False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            ExecuteNonQuery = False
        End Try

    End Function

    ''' <summary>
    ''' Column and Original fill SourceColumn and SourceVersion, which data adapters use to take the
    ''' value from a DataRow; for example, Original = True reads the row's pre-edit value.
    ''' </summary>
    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim l_Parameter As New SqlParameter

        l_Parameter.ParameterName = Name.Trim.ToLower
        l_Parameter.SqlDbType = claSQLConnection.SQLDataType(Type)
        l_Parameter.SourceColumn = Column
        ' IIf returns Object, hence the CType back to DataRowVersion.
        l_Parameter.SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        sqlCM.Parameters.Add(l_Parameter)

        ' The value slot starts as an empty string and is copied onto the parameter at the next
        ' execution unless replaced first.
        _ValParameters.Add(Name.Trim, "")
    End Sub

    Public Overrides Sub Cancel()
        ' The base class is cancelled first, then the running SqlCommand is asked to stop.
        MyBase.Cancel()
        If Not sqlCM Is Nothing Then
            sqlCM.Cancel()
        End If
    End Sub

End Class
