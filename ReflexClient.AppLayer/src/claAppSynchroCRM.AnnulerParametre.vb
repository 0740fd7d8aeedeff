Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    ' Noms des tables impactées (cs_stt_) et des colonnes de paramètre (cs_p_) que la suppression
    ' d'un paramètre met à jour : absents du dépôt, comme les textes cachés ; vides ici.
    Private Const cs_stt_1 As String = ""
    Private Const cs_stt_2 As String = ""
    Private Const cs_stt_4 As String = ""
    Private Const cs_stt_6 As String = ""
    Private Const cs_stt_7 As String = ""
    Private Const cs_stt_8 As String = ""
    Private Const cs_stt_9 As String = ""
    Private Const cs_stt_12 As String = ""
    Private Const cs_stt_13 As String = ""
    Private Const cs_stt_14 As String = ""
    Private Const cs_stt_23 As String = ""
    Private Const cs_stt_24 As String = ""
    Private Const cs_stt_25 As String = ""
    Private Const cs_stt_26 As String = ""
    Private Const cs_stt_27 As String = ""
    Private Const cs_p_1 As String = ""
    Private Const cs_p_3 As String = ""
    Private Const cs_p_4 As String = ""
    Private Const cs_p_5 As String = ""
    Private Const cs_p_6 As String = ""
    Private Const cs_p_7 As String = ""
    Private Const cs_p_8 As String = ""
    Private Const cs_p_9 As String = ""
    Private Const cs_p_10 As String = ""
    Private Const cs_p_11 As String = ""
    Private Const cs_p_12 As String = ""
    Private Const cs_p_13 As String = ""
    Private Const cs_p_14 As String = ""
    Private Const cs_p_15 As String = ""
    Private Const cs_p_16 As String = ""
    Private Const cs_p_17 As String = ""
    Private Const cs_p_18 As String = ""
    Private Const cs_p_21 As String = ""
    Private Const cs_p_22 As String = ""
    Private Const cs_p_23 As String = ""
    Private Const cs_p_24 As String = ""
    Private Const cs_p_25 As String = ""
    Private Const cs_p_26 As String = ""
    Private Const cs_p_27 As String = ""
    Private Const cs_p_28 As String = ""
    Private Const cs_p_29 As String = ""
    Private Const cs_p_31 As String = ""
    Private Const cs_p_32 As String = ""
    Private Const cs_p_40 As String = ""
    Private Const cs_p_49 As String = ""
    Private Const cs_p_101 As String = ""
    Private Const cs_p_114 As String = ""
    Private Const cs_p_193 As String = ""

    ''' <summary>
    ''' Queues the updates that replace every reference to the cancelled parameter p_id_annule with
    ''' p_id_remplacement. The parameter table id picks one or more table and column pairs, and the
    ''' first failed call returns False. Steps already queued for that id are not undone here.
    ''' </summary>
    Public Function Traitement_Annuler_Parametre(ByVal p_id_table As String, ByVal p_id_filtre As Integer, ByVal p_id_annule As Integer, ByVal p_id_remplacement As Integer) As Boolean

        Select Case p_id_table

            ' Some parameters are referenced from more than one table. Here the same column is
            ' updated in two tables, so two calls are made.
            Case "20"
                If Not Annuler_Parametre(cs_stt_23, cs_p_23, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_4, cs_p_23, p_id_annule, p_id_remplacement) Then Return False

            Case "14"
                If Not Annuler_Parametre(cs_stt_23, cs_p_15, p_id_annule, p_id_remplacement) Then Return False

            Case "25"
                If Not Annuler_Parametre(cs_stt_23, cs_p_25, p_id_annule, p_id_remplacement) Then Return False

            ' Here one table holds three columns that can reference the same parameter, so each
            ' column is updated separately.
            Case "16"
                If Not Annuler_Parametre(cs_stt_23, cs_p_16, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_23, cs_p_31, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_23, cs_p_32, p_id_annule, p_id_remplacement) Then Return False

            Case "39"
                If Not Annuler_Parametre(cs_stt_23, cs_p_40, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_4, cs_p_40, p_id_annule, p_id_remplacement) Then Return False

            Case "15"
                If Not Annuler_Parametre(cs_stt_23, cs_p_24, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_8, cs_p_24, p_id_annule, p_id_remplacement) Then Return False

            Case "13"
                If Not Annuler_Parametre(cs_stt_23, cs_p_14, p_id_annule, p_id_remplacement) Then Return False

            Case "21"
                If Not Annuler_Parametre(cs_stt_6, cs_p_27, p_id_annule, p_id_remplacement) Then Return False

            Case "23"
                If Not Annuler_Parametre(cs_stt_6, cs_p_22, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_7, cs_p_22, p_id_annule, p_id_remplacement) Then Return False

            Case "22"
                If Not Annuler_Parametre(cs_stt_6, cs_p_21, p_id_annule, p_id_remplacement) Then Return False

            Case "12"
                If Not Annuler_Parametre(cs_stt_23, cs_p_13, p_id_annule, p_id_remplacement) Then Return False

            Case "55"
                If Not Annuler_Parametre(cs_stt_1, cs_p_1, p_id_annule, p_id_remplacement) Then Return False

            Case "17"
                If Not Annuler_Parametre(cs_stt_23, cs_p_26, p_id_annule, p_id_remplacement) Then Return False

            Case "27"
                If Not Annuler_Parametre(cs_stt_4, cs_p_28, p_id_annule, p_id_remplacement) Then Return False

            Case "32"
                If Not Annuler_Parametre(cs_stt_12, cs_p_4, p_id_annule, p_id_remplacement) Then Return False

            Case "31"
                If Not Annuler_Parametre(cs_stt_25, cs_p_10, p_id_annule, p_id_remplacement) Then Return False

            Case "24"
                If Not Annuler_Parametre(cs_stt_6, cs_p_29, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_9, cs_p_29, p_id_annule, p_id_remplacement) Then Return False

            Case "126"
                If Not Annuler_Parametre(cs_stt_8, cs_p_193, p_id_annule, p_id_remplacement) Then Return False

            Case "30"
                If Not Annuler_Parametre(cs_stt_25, cs_p_3, p_id_annule, p_id_remplacement) Then Return False

            ' This parameter is referenced in four places, across two tables and three columns.
            Case "26"
                If Not Annuler_Parametre(cs_stt_26, cs_p_11, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_23, cs_p_11, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_23, cs_p_49, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_23, cs_p_12, p_id_annule, p_id_remplacement) Then Return False

            Case "101"
                If Not Annuler_Parametre(cs_stt_23, cs_p_17, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_4, cs_p_17, p_id_annule, p_id_remplacement) Then Return False

            Case "102"
                If Not Annuler_Parametre(cs_stt_23, cs_p_18, p_id_annule, p_id_remplacement) Then Return False
                If Not Annuler_Parametre(cs_stt_4, cs_p_18, p_id_annule, p_id_remplacement) Then Return False

            Case "103"
                If Not Annuler_Parametre(cs_stt_23, cs_p_5, p_id_annule, p_id_remplacement) Then Return False


            Case "46"
                If Not Annuler_Parametre(cs_stt_2, cs_p_6, p_id_annule, p_id_remplacement) Then Return False

            Case "29"
                If Not Annuler_Parametre(cs_stt_8, cs_p_7, p_id_annule, p_id_remplacement) Then Return False

            Case "28"
                If Not Annuler_Parametre(cs_stt_8, cs_p_9, p_id_annule, p_id_remplacement) Then Return False

            ' Free parameters are not tied to a fixed table; the queries come from the metadata
            ' configuration, filtered by p_id_filtre.
            Case "49"
                If Not Annuler_Parametre_Libre(p_id_filtre, p_id_annule, p_id_remplacement) Then Return False

            Case "44"
                If Not Annuler_Parametre(cs_stt_24, cs_p_8, p_id_annule, p_id_remplacement) Then Return False

            Case "191"
                If Not Annuler_Parametre(cs_stt_14, cs_p_114, p_id_annule, p_id_remplacement) Then Return False

            Case "194"
                If Not Annuler_Parametre(cs_stt_13, cs_p_101, p_id_annule, p_id_remplacement) Then Return False

            ' These ids need no reference update, so they return True with no step queued.
            Case "38", "150"


            ' Any id not listed is refused, and the message is stored in _ErrorMsg for the caller.
            Case Else
                _ErrorMsg = "Impossible de supprimer les paramètres de facturation."
                Return False

        End Select

        Return True

    End Function

    ''' <summary>
    ''' The first argument serves twice: it gives the processing code through
    ''' f_Traitement_Get_Code_Traitement and names the table in the server-side update query. The
    ''' query is queued, not run here, and the result is that of Traitement_Ajouter.
    ''' </summary>
    Private Function Annuler_Parametre(ByVal pRequete As String, ByVal p_code_table As String, ByVal p_id_annule As Integer, ByVal p_id_remplacement As Integer) As Boolean

        Dim l_code_traitement As String = f_Traitement_Get_Code_Traitement(pRequete)

        'Intégration du traitement de suppression d'une référence
        Dim l_requete_update As String = m_oReflexDbServeur.Get_Requete_Traitement_Supprime_Reference_Parametre(pRequete, p_code_table, p_id_annule, p_id_remplacement)
        If Not Traitement_Ajouter(l_code_traitement, l_requete_update) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Queues one processing step for each metadata reset query that applies to the filter, the
    ''' cancelled id and the replacement id.
    ''' </summary>
    Private Function Annuler_Parametre_Libre(p_id_filtre As Short, p_id_annule As Integer, p_id_remplacement As Integer) As Boolean

        Dim l_code_traitement As String

        Dim l_DataMetaConfig As New claDataMetaConfig(_Id_env, m_oReflexDbClientLocale)

        Dim l_requete As String
        Dim l_requetes_RAZ_meta_elt As List(Of String)

        ' The result starts as True, so an empty query list returns True without queuing anything.
        Annuler_Parametre_Libre = True

        '1 cherche toutes les requetes 
        l_requetes_RAZ_meta_elt = l_DataMetaConfig.Get_Requetes_RAZ_Meta_Elt(p_id_filtre, p_id_annule, p_id_remplacement)

        For Each l_requete In l_requetes_RAZ_meta_elt

            ' Every query is queued under the same code, obtained from cs_stt_27, and the first
            ' one refused by Traitement_Ajouter stops the loop with False.
            l_code_traitement = f_Traitement_Get_Code_Traitement(cs_stt_27)

            If Not Traitement_Ajouter(l_code_traitement, l_requete) Then
                Return False
            End If

        Next l_requete

    End Function

End Class
