''' <summary>
''' Base command whose execute, cancel and parameter-registration members do nothing or return False
''' until a derived class overrides them. It keeps parameter values in a hashtable, a timeout, and
''' result state (result object, row count, error message) that nothing here changes after
''' initialization. NotFound is computed from the stored result. The two-argument AddParameter
''' builds a name from the symbol set in the constructor plus the column and forwards to the
''' overridable four-argument overload.
''' </summary>
Public Class claDataCommand

    Protected _ValParameters As New Hashtable()
    Protected _BagParameters As New Hashtable()
    Protected _ParamSymbol As Char
    Protected _Connection As claDataConnection
    Protected _TimeOut As Integer = 0
    Protected _Result As Object
    ''' <summary>
    ''' Starts at -1 and is never assigned here, so RowCount reads -1 unless a derived class sets
    ''' it.
    ''' </summary>
    Protected _RowCount As Integer = -1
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
            ' The getter always returns "" and the setter discards the value, so CommandText is
            ' lost unless overridden.
            Return ""
        End Get
        Set(ByVal value As String)
            ' NONEED TO IMPLEMENT
        End Set
    End Property

    ''' <summary>
    ''' Unlike the reader's, this one is not Overridable. Values go straight into
    ''' _ValParameters, keyed by any object.
    ''' </summary>
    Public Property Parameters(ByVal Key As Object) As Object
        Get
            ' Hashtable returns Nothing for a missing key instead of throwing, and assigning an
            ' existing key replaces its value.
            Return _ValParameters.Item(Key)
        End Get
        Set(ByVal value As Object)
            _ValParameters.Item(Key) = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
    End Property

    Public ReadOnly Property Result() As Object
        Get
            Return _Result
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return _RowCount
        End Get
    End Property

    Public ReadOnly Property NotFound As Boolean
        Get
            ' Because _Result is never set in this class, NotFound stays True unless a derived
            ' class stores a result.
            Return (_Result Is Nothing)
        End Get
    End Property

    Public Sub New(ByVal Connection As claDataConnection)
        ' This prefix feeds the two-argument AddParameter, so column "Id" becomes parameter "@Id".
        _ParamSymbol = "@"c
    End Sub

    Public Overridable Function ExecuteScalar() As Boolean
        ' Runs nothing and reports failure; derived classes must override to execute.
        Return False
    End Function

    Public Overridable Function ExecuteNonQuery() As Boolean
        Return False
    End Function

    Public Overridable Sub Cancel()
        ' NONEED TO IMPLEMENT()
    End Sub

    Public Overridable Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType,
                                        Optional ByVal Original As Boolean = False)
        ' NONEED TO IMPLEMENT()
    End Sub

    Public Sub AddParameter(ByVal Column As String, ByVal Type As eDataType,
                            Optional ByVal Original As Boolean = False)
        ' For example, AddParameter("Name", t) calls the overload with "@Name" and "Name"; since
        ' the base overload is empty, nothing is recorded unless it is overridden.
        AddParameter(_ParamSymbol & Column, Column, Type, Original)
    End Sub

End Class
