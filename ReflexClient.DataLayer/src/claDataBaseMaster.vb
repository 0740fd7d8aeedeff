' Opens the master database from a crmx_base row, builds a registry on that connection, and can
' run the script that creates the REFLEXCLIENT master database. Initialize must succeed before
' CreateDataBase_Master_Reflexclient is called, since that method uses whichever connection is
' current. Terminate releases the connection.
Option Strict On
Option Explicit On

Imports CalreVo.Data
Imports ReflexClient.Common


Public Class claDataBaseMaster
    Inherits claDataBaseReflex


#Region "Ouverture - Fermeture de la base"
    ''' <summary>
    ''' Calls DefinirDataSchema first, then configures the connection with a fixed timeout of 10 and
    ''' opens it directly. _oRegistre is created only after a successful open, so on any False
    ''' return the registry is left as it was.
    ''' </summary>
    Public Function Initialize(ByVal p_rowBase As dsBase0.crmx_baseRow) As Boolean
        '------------------------------------------------------------------------
        ' Ouvrir une connexion sur une base
        '------------------------------------------------------------------------
        DefinirDataSchema()

        ' initialiser les connexions infos
        If Not fb_Initialiser_Infos_Connexion(p_rowBase, 10) Then
            Return False
        End If

        ' ouverture de la base MASTER
        Try
            ' Ouvrir connexion
            If Not _connection.Open Then
                _ErrorMsg = _connection.ErrorMsg
                Return False
            End If

        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try

        ' Créer Le Registre
        _oRegistre = New claDataRegistre(_connection)
        Return True

    End Function

    Public Sub Terminate()
        '------------------------------------------------------------------------
        ' Fermer la base
        '------------------------------------------------------------------------
        fb_Close()
        '------------------------------------------------------------------------
    End Sub
#End Region

#Region " Migration "

    Public Function CreateDataBase_Master_Reflexclient() As Boolean
        Dim p_oDataScript = New claDataScript()
        p_oDataScript.DataConnection = _connection
        Return p_oDataScript.Creation_Base_Master("crée la base de données : DataBase master REFLEXCLIENT")
    End Function

#End Region

End Class
