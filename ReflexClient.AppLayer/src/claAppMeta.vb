' Manages the metadata blocks of one record in a given schema table, held as rows of a typed
' dataset with one row per block number, counting from 0 up to the block count read at
' construction. The presenter either builds blank blocks or loads the stored ones and tops up
' missing numbers with blank rows, then saves through Update_Blocs_Meta_data.
' Update_Blocs_Meta_data journals the changes through the modification helper before the data
' object writes them. Every public operation first calls f_Raz_indicateurs. The Boolean ones copy
' the failing helper's ErrorMsg and return False.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Partial Public Class claAppMeta
    Inherits claAppRoot
    Dim _oAppModif As claAppModif

    Dim _oDona As claDataMeta
    Dim _cRO As dsMetaList0
    Dim _rowRO As dsMetaListElt0
    Private _dicType As dicTypeMetaChamp
    ''' <summary>
    ''' Read once in the constructor; when it is zero, both New_Blocs_Meta_data and
    ''' Fill_Blocs_Meta_data leave the dataset cleared and add nothing.
    ''' </summary>
    Dim _nombre_Blocs_Meta_data As Integer
    Dim _ID_table As eSchemaTable
    Public ReadOnly Property Id_Table() As Integer
        Get
            Return _ID_table
        End Get

    End Property
    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Table As eSchemaTable)
        MyBase.New(p_Bag)
        _ID_table = p_Id_Table


        _dicType = New dicTypeMetaChamp(_oBag)

        _oDona = New claDataMeta(CByte(_Id_env), p_Id_Table, oDataBase)
        _nombre_Blocs_Meta_data = _oDona.Get_Nb_Blocs_Data

        _oAppModif = New claAppModif
    End Sub
    ''' <summary>
    ''' Appelée par le presenter pour mettre jour le Dataset
    ''' </summary>
    Public Sub New_Blocs_Meta_data(ByVal ds As dsMetaData0)
        f_Raz_indicateurs()

        ds.Clear()

        If _nombre_Blocs_Meta_data = 0 Then Exit Sub

        For iBloc As Integer = 0 To _nombre_Blocs_Meta_data - 1

            Ajouter_Bloc_Meta_data(ds, iBloc)

        Next

    End Sub
    Private Sub Completer_Blocs_Meta_data(ByVal x As dsMetaData0)
        For iBloc As Integer = 0 To _nombre_Blocs_Meta_data - 1
            ' Only block numbers missing after the load get a blank row; with a count of 3 and
            ' stored blocks 0 and 2, only block 1 is added.
            If x.crmd_meta_data.FindByNumBloc(iBloc) IsNot Nothing Then
                Continue For
            End If
            Ajouter_Bloc_Meta_data(x, iBloc)
        Next
    End Sub

    ''' <summary>
    ''' Appelée par le presenter pour mettre jour le Dataset
    ''' </summary>
    Public Sub Fill_Blocs_Meta_data(ByVal ds As dsMetaData0, ByVal p_id_cle_table As Integer)
        f_Raz_indicateurs()

        ds.Clear()

        If _nombre_Blocs_Meta_data = 0 Then Exit Sub

        _oDona.Fill_Liste_Meta_Data_ByCleParent(ds, p_id_cle_table)


        ' Accepting here marks the loaded rows Unchanged, so only the blank filler rows added next
        ' stay Added and are keyed and inserted on save.
        ds.AcceptChanges()

        Completer_Blocs_Meta_data(ds)
    End Sub
    ''' <summary>Ajoute au dataset la ligne vide du bloc de cent champs p_Num_Bloc.</summary>
    Private Sub Ajouter_Bloc_Meta_data(ByVal ds As dsMetaData0, ByVal p_Num_Bloc As Integer)
        Dim l_Row As dsMetaData0.crmd_meta_dataRow = ds.crmd_meta_data.Newcrmd_meta_dataRow()
        ' Temporary negative ids follow the row count, giving -1, -2, -3 as rows are appended to
        ' an otherwise untouched table.
        l_Row.id_meta_data = -(ds.crmd_meta_data.Rows.Count + 1)
        l_Row.id_table = CByte(_ID_table)
        ' Placeholder key; Update_Blocs_Meta_data overwrites it on every Added row with the parent
        ' record's key.
        l_Row.id_cle_table = 0
        l_Row.num_bloc_centaine = CByte(p_Num_Bloc)
        l_Row.annule = False
        ds.crmd_meta_data.Addcrmd_meta_dataRow(l_Row)
    End Sub

    ''' <summary>
    ''' Enregistre les blocs de l'enregistrement p_id_cle_table : les blocs ajoutés prennent sa clé, les changements
    ''' des blocs lus sont journalisés, puis tout est écrit.
    ''' </summary>
    Public Function Update_Blocs_Meta_data(ByVal ds As dsMetaData0, ByVal p_id_cle_table As Integer) As Boolean
        f_Raz_indicateurs()

        ' A missing or unchanged dataset counts as success without touching the journal or the
        ' store.
        If ds Is Nothing OrElse ds.HasChanges() = False Then Return True

        For Each l_Row As dsMetaData0.crmd_meta_dataRow In ds.crmd_meta_data.Rows
            ' The key is set before Extract_Changes so that both the journal and the write see the
            ' real parent key.
            If l_Row.RowState = DataRowState.Added Then l_Row.id_cle_table = p_id_cle_table
        Next
        If Not _oAppModif.Extract_Changes(ds, eSchemaTable.crmd_meta_data, p_id_cle_table, ds.crmd_meta_data.TableName, "") Then
            _ErrorMsg = _oAppModif.ErrorMsg
            Return False
        End If

        If Not _oDona.Update_Detail_Meta_Data(ds) Then
            _ErrorMsg = _oDona.ErrorMsg
            Return False
        End If
        ' Changes are accepted only after a successful write, so a failed save leaves them pending
        ' for a retry.
        ds.AcceptChanges()
        Return True
    End Function

    Public Function Remove_Meta_data_ByCle(ByVal p_id_cle_table As Integer) As Boolean
        f_Raz_indicateurs()

        Dim ds As New dsMetaData0
        _oDona.Fill_Liste_Meta_Data_ByCleParent(ds, p_id_cle_table)

        For Each rowRO As dsMetaData0.crmd_meta_dataRow In ds.crmd_meta_data.Rows
            ' Each row is journalled, then removed. The loop stops at the first failure, and rows
            ' already handled stay removed.
            If Not _oAppModif.Trace_Logical_Remove(eSchemaTable.crmd_meta_data, rowRO.id_meta_data) Then
                _ErrorMsg = _oAppModif.ErrorMsg
                Return False
            End If

            If Not _oDona.Remove_Meta_Data_ById(rowRO.id_meta_data) Then
                _ErrorMsg = _oDona.ErrorMsg
                Return False
            End If
        Next
        Return True
    End Function
    Public Function UnRemove_Meta_data_ByCle(ByVal p_id_cle_table As Integer) As Boolean
        f_Raz_indicateurs()

        Dim ds As New dsMetaData0
        _oDona.Fill_Liste_Meta_Data_ByCleParent(ds, p_id_cle_table)

        For Each rowRO As dsMetaData0.crmd_meta_dataRow In ds.crmd_meta_data.Rows
            ' This mirrors the removal loop, journalling each restore before applying it and
            ' stopping at the first failure.
            If Not _oAppModif.Trace_Logical_UnRemove(eSchemaTable.crmd_meta_data, rowRO.id_meta_data) Then
                _ErrorMsg = _oAppModif.ErrorMsg
                Return False
            End If

            If Not _oDona.UnRemove_Meta_Data_ById(rowRO.id_meta_data) Then
                _ErrorMsg = _oDona.ErrorMsg
                Return False
            End If
        Next
        Return True
    End Function

End Class
