Imports System.Data
Imports System.Data.SqlClient
Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel

Public Class claAppOpportConc
    Inherits claAppRoot

    Private moDataOpportConc As claDataOpportConc
    Private moAppOpport As claAppOpport
    Private moAppModif As claAppModif


    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New(p_oBag)

        'Instanciation de la classe d'accès aux données 
        moDataOpportConc = New claDataOpportConc(_Id_env, oDataBase)
        moAppModif = New claAppModif()
        moAppOpport = New claAppOpport(_oBag)

    End Sub

#Region " Méthodes publiques "

    ''' <summary>
    ''' Remplit avec les concurrents de l'opportunité
    ''' </summary>
    ''' <param name="ds">DataSet Opportunités</param>
    ''' <param name="p_id_opport">Id Opportunité</param>
    ''' <remarks></remarks>
    Public Sub Fill_Liste_Opport_Conc(ByVal ds As dsOpportConc1, ByVal p_id_opport As Integer)

        ds.Clear()
        moDataOpportConc.Fill_Liste_Opport_Conc(ds, p_id_opport)

        'racourci la valeur mémo
        For Each dr As dsOpportConc1.crmd_opport_concRow In ds.crmd_opport_conc.Rows
            dr.memo_conc = StringTools.Get_1stLine(dr.memo_conc, True)
        Next

    End Sub

    ''' <summary>
    ''' Retourne les détails d'un concurrent sur l'opport
    ''' </summary>
    ''' <param name="ds">Le datset Opportunité  vide</param>
    ''' <param name="p_id_opport_conc">L'Id du concurrent de l'opportunité</param>
    ''' <remarks></remarks>
    Public Sub Fill_Detail_opport_conc(ByVal ds As dsOpportConc0, ByVal p_id_opport_conc As Integer)

        ds.Clear()

        moDataOpportConc.Fill_Detail_Opport_Conc(ds, p_id_opport_conc)

    End Sub

    ''' <summary>
    ''' Méthode d'ajout du concurrent sur l'opportunité
    ''' </summary>
    ''' <param name="ds">Le datset Opportunité  contenant l'enregistrement à créer</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add_Detail_opport_conc(ByVal ds As dsOpportConc0) As Boolean

        Dim ldrNewOppConc As dsOpportConc0.crmd_opport_concRow = CType(ds.crmd_opport_conc.Rows(0), dsOpportConc0.crmd_opport_concRow)

        ' Effacement de la pile des messages d'erreur
        Me.f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        '------------------------------------
        ' Vérification de l'intégrité des données
        '------------------------------------
        If Not Verify_Detail_Opport_Conc(ldrNewOppConc) Then
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Libellé par défaut du concurrent
        '------------------------------------
        If Not Verify_Unique_Id_Opport_conc(ldrNewOppConc) Then
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Lecture de l'Id 
        '------------------------------------
        ldrNewOppConc.id_opport_conc = oDataBase.GetNextId(eSchemaTable.crmd_opport_conc)

        If ldrNewOppConc.id_opport_conc = 0 Then
            _ErrorMsg = "" & oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Enregistrement dans la table des IDs
        '------------------------------------
        If moAppModif.Trace_Add(eSchemaTable.crmd_opport_conc, ldrNewOppConc.id_opport_conc) Then
        Else
            _ErrorMsg = moAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Ajout du concurrent
        '------------------------------------
        If moDataOpportConc.Update_Detail_Opport_Conc(ds) Then
        Else
            _ErrorMsg = moDataOpportConc.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Traces de mise à jour
        '------------------------------------
        If moAppOpport.Tracer_Modification_Opport(ldrNewOppConc.id_opport) Then

        Else
            _ErrorMsg = moAppOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Enregistrement
        '------------------------------------

        If oDataBase.Commit() Then

        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Nouveau concurrent d'une opportunité
    ''' </summary>
    Public Sub New_Detail_opport_conc(ByVal ds As dsOpportConc0, ByVal p_id_opport As Integer)

        Dim ldr As dsOpportConc0.crmd_opport_concRow

        ds.Clear()
        ldr = ds.crmd_opport_conc.Newcrmd_opport_concRow()
        ldr.id_opport_conc = 0
        ldr.id_env = CByte(_Id_env)
        ldr.id_opport = p_id_opport
        ldr.id_societe = 0
        ldr.id_contact = 0
        ldr.id_niv_concur = 0
        ldr.montant_eval = 0
        ldr.objet_conc = ""
        ldr.memo_conc = ""
        ldr.annule = False
        ds.crmd_opport_conc.Addcrmd_opport_concRow(ldr)

    End Sub

    ''' <summary>
    ''' Enregistre les changements d'un concurrent sur l'opportunité (contrôles, traçabilité)
    ''' </summary>
    Public Function Update_Detail_opport_conc(ByVal ds As dsOpportConc0) As Boolean

        Dim ldr As dsOpportConc0.crmd_opport_concRow = CType(ds.crmd_opport_conc.Rows(0), dsOpportConc0.crmd_opport_concRow)

        Me.f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        If Not Verify_Detail_Opport_Conc(ldr) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not moAppModif.Extract_Changes(ds, eSchemaTable.crmd_opport_conc, ldr.id_opport_conc, ds.crmd_opport_conc.TableName, "") Then
            _ErrorMsg = moAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not moDataOpportConc.Update_Detail_Opport_Conc(ds) Then
            _ErrorMsg = moDataOpportConc.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not moAppOpport.Tracer_Modification_Opport(ldr.id_opport) Then
            _ErrorMsg = moAppOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Suppression d'un concurrent
    ''' </summary>
    ''' <param name="p_id_opport_conc">Id du Concurrent</param>
    ''' <param name="p_id_opport">Id de l'opportunité</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function Remove_opport_conc(ByVal p_id_opport_conc As Integer, ByVal p_id_opport As Integer) As Boolean

        ' Effacement de la pile des messages d'erreur
        Me.f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        '------------------------------------
        ' Trace de la suppression logique
        '------------------------------------
        If moAppModif.Trace_Logical_Remove(eSchemaTable.crmd_opport_conc, p_id_opport_conc) Then
        Else
            _ErrorMsg = moAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Suppression du concurrent
        '------------------------------------
        If moDataOpportConc.Remove_Opport_Conc(p_id_opport_conc) Then
        Else
            oDataBase.Rollback()
            Return False
        End If


        '------------------------------------
        ' Traces de mise à jour
        '------------------------------------
        If moAppOpport.Tracer_Modification_Opport(p_id_opport) Then

        Else
            _ErrorMsg = moAppOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        '------------------------------------
        ' Enregistrement
        '------------------------------------
        If oDataBase.Commit Then
        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Méthodes privées "

    ''' <summary>
    ''' Vérification  de l'intégrité de la donnée concurrent sur l'opportunité
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function Verify_Detail_Opport_Conc(ByVal x As dsOpportConc0.crmd_opport_concRow) As Boolean

        Dim loDataOpportPart As claDataOpportPart

        '------------------------------------
        ' Test la présence de la société concurrente
        '------------------------------------
        If x.id_societe <= 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        '------------------------------------
        ' Test si le concurrent n'est pas la société de l'opportunité
        '------------------------------------
        If Not Me.moDataOpportConc.GetIdSociete_ByOpport(x.id_opport) Then Return False

        If Me.moDataOpportConc.Result_Id = x.id_societe Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        '------------------------------------
        'Vérifie si la concurrence existe déja sur l'opportunité
        '------------------------------------
        If Not Me.moDataOpportConc.Count_ByOpport_Societe(x.id_opport, x.id_societe, x.id_opport_conc) Then Return False

        If Me.moDataOpportConc.Result_Count > 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        '------------------------------------
        ' Test si la société n'est pas un partenaire sur cette opportunité
        '------------------------------------
        loDataOpportPart = New claDataOpportPart(Me._Id_env, oDataBase)

        If Not loDataOpportPart.Count_ByOpport_Societe(x.id_opport, x.id_societe, 0) Then Return False

        If loDataOpportPart.Result_Count > 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Attribue un libellé par défaut unique au concurrent si son objet n'est pas renseigné
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Verify_Unique_Id_Opport_conc(ByVal x As dsOpportConc0.crmd_opport_concRow) As Boolean

        Dim liId As Integer = 1
        Dim liNum As Integer = 0

        If x.objet_conc.Trim.Length = 0 Then
            Do While liId > 0
                liNum += 1
                x.objet_conc = Loc.GetText(Asy.IdRes, "", "", New String() {}) & " " & liNum.ToString()
                If Not moDataOpportConc.GetId_ByObjet(x.objet_conc) Then Return False
                liId = moDataOpportConc.Result_Id
            Loop
        End If

        Return True
    End Function


#End Region

End Class
