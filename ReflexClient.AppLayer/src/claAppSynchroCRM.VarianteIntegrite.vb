Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Module Globales"

#Region "Variables privees"


    ''' <summary>
    ''' Checks that a table holds the same data on client and server, and resynchronises it when it
    ''' does not. Both overloads first have the Client and Server sides of m_oDataSynchroCRM compute
    ''' checksums; a matching count and matching sums accept the table at once. Otherwise the client
    ''' key list is built into Cles_a_Creer. Each key is checked with Controle_Cles_Client, then run
    ''' through the server-side control and resend steps. The schema-table overload then does a
    ''' second pass over server keys. Integrite_* and Cles_a_Creer are read from m_oDataSynchroCRM
    ''' right after the calls that fill them, so those calls must stay in this order.
    ''' </summary>
    Private _Exporter_Donnees_Techniques As Boolean
    ''' <summary>
    ''' Chooses per key in the id overload: False resends and validates server data, True resends
    ''' client data.
    ''' </summary>
    Private _Resynchro_OK As Boolean
    ''' <summary>
    ''' When True, tables marked SynchroPartielle are skipped by the schema-table overload.
    ''' </summary>
    Private _Integrite_dans_Variables_Table As Boolean

#End Region

#Region "Appels API"

    ''' <summary>
    ''' This overload passes _DatabaseClient.Id_Base as the second checksum argument, where the
    ''' schema-table overload passes -1.
    ''' </summary>
    Private Function Verifie_Integrite_Table(id_table As Integer) As Boolean
        Dim nom_table As String = ""
        Dim n As Integer

        Dim ligne As Integer

        Try
            'Si ok, passer à la classe suivante
            If m_oDataSynchroCRM.Client.Calculer_CheckSum_Integrite(id_table, _DatabaseClient.Id_Base, _DatabaseClient.Id_Env_Unique) = False Then
                Me._ErrorMsg = m_oDataSynchroCRM.Client.ErrorMsg
                Return False
            End If

            If m_oDataSynchroCRM.Serveur.Calculer_CheckSum_Integrite(id_table, _DatabaseClient.Id_Base, _DatabaseClient.Id_Env_Unique) = False Then
                Me._ErrorMsg = m_oDataSynchroCRM.Serveur.ErrorMsg
                Return False
            End If

        Catch ex As Exception

            Me._ErrorMsg = ""

            Me._ErrorMsg += "nom_table:" & nom_table & " id_table:" & id_table & vbCrLf
            Me._ErrorMsg += vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Return False

        End Try

        ' All three values must match: an equal count with a different Sum_2 still leads to the
        ' full key analysis.
        If m_oDataSynchroCRM.Client.Integrite_Count = m_oDataSynchroCRM.Serveur.Integrite_Count AndAlso m_oDataSynchroCRM.Client.Integrite_Sum_1 = m_oDataSynchroCRM.Serveur.Integrite_Sum_1 AndAlso m_oDataSynchroCRM.Client.Integrite_Sum_2 = m_oDataSynchroCRM.Serveur.Integrite_Sum_2 Then
            Return True
        End If

        ' The table name is looked up only for the log lines below.
        nom_table = _DatabaseClient.Schema.Get_NomTable(id_table)

        Me.Log_and_Show_Titre(Loc.GetText(Asy.IdRes, "Verifications non OK", "Verifications non OK - Intégrité des données : ") & nom_table)

        Me.Log_and_Show("Analyse des données (en mode rapide) : " & nom_table)

        ' Construit_Liste_Cle_Client fills Cles_a_Creer, which the loop below walks; on failure
        ' the message is taken from m_oReflexDbServeur.
        Me.m_oDataSynchroCRM.Initialiser_Liste_Cle_Client(id_table, -1, Me._DatabaseClient.Id_Env_Unique)

        If Me.m_oDataSynchroCRM.Construit_Liste_Cle_Client Then

        Else
            Me._ErrorMsg = Me.m_oReflexDbServeur.ErrorMsg
            Return False

        End If

        ligne = 0

        For n = 0 To m_oDataSynchroCRM.Cles_a_Creer.Count - 1
            ligne += 1
            ' ligne runs from 1 to Count, driving the progress bar.
            Me.Log_and_Bar(ligne, m_oDataSynchroCRM.Cles_a_Creer.Count)

            If Me.Controle_Cles_Client(id_table, m_oDataSynchroCRM.Cles_a_Creer(n)) = False Then
                Return False
            End If

            ' A False result means a server key exists without its client row, and the whole check
            ' stops.
            If Me.Controle_Cles_Serveur(id_table) = False Then
                'Cette fonction aurait pu retourner vrai, car il existe une clé client dans la bdd serveur absence de la table client (gestion des doublons)
                _ErrorMsg = "Clé serveur trouvée alors que absente de la table client : " & m_oDataSynchroCRM.Cles_a_Creer(n).ToString & " !"

                Return False

            End If

            If _Resynchro_OK = False Then
                Me.Log_and_Show(String.Format("Données Client/Serveurs identiques pour la table {0} partir sur la table suivante...", m_oDataSynchroCRM.Cles_a_Creer(n)))

                If Me.Controle_Donnees_Serveur(id_table) = False Then
                    Return False
                End If

                '----- Mise a jour donnée serveur 

                If Me.Traite_Donnees_Serveur_a_renvoyer(id_table, m_oDataSynchroCRM.Cles_a_Creer(n), 252, m_oReflexDbServeur.Id_Session, 0) = False Then
                    Return False
                End If

                If Me.Valide_Donnees_Renvoyees(id_table, m_oDataSynchroCRM.Cles_a_Creer(n)) = False Then
                    Return False
                End If

            Else
                Me.Log_and_Show(String.Format("Resynchro Enregistrement {0}", m_oDataSynchroCRM.Cles_a_Creer(n)))

                '----- Recherche nouvelle donnee double client 
                If Me.Traite_Donnees_Client_a_renvoyer(id_table, m_oDataSynchroCRM.Cles_a_Creer(n), 0) = False Then
                    Return False
                End If

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Runs two passes. The first walks client keys and controls, resends and validates server
    ''' data. The second rebuilds Cles_a_Creer from server keys and controls client data. The second
    ''' list replaces the first, so the first pass must finish before it is rebuilt.
    ''' </summary>
    Private Function Verifie_Integrite_Table(schema_table As claSchemaTable) As Boolean
        Dim n As Integer, i As Integer

        Dim ligne As Integer

        ' Partial-sync tables count as consistent without any checksum when this option is on.
        If _Integrite_dans_Variables_Table Then
            If schema_table.SynchroPartielle Then
                Return True
            End If
        End If

        If m_oDataSynchroCRM.Client.Calculer_CheckSum_Integrite(schema_table.Id_Table, -1, _DatabaseClient.Id_Env_Unique) = False Then
            Me._ErrorMsg = m_oDataSynchroCRM.Client.ErrorMsg
            Return False
        End If

        If m_oDataSynchroCRM.Serveur.Calculer_CheckSum_Integrite(schema_table.Id_Table, -1, _DatabaseClient.Id_Env_Unique) = False Then
            Me._ErrorMsg = m_oDataSynchroCRM.Serveur.ErrorMsg
            Return False
        End If

        If Me.m_oDataSynchroCRM.Client.Integrite_Count = m_oDataSynchroCRM.Serveur.Integrite_Count AndAlso Me.m_oDataSynchroCRM.Client.Integrite_Sum_1 = m_oDataSynchroCRM.Serveur.Integrite_Sum_1 AndAlso Me.m_oDataSynchroCRM.Client.Integrite_Sum_2 = m_oDataSynchroCRM.Serveur.Integrite_Sum_2 Then
            Return True
        End If

        Me.Log_and_Show_Titre(Loc.GetText(Asy.IdRes, "Verifications non OK", "Verifications non OK - Intégrité des données") & ": " & schema_table.Nom_Table)

        Me.Log_and_Show("Analyse des données (en mode rapide) : " & schema_table.Nom_Table)

        Me.m_oDataSynchroCRM.Initialiser_Liste_Cle_Client(schema_table.Id_Table, -1, Me._DatabaseClient.Id_Env_Unique)

        If Me.m_oDataSynchroCRM.Construit_Liste_Cle_Client Then

        Else
            Me._ErrorMsg = Me.m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        ligne = 0

        Me.Log_and_Show(String.Format("Nombre de données pour synchronisation {0}", m_oDataSynchroCRM.Cles_a_Creer.Count))

        For n = 0 To m_oDataSynchroCRM.Cles_a_Creer.Count - 1
            ligne += 1
            Me.Log_and_Bar(ligne, m_oDataSynchroCRM.Cles_a_Creer.Count)

            If Me.Controle_Cles_Client(schema_table.Id_Table, m_oDataSynchroCRM.Cles_a_Creer(n)) = False Then
                Return False
            End If

            ' Only the table whose Id_Table is 1 also goes through Traite_Doublons for each key.
            If schema_table.Id_Table = 1 Then
                If Me.Traite_Doublons("") = False Then
                    Return False
                End If
            End If

            Me.Log_and_Show(String.Format("Resynchro client Enregistrement {0}", m_oDataSynchroCRM.Cles_a_Creer(n)))

            If Me.Controle_Donnees_Serveur(schema_table.Id_Table) = False Then
                Return False
            End If

            '----- Mise a jour donnée serveur 

            If Me.Traite_Donnees_Serveur_a_renvoyer(schema_table.Id_Table, m_oDataSynchroCRM.Cles_a_Creer(n), 252, m_oReflexDbServeur.Id_Session, 0) = False Then
                Return False
            End If

            If Me.Valide_Donnees_Renvoyees(schema_table.Id_Table, m_oDataSynchroCRM.Cles_a_Creer(n)) = False Then
                Return False
            End If
        Next

        ' Replaces the client key list in Cles_a_Creer with the server keys.
        Me.m_oDataSynchroCRM.Initialiser_Liste_Cle_Serveur(schema_table.Id_Table, Me._DatabaseClient.Id_Env_Unique)

        If Me.m_oDataSynchroCRM.Construit_Liste_Cle_Serveur Then
        Else
            Me._ErrorMsg = Me.m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Me.Log_and_Show(String.Format("Nombre de données serveur pour synchronisation {0}", m_oDataSynchroCRM.Cles_a_Creer.Count))

        ' This pass updates no progress bar and logs one line per key.
        For i = 0 To m_oDataSynchroCRM.Cles_a_Creer.Count - 1

            If Me.Controle_Cles_Client(schema_table.Id_Table, m_oDataSynchroCRM.Cles_a_Creer(i)) = False Then
                Return False
            End If

            Me.Log_and_Show(String.Format("Resynchro serveur Enregistrement {0}", m_oDataSynchroCRM.Cles_a_Creer(i)))

            If Me.Controle_Donnees_Client(schema_table.Id_Table) = False Then
                Return False
            End If

            ' Without _Exporter_Donnees_Techniques this pass only runs the key and client-data
            ' controls.
            If _Exporter_Donnees_Techniques Then
                If Me.Exporte_Donnees_Techniques(schema_table.Id_Table, m_oDataSynchroCRM.Cles_a_Creer(i), 252, m_oReflexDbServeur.Id_Session, 0) = False Then
                    Return False
                End If
            End If
        Next

        Return True

    End Function

#End Region

#End Region

End Class
