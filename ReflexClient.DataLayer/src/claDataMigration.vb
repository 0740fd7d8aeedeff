Imports System.Data.SqlClient
Imports ReflexClient.Common
Imports CalreVo.Data
Imports CalreVo.Kernel

''' <summary>
''' Source DAL de migration des données
''' Implémente la migration des données pour la version 4.2
''' </summary>
Public Class claDataMigration
    Inherits claDataRoot

#Region " Variables " ' ====================================================================================================

    ''' <summary>
    ''' types de session inscrits par la migration dans crmx_session
    ''' </summary>
    Private Enum EcranType
        Administration_Serveur
    End Enum

    ''' <summary>
    ''' source de données de la base de données principale
    ''' </summary>
    Private _Db_CRM As claDataSynchroCRMBase

    Private _DbReflex As claDataBaseReflex

#End Region

#Region " Constructeur " ' =================================================================================================

    ''' <summary>
    ''' constructeur principal
    ''' </summary>
    ''' <remarks>la base de données principale est utilisée pour l'alimentation des DAL des tables de synchronisation CRM</remarks>
    Public Sub New(ByRef p_Base As claDataBaseReflex)
        MyBase.New()
        _DbReflex = p_Base
        _Db_CRM = New claDataSynchroCRMBase(p_Base.Connection)
    End Sub

#End Region

#Region " Méthodes " ' =====================================================================================================

    ''' <summary>
    ''' Migration des données de la base : libellés de la table Crmt_Metier réduits à leur première ligne,
    ''' et inscription de la référence de la base serveur dans le registre
    ''' </summary>
    ''' <param name="p_est_base_serveur">si le paramètre = true, considère la base courante comme une base serveur</param>
    ''' <returns>false si erreur de base de données</returns>
    Public Function Migrer_Base_Client_et_Serveur_v_4_2(p_est_base_serveur As Boolean) As Boolean

        Dim cmd As claDataCommand

        Dim reader As claDataReader

        Dim ds As DataSet

        ' *******************************************************************************************************************************************
        ' code de mise à jour
        ' *******************************************************************************************************************************************
        ds = New DataSet
        cmd = _Db_CRM.DataObjectProvider.NewDataCommand
        Dim adapter As claDataAdapter = _Db_CRM.DataObjectProvider.NewFillAdapter
        adapter.SelectText = "SELECT * FROM Crmt_Metier"
        If Not adapter.Fill(ds) Then
            Me._ErrorMsg = adapter.ErrorMsg
            Return False
        End If
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return True
        For Each r As DataRow In ds.Tables(0).Rows
            Dim ID_Metier = CType(r("ID_Metier"), Integer)
            Dim Premiere_ligne_Libelle = StringTools.Get_1stLine(CType(r("Libelle"), String), False)
            If Premiere_ligne_Libelle.Length > 200 Then Premiere_ligne_Libelle = Premiere_ligne_Libelle.Remove(200)
            cmd.CommandText = String.Format("UPDATE Crmt_Metier SET Libelle = {0} WHERE ID_Metier={1}", _Db_CRM.DataObjectProvider.SQLvalue_String(Premiere_ligne_Libelle), ID_Metier)
            If Not cmd.ExecuteNonQuery Then
                Me._ErrorMsg = "Erreur lors de la migration de la table Crmt_Metier | " & cmd.ErrorMsg
                Return False
            End If
        Next
        ' *******************************************************************************************************************************************

        ' inscription de la référence de la base serveur dans le registre
        If p_est_base_serveur Then GoTo _Migration_OK

        ' si aucune base serveur n'est référencée
        ' et que la base n'est pas une base locale
        Dim id_Base As Short = _DbReflex.Registre.ReadKey("Base_Serveur", -1S)
        Dim est_Base_Locale As Boolean = _DbReflex.Registre.ReadKey("Base_Locale", True)
        If id_Base = -1 AndAlso Not est_Base_Locale Then

            ' recherche de la référence du serveur dans les tables système
            Dim lstBIS As New List(Of Byte)
            reader = _Db_CRM.DataObjectProvider.NewDataReader
            reader.CommandText = "SELECT BIS_Installation FROM Xmt_Base_Installation"
            If Not reader.ExecuteReader Then
                Me._ErrorMsg = "Erreur lors de la migration de la table Crmt_Metier | " & reader.ErrorMsg
                Return False
            End If
            If reader.HasRows Then
                ' identifiant de la base serveur trouvée
                Do While reader.Read
                    lstBIS.Add(reader.GetByte(0))
                Loop
            End If
            reader.Close()

            ' écriture de la ref de la base serveur dans le registre
            If lstBIS.Count = 1 Then
                _DbReflex.Registre.WriteKey("Base_Serveur", lstBIS(0).ToString)
            End If

        End If

        ' -------------------------------------------------------------------------------------------------------------------------------------------
_Migration_OK:
        Return True

    End Function

#End Region

    Public Function f_Creation_Session_Administration_Serveur(Optional p_Message As String = "") As Boolean

        Dim Ok As Boolean
        Dim Type_Session As String

        Type_Session = EcranType.Administration_Serveur.ToString

        Ok = _Db_CRM.Get_Next_Id_Session

        If Not Ok Then
            Me._ErrorMsg = "Erreur lors de l'insertion d'une session de synchronisation | " & _Db_CRM.ErrorMsg
            Return False

        Else

            Dim mySession As New dsSession0
            Dim row As dsSession0.crmx_sessionRow

            With mySession

                row = .crmx_session.Newcrmx_sessionRow

                row.id_base = -1S
                row.id_user = 0S
                row.user_windows = Environment.UserName
                row.type_session = Type_Session
                row.id_session = _Db_CRM.Id_Session
                row.date_debut = _Db_CRM.Get_Date_Actuelle_Base
                row.date_fin = row.date_debut 'pas de durée de session utilisée pour l'administration du serveur
                row.duree = 0
                row.nb_modifs_in = 0
                row.nb_modifs_out = 0
                row.nb_erreurs = 0
                row.session_terminee = True
                row.message = p_Message
                row.message_erreur = ""

                .crmx_session.Addcrmx_sessionRow(row)

                Ok = _Db_CRM.Update_Detail_Session(mySession)

            End With

            If Not Ok Then
                Me._ErrorMsg = "Erreur lors de l'insertion d'une session de synchronisation | " & _Db_CRM.ErrorMsg
                Return False
            End If

        End If

        Return True

    End Function

End Class
