' Application-layer logic for parent/subsidiary company links stored as crmd_filiale rows: it
' loads lists with per-row counts, validates and inserts a link, changes its capital percentage,
' and removes it. Each write method clears the message, opens a transaction on oDataBase,
' validates, writes an audit entry through claAppModif, calls the matching claDataFiliale method,
' then commits. A failed step before the commit rolls back and returns False, with the reason,
' when one is set, readable from ErrorMsg. The data-layer object hands back query results through
' properties such as Result_Count and Result_Id, so each result must be read before the next query
' call.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Public Class claAppFiliale
    'data-layer object
    Private mv_dlData As DataLayer.claDataFiliale
    Private mv_appModif As claAppModif
    'Bag context information
    Private mv_id_env As Int32
    'Bag user inforamtion
    Private mv_id_user As Int32

    Private mv_libelle As String = ""
    Private mv_code As String
    Private mv_info_comp As String

    Public Sub New(ByVal p_Bag As Common.claBag)
        mv_code = ""
        mv_info_comp = ""
        mv_id_env = p_Bag.UserInfo.Id_Env
        mv_id_user = p_Bag.UserInfo.Id_User
        ' CType to Byte throws an OverflowException when the environment id is outside 0 to 255.
        mv_dlData = New DataLayer.claDataFiliale(CType(mv_id_env, Byte), p_Bag.UserInfo, oDataBase)
        mv_appModif = New claAppModif
    End Sub

    Public ReadOnly Property ErrorMsg() As String
        Get
            ' Holds the reason from the latest Add, Update or Remove call, since each one clears
            ' it first; Fill does not clear it.
            Return mv_libelle
        End Get
    End Property

    Private Sub InitializeData()
        mv_libelle = ""
    End Sub

#Region "Fill"

    Public Sub Fill_Liste_Filiale(ByVal ds As dsFiliale1, ByVal p_id_societe As Int32)

        ds.Clear()

        mv_dlData.Fill_Liste_Filiale(ds, p_id_societe)

        ' Each row names two companies, and the counts are taken for the one that is not
        ' p_id_societe. With p_id_societe 5, a row with mere 3 and filiale 5 is counted for
        ' company 3, and a row with mere 5 and filiale 8 for company 8.
        For Each drAdrContact As dsFiliale1.crmd_filialeRow In ds.crmd_filiale.Rows
            If drAdrContact.id_societe_filiale = p_id_societe Then
                ' Each Count call overwrites Result_Count, so the value is copied into the row
                ' before the next Count call.
                mv_dlData.Count_ByIdSocieteMere(drAdrContact.id_societe_mere)
                drAdrContact.nb_societe_filiale = mv_dlData.Result_Count
                mv_dlData.Count_ByIdSocieteFiliale(drAdrContact.id_societe_mere)
                drAdrContact.nb_societe_mere = mv_dlData.Result_Count
            Else
                mv_dlData.Count_ByIdSocieteMere(drAdrContact.id_societe_filiale)
                drAdrContact.nb_societe_filiale = mv_dlData.Result_Count
                mv_dlData.Count_ByIdSocieteFiliale(drAdrContact.id_societe_filiale)
                drAdrContact.nb_societe_mere = mv_dlData.Result_Count
            End If
        Next
    End Sub

#End Region

#Region "Add"

    Public Function Add_Detail_Filiale(ByVal ds As dsFiliale0) As Boolean
        ' Reads only the first row, so ds must hold at least one row, as New_Detail_Filiale
        ' provides.
        Dim drFiliale As dsFiliale0.crmd_filialeRow = CType(ds.crmd_filiale.Rows.Item(0), dsFiliale0.crmd_filialeRow)

        InitializeData()

        ' The transaction opens before validation, so the duplicate and capitalisation lookups run
        ' in the same transaction as the insert.
        oDataBase.BeginTransaction()

        If Not IsValiderAdd(drFiliale) Then
            oDataBase.Rollback()
            Return False
        End If

        ' Example: a capitalisation of 70 with pourcentage 30 totals 100 and passes, while
        ' pourcentage 31 totals 101 and is rejected.
        If ValiderPourcentage(drFiliale.id_societe_filiale, drFiliale.pourcentage) = False Then
            oDataBase.Rollback()
            Return False
        End If
        'Add Filiale
        drFiliale.id_filiale = CInt(oDataBase.GetNextId(eSchemaTable.tfilial))
        ' A result of 0 means no id was allocated; concatenating with an empty string turns a
        ' Nothing message into an empty one.
        If drFiliale.id_filiale = 0 Then
            mv_libelle = "" & oDataBase.ErrorMsg
            GoTo Rollback
        End If

        ' The audit entry is written before the row, so both are committed or rolled back
        ' together.
        If Not mv_appModif.Trace_Add(eSchemaTable.tfilial, drFiliale.id_filiale) Then
            mv_libelle = mv_appModif.ErrorMsg
            GoTo Rollback
        End If
        'Add Filiale element
        If Not mv_dlData.Update_Detail_Filiale(ds) Then
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit = False Then
            mv_libelle = oDataBase.ErrorMsg
            Return False
        End If
        Return True

Rollback:
        oDataBase.Rollback()
        Return False
    End Function

