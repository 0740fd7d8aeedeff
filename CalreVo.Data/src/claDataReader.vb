''' <summary>
''' Base reader whose members return False, Nothing, an empty string or the default of their return
''' type, so by itself it never yields rows or values. Derived classes override execution, row
''' stepping, typed getters by column index and cleanup. Parameter values are kept in a hashtable
''' exactly as in the command class. It has no result or row-count state, only a timeout and an
''' error message that nothing here changes.
''' </summary>
Public Class claDataReader

    Protected _ValParameters As New Hashtable()
    Protected _BagParameters As New Hashtable()
    Protected _Connection As claDataConnection
    Protected _TimeOut As Integer = 0
    Protected _ErrorMsg As String = ""

    Public Property TimeOut As Integer
        Get
            Return _TimeOut
        End Get
        Set(ByVal value As Integer)
            _TimeOut = value
        End Set
    End Property

    Public Overridable Property CommandText As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            ' NONEED TO IMPLEMENT
        End Set
    End Property

    ''' <summary>
    ''' Overridable, unlike the command's version; the base stores values in _ValParameters,
    ''' returning Nothing for a missing key.
    ''' </summary>
    Public Overridable Property Parameters(ByVal Key As Object) As Object
        Get
            Return _ValParameters.Item(Key)
        End Get
        Set(ByVal value As Object)
            _ValParameters.Item(Key) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for every index, including out-of-range ones.
    ''' </summary>
    Public Overridable ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property HasRows As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType,
                                        Optional ByVal Original As Boolean = False)
        ' NONEED TO IMPLEMENT
    End Sub

    ''' <summary>
    ''' Returning False means a loop such as While Read() ends at once on the base class.
    ''' </summary>
    Public Overridable Function Read() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Also False, so there is never a further result set in the base.
    ''' </summary>
    Public Overridable Function NextResult() As Boolean
        Return False
    End Function

    Public Overridable Function ExecuteReader() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Close and Cancel do nothing here, so calling them on the base has no effect.
    ''' </summary>
    Public Overridable Sub Close()
        ' NONEED TO IMPLEMENT
    End Sub

    Public Overridable Sub Cancel()
        ' NONEED TO IMPLEMENT
    End Sub

    ''' <summary>
    ''' An empty function body returns the type's default, so this gives False, and the integer
    ''' getters below give 0.
    ''' </summary>
    Public Overridable Function IsDBNull(ByVal i As Integer) As Boolean

    End Function

    Public Overridable Function GetByte(ByVal i As Integer) As Byte

    End Function

    Public Overridable Function GetInt16(ByVal i As Integer) As Int16

    End Function

    Public Overridable Function GetInt32(ByVal i As Integer) As Int32

    End Function

    Public Overridable Function GetInt64(ByVal i As Integer) As Int64

    End Function

    ''' <summary>
    ''' Returns String.Empty rather than Nothing.
    ''' </summary>
    Public Overridable Function GetString(ByVal i As Integer) As String
        Return String.Empty
    End Function

    Public Overridable Function GetBoolean(ByVal i As Integer) As Boolean

    End Function

    Public Overridable Function GetDecimal(ByVal i As Integer) As Decimal
        ' Nothing converted to Decimal is 0D, and in GetDateTime it becomes DateTime.MinValue.
        Return Nothing
    End Function

    Public Overridable Function GetDateTime(ByVal i As Integer) As DateTime
        Return Nothing
    End Function

    ''' <summary>
    ''' The empty body yields Guid.Empty, and GetBoolean above yields False.
    ''' </summary>
    Public Overridable Function GetGuid(ByVal i As Integer) As Guid

    End Function

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property

End Class
