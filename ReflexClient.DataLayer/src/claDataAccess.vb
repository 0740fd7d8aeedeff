' Abstract base for data-access classes that ties an environment id to a data connection and
' builds an object provider over that same connection. Both constructors clear the result state
' first, then store the id and connection. Derived classes can write the protected result fields
' and reset them with f_Raz_Result, while callers read them through the read-only Result
' properties.
Imports CalreVo.Data

Public MustInherit Class claDataAccess : Inherits claDataRoot

#Region "Variables"

    Protected _Id_env As Integer
    Protected _oCnx As claDataConnection
    Protected _oDataObjectProvider As claDataObjectProvider

    Protected _Result_Id As Integer
    Protected _Result_Libelle As String
    Protected _Result_Count As Integer
    Protected _Result_Date As Date

#End Region

#Region "New"

    ''' <summary>
    ''' Takes the connection from the given database object, so the provider shares that object's
    ''' connection.
    ''' </summary>
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Base As claDataBase)
        f_Raz_Result()
        _Id_env = p_Id_env
        _oCnx = p_Base.Connection
        _oDataObjectProvider = New claDataObjectProvider(_oCnx)
    End Sub

    ''' <summary>
    ''' Uses the supplied connection directly for both the stored field and the provider.
    ''' </summary>
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Connexion As claDataConnection)
        f_Raz_Result()
        _Id_env = p_Id_env
        _oCnx = p_Connexion
        _oDataObjectProvider = New claDataObjectProvider(p_Connexion)
    End Sub

#End Region

#Region "Accesseurs"

    Public ReadOnly Property Result_Id() As Integer
        Get
            Return _Result_Id
        End Get
    End Property
    Public ReadOnly Property Result_Libelle() As String
        Get
            Return _Result_Libelle
        End Get
    End Property
    Public ReadOnly Property Result_Date() As Date
        Get
            Return _Result_Date
        End Get
    End Property
    Public ReadOnly Property Result_Count() As Integer
        Get
            Return _Result_Count
        End Get
    End Property

#End Region

#Region "Private Sub"

    ''' <summary>
    ''' Clears the base-class results first, then leaves zero, an empty string and Date.MinValue as
    ''' the "no result" values.
    ''' </summary>
    Protected Sub f_Raz_Result()
        MyBase.f_Raz_Result()
        _Result_Id = 0
        _Result_Libelle = ""
        _Result_Date = Date.MinValue
        _Result_Count = 0
    End Sub

#End Region

End Class
