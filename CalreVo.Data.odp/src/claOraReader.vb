Imports Oracle.DataAccess.Client

''' <summary>
''' Gestion des lectures SQL via Oracle
''' </summary>
''' <remarks></remarks>
Public Class claOraReader
    Inherits claDataReader

#Region "Private Var"

    Private _oOracleDataReader As OracleDataReader
    Private _oOracleCommand As OracleCommand

#End Region

#Region "Properties"

    Public Overrides Property CommandText() As String
        Get
            Return _oOracleCommand.CommandText
        End Get
        Set(ByVal Value As String)
            ' Every "@" becomes ":", including any inside string literals, so "@id" placeholders
            ' reach Oracle as ":id". The getter returns the converted text.
            _oOracleCommand.CommandText = Value.Replace("@", ":")
        End Set
    End Property

    ''' <summary>
    ''' Raw value with no range or null handling, unlike the typed getters below.
    ''' </summary>
    Public Overrides Default ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return _oOracleDataReader(i)
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            ' Valid only after a successful ExecuteReader; before that the reader field is
            ' Nothing.
            Return _oOracleDataReader.HasRows
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Constructeur dynamique
    ''' </summary>
    ''' <param name="connection">objet connexion à utiliser pour lire les données</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal connection As claOraConnection)

        _oOracleCommand = New OracleCommand
        ' Takes the OracleConnection object present now; Open creates a new one each time, so a
        ' reader built before a later Open keeps the old object.
        _oOracleCommand.Connection = connection.OracleConnection
        ' 900 seconds, that is 15 minutes.
        _oOracleCommand.CommandTimeout = 900
        ' Binding by name lets parameters be added in any order relative to the placeholders.
        _oOracleCommand.BindByName = True
        _Connection = connection

    End Sub

    ''' <summary>
    ''' Execute la lecture
    ''' </summary>
    ''' <returns>True si la lecture s'est bien réalisée, False en cas de problème</returns>
    ''' <remarks></remarks>
    Public Overrides Function ExecuteReader() As Boolean
        Dim selParam As IDictionaryEnumerator

        _ErrorMsg = ""

        'Association de la transaction si elle existe
        If _Connection.TransactionStarted Then
            ' The transaction is read at each execution, so a reader created before
            ' BeginTransaction still joins it.
            _oOracleCommand.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            _oOracleCommand.Transaction = Nothing
        End If

        'Ajout des parametres de requete
        If _ValParameters.Count > 0 Then
            selParam = _ValParameters.GetEnumerator
            While selParam.MoveNext
                ' Each key, with "@" removed, must name a parameter added earlier; this lookup is
                ' outside the Try, so a missing name throws to the caller instead of returning
                ' False.
                _oOracleCommand.Parameters.Item(selParam.Key.Replace("@", "")).value = selParam.Value
            End While
        End If

        'Execution de la requete
        Try
            ' On success the reader stays open until Close is called.
            _oOracleDataReader = _oOracleCommand.ExecuteReader

            ExecuteReader = True
        Catch oEx As OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(oEx)
            ExecuteReader = False
        Catch Ex As Exception
            _ErrorMsg = Ex.Message
            ExecuteReader = False
        End Try

    End Function

    ''' <summary>
    ''' Ajout de parametres
    ''' </summary>
    ''' <param name="Name">Nom du parametre</param>
    ''' <param name="Column">Colonne pour le parametre</param>
    ''' <param name="Type">Type du parametre</param>
    ''' <remarks></remarks>
    Public Overrides Sub AddParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim oParam As OracleParameter

        oParam = New OracleParameter

        ' Example: " @Id " becomes "id".
        oParam.ParameterName = Name.Trim.ToLower.Replace("@", "")
        oParam.OracleDbType = claOraConnection.OracleDataType(Type)
        oParam.SourceColumn = Column.Trim
        oParam.SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)

        _oOracleCommand.Parameters.Add(oParam)

        ' The dictionary key keeps any "@", which ExecuteReader strips again; the value starts as
        ' an empty string.
        _ValParameters.Add(Name.Trim.ToLower, "")

    End Sub

    ''' <summary>
    ''' Lecture de la ligne suivante
    ''' </summary>
    ''' <returns>True si il reste des données à lire, False en fin de lecture</returns>
    ''' <remarks></remarks>
    Public Overrides Function Read() As Boolean
        Return _oOracleDataReader.Read
    End Function

    ''' <summary>
    ''' Passe a la recordset suivant
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function NextResult() As Boolean
        Return _oOracleDataReader.NextResult
    End Function

    ''' <summary>
    ''' Fermeture de la lecture
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Close()
        If _oOracleDataReader IsNot Nothing Then _oOracleDataReader.Close()
    End Sub

    ''' <summary>
    ''' Retourne True si la donnée est nulle
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne True si la donnée est nulle ou que la colonne n'existe pas</returns>
    ''' <remarks></remarks>
    Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
        ' An index past the last column counts as null; a negative index is not checked here.
        If i >= _oOracleDataReader.FieldCount Then Return True
        Return _oOracleDataReader.IsDBNull(i)
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type Boolean
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
        If i >= _oOracleDataReader.FieldCount Then Return False
        If _oOracleDataReader.IsDBNull(i) Then Return False
        ' The column must be numeric: 0 gives False, any other value True.
        Return Convert.ToBoolean(_oOracleDataReader.GetDecimal(i))
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type Byte
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetByte(ByVal i As Integer) As Byte
        If i >= _oOracleDataReader.FieldCount Then Return 0
        If _oOracleDataReader.IsDBNull(i) Then Return 0
        ' Convert rounds to the nearest integer, halves to even: 2.5 gives 2, 3.5 gives 4; 256
        ' throws OverflowException. GetInt16 to GetInt64 round the same way.
        Return Convert.ToByte(_oOracleDataReader.GetDecimal(i))
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type Int16
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetInt16(ByVal i As Integer) As Short
        If i >= _oOracleDataReader.FieldCount Then Return 0
        If _oOracleDataReader.IsDBNull(i) Then Return 0
        Return Convert.ToInt16(_oOracleDataReader.GetDecimal(i))
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type Int32
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetInt32(ByVal i As Integer) As Integer
        If i >= _oOracleDataReader.FieldCount Then Return 0
        If _oOracleDataReader.IsDBNull(i) Then Return 0
        Return Convert.ToInt32(_oOracleDataReader.GetDecimal(i))
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type Int64
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetInt64(ByVal i As Integer) As Long
        If i >= _oOracleDataReader.FieldCount Then Return 0
        If _oOracleDataReader.IsDBNull(i) Then Return 0
        Return Convert.ToInt64(_oOracleDataReader.GetDecimal(i))
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type String
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetString(ByVal i As Integer) As String
        If i >= _oOracleDataReader.FieldCount Then Return ""
        If _oOracleDataReader.IsDBNull(i) Then Return ""
        Return _oOracleDataReader.GetString(i)
    End Function

    ''' <summary>
    ''' Lecture d'une donnée de type Decimal
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
        If i >= _oOracleDataReader.FieldCount Then Return 0
        If _oOracleDataReader.IsDBNull(i) Then Return 0
        Return _oOracleDataReader.GetDecimal(i)
    End Function


    ''' <summary>
    ''' Lecture d'une donnée de type DateTime
    ''' </summary>
    ''' <param name="i">Numero de la colonne à lire</param>
    ''' <returns>Retourne le contenu de la colonne</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDateTime(ByVal i As Integer) As DateTime
        If i >= _oOracleDataReader.FieldCount Then Return Date.MinValue
        ' Date.MinValue stands for both a null value and a missing column.
        If _oOracleDataReader.IsDBNull(i) Then Return Date.MinValue
        Return _oOracleDataReader.GetDateTime(i)
    End Function

#End Region

End Class
