' Base class that keeps the last error message and request text of a data object. Its helpers
' clear that state, record a formatted error, or record the error and throw it.
Imports ReflexClient.Common

Public MustInherit Class claDataRoot

#Region "Déclarations"

  ''' <summary>Schéma des tables de la base d'environnement, à placer devant leur nom dans les requêtes.</summary>
  Public Const glsch_dbo_env_base As String = "dbo."

  Protected _ErrorMsg As String
  Protected _LastRequest As String

#End Region

#Region "Constructeur"


#End Region

#Region "Propriétés"

  Public ReadOnly Property ErrorMsg() As String
    Get
      Return Me._ErrorMsg
    End Get
  End Property

  Public ReadOnly Property LastRequest() As String
    Get
      Return Me._LastRequest
    End Get
  End Property

#End Region

#Region "Fonctions publics"


#End Region

#Region "Fonctions prives"

  Protected Sub f_Throw_Error(ByVal p_ErrorMsg As String, ByVal p_Request As String, ByVal p_Action As String, ByVal p_Key As String)

    Call f_Catch_Error(p_ErrorMsg, p_Request, p_Action, p_Key)

    ' The error is recorded before the throw, so ErrorMsg and LastRequest remain readable after
    ' the exception is caught; the exception message equals ErrorMsg.
    Throw New Exception(Me._ErrorMsg, Nothing)

  End Sub

  Protected Sub f_Catch_Error(ByVal p_ErrorMsg As String, ByVal p_Request As String, ByVal p_Step As String, ByVal p_Key As String)

    ' Example: step ReadKey, key foo, an empty request and error X give "<type> > ReadKey : Clé :
    ' foo", a newline, then "X". The type shown is the runtime subclass.
    Me._ErrorMsg = Me.GetType.ToString & " > " & p_Step & " : "

    Me._LastRequest = p_Request

    If String.IsNullOrEmpty(p_Key) = False Then
      Me._ErrorMsg &= "Clé : " & p_Key
    End If

    If String.IsNullOrEmpty(Me._LastRequest) = False Then
      Me._ErrorMsg &= System.Environment.NewLine & "Requete : " & Me._LastRequest
    End If

    Me._ErrorMsg = Me._ErrorMsg & System.Environment.NewLine & p_ErrorMsg

  End Sub

  Protected Sub f_Raz_Result()
    Me._ErrorMsg = ""

    Me._LastRequest = ""
  End Sub

#End Region

End Class
