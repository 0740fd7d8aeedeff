' Manages the application's connection to a SQL Server instance through a claDataBaseMaster and
' keeps a claAppRegistreMaster in step with the client databases found on that server. The
' constructor builds one crmx_base row of connection settings. f_Connexion_Base rewrites that
' row's database, login and password, rebuilds the database object, retries Initialize and, on
' success, creates a fresh registry bound to it. Connexion chains these attempts; on its fallback
' path it then checks or creates the REFLEXCLIENT database and rebuilds the registry's list of
' client bases before filling the system registry. Failures are reported through ErrorMsg and
' Boolean results, not exceptions.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppBaseMaster

#Region "Déclarations"

    '<Mig GPF_VB6 - Bags>
    Private _oBag As Common.claBag
    '</Mig GPF_VB6>

    Private _oRegistreApp As claAppRegistreMaster
    ''' <summary>
    ''' Replaced by every f_Connexion_Base call, which first terminates the previous instance so
    ''' only one is alive at a time.
    ''' </summary>
    Private _oDB As claDataBaseMaster

    Private _oDs As dsBase0
    ''' <summary>
    ''' The single row passed to Initialize; every attempt overwrites its databasename, login and
    ''' password in place.
    ''' </summary>
    Private _oDrw As dsBase0.crmx_baseRow

    Private _sErrorMsg As String = ""           ' Message d'erreur lié à une exception
    ''' <summary>
    ''' Set True at the start of every connection attempt; reset to False only when all tries fail
    ''' and the SQL Server service check reports it is not running. Connexion reads it to decide
    ''' whether retrying is worthwhile.
    ''' </summary>
    Private _bBaseEstLocale As Boolean
#End Region
    '-------------------------------------------------------------------------------
    ' Constructeur
    '-------------------------------------------------------------------------------
    Sub New(ByVal p_oBag As claBag)

        _bBaseEstLocale = False

        _oBag = p_oBag

        _oDs = New dsBase0

        ' Every column is assigned before the row is added to the table, so Initialize always
        ' receives a fully populated row.
        _oDrw = _oDs.crmx_base.Newcrmx_baseRow
        _oDrw.id_base = 0
        _oDrw.nom_base = ""
        _oDrw.nom_machine = ""
        _oDrw.nom_proprietaire = ""
        _oDrw.actif = True
        _oDrw.id_session_sync = 0
        _oDrw.sync_a_distance = False
        _oDrw.type_client = ""
        _oDrw.type_moteur = ct.ENGINE_TYPE_CLIENT
        ' Taken from the bag's global info; f_Connexion_Base never changes it, so all attempts
        ' target the same instance.
        _oDrw.datasourcename = _oBag.GlobalInfo.SQLServer_Instance
        _oDrw.databasename = "cloud_isaDM"
        _oDrw.login = ""
        _oDrw.password = ""

        _oDs.crmx_base.Addcrmx_baseRow(_oDrw)

    End Sub

    ''' <summary>
    ''' Text of the last failure; f_Connexion_Base clears it on entry.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _sErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' f_Connexion_Base replaces this object on every successful connection, so a value set here is
    ''' lost at the next success.
    ''' </summary>
    Public Property RegistreMaster() As claAppRegistreMaster
        Get
            Return _oRegistreApp
        End Get
        Set(value As claAppRegistreMaster)
            _oRegistreApp = value
        End Set
    End Property
    '-------------------------------------------------------------------------------
    ' Effacer l'historique des erreurs
    '-------------------------------------------------------------------------------
    Private Sub ClearErrorMsg()
        _sErrorMsg = ""
    End Sub

    '-------------------------------------------------------------------------------
    ' Connexion à la base principale et à la base propre à la licence
    '-------------------------------------------------------------------------------
    Function Connexion() As Boolean
        ' The first attempt loops up to 5 tries. If it fails while the service was reported
        ' running, two single tries follow; if the service was not running, the function returns
        ' False at once.
        Dim bReussite As Boolean
        Dim sErrorMsg As String

        ' Connexion à la base principale
        bReussite = f_Connexion_Base("", "", "", True)

        If Not bReussite Then

            If _bBaseEstLocale Then
                bReussite = f_Connexion_Base("", "", "", False)

                If Not bReussite Then
                    bReussite = f_Connexion_Base("", "", "", False)
                End If
            Else
                Connexion = False
                GoTo Sortie
            End If
        End If

        ' Entered only when the first attempt and both single retries failed. Up to three more
        ' single tries follow, and success here also runs the REFLEXCLIENT check and the base list
        ' rebuild.
        If Not bReussite Then

            ' Conserver le message d'erreur
            sErrorMsg = _sErrorMsg

            ' Each try clears _sErrorMsg on entry, so the message captured just above is the only
            ' trace of the earlier failure.
            If Not f_Connexion_Base("", "", "", False) Then
                If Not f_Connexion_Base("", "", "", False) Then
                    If Not f_Connexion_Base("", "", "", False) Then
                        Connexion = False
                        GoTo Sortie
                    End If
                End If
            End If

            ' Restores the earlier failure text, which a successful try would otherwise have left
            ' empty.
            _sErrorMsg = sErrorMsg

            '
            ' Vérifier la base REFLEXCLIENT
            ' Créer la base de données si inexistante. 
            '
            If Not Verif_Creation_Base_Client() Then
                Connexion = False
                GoTo Sortie
            End If
            '
            ' Remplir la table Bases en local
            '
            If Not MAJ_Liste_Bases_Client() Then
                Connexion = False
                GoTo Sortie
            End If

            ' Cleared once the REFLEXCLIENT check and the list rebuild both succeed, so a
            ' connection reached this way reports no error.
            _sErrorMsg = String.Empty

        End If

        ' Localiser les bases connues dans le navigateur
        _oRegistreApp.Fill_SysRegistre()

        ' On est connecté
        Connexion = True

' Every failure path jumps here with the result already False; the success path falls through
' after setting True.
Sortie:

    End Function
    '-------------------------------------------------------------------------------
    ' Connexion à la base de données paramétrée avec DataLayer 
    '-------------------------------------------------------------------------------
    Function f_Connexion_Base(p_NomBase As String, _
                              p_Login As String, _
                              p_Password As String, _
                              Optional p_Boucler As Boolean = False) As Boolean

        ' With p_Boucler True, up to 5 tries are made, otherwise 1. Each failed try, including the
        ' last, sleeps 5 seconds, so a fully failed looping call waits about 25 seconds.
        Dim bReussite As Boolean = False
        Dim iBoucleCount As Integer = 0
        Dim iEssaisMax As Integer
        Dim iDelai As Integer
        Dim sErrMsg As String

        ClearErrorMsg()

        ' Par défaut, on ne boucle pas
        iEssaisMax = If(p_Boucler, 5, 1)
        iDelai = 5

        ' Controle du nombre d'instances
        If _oDB IsNot Nothing Then
            ' Ends the earlier connection before its replacement is created.
            _oDB.Terminate()
        End If

        _oDB = New claDataBaseMaster

        With _oDrw
            .databasename = p_NomBase
            .login = p_Login
            .password = p_Password
        End With

        ' Assumed True before trying; only the failure branch below can clear it.
        _bBaseEstLocale = True

        _oBag.AddTrace(String.Format("Connexion à l'instance {0} avec db={1}, user={2}, pwd={3}", _oDrw.datasourcename, p_NomBase, p_Login, p_NomBase), 1)

        ' Tenter la connexion avec 5 Essais de 5 sec
        '
        While bReussite = False AndAlso iBoucleCount < iEssaisMax

            iBoucleCount += 1

            _oBag.AddTrace(String.Format("", p_NomBase), 1)

            ' Initialize reads the shared row, including the fields just overwritten.
            bReussite = _oDB.Initialize(_oDrw)

            If bReussite = False Then

                sErrMsg = String.Format("Connexion à la base de données {0} en erreur, essai {1}/{2}", p_NomBase, iBoucleCount, iEssaisMax)
                _oBag.AddTrace(sErrMsg, 1)
                _oBag.AddTrace(_oDB.ErrorMsg, 1)

                System.Threading.Thread.Sleep(iDelai * 1000)

            End If

        End While

        ' La connexion est réussie ?
        If bReussite = False Then

            ' The base message gets one of two suffixes: the database error if the service is
            ' running, otherwise a second text and a cleared local flag.
            _sErrorMsg = Loc.GetText(Asy.IdRes, "", "Toutes les tentatives de connexion à la base de données sont infructueuses" & vbCrLf & "Veuillez vérifier que SQL Server est bien lancé et que ses services sont démarrés.")

            ' Le service est-il lancé ?
            If CalreVo.Kernel.SQLServerInfo.ServiceIsRunning() Then

                _sErrorMsg &= vbCrLf & _oDB.ErrorMsg

            Else

                ' Connexion sees False and gives up without the extra single retries.
                _bBaseEstLocale = False

                _sErrorMsg &= vbCrLf & Loc.GetText(Asy.IdRes, "", "Connexion à SQL Server effectuée avec l'utilisateur")

            End If

            GoTo Sortie

        End If

        _oBag.AddTrace("Connexion à la base de données réussie", 1)

        ' On instancie auto le RegistreApp et on le remplit selon le DB
        _oRegistreApp = New claAppRegistreMaster(_oDB)

Sortie:

        ' On failure _oRegistreApp is left as it was; only a success replaces it.
        f_Connexion_Base = bReussite

    End Function
    '-------------------------------------------------------------------------------
    ' Terminaison
    '-------------------------------------------------------------------------------
    Sub Terminer()
        ' Clears the registry reference and ends the database object if one exists.
        With Me
            ._oRegistreApp = Nothing
            If _oDB IsNot Nothing Then
                _oDB.Terminate()
            End If
        End With
    End Sub
    '-------------------------------------------------------------------------------
    ' Obtenir la liste des bases disponibles (réelles) sur le serveur
    '-------------------------------------------------------------------------------
    Function Get_Liste_Bases_Reelles() As List(Of String)

        ' Table pour stocker le résultat
        Dim l_lstBase As New List(Of String)
        Dim l_lstTypeBase As New List(Of String)

        ' On failure an empty list is returned rather than Nothing, so callers such as
        ' MAJ_Liste_Bases_Client can iterate without a null check.
        If Not _oDB.Fill_Liste_Bases_Reflex_SQLServer(l_lstBase, l_lstTypeBase) = True Then

            Get_Liste_Bases_Reelles = New List(Of String)()

        Else

            Get_Liste_Bases_Reelles = l_lstBase

        End If

    End Function
    Function Get_Liste_Bases_Registre() As List(Of String)

        ' Needs a prior successful connection, since only f_Connexion_Base assigns _oRegistreApp.
        Return _oRegistreApp.Get_Liste_SousChapitre_Dataset("")

    End Function
    '-------------------------------------------------------------------------------
    ' Mettre à jour le registre de la base maître avec les bases client présentes sur le serveur
    '-------------------------------------------------------------------------------
    Function MAJ_Liste_Bases_Client() As Boolean

        ' Clears the base chapter first, then updates each database found on the server. Any
        ' exception stops the loop and stores its message, and the function returns False; bases
        ' handled before the failure stay updated.
        Try
            Nettoyer_Chapitre_Base()

            For Each l_NomBase As String In Get_Liste_Bases_Reelles()
                MAJ_Base_Client(l_NomBase)
            Next
        Catch ex As Exception
            _sErrorMsg = ex.Message
            Return False
        End Try

        Return True

    End Function
    '-------------------------------------------------------------------------------
    ' Verif Creation Base Client
    '-------------------------------------------------------------------------------
    Private Function Verif_Creation_Base_Client() As Boolean
        Dim bOk As Boolean

        ' CType throws InvalidCastException if Connection is not a claSQLConnection, and that
        ' exception is not caught here.
        bOk = CType(_oDB.Connection, CalreVo.Data.claSQLConnection).ExisteDataBase("REFLEXCLIENT")

        If Not bOk Then

            ' Reached only when REFLEXCLIENT is absent; on failure the database object's error
            ' text becomes this class's ErrorMsg.
            bOk = _oDB.CreateDataBase_Master_Reflexclient()

            If bOk = False Then

                _sErrorMsg = _oDB.ErrorMsg
                GoTo Erreur

            End If

            Return True

        End If

        Return True

Erreur:

        Return False

    End Function
    ''' <summary>
    ''' Order matters: Transferer_Registre_Base leaves p_NomBase current to read its registry, then
    ''' REFLEXCLIENT is made current for Update_SysRegistre, and p_NomBase is made current again
    ''' afterwards.
    ''' </summary>
    Sub MAJ_Base_Client(p_NomBase As String)

        Transferer_Registre_Base(p_NomBase)

        ' Revenir sur la base de données REFLEXCLIENT
        _oDB.UseBase("REFLEXCLIENT")

        ' Localiser les bases connues dans le navigateur
        _oRegistreApp.Update_SysRegistre()

        _oDB.UseBase(p_NomBase)

    End Sub

    ''' <summary>
    ''' Copies registry values of the client base into the application registry dataset under
    ''' p_NomBase, but only when the base is reported ready; otherwise nothing is written.
    ''' </summary>
    Private Sub Transferer_Registre_Base(p_NomBase As String)

        Dim sSociete As String

        With _oDB
            .UseBase(p_NomBase)
        End With

        If f_Base_Cliente_Est_Prete() Then

            ' On transfère les valeurs de cette base dans le dataset
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))
            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", _oDB.Registre.ReadKey("", ""))

            sSociete = _oDB.Registre.ReadKey("", "")

            ' The second read is used only when the first returns Nothing or an empty string.
            If String.IsNullOrEmpty(sSociete) Then
                sSociete = _oDB.Registre.ReadKey("", "")
            End If

            _oRegistreApp.Set_Valeur_Dataset("", p_NomBase, "", sSociete)

        End If

    End Sub

    '------------------------------------------------------------------
    ' la base propre à la licence est elle existante ?
    '------------------------------------------------------------------
    Function f_Base_Cliente_Est_Prete() As Boolean

        ' A value of -1 marks the base as not ready. Any other value still needs
        ' DetermineBaseInitialisee to confirm the base for a client connection. CInt throws if the
        ' value cannot be converted.
        If CInt(Me._oDB.Registre.ReadKey("", "")) <> -1 Then

            If _oDB.DetermineBaseInitialisee(eConnexion.Client) Then

                f_Base_Cliente_Est_Prete = True

            Else

                f_Base_Cliente_Est_Prete = False

            End If

        Else

            f_Base_Cliente_Est_Prete = False

        End If

    End Function

#Region "Function utilitaires"

    ''' <summary>
    ''' Deletes the base chapter and refills the system registry before MAJ_Liste_Bases_Client adds
    ''' the bases back.
    ''' </summary>
    Private Sub Nettoyer_Chapitre_Base()

        Me._oRegistreApp.Delete_Chapitre_Base("")

        Me._oRegistreApp.Fill_SysRegistre()

    End Sub


#End Region ' Function utilitaires


End Class ' claAppBaseMaster