#Region "Is Valider"

    Private Function IsValiderAdd(ByVal drFiliale As dsFiliale0.crmd_filialeRow) As Boolean

        ' Zero marks a company that was not chosen, which is the value New_Detail_Filiale puts in
        ' both ids.
        If drFiliale.id_societe_mere = 0 Or drFiliale.id_societe_filiale = 0 Then
            mv_libelle = Loc.GetText(Asy.IdRes, "Application", "Aucune Société mère et/ou filiale n'est séléctionnée.")
            GoTo Rollback
        End If
        'FICH 57859 la societe mere et filiale  doivent etre differentes
        If drFiliale.id_societe_mere = drFiliale.id_societe_filiale Then
            mv_libelle = Loc.GetText(Asy.IdRes, "", "")
            GoTo Rollback
        End If

        'FICH 57859 vérifier la cohorence de relation
        If mv_dlData.GetId_ByIdSociete(drFiliale.id_societe_mere, drFiliale.id_societe_filiale, drFiliale.id_relation) = False Then
            GoTo Rollback
        End If
        If mv_dlData.Result_Id > 0 Then
            'L'enregistrement existe déjà.
            mv_libelle = Loc.GetText(Asy.IdRes, "", "")
            GoTo Rollback
        End If

        Return True
' This label only returns False, and the caller performs the rollback.
Rollback:
        Return False
    End Function
    'la capitalisation d'une societe ne doit pas depasser 100 % 
    Private Function ValiderPourcentage(ByVal id_societe_filiale As Int32, ByVal pourcentage As Int32) As Boolean
        Dim pourcentageactuel As Int32
        If mv_dlData.GetCapitalisation(id_societe_filiale) = False Then
            Return False
        End If
        pourcentageactuel = mv_dlData.Result_Capitalisation
        ' The limit is inclusive, so a total of exactly 100 is accepted.
        Dim total As Int32 = (pourcentageactuel + pourcentage)
        If total > 100 Then
            mv_libelle = Loc.GetText(Asy.IdRes, "", "", total.ToString)
            Return False
        End If

        Return True
    End Function
#End Region

#End Region

#Region "New / Update"

    Public Sub New_Detail_Filiale(ByVal ds As dsFiliale0)
        Dim dr As dsFiliale0.crmd_filialeRow

        ds.Clear()
        ' Leaves a single row with every id at zero and the current environment, which
        ' IsValiderAdd rejects until both companies are set.
        dr = ds.crmd_filiale.Newcrmd_filialeRow()
        dr.id_filiale = 0
        dr.id_env = CByte(mv_id_env)
        dr.id_societe_mere = 0
        dr.id_societe_filiale = 0
        dr.id_relation = 0
        dr.pourcentage = 0
        ds.crmd_filiale.Addcrmd_filialeRow(dr)
    End Sub

    ''' <summary>
    ''' Nouveau pourcentage de capital d'une relation : la capitalisation de la filiale, l'ancien pourcentage
    ''' retiré, ne dépasse pas 100 %.
    ''' </summary>
    Public Function Update_Pourcentage(ByVal p_id_Filiale As Int32, ByVal p_id_societe_filiale As Int32, ByVal p_Ancien_Pourcentage As Int32, ByVal p_Nouveau_Pourcentage As Byte) As Boolean
        Dim l_dt As New dsFiliale0.crmd_filialeDataTable

        InitializeData()

        oDataBase.BeginTransaction()

        ' Only the difference is checked, because the old percentage is already in the
        ' capitalisation. Example: capitalisation 90, old 30 and new 40 give 90 + 10 = 100, which
        ' passes; new 45 gives 105, which is rejected.
        If ValiderPourcentage(p_id_societe_filiale, CInt(p_Nouveau_Pourcentage) - p_Ancien_Pourcentage) = False Then
            GoTo Rollback
        End If

        ' The empty table serves only to resolve the id of the pourcentage column for the audit
        ' trace, after IdentifyColumns has run on it.
        l_dt.IdentifyColumns()
        If Not mv_appModif.Trace_Update(eSchemaTable.tfilial, mv_appModif.ColumnName_2_IdColumn(l_dt, l_dt.pourcentageColumn.ColumnName), p_id_Filiale, CInt(p_Nouveau_Pourcentage)) Then
            mv_libelle = mv_appModif.ErrorMsg
            GoTo Rollback
        End If

        If Not mv_dlData.Update_Pourcentage(p_id_Filiale, p_Nouveau_Pourcentage) Then
            mv_libelle = mv_dlData.ErrorMsg
            GoTo Rollback
        End If

        ' A failed commit returns False without calling Rollback.
        If oDataBase.Commit = False Then
            mv_libelle = oDataBase.ErrorMsg
            Return False
        End If
        Return True

Rollback:
        oDataBase.Rollback()
        Return False
    End Function

#End Region

#Region "Delete"

    Public Function Remove_Filiale(ByVal p_id_Filiale As Int32) As Boolean

        InitializeData()

        oDataBase.BeginTransaction()

        If Not IsValiderDelete(p_id_Filiale) Then
            oDataBase.Rollback()
            Return False
        End If

        ' The logical-removal trace is written before the data-layer removal, inside the same
        ' transaction.
        If mv_appModif.Trace_Logical_Remove(eSchemaTable.tfilial, p_id_Filiale) = False Then
            mv_libelle = mv_appModif.ErrorMsg
            GoTo Rollback
        End If

        If Not mv_dlData.Remove_Filiale(p_id_Filiale) Then
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit = False Then
            mv_libelle = oDataBase.ErrorMsg
            Return False
        End If
        Return True

Rollback:
        oDataBase.Rollback()
        Return False
    End Function

    Private Function IsValiderDelete(ByVal p_id_Filiale As Int32) As Boolean
        Return True
    End Function

#End Region

End Class
