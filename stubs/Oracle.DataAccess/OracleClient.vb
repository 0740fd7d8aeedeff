' Stand-in for Oracle.DataAccess.Client (ODP.NET), which no registry serves: only the members that
' CalreVo.Data.odp (claOra*) calls. No Oracle client or server exists here, so Open fails the way a
' real client fails when no listener answers (ORA-12541), and every operation that needs an open
' connection throws the client's "Connection must be open" error.
Namespace Client

    ''' <summary>
    ''' Only six of ODP.NET's OracleDbType members exist here; code naming any other type, such as
    ''' Varchar2, does not compile against this stub.
    ''' </summary>
    Public Enum OracleDbType
        Blob
        [Date]
        [Decimal]
        IntervalDS
        NClob
        NVarchar2
    End Enum

    Public Class OracleException
        Inherits System.Data.Common.DbException

        Private ReadOnly _Number As Integer

        Friend Sub New(ByVal p_Number As Integer, ByVal p_Message As String)
            MyBase.New("ORA-" & p_Number.ToString("00000") & ": " & p_Message, p_Number)
            _Number = p_Number
        End Sub

        Public ReadOnly Property Number As Integer
            Get
                Return _Number
            End Get
        End Property
    End Class

    Public Class OracleConnection
        Private _State As ConnectionState = ConnectionState.Closed

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                Return _State
            End Get
        End Property

        Public Sub Open()
            ' No Oracle listener can be reached from this machine.
            _State = ConnectionState.Closed
            Throw New OracleException(12541, "TNS:no listener")
        End Sub

        Public Sub Close()
            _State = ConnectionState.Closed
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            CheckOpen(Me)
            Return New OracleTransaction(Me)
        End Function

        Friend Shared Sub CheckOpen(ByVal p_Connection As OracleConnection)
            If p_Connection Is Nothing OrElse p_Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("Connection must be open for this operation")
            End If
        End Sub
    End Class

    Public Class OracleTransaction
        Private ReadOnly _Connection As OracleConnection

        Friend Sub New(ByVal p_Connection As OracleConnection)
            _Connection = p_Connection
        End Sub

        Public Sub Commit()
            OracleConnection.CheckOpen(_Connection)
        End Sub

        Public Sub Rollback()
            OracleConnection.CheckOpen(_Connection)
        End Sub
    End Class

    Public Class OracleParameter
        Public Property ParameterName As String = ""
        Public Property OracleDbType As OracleDbType
        Public Property SourceColumn As String = ""
        Public Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Property Size As Integer
        Public Property Value As Object
    End Class

    Public Class OracleParameterCollection
        Private ReadOnly _Items As New List(Of OracleParameter)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal p_Index As Integer) As OracleParameter
            Get
                Return _Items(p_Index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal p_Name As String) As OracleParameter
            Get
                For Each l_Parameter In _Items
                    If String.Equals(l_Parameter.ParameterName, p_Name, StringComparison.OrdinalIgnoreCase) Then Return l_Parameter
                Next
                Throw New IndexOutOfRangeException("Parameter " & p_Name & " not found")
            End Get
        End Property

        ''' <summary>
        ''' Only Add(OracleParameter) exists; ODP.NET's Add overloads that take a name and a type
        ''' are absent here.
        ''' </summary>
        Public Function Add(ByVal p_Parameter As OracleParameter) As OracleParameter
            _Items.Add(p_Parameter)
            Return p_Parameter
        End Function
    End Class

    Public Class OracleCommand
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        Public Property CommandText As String = ""
        Public Property CommandTimeout As Integer
        Public Property BindByName As Boolean
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Function ExecuteScalar() As Object
            OracleConnection.CheckOpen(Connection)
            Return Nothing
        End Function

        Public Function ExecuteNonQuery() As Integer
            OracleConnection.CheckOpen(Connection)
            Return 0
        End Function

        Public Function ExecuteReader() As OracleDataReader
            OracleConnection.CheckOpen(Connection)
            Return New OracleDataReader(New DataTable().CreateDataReader())
        End Function
    End Class

    Public Class OracleDataReader
        Private ReadOnly _Reader As IDataReader

        Friend Sub New(ByVal p_Reader As IDataReader)
            _Reader = p_Reader
        End Sub

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return _Reader(i)
            End Get
        End Property

        Public ReadOnly Property HasRows As Boolean
            Get
                ' The cast holds because ExecuteReader always wraps a DataTableReader.
                Return CType(_Reader, DataTableReader).HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return _Reader.FieldCount
            End Get
        End Property

        Public Function Read() As Boolean
            Return _Reader.Read()
        End Function

        Public Function NextResult() As Boolean
            Return _Reader.NextResult()
        End Function

        Public Sub Close()
            _Reader.Close()
        End Sub

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return _Reader.IsDBNull(i)
        End Function

        Public Function GetDecimal(ByVal i As Integer) As Decimal
            Return _Reader.GetDecimal(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return _Reader.GetString(i)
        End Function

        Public Function GetDateTime(ByVal i As Integer) As DateTime
            Return _Reader.GetDateTime(i)
        End Function
    End Class

    Public Class OracleDataAdapter
        Public Property SelectCommand As OracleCommand
        Public Property InsertCommand As OracleCommand
        Public Property UpdateCommand As OracleCommand
        Public Property DeleteCommand As OracleCommand
        Public ReadOnly Property TableMappings As New System.Data.Common.DataTableMappingCollection

        Public Function Fill(ByVal p_DataSet As DataSet) As Integer
            OracleConnection.CheckOpen(SelectCommand.Connection)
            Return 0
        End Function

        Public Function FillSchema(ByVal p_DataSet As DataSet, ByVal p_SchemaType As SchemaType, ByVal p_SrcTable As String) As DataTable()
            OracleConnection.CheckOpen(SelectCommand.Connection)
            Return New DataTable() {}
        End Function

        Public Function FillSchema(ByVal p_DataTable As DataTable, ByVal p_SchemaType As SchemaType) As DataTable
            OracleConnection.CheckOpen(SelectCommand.Connection)
            Return p_DataTable
        End Function

        ' Like any adapter, a dataset without changes is not sent.
        Public Function Update(ByVal p_DataSet As DataSet) As Integer
            If Not p_DataSet.HasChanges() Then Return 0
            OracleConnection.CheckOpen(UpdateCommand.Connection)
            Return 0
        End Function
    End Class

End Namespace
