' Application-level logic for the partners of an opportunity, on top of the claDataOpportPart data
' layer and the shared oDataBase connection from claAppRoot. Screens fill a list or a single-row
' detail dataset, prepare a blank row with New_Detail_Opport_Part, then save it with
' Add_Detail_Opport_Part or Update_Detail_Opport_Part or delete by id with Remove_Opport_Part.
' Each write runs in one transaction: duplicate and keyword checks, change tracing through
' claAppModif, the data write, then a modification trace on the parent opportunity through
' claAppOpport. Any failing step rolls back and leaves its text in _ErrorMsg.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Imports CalreVo.Kernel.StringTools

Public Class claAppOpportPart
    Inherits claAppRoot

    Private _dataOp As claDataOpportPart
    Private _appModif As claAppModif
    Private _appOpp As claAppOpport

    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New(p_oBag)

        ' All three helpers are built once per instance, so every method shares the same
        ' environment id and database connection, and therefore the same open transaction.
        _dataOp = New claDataOpportPart(_Id_env, oDataBase)
        _appModif = New claAppModif()
        _appOpp = New claAppOpport(_oBag)

    End Sub

    Public Sub Fill_Liste_Opport_Part(ds As dsOpportPart1, p_id_opport As Integer)

        ' Clearing first stops rows from an earlier opportunity from staying mixed into the list.
        ds.Clear()

        Me._dataOp.Fill_Liste_Opport_Part(ds, p_id_opport)

        ' transormation de _chaine double ligne en mono-ligne
        ' en ne gardant que la première ligne avec fleche 
        For Each REC As Global.ReflexClient.Common.dsOpportPart1.crmd_opport_partRow In ds.crmd_opport_part.Rows
            ' A multi-line memo is cut down to its first line for the list grid, so these rows are
            ' for display only.
            REC.memo_part = Get_1stLine(REC.memo_part, True)
        Next

    End Sub

    Public Function Fill_Detail_Opport_Part(ds As dsOpportPart0, p_id_Opport_Part As Integer) As Boolean
        Fill_Detail_Opport_Part = False
        f_Raz_indicateurs()

        ' The dataset is cleared even when the fill fails, so on False the caller holds an empty
        ' dataset and the data layer's message.
        ds.Clear()

        If Not _dataOp.Fill_Detail_Opport_Part(ds, p_id_Opport_Part) Then
            Me._ErrorMsg = _dataOp.ErrorMsg
            If Not Fill_Detail_Opport_Part Then Exit Function
        End If

        Fill_Detail_Opport_Part = True
        Exit Function

    End Function

    ''' <summary>Nouveau partenaire d'une opportunité.</summary>
    Public Sub New_Detail_Opport_Part(ds As dsOpportPart0, p_id_opport As Integer)
        ' Builds the single row that Add_Detail_Opport_Part and Update_Detail_Opport_Part later
        ' read at index 0. An id of 0 marks it as not yet saved; Add replaces it with a generated
        ' id.
        Dim vl_rec As dsOpportPart0.crmd_opport_partRow

        ds.Clear()
        vl_rec = ds.crmd_opport_part.Newcrmd_opport_partRow()
        vl_rec.id_opport_part = 0
        ' The environment id is stored as a byte, so CByte throws for a value above 255.
        vl_rec.id_env = CByte(_Id_env)
        vl_rec.id_opport = p_id_opport
        vl_rec.id_societe = 0
        vl_rec.id_contact = 0
        vl_rec.objet_part = ""
        vl_rec.memo_part = ""
        vl_rec.annule = False
        ds.crmd_opport_part.Addcrmd_opport_partRow(vl_rec)
    End Sub

    Public Function Add_Detail_Opport_Part(ds As dsOpportPart0) As Boolean
        Add_Detail_Opport_Part = False
        Dim vl_rec As dsOpportPart0.crmd_opport_partRow
        ' Precondition: the dataset holds the row to save at index 0, as made by
        ' New_Detail_Opport_Part.
        vl_rec = ds.crmd_opport_part(0)

        Me.f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        ' Both checks run inside the transaction and are undone on failure. Test_NomPartMotCle may
        ' also write a generated objet_part into the row, and the data write below saves that
        ' name.
        If Not Me.Test_Doublon(vl_rec) Then
            oDataBase.Rollback()
            Add_Detail_Opport_Part = False
            If Not Add_Detail_Opport_Part Then Exit Function
        End If
        If Not Me.Test_NomPartMotCle(vl_rec) Then
            oDataBase.Rollback()
            Add_Detail_Opport_Part = False
            If Not Add_Detail_Opport_Part Then Exit Function
        End If

        ' The id is taken only after validation succeeds. A returned 0 is treated as failure, and
        ' the message joins a localized prefix with the database error.
        vl_rec.id_opport_part = oDataBase.GetNextId(eSchemaTable.crmd_opport_part)
        If vl_rec.id_opport_part = 0 Then
            _ErrorMsg = t.bdy("", 60327) + oDataBase.ErrorMsg
            oDataBase.Rollback()
            Add_Detail_Opport_Part = False
            Exit Function
        End If

        ' The add trace uses the new id, so it must come after GetNextId and before the row is
        ' written.
        If Not Me._appModif.Trace_Add(eSchemaTable.crmd_opport_part, vl_rec.id_opport_part) Then
            Me._ErrorMsg = Me._appModif.ErrorMsg
            oDataBase.Rollback()
            Add_Detail_Opport_Part = False
            Exit Function
        End If

        If Not _dataOp.Update_Detail_Opport_Part(ds) Then
            Me._ErrorMsg = _dataOp.ErrorMsg
            oDataBase.Rollback()
            Add_Detail_Opport_Part = False
            Exit Function
        End If

        ' Every partner change is also recorded on the parent opportunity, in the same
        ' transaction, so a failure there undoes the partner write too.
        If Not Me._appOpp.Tracer_Modification_Opport(vl_rec.id_opport) Then
            Me._ErrorMsg = Me._appOpp.ErrorMsg
            oDataBase.Rollback()
            Add_Detail_Opport_Part = False
            Exit Function
        End If

        ' No rollback follows a failed commit; only the message is kept.
        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Add_Detail_Opport_Part = False
            If Not Add_Detail_Opport_Part Then Exit Function
        End If

        Add_Detail_Opport_Part = True

    End Function

    Public Function Update_Detail_Opport_Part(ds As dsOpportPart0) As Boolean
        Update_Detail_Opport_Part = False

        Dim vl_rec As dsOpportPart0.crmd_opport_partRow
        vl_rec = ds.crmd_opport_part(0)

        Me.f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        If Not Me.Test_Doublon(vl_rec) Then
            oDataBase.Rollback()
            Update_Detail_Opport_Part = False
            If Not Update_Detail_Opport_Part Then Exit Function
        End If
        If Not Me.Test_NomPartMotCle(vl_rec) Then
            oDataBase.Rollback()
            Update_Detail_Opport_Part = False
            If Not Update_Detail_Opport_Part Then Exit Function
        End If

        ' Changes are pulled from the dataset before the data layer writes it.
        If Not Me._appModif.Extract_Changes(ds, eSchemaTable.crmd_opport_part, vl_rec.id_opport_part, "", "") Then
            Me._ErrorMsg = Me._appModif.ErrorMsg
            oDataBase.Rollback()
            Update_Detail_Opport_Part = False
            If Not Update_Detail_Opport_Part Then Exit Function
        End If

        If Not _dataOp.Update_Detail_Opport_Part(ds) Then
            Me._ErrorMsg = _dataOp.ErrorMsg
            oDataBase.Rollback()
            Update_Detail_Opport_Part = False
            If Not Update_Detail_Opport_Part Then Exit Function
        End If

        If Not Me._appOpp.Tracer_Modification_Opport(vl_rec.id_opport) Then
            Me._ErrorMsg = Me._appOpp.ErrorMsg
            oDataBase.Rollback()
            Update_Detail_Opport_Part = False
            If Not Update_Detail_Opport_Part Then Exit Function
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Update_Detail_Opport_Part = False
            If Not Update_Detail_Opport_Part Then Exit Function
        End If

        Update_Detail_Opport_Part = True

    End Function

    Public Function Remove_Opport_Part(p_id_Opport_Part As Integer, p_id_opport As Integer) As Boolean
        Remove_Opport_Part = False

        f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        ' The removal trace is written first and is undone along with everything else if a later
        ' step fails.
        If Not _appModif.Trace_Logical_Remove(eSchemaTable.crmd_opport_part, p_id_Opport_Part) Then
            Me._ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Remove_Opport_Part = False
            If Not Remove_Opport_Part Then Exit Function
        End If

        If Not Me._dataOp.Remove_Opport_Part(p_id_Opport_Part) Then
            oDataBase.Rollback()
            Remove_Opport_Part = False
            If Not Remove_Opport_Part Then Exit Function
        End If

        If Not Me._appOpp.Tracer_Modification_Opport(p_id_opport) Then
            Me._ErrorMsg = Me._appOpp.ErrorMsg
            oDataBase.Rollback()
            Remove_Opport_Part = False
            If Not Remove_Opport_Part Then Exit Function
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Remove_Opport_Part = False
            If Not Remove_Opport_Part Then Exit Function
        End If

        Remove_Opport_Part = True
    End Function

    ''' <summary>
    ''' Returns False only when the lookup query fails. A non-blank objet_part is left as it is, and
    ''' the check returns True.
    ''' </summary>
    Private Function Test_NomPartMotCle(x As dsOpportPart0.crmd_opport_partRow) As Boolean

        Test_NomPartMotCle = False

        Dim vl_Id As Integer = 1
        Dim vl_Ind As Integer = 0

        ' Test si mot clé défini
        If x.objet_part.Trim.Length = 0 Then
            ' Tries the localized label with suffixes -1, -2 and so on until GetId_ByObjet finds
            ' no matching id (Result_Id of 0 or less). Example: if "label-1" and "label-2" exist,
            ' the row gets "label-3".
            While vl_Id > 0
                vl_Ind += 1
                x.objet_part = Loc.GetText(Asy.IdRes, 58437, t.bdy("", 60372)) + "-" + vl_Ind.ToString
                If Not _dataOp.GetId_ByObjet(x.objet_part) Then
                    If Not Test_NomPartMotCle Then Exit Function
                End If
                vl_Id = _dataOp.Result_Id
            End While

        End If

        Test_NomPartMotCle = True

    End Function

    ''' <summary>
    ''' Sets a localized message and returns False when the row has no company, when the company is
    ''' the opportunity's own company, or when the company already appears as a partner or in
    ''' claDataOpportConc for this opportunity.
    ''' </summary>
    Private Function Test_Doublon(x As dsOpportPart0.crmd_opport_partRow) As Boolean

        Test_Doublon = False

        If x.id_societe <= 0 Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, 61893, t.bdy("", 63331))

            If Not Test_Doublon Then Exit Function
        End If

        ' Tets de doublon du nom par dans le scope de l'opport
        If Not _dataOp.GetIdSociete_ByOpport(x.id_opport) Then
            If Not Test_Doublon Then Exit Function
        End If

        ' Result_Id here is the company of the opportunity itself, read by the call just above.
        If _dataOp.Result_Id = x.id_societe Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, 61016, t.bdy("", 61312))

            If Not Test_Doublon Then Exit Function
        End If

        ' The row's own id is passed as the id to exclude, so on update the saved row is not
        ' counted against itself. On add it is still 0, because the id is only assigned after
        ' validation.
        If Not _dataOp.Count_ByOpport_Societe(x.id_opport, x.id_societe, x.id_opport_part) Then
            If Not Test_Doublon Then Exit Function
        End If

        If _dataOp.Result_Count > 0 Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, 60009, t.bdy("", 62463))

            If Not Test_Doublon Then Exit Function
        End If

        ' Test qu'il n'y a pas un composant au nom identique
        Dim _dataConc As New claDataOpportConc(_Id_env, oDataBase)

        ' An exclusion id of 0 here means every claDataOpportConc row for this opportunity and
        ' company counts.
        If Not _dataConc.Count_ByOpport_Societe(x.id_opport, x.id_societe, 0) Then
            If Not Test_Doublon Then Exit Function
        End If

        If _dataConc.Result_Count > 0 Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, 60516, t.bdy("", 57873))

            If Not Test_Doublon Then Exit Function
        End If

        Test_Doublon = True

    End Function

End Class
