''' <summary>
''' Builds a sorted catalogue of the databases on a SQL Server connection. Each constructor gets a
''' connection, reads the server's Databases schema collection and turns every row into a
''' claBaseSQLSERVER stored under a claKeyBaseSQLSERVER. The keys sort by the text before the first
''' digit run and then by that number. SQL and other errors during connection or parsing are caught
''' without being rethrown, so a failure leaves the catalogue empty or partly filled rather than
''' raising an error.
''' </summary>
Public Class claCollectionBasesSQLSERVER

    Private _SortedList As Generic.SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)
    Private _strNom As String
    Private _strPassword As String
    Private _Instance As claInstanceSQLSERVER
    Private _SQLDBConnection As SqlClient.SqlConnection
    Private _RadicalBase As String

    ''' <summary>
    ''' Uses no explicit login, so Strconnexion falls back to the credentials in the application
    ''' settings.
    ''' </summary>
    Sub New(ByVal p_instanceServeur As claInstanceSQLSERVER, ByVal p_RadicalNomBases As String)
        _RadicalBase = p_RadicalNomBases
        _Instance = p_instanceServeur
        _SQLDBConnection = Nothing
        _SortedList = New Generic.SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)

        ' The connection is opened only for the schema read and closed right after; an error from
        ' Open skips the parse and leaves the list empty.
        Try
            _SQLDBConnection = New SqlClient.SqlConnection(Strconnexion)
            _SQLDBConnection.Open()
            ParsesBasesSQLSERVERSansUsers()
            _SQLDBConnection.Close()
        Catch ex As SqlClient.SqlException
            Dim ErrorCode As Integer = ex.ErrorCode
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the first constructor, but the given login and password are used unless the
    ''' login is empty.
    ''' </summary>
    Sub New(ByVal p_instanceServeur As claInstanceSQLSERVER, ByVal p_strExtension As String, _
                             ByVal p_strNom As String, ByVal p_strPwd As String) 'Connection SQLSERVER

        _RadicalBase = p_strExtension
        _Instance = p_instanceServeur
        _SQLDBConnection = Nothing
        _SortedList = New Generic.SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)
        _strNom = p_strNom
        _strPassword = p_strPwd

        Try
            _SQLDBConnection = New SqlClient.SqlConnection(Strconnexion)
            _SQLDBConnection.Open()
            ParsesBasesSQLSERVERSansUsers()
            _SQLDBConnection.Close()
        Catch ex As SqlClient.SqlException
            Dim ErrorCode As Integer = ex.ErrorCode
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Reuses the caller's connection, which must already be open for GetSchema; it is neither
    ''' opened nor closed here, so the caller keeps ownership of it.
    ''' </summary>
    Sub New(ByVal p_SQLConnection As claSQLConnection, ByVal p_strExtension As String)
        _RadicalBase = p_strExtension
        _Instance = Nothing
        _SQLDBConnection = p_SQLConnection.SQLConnection
        _SortedList = New Generic.SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)

        ParsesBasesSQLSERVERSansUsers()

    End Sub

    ''' <summary>
    ''' Returns a new list on every call, in the sorted key order; adding to or removing from it
    ''' does not change the catalogue, but its items are the same base objects.
    ''' </summary>
    ReadOnly Property ListeBases As Generic.List(Of claBaseSQLSERVER)
        Get
            Dim l_Liste As New Generic.List(Of claBaseSQLSERVER)
            For Each Base In _SortedList.Values
                l_Liste.Add(Base)
            Next
            Return l_Liste
        End Get
    End Property

    ' 02 - Parse des bases de données accessibles
    Private Sub ParsesBasesSQLSERVERSansUsers()

        Try
            ' GetSchema runs before Clear, so a failed read leaves the list from any earlier parse
            ' in place.
            Dim dtbBDD As DataTable = _SQLDBConnection.GetSchema(SqlClient.SqlClientMetaDataCollectionNames.Databases)
            _SortedList.Clear()
            ParsesBases(dtbBDD)
            Exit Sub

        Catch ex As SqlClient.SqlException
            Dim ErrorCode As Integer = ex.ErrorCode
        Catch ex As Exception

        End Try
    End Sub

    <System.Runtime.InteropServices.ComVisible(False)> _
    Private ReadOnly Property Strconnexion() As String
        Get
            ' An unset _strNom is Nothing, which VB treats as equal to String.Empty, so the first
            ' constructor also takes this branch.
            If _strNom = String.Empty Then
                _strNom = My.MySettings.Default.DatabaseListUserId
                _strPassword = My.MySettings.Default.DatabaseListPassword
            End If
            ' Connects to master so the login needs no access to any particular user database to
            ' list the others.
            Return ("Data Source=" & _Instance.Serveur_Instance & ";Initial Catalog=master;Persist Security Info=True;User ID=" & _strNom & ";Password=" & _strPassword & ";")
        End Get
    End Property

    Private Sub ParsesBases(ByVal p_dtb As DataTable)
        Dim CleParse As String = String.Empty
        ' The radical is used as a regular expression pattern wrapped in one capture group, so
        ' regex metacharacters in it keep their regex meaning.
        CleParse = String.Concat("(", _RadicalBase, ")")
        Dim R_Numero As New System.Text.RegularExpressions.Regex(CleParse)
        For Each ligne As DataRow In p_dtb.Rows
            Dim Base As claBaseSQLSERVER
            Dim KeyBase As claKeyBaseSQLSERVER
            Dim mNum As System.Text.RegularExpressions.Match = R_Numero.Match(ligne("DATABASE_NAME"))
            If mNum.Groups.Count > 1 Then
                Base = New claBaseSQLSERVER(ligne("DATABASE_NAME"))
                ' The captured text is converted implicitly to Integer; text that is not numeric
                ' raises an error that ends the parse in the caller's catch.
                Base.Numero_Base = mNum.Groups(1).Value
                KeyBase = New claKeyBaseSQLSERVER(ligne("DATABASE_NAME"))
                ' Id is the number of entries before insertion, so the entries get 0, 1, 2... in
                ' schema row order, not in sorted order.
                Base.Id = _SortedList.Count
                ' A key that compares equal to an existing one makes Add throw; the caller's catch
                ' then stops the parse, keeping the entries added so far.
                _SortedList.Add(KeyBase, Base)
            End If


        Next
    End Sub

