Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Verrou d'accès CRM posé dans la base client locale (table des locks de la base) : un seul poste
''' ou programme travaille sur la base à la fois.
''' </summary>
Public Class claAppLockLocal
    Inherits claAppRoot

    Private _oData As claDataLock
    Private _Lock_Local_Acces_CRM_Pose As Boolean = False

    Public Sub New(ByVal p_oBag As claBag, ByVal p_Base As claDataBase)
        MyBase.New(p_oBag)
        _oData = New claDataLock(_Id_env, p_Base)
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oBaseCliente As ClaAppLayer)
        Me.New(p_oBag, p_oBaseCliente.DataBaseClient)
    End Sub

    ''' <summary>Le verrou d'accès CRM a été posé par cette instance.</summary>
    Public ReadOnly Property Lock_Local_Acces_CRM_Pose As Boolean
        Get
            Return _Lock_Local_Acces_CRM_Pose
        End Get
    End Property

    ''' <summary>Poser le verrou d'accès CRM ; faux s'il est déjà posé ailleurs (ErrorMsg dit par qui).</summary>
    Public Function Poser_Lock_Acces_CRM_Local() As Boolean
        f_Raz_indicateurs()

        Dim l_Application As claDataLock.eApplicationLock = If(_oBag.GlobalInfo.ModeBatch, claDataLock.eApplicationLock.ReflexClient_Batch, claDataLock.eApplicationLock.ReflexClient)

        Select Case _oData.Creation_Lock_Local(claDataLock.eTypeLock.ACCES_CRM, l_Application, CShort(_Id_user))
            Case 1
                _Lock_Local_Acces_CRM_Pose = True
                Return True
            Case 0
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Lock_Acces_CRM_Pose", "La base est déjà utilisée.") & vbCrLf & Get_Info_Lock_Acces_CRM_Local()
                Return False
            Case Else
                _ErrorMsg = _oData.ErrorMsg
                Return False
        End Select
    End Function

    ''' <summary>Lire le verrou d'accès CRM ; vrai s'il est posé.</summary>
    Public Function Read_Lock_Acces_CRM_Local() As Boolean
        f_Raz_indicateurs()
        Dim l_Lock As Boolean = _oData.Lecture_Lock_Local(claDataLock.eTypeLock.ACCES_CRM)
        If Not l_Lock Then _ErrorMsg = _oData.ErrorMsg
        Return l_Lock
    End Function

    ''' <summary>Qui a posé le verrou lu, et quand.</summary>
    Public Function Get_Info_Lock_Acces_CRM_Local() As String
        Return Loc.GetText(Asy.IdRes, "Lock_Info", "Verrou posé le {0} par {1} ({2}, {3})",
                           _oData.Date_Lock.ToString(), _oData.Nom_User_ReflexClient, _oData.Nom_User_Windows, _oData.Nom_Application)
    End Function

    Public Function Supprimer_Lock_Acces_CRM_Local() As Boolean
        f_Raz_indicateurs()
        If Not _oData.Suppression_Lock_Local(claDataLock.eTypeLock.ACCES_CRM) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        _Lock_Local_Acces_CRM_Pose = False
        Return True
    End Function

    ''' <summary>Rafraîchir la date du verrou posé (le poste est toujours actif).</summary>
    Public Function Update_Date_Lock_Acces_CRM_Local() As Boolean
        f_Raz_indicateurs()
        If Not _oData.Update_Date_Lock_Local(claDataLock.eTypeLock.ACCES_CRM) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

End Class
