' Runs project creation, update, logical removal and restore as single transactions on the shared
' oDataBase connection, and also fills project lists, details and labels. Each write method clears
' ErrorMsg, begins a transaction, runs a check, records a trace through claAppModif, writes
' through claDataProjet and commits. A failure before the commit rolls back and returns False.
' Callers read ErrorMsg after a False result.
Imports ReflexClient.DataLayer
Imports ReflexClient.Common

Public Class claAppProjet
    Private m_oBag As claBag

    'Objets applicatifs utilisés pour manipuler les données
    Private m_oAppModif As claAppModif
    Private m_oAppCache As claAppCache

    'Objets métier (data layer) utilisés pour manipuler les données
    Private m_oDataProjet As claDataProjet
    ''' <summary>
    ''' Created on the first removal check rather than in the constructor.
    ''' </summary>
    Private m_oDataOpport As claDataOpport

    'divers
    Private m_LibProjetZero As String = ""

    Private m_IdEnv As Integer  'id_env
    Private m_IdUser As Integer  'id_user
    Private m_ErrorMsg As String 'message d'erreur

    Public Sub New(ByVal p_obag As claBag)
        m_ErrorMsg = ""
        m_oBag = p_obag
        m_IdEnv = p_obag.UserInfo.Id_Env
        m_IdUser = p_obag.UserInfo.Id_User

        m_oDataProjet = New claDataProjet(m_IdEnv, oDataBase)
        m_oAppModif = New claAppModif()

        m_oAppCache = New claAppCache(m_IdEnv, p_obag.UserInfo, False)
    End Sub

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return m_ErrorMsg
        End Get
    End Property


    Private Sub ClearErrorMsg()
        m_ErrorMsg = ""
    End Sub

    Private Function GetLibProjetZero() As String
        If m_LibProjetZero.Length = 0 AndAlso m_oDataProjet.GetLib_ByIdProjet(0, False) Then
            m_LibProjetZero = m_oDataProjet.Result_Libelle
        End If
        Return m_LibProjetZero
    End Function


    ''' <summary>
    ''' Leaves the dataset with exactly one new row, initialised for the current environment, which
    ''' is the row that Add_Detail_Projet reads as Rows(0).
    ''' </summary>
    Public Sub New_Detail_Projet(ds As dsProjet0)
        Dim row As dsProjet0.crmd_projetRow

        ds.Clear()
        row = ds.crmd_projet.InitNewRow(m_IdEnv)
        ds.crmd_projet.Addcrmd_projetRow(row)
    End Sub

    Public Sub Fill_Detail_Projet(ds As dsProjet0, p_id_projet As Integer)
        ds.Clear()
        m_oDataProjet.Fill_Detail_projet(ds, p_id_projet)
    End Sub


    ''' <summary>
    ''' Expects the project in row 0 of crmd_projet. The label check, id allocation, trace and row
    ''' write all run inside one transaction.
    ''' </summary>
    Public Function Add_Detail_Projet(ds As dsProjet0) As Boolean
        Dim row As dsProjet0.crmd_projetRow
        row = CType(ds.crmd_projet.Rows(0), dsProjet0.crmd_projetRow)

        ClearErrorMsg()

        oDataBase.BeginTransaction()

        If Not CheckLibelle(row) Then
            oDataBase.Rollback()
            Return False
        End If

        row.id_projet = oDataBase.GetNextId(eSchemaTable.crmd_projet)

        ' A returned id of 0 counts as a failure, and the database message is appended to the
        ' local text.
        If row.id_projet = 0 Then
            m_ErrorMsg = "Echec génération nouvel Id" & oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oAppModif.Trace_Add(eSchemaTable.crmd_projet, row.id_projet) Then
            m_ErrorMsg = m_oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oDataProjet.Update_Detail_projet(ds) Then 'SQL Server ou Oracle KO 
            m_ErrorMsg = m_oDataProjet.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            m_ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Follows the same sequence as Add_Detail_Projet, but it keeps the id already in row 0 and
    ''' records the dataset's differences through Extract_Changes instead of an add trace.
    ''' </summary>
    Public Function Update_Detail_Projet(ds As dsProjet0) As Boolean
        Dim row As dsProjet0.crmd_projetRow
        row = CType(ds.crmd_projet.Rows(0), dsProjet0.crmd_projetRow)

        ClearErrorMsg()

        oDataBase.BeginTransaction()

        If Not CheckLibelle(row) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oAppModif.Extract_Changes(ds, eSchemaTable.crmd_projet, row.id_projet, "", "") Then
            m_ErrorMsg = m_oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oDataProjet.Update_Detail_projet(ds) Then 'SQL Server ou Oracle KO 
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            m_ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function


    Public Function Remove_Projet(p_id_projet As Integer) As Boolean
        ClearErrorMsg()

        oDataBase.BeginTransaction()

        If Not CheckRemoveProjet(p_id_projet) Then
            oDataBase.Rollback()
            Return False
        End If

        ' The removal is logical: it is traced as such and then handed to the data layer.
        ' UnRemove_Projet reverses it with the matching calls.
        If Not m_oAppModif.Trace_Logical_Remove(eSchemaTable.crmd_projet, p_id_projet) Then
            m_ErrorMsg = m_oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oDataProjet.Remove_Projet(p_id_projet) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            m_ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function


    Public Function UnRemove_Projet(p_id_projet As Integer) As Boolean
        ClearErrorMsg()

        oDataBase.BeginTransaction()

        If Not CheckUnRemoveProjet(p_id_projet) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oAppModif.Trace_Logical_UnRemove(eSchemaTable.crmd_projet, p_id_projet) Then
            m_ErrorMsg = m_oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not m_oDataProjet.UnRemove_Projet(p_id_projet) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            m_ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    Public Sub Fill_Liste_Projets(ds As dsProjet1)
        ds.Clear()
        m_oDataProjet.Fill_Liste_Projets(ds)
    End Sub

    ''' <summary>
    ''' Id 0 uses the cached label and ignores p_non_annule_seulement. Any other id is queried on
    ''' each call and yields "" when the lookup fails.
    ''' </summary>
    Public Function Get_Lib_Projet(p_Id_Projet As Integer, p_non_annule_seulement As Boolean) As String
        If p_Id_Projet = 0 Then
            Get_Lib_Projet = GetLibProjetZero()
        Else
            If m_oDataProjet.GetLib_ByIdProjet(p_Id_Projet, p_non_annule_seulement) Then
                Get_Lib_Projet = m_oDataProjet.Result_Libelle
            Else
                Get_Lib_Projet = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Refuses removal while opportunities reference the project, and a failed count query also
    ''' refuses it. One linked opportunity sets the singular message. More than one sets the plural
    ''' message with the count as parameter, so 3 links pass "3". Zero links allow the removal.
    ''' </summary>
    Private Function CheckRemoveProjet(p_id_projet As Integer) As Boolean
        Dim nb As Integer

        If m_oDataOpport Is Nothing Then
            m_oDataOpport = New claDataOpport(m_IdEnv, m_oBag.UserInfo, oDataBase)
        End If

        If Not m_oDataOpport.Count_ByIdProjet(p_id_projet) Then
            Return False
        End If

        nb = m_oDataOpport.Result_Count

        If nb = 1 Then
            m_ErrorMsg = Loc.GetText(Asy.IdRes, "Impossible de supprimer un(e) Projet", "opportunité liée(s) à ce(tte) Projet", New String() {})
            Return False
        End If

        If nb > 1 Then
            m_ErrorMsg = Loc.GetText(Asy.IdRes, "Impossible de supprimer un(e) Projet", "opportunités liée(s) à ce(tte) Projet", New String() {nb.ToString()})
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces a blank or whitespace-only label with the text Loc.GetText returns for "Projet
    ''' créé", then " le " and a counter. The counter tries 1, 2, 3 and so on until
    ''' GetId_ByLibProjet finds no project with that label. For example, if the label with counter 1
    ''' already exists, the row gets counter 2. A failed lookup returns False. A non-blank label is
    ''' accepted as is.
    ''' </summary>
    Private Function CheckLibelle(p_row As dsProjet0.crmd_projetRow) As Boolean
        Dim param_i As Integer = 0

        If p_row.lib_projet.Trim().Length = 0 Then
            Do
                param_i += 1
                p_row.lib_projet = Loc.GetText(Asy.IdRes, "Projet créé", "", New String() {}) & " le " & param_i.ToString()

                If Not m_oDataProjet.GetId_ByLibProjet(p_row.lib_projet) Then
                    Return False
                End If
            Loop While m_oDataProjet.Result_Id > 0
        End If

        Return True
    End Function

    ''' <summary>
    ''' Restoring has no precondition here, so this returns True every time.
    ''' </summary>
    Private Function CheckUnRemoveProjet(p_id_projet As Integer) As Boolean
        Return True
    End Function

End Class
