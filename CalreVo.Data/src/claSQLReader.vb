' Runs a SqlCommand through claSQLConnection and exposes its SqlDataReader row by row. Setup
' mirrors claSQLCommand: the constructor binds to the connection, and AddParameter registers typed
' parameters whose values are copied in when ExecuteReader runs inside any open transaction. After
' a True result the caller loops on Read, and on NextResult for batches, fetches columns with the
' typed getters, then calls Close to release reader and command. Item, HasRows, Read, NextResult
' and the getters rely on sqlDR, which stays Nothing until ExecuteReader succeeds.
Option Explicit On

Imports System.Data.SqlClient

Public Class claSQLReader
    Inherits claDataReader

    'Classe per SQL che legge i risultati di un comando preparato

    '-------------------- ATTRIBUTES -------------------------
    Private sqlDR As SqlDataReader              'Campi risultanti
    Private sqlCM As New SqlCommand             'Oggetto comando

    '-------------------- PROPERTIES -------------------------
    Public Overrides Property CommandText() As String
        Get
            Return sqlCM.CommandText
        End Get
        Set(ByVal value As String)
            sqlCM.CommandText = value
        End Set
    End Property

    '-------------------- METHODS -------------------------
    Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            ' Returns the raw value, so a NULL comes back as DBNull.Value, unlike the typed
            ' getters below.
            Return sqlDR.Item(i)
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows() As Boolean
        Get
            Return sqlDR.HasRows
        End Get
    End Property

    Public Sub New(ByVal connection As claSQLConnection)
        'Imposta gli attributi base di Command

        sqlCM.Connection = connection.SQLConnection
        ' CommandTimeout is in seconds, allowing up to 15 minutes per query.
        _TimeOut = 900
        _Connection = connection
    End Sub

    Public Overrides Function ExecuteReader() As Boolean
        Dim selParam As IDictionaryEnumerator
        Dim sqlEx As SqlException
        Dim ex As Exception

        ' Only the error text is reset; a SqlConnection allows one open reader at a time unless
        ' MARS is enabled, so an earlier reader should be closed before running again.
        _ErrorMsg = ""

        ' SqlCommand requires the pending transaction to be assigned whenever the connection has
        ' one.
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
            ' The reader stays open on the connection until Close; on failure sqlDR keeps whatever
            ' it held before.
            sqlDR = sqlCM.ExecuteReader()
            ExecuteReader = True
        Catch sqlEx
            _ErrorMsg = CType(_Connection, claSQLConnection).SetErrorMsg(sqlEx)
            ExecuteReader = False
        Catch ex
            _ErrorMsg = ex.Message
            ExecuteReader = False
        End Try
    End Function

    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim l_Parameter As New SqlParameter

        l_Parameter.ParameterName = Name.Trim.ToLower
        l_Parameter.SqlDbType = claSQLConnection.SQLDataType(Type)
        l_Parameter.SourceColumn = Column
        l_Parameter.SourceVersion = CType(IIf(Original, DataRowVersion.Original, DataRowVersion.Current), DataRowVersion)
        sqlCM.Parameters.Add(l_Parameter)

        ' Registers the name with an empty-string value, copied onto the parameter at the next
        ' ExecuteReader unless replaced first.
        _ValParameters.Add(Name.Trim, "")
    End Sub

    Public Overrides Function Read() As Boolean
        ' Must be called once before the first row is available; returns False after the last row.
        Read = sqlDR.Read()
    End Function

    Public Overrides Function NextResult() As Boolean
        ' Moves to the next result set of a multi-statement batch, after which Read must be called
        ' again for its first row.
        NextResult = sqlDR.NextResult()
    End Function

    Public Overrides Sub Close()

        ' The Nothing check makes a second Close do nothing, and clearing sqlDR keeps that true.
        If Not sqlDR Is Nothing Then
            sqlCM.Dispose()
            sqlDR.Close()
            sqlDR = Nothing
        End If
    End Sub

    Public Overrides Function GetByte(ByVal i As Integer) As Byte
        ' Each typed getter returns the type's default when the index is past the last column or
        ' the value is DBNull; for example, with three columns GetByte(5) returns 0 without
        ' reading.
        GetByte = 0
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetByte = sqlDR.GetByte(i)
            End If
        End If
    End Function

    Public Overrides Function GetInt16(ByVal i As Integer) As Short
        GetInt16 = 0
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetInt16 = sqlDR.GetInt16(i)
            End If
        End If
    End Function

    Public Overrides Function GetInt32(ByVal i As Integer) As Integer
        GetInt32 = 0
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                ' No conversion is done, so the column must really be int; otherwise SqlDataReader
                ' throws InvalidCastException, which is not caught here.
                GetInt32 = sqlDR.GetInt32(i)
            End If
        End If
    End Function


    Public Overrides Function GetInt64(ByVal i As Integer) As Long
        GetInt64 = 0
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetInt64 = sqlDR.GetInt64(i)
            Else
                GetInt64 = 0
            End If
        End If
    End Function

    Public Overrides Function GetString(ByVal i As Integer) As String
        ' NULL and a stored empty string both come back as "".
        GetString = ""
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetString = sqlDR.GetString(i)
            Else
                GetString = ""
            End If
        End If

    End Function


    Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
        GetDecimal = 0
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetDecimal = sqlDR.GetDecimal(i)
            Else
                GetDecimal = 0
            End If
        End If

    End Function


    Public Overrides Function GetDateTime(ByVal i As Integer) As Date
        ' Nothing for Date is DateTime.MinValue, which here stands for NULL or an out-of-range
        ' index.
        GetDateTime = Nothing
        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetDateTime = sqlDR.GetDateTime(i)
            Else
                GetDateTime = Nothing
            End If
        End If
    End Function


    Public Overrides Function GetGuid(ByVal i As Integer) As System.Guid
        ' A NULL and a stored Guid.Empty give the same result.
        GetGuid = Guid.Empty

        If i < sqlDR.FieldCount Then
            If Not sqlDR.IsDBNull(i) Then
                GetGuid = sqlDR.GetGuid(i)
            Else
                GetGuid = Guid.Empty
            End If
        End If

    End Function

    Public Overrides Sub Cancel()
        ' The base class is cancelled first, then the running SqlCommand is asked to stop.
        MyBase.Cancel()
        If Not sqlCM Is Nothing Then
            sqlCM.Cancel()
        End If
    End Sub
End Class
