Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Verrou de synchronisation posé sur la base serveur : une seule session de synchronisation à la fois.
''' </summary>
Public Class claAppLockServeur
    Inherits claAppRoot

    Private _oData As claDataLock
    Private _Lock_Serveur_Synchro_Pose As Boolean = False

    Public Sub New(ByVal p_oBag As claBag, ByVal p_Base As claDataBaseServeur)
        MyBase.New(p_oBag)
        _oData = New claDataLock(_Id_env, p_Base)
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oBaseServeur As claAppBaseServeur)
        Me.New(p_oBag, p_oBaseServeur.DB)
    End Sub

    ''' <summary>Le verrou de synchronisation a été posé par cette instance.</summary>
    Public ReadOnly Property Lock_Serveur_Synchro_Pose As Boolean
        Get
            Return _Lock_Serveur_Synchro_Pose
        End Get
    End Property

    ''' <summary>Type de la session qui a posé le verrou lu.</summary>
    Public ReadOnly Property Lock_Serveur_Type_Session As String
        Get
            Return _oData.Type_Session
        End Get
    End Property

    ''' <summary>Poser le verrou de synchronisation ; faux s'il est déjà posé (ErrorMsg dit par qui).</summary>
    Public Function Poser_Lock_Synchronisation_Serveur(ByVal p_Type_Session As String, ByVal p_Id_Base As Integer) As Boolean
        f_Raz_indicateurs()

        Select Case _oData.Creation_Lock_Serveur(claDataLock.eTypeLock.SYNC, CShort(p_Id_Base), CShort(_Id_user), p_Type_Session)
            Case 1
                _Lock_Serveur_Synchro_Pose = True
                Return True
            Case 0
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Lock_Synchro_Pose", "Une synchronisation est déjà en cours.") & vbCrLf & Get_Info_Lock_Synchronisation_Serveur()
                Return False
            Case Else
                _ErrorMsg = _oData.ErrorMsg
                Return False
        End Select
    End Function

    ''' <summary>Lire le verrou de synchronisation ; vrai s'il est posé.</summary>
    Public Function Read_Lock_Synchronisation_Serveur() As Boolean
        f_Raz_indicateurs()
        Dim l_Lock As Boolean = _oData.Lecture_Lock_Serveur(claDataLock.eTypeLock.SYNC)
        If Not l_Lock Then _ErrorMsg = _oData.ErrorMsg
        Return l_Lock
    End Function

    ''' <summary>Qui a posé le verrou lu, depuis quel poste, pour quelle session, et quand.</summary>
    Public Function Get_Info_Lock_Synchronisation_Serveur() As String
        Return Loc.GetText(Asy.IdRes, "Lock_Info_Serveur", "Verrou posé le {0} par {1} sur {2} (session {3})",
                           _oData.Date_Lock.ToString(), _oData.Nom_User_ReflexClient, _oData.Nom_Machine, _oData.Type_Session)
    End Function

    Public Function Supprimer_Lock_Synchronisation_Serveur() As Boolean
        f_Raz_indicateurs()
        If Not _oData.Suppression_Lock_Serveur(claDataLock.eTypeLock.SYNC) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        _Lock_Serveur_Synchro_Pose = False
        Return True
    End Function

End Class