End Class

''' <summary>
''' Holds one database's name, number, id and description; the number is 0 unless it is set or
''' parsed from the name.
''' </summary>
Public Class claBaseSQLSERVER
    Private _numId As Integer = 0
    Private _strNom As String
    Private _numeroBase As Integer
    Private _Description As String

    Sub New()
        _strNom = String.Empty
        _numeroBase = 0
        _Description = String.Empty
    End Sub

    Sub New(ByVal p_NomBase As String)
        Me.New()
        _strNom = p_NomBase
    End Sub

    Sub New(ByVal p_NomBase As String, ByVal p_Id As Integer)
        Me.New()
        _strNom = p_NomBase
        _numId = p_Id
    End Sub
    ''' <summary>
    ''' Takes the number from the text after the radical, for example "Compta12" with radical
    ''' "Compta" gives 12; a name that does not start with the radical, or is not longer than it, or
    ''' has a non-numeric suffix keeps 0.
    ''' </summary>
    Sub New(ByVal p_NomBase As String, ByVal p_RadicalNomBases As String)
        Me.New()
        _strNom = p_NomBase
        If p_NomBase.Length > p_RadicalNomBases.Length Then
            If p_NomBase.StartsWith(p_RadicalNomBases) Then
                If Not Integer.TryParse(p_NomBase.Substring(p_RadicalNomBases.Length), _numeroBase) Then
                    _numeroBase = 0
                End If
            End If
        End If
    End Sub

    Public Property Nom_Base() As String
        Get
            Return _strNom
        End Get
        Set(ByVal Value As String)
            _strNom = Value
        End Set
    End Property
    Public Property Id() As Integer
        Get
            Return _numId
        End Get
        Set(ByVal Value As Integer)
            _numId = Value
        End Set
    End Property
    Public Property Numero_Base() As Integer
        Get
            Return _numeroBase
        End Get
        Set(ByVal Value As Integer)
            _numeroBase = Value
        End Set
    End Property
    Public Property Description_Base() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    ''' <summary>
    ''' Pads the number to two characters with spaces, so 5 with description "Paie" gives "( 5)Paie"
    ''' and 123 gives "(123)Paie".
    ''' </summary>
    Public ReadOnly Property Numero_Description_Base() As String
        Get
            Return "(" & _numeroBase.ToString.PadLeft(2, CType(" ", Char)) & ")" & _Description
        End Get
    End Property


End Class

''' <summary>
''' Sort key for the catalogue; only the name is set by the constructor, and the number field is
''' filled as a side effect of CompareTo.
''' </summary>
Public Class claKeyBaseSQLSERVER
    Implements IComparable
    Public _strNomBase As String
    Public _strNumeroBase As Integer

    Sub New(ByVal p_Nom As String)
        _strNomBase = p_Nom
    End Sub

    ''' <summary>
    ''' Compares the text before each name's first digit run and, if it is equal, compares the two
    ''' digit runs as integers. For example, "base3" sorts before "base12" because the prefixes
    ''' match and 3 &lt; 12. A digit run longer than Integer can hold raises an overflow error.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim Cle As claKeyBaseSQLSERVER = TryCast(obj, claKeyBaseSQLSERVER)
        If Not Cle Is Nothing Then
            Dim objCle As claKeyBaseSQLSERVER = CType(obj, claKeyBaseSQLSERVER)
            Dim R_Numero As New System.Text.RegularExpressions.Regex("([0-9]+)")
            Dim mNum As System.Text.RegularExpressions.Match = R_Numero.Match(_strNomBase)
            Dim ObjmNum As System.Text.RegularExpressions.Match = R_Numero.Match(objCle._strNomBase)

            If mNum.Groups.Count > 1 And ObjmNum.Groups.Count > 1 Then
                Dim NumBase As Integer = CType(mNum.Groups(1).Value.ToString(), Integer)
                Dim NumCompare As Integer = NumBase.CompareTo(CType(ObjmNum.Groups(1).Value.ToString(), Integer))
                ' This overwrites the key's own number on every comparison it takes part in as the
                ' left operand.
                _strNumeroBase = CInt(mNum.Groups(1).Value.ToString())

                ' Captures(0).Index is where the first digit run starts, so Left keeps only the
                ' text in front of it; the comparison is culture-sensitive string comparison.
                Dim UnCompare As Integer = Left(_strNomBase, mNum.Captures(0).Index).CompareTo(Left(objCle._strNomBase, ObjmNum.Captures(0).Index))
                If UnCompare = 0 Then
                    Return NumCompare
                Else
                    Return UnCompare
                End If

            Else

                ' Returned whenever either name has no digits, so such keys never compare equal
                ' and never collide in the sorted list.
                Return 1
            End If
        End If
        ' Reached for Nothing or any object that is not a key.
        Throw New ArgumentException("Object is not a Key")

    End Function
End Class
