' Wraps one claDataConnection, built by claDataObjectProvider, for a database described by a
' claDataBaseInfo. Subclasses call one of the fb_Initialiser_Infos_Connexion overloads to pick the
' engine and configure the connection, then fb_Open, and fb_Close when done. The public members
' read or drive that shared _connection. Transactions go through BeginTransaction, which retries,
' and through Commit or Rollback, both of which accept having no started transaction. Failures are
' stored in _ErrorMsg or passed to f_Catch_Error, and the Executer_Commande methods report command
' failures through f_Throw_Error.
Option Strict On
Option Explicit On

Imports CalreVo.Data
Imports ReflexClient.Common
Imports CalreVo.Kernel

Public Class claDataBase
    Inherits claDataRoot

    ''' <summary>
    ''' Set only by fb_Initialiser_Infos_Connexion and cleared by fb_Close. While it is Nothing,
    ''' Id_Base returns -1, Base_est_connectee returns False, and the transaction methods fail or do
    ''' nothing.
    ''' </summary>
    Protected _connection As claDataConnection
    ''' <summary>
    ''' Created anew on each fb_Initialiser_Infos_Connexion call, even when the engine is unknown.
    ''' The Executer_Commande methods take their commands from it.
    ''' </summary>
    Protected _oDataObjectProvider As claDataObjectProvider

    '    '-- Informations sur la base de données
    Protected _InfoBase As New claDataBaseInfo

    ''' <summary>
    ''' Replacing Info does not reconfigure an existing connection. The settings are copied into
    ''' _connection only by fb_Initialiser_Infos_Connexion.
    ''' </summary>
    Public Property Info() As claDataBaseInfo
        Get
            Return _InfoBase
        End Get
        Set(ByVal Value As claDataBaseInfo)
            _InfoBase = Value
        End Set
    End Property

    Public ReadOnly Property Connection() As claDataConnection
        Get
            Return _connection
        End Get
    End Property

    Public ReadOnly Property Provider() As claDataObjectProvider
        Get
            Return _oDataObjectProvider
        End Get
    End Property

    Public ReadOnly Property Id_Base() As Integer
        Get
            If _connection IsNot Nothing Then
                Return _connection.Id_Base
            Else
                Return -1
            End If
        End Get
    End Property

    ''' <summary>
    ''' A connection that is configured but not yet opened reports whatever its IsReady gives. Only
    ''' a missing connection object is certain to yield False here.
    ''' </summary>
    Public ReadOnly Property Base_est_connectee() As Boolean
        Get
            If _connection IsNot Nothing Then
                Return _connection.IsReady
            Else
                Return False
            End If
        End Get
    End Property

    '    '----------
    '    '-- Transactions sur la base
    Public Function BeginTransaction() As Boolean
        Dim Ok As Boolean
        Dim Tentatives As Integer
        Dim TentativesMax As Integer
        Dim DelaiEntreTentatives As Integer

        ' Reported with the class name as the message, since there is no connection ErrorMsg to
        ' pass.
        If _connection Is Nothing Then
            f_Catch_Error("claDataBase", "", CST_Erreur_Ouverture_transaction_non_abordee, "")
            Return False
        End If

        '-- Initialisations relatives à la procédure de reprise sur blocage
        TentativesMax = 5
        DelaiEntreTentatives = 500 '-- Millisecondes

        '-- Plusieurs essais en cas de blocage sur la ressource
        Ok = False
        ' Counts 0 to 5, so there are up to six attempts. Attempts 0 and 1 run back to back, and
        ' each of attempts 2 to 5 first waits DelaiEntreTentatives, giving at most 4 × 500 = 2000
        ' ms of waiting before failure.
        For Tentatives = 0 To TentativesMax
            If Tentatives > 1 Then
                '-- En cas de nouvelle tentative, on attend 500 millisecondes
                System.Threading.Thread.Sleep(DelaiEntreTentatives)
            End If
            Ok = _connection.BeginTransaction()
            If Ok Then Exit For
        Next
        If Not Ok Then
            ' Only the ErrorMsg left by the last failed attempt is reported.
            f_Catch_Error(_connection.ErrorMsg, "", CST_Erreur_Ouverture_transaction_non_abordee, "")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True without calling the connection when no transaction is started, so calling it
    ''' without BeginTransaction or after Rollback is not an error. It returns False only when there
    ''' is no connection or the connection's Commit fails.
    ''' </summary>
    Public Function Commit() As Boolean
        Dim Ok As Boolean

        If _connection Is Nothing Then
            f_Catch_Error("claDataBase", "", "Erreur - Fermeture de transaction non abordée. ", "")
            Return False
        End If

        '-- Tentative de fermeture de la transaction
        If _connection.TransactionStarted Then
            Ok = _connection.Commit
        Else
            Ok = True
        End If
        If Not Ok Then
            f_Catch_Error(_connection.ErrorMsg, "", "Erreur - Fermeture de transaction non abordée. ", "")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Does nothing when there is no connection or no started transaction, and reports no error in
    ''' either case.
    ''' </summary>
    Public Sub Rollback()
        If _connection IsNot Nothing Then
            If _connection.TransactionStarted Then _connection.Rollback()
        End If
    End Sub

    ''' <summary>
    ''' Builds the settings from a crmx_base row and overrides their timeout with p_TimeOut before
    ''' the shared engine setup runs. Any settings previously held in _InfoBase are replaced.
    ''' </summary>
    Protected Function fb_Initialiser_Infos_Connexion(ByVal p_rowBase As dsBase0.crmx_baseRow, ByVal p_TimeOut As Integer) As Boolean
        '------------------------------------------------------------------------
        ' Initialiser les Infos connexion : chargement dataBaseInfo 
        '------------------------------------------------------------------------
        _InfoBase = p_rowBase.ToDataBaseInfo
        _InfoBase.ConnectionTimeOut = p_TimeOut
        Return fb_Initialiser_Infos_Connexion()
    End Function

    Protected Function fb_Initialiser_Infos_Connexion(ByVal p_InfoBase As claDataBaseInfo) As Boolean
        '------------------------------------------------------------------------
        ' Initialiser les Infos connexion : chargement dataBaseInfo 
        '------------------------------------------------------------------------
        _InfoBase = p_InfoBase
        Return fb_Initialiser_Infos_Connexion()
    End Function
    ''' <summary>
    ''' Sets _connection to Nothing first, so no connection remains on any failure path. Then it
    ''' builds a new, unopened connection for _InfoBase.Moteur. It returns False for an unknown or
    ''' empty engine, a failed Oracle driver check, or an exception during creation, whose message
    ''' is kept in _ErrorMsg. fb_Open must still be called afterwards.
    ''' </summary>
    Protected Function fb_Initialiser_Infos_Connexion() As Boolean
        '------------------------------------------------------------------------
        ' Initialiser les Infos connexion : chargement dataBaseInfo 
        '------------------------------------------------------------------------
        Dim ma_Moteur_SQL As String
        Dim ma_leGoodDriver As Boolean
        Dim Ok As Boolean

        _connection = Nothing
        '-- Selon le moteur le nom de la connexion est différente
        ma_Moteur_SQL = _InfoBase.Moteur

        '------------------------------------------------
        '-- Connexion au base via CalreVo.Data

        ' Instancier la connexion standardisée 
        _oDataObjectProvider = New claDataObjectProvider

        Select Case ma_Moteur_SQL

            Case CST_Moteur_SQLSERVER

                '-- SQLSERVERCLIENT
                Try
                    _connection = _oDataObjectProvider.NewDataConnection(eDataEngine.SQLServer)
                Catch ex As Exception
                    _ErrorMsg = ex.Message
                    _connection = Nothing
                End Try
                If _connection Is Nothing Then Return False

                With _connection
                    .DataSourceName = _InfoBase.DataSourceName
                    ' Appends the default SQL Server port unless the name already holds a tcp:
                    ' prefix, a backslash or a comma. For example, "srv01" becomes "srv01,1433",
                    ' while "srv01\INST" and "srv01,1500" stay unchanged.
                    If (.DataSourceName.IndexOf("tcp:") = -1) AndAlso (.DataSourceName.IndexOfAny({"\"c, ","c}) = -1) Then
                        .DataSourceName = .DataSourceName & ",1433"
                    End If
                    .DataBaseName = _InfoBase.DataBaseName
                    .UserId = _InfoBase.Login
                    .UserPassword = _InfoBase.Password
                    .TimeOut = _InfoBase.ConnectionTimeOut
                End With
                Ok = True

            Case CST_Moteur_ORACLE

                '-- Vérifier le client Oracle au premier usage
                ma_leGoodDriver = True
                ' Only the ODP driver is checked through claOracleInfo.Controler_ODAC. Any other
                ' Oracle driver name goes straight to connection creation.
                If _InfoBase.DriverName = claDataObjectProvider.ctOracleDriver_ODP Then
                    ma_leGoodDriver = New CalreVo.Kernel.claOracleInfo().Controler_ODAC
                End If
                If Not ma_leGoodDriver Then
                    _connection = Nothing
                    Return False
                End If

                Try
                    ' instancier la connexion Oracle très résumée utilisant des clauses 
                    _connection = _oDataObjectProvider.NewDataConnection(eDataEngine.Oracle, _InfoBase.DriverName)

                Catch ex As Exception
                    _ErrorMsg = ex.Message
                    _connection = Nothing
                End Try
                If _connection Is Nothing Then Return False

                ' pour la base oracle - Proposer le contexte, le strdatasource et le timeout
                With _connection
                    ' Unlike the SQL Server branch, no DataBaseName is set. Only the DDBB context,
                    ' the data source, the credentials and the timeout are given.
                    .DataContext = eDataContext.DDBB
                    .DataSourceName = _InfoBase.DataSourceName
                    .UserId = _InfoBase.Login
                    .UserPassword = _InfoBase.Password
                    .TimeOut = _InfoBase.ConnectionTimeOut
                End With
                Ok = True

            Case Else
                ' An empty engine name and an unrecognised one are reported differently. The
                ' second message includes the engine name.
                If ma_Moteur_SQL = String.Empty Then
                    f_Catch_Error(CST_Erreur_PasOrOleDBValide, "", CST_Erreur_PasOrOleDBValide, "")
                Else
                    f_Catch_Error("Aucun moteur de base converti : " + _InfoBase.Moteur, CST_Erreur_PasOrOleDBValide, CST_Erreur_PasOrOleDBValide, "")
                End If
                Ok = False
        End Select

        If Not Ok Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Opens the connection prepared by fb_Initialiser_Infos_Connexion. Both a False from Open and
    ''' a thrown exception end in False, with the message in _ErrorMsg.
    ''' </summary>
    Protected Function fb_Open() As Boolean
        '------------------------------------------------------------------------
        ' Ouvrir la connexion
        '------------------------------------------------------------------------
        Try
            If Not _connection.Open Then
                _ErrorMsg = _connection.ErrorMsg
                Return False
            End If
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Exceptions from Close are swallowed and _connection is cleared anyway. Afterwards
    ''' Base_est_connectee is False and Id_Base is -1, even if closing failed.
    ''' </summary>
    Protected Sub fb_Close()
        '------------------------------------------------------------------------
        ' Fermer la connexion
        '------------------------------------------------------------------------
        If _connection Is Nothing Then Exit Sub
        Try
            _connection.Close()
        Catch ex As Exception
        End Try

        _connection = Nothing

    End Sub

#Region "Couche couche d'excution"

    ''' <summary>
    ''' Takes a fresh command from the provider on each call. A False from ExecuteNonQuery is passed
    ''' to f_Throw_Error along with the script text.
    ''' </summary>
    Public Sub Executer_Commande(ByVal w_script As String)
        '------------------------------------------------------------------------
        ' Exécuter la commande
        '------------------------------------------------------------------------

        Dim MaCommande As claDataCommand

        MaCommande = _oDataObjectProvider.NewDataCommand
        With MaCommande

            .CommandText = w_script
            If Not .ExecuteNonQuery Then
                f_Throw_Error(.ErrorMsg, .CommandText, "Erreur Exécuter_Commande.", "")
            End If
        End With
        MaCommande = Nothing

    End Sub

    ''' <summary>
    ''' Same as Executer_Commande, except that the command timeout is set to 0 before execution.
    ''' </summary>
    Public Sub Executer_Commande_Sans_TimeOut(ByVal w_script As String)
        '------------------------------------------------------------------------
        ' Exécuter la commande
        '------------------------------------------------------------------------

        Dim MaCommande As claDataCommand

        MaCommande = _oDataObjectProvider.NewDataCommand
        With MaCommande

            .CommandText = w_script

            ' 0 secondes de time out - > le time out est le temps max d'attente de réponse 
            .TimeOut = 0

            If Not .ExecuteNonQuery Then
                f_Throw_Error(.ErrorMsg, .CommandText, "Erreur Exécuter_Commande.", "")
            End If
        End With
        MaCommande = Nothing
    End Sub

#End Region

End Class
