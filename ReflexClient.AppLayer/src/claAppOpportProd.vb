' Business layer for the products attached to an opportunity: it lists them, prepares and loads a
' single detail row, and adds, updates, removes or reorders products. Each write opens a
' transaction on the shared oDataBase, logs the change through claAppModif, writes through
' claDataOpportProd, then records a modification on the parent opportunity through claAppOpport
' before committing. Any failing step copies that component's ErrorMsg into _ErrorMsg, rolls back
' and returns False. A new detail is built in memory by New_Detail_opport_prod and only reaches
' the database when Add_Detail_opport_prod is called.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Public Class claAppOpportProd
    Inherits claAppRoot

    Private _dataOpportProd As claDataOpportProd
    Private _appModif As claAppModif
    Private _appOpport As claAppOpport
    ''' <summary>
    ''' Column index of "ordre_interet" in crmd_opport_prod, resolved once in the constructor and
    ''' passed to every Trace_Update call on the order.
    ''' </summary>
    Private _Col_Index_Ordre As Integer

#Region " Constructeur "

    Public Sub New(p_oBag As claBag)
        MyBase.New(p_oBag)
        ' The data layer shares the base class's oDataBase, so its writes belong to the
        ' transactions opened in this class.
        _dataOpportProd = New claDataOpportProd(CByte(_Id_env), oDataBase)
        _appModif = New claAppModif()
        _appOpport = New claAppOpport(_oBag)
        Init_Col_Index_Ordre()
    End Sub

    ''' <summary>
    ''' If the column is not found, -1 is kept in _Col_Index_Ordre and no exception is raised; the
    ''' failure is visible only through _ErrorMsg.
    ''' </summary>
    Private Sub Init_Col_Index_Ordre()
        Dim r As New dsOpportProd0

        r.crmd_opport_prod.IdentifyColumns()
        _Col_Index_Ordre = _appModif.ColumnName_2_IdColumn(r.crmd_opport_prod, "ordre_interet")
        If _Col_Index_Ordre = -1 Then
            _ErrorMsg = _appModif.ErrorMsg
        End If
    End Sub

#End Region

#Region " Traitement Fill "

    ''' <summary>
    ''' The dataset is cleared first, so it holds only the products of p_id_opport after the call.
    ''' </summary>
    Public Sub Fill_Liste_opport_prod(ds As dsOpportProd1, p_id_opport As Integer)

        ds.Clear()

        _dataOpportProd.Fill_Liste_opport_prod(ds, p_id_opport)

        'Supprimer les sauts de lignes (pour le tdbgrids)
        For Each r As dsOpportProd1.crmd_opport_prodRow In ds.crmd_opport_prod.Rows
            ' Each memo is reduced to its first line, so the list dataset no longer holds the full
            ' memo text.
            r.memo_prod = CalreVo.Kernel.StringTools.Get_1stLine(r.memo_prod, True)
        Next

    End Sub

#End Region

#Region " Traitement New "

    ''' <summary>
    ''' The row gets its defaults from the data layer, then the parent id; nothing is written to the
    ''' database.
    ''' </summary>
    Public Sub New_Detail_opport_prod(ds As dsOpportProd0, p_id_opport As Integer)

        'Il faut nettoyer la table avant de créer une nouvelle ligne
        ds.Clear()

        Dim oNewRow As dsOpportProd0.crmd_opport_prodRow
        oNewRow = ds.crmd_opport_prod.Newcrmd_opport_prodRow

        _dataOpportProd.Init_Row_Opport_prod(oNewRow)

        oNewRow.id_opport = p_id_opport

        ds.crmd_opport_prod.Addcrmd_opport_prodRow(oNewRow)

    End Sub

#End Region

#Region " Traitement Details "

    'Attention, désormais le détail créer (New) n'enregistre pas la ligne concernée dans la base de données
    'Ceci facilite grandement le traitement et reste plus logique.
    Public Function Fill_Detail_opport_prod(ds As dsOpportProd0, p_id_opport_prod As Integer) As Boolean
        ' Indicators are reset before loading, so a True result leaves no earlier error in
        ' _ErrorMsg.
        f_Raz_indicateurs()

        ds.Clear()

        'Récupérer les données de detail
        If Not _dataOpportProd.Fill_Detail_opport_prod(ds, p_id_opport_prod) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            Return False
        End If

        Return True
    End Function

#End Region

#Region " Traitement Add "

    ''' <summary>
    ''' Expects the single row prepared by New_Detail_opport_prod at index 0; an empty table makes
    ''' Rows(0) throw before any transaction is opened.
    ''' </summary>
    Public Function Add_Detail_opport_prod(ds As dsOpportProd0) As Boolean

        Dim _newRow As dsOpportProd0.crmd_opport_prodRow
        Dim _newRowA As DataRow
        _newRowA = ds.crmd_opport_prod.Rows(0)
        _newRow = DirectCast(_newRowA, dsOpportProd0.crmd_opport_prodRow)

        f_Raz_indicateurs()

        'début de la transaction
        oDataBase.BeginTransaction()

        ' The new key is assigned to the row before Trace_Add and the row write, so both use the
        ' same id; 0 is treated as failure to obtain an id.
        _newRow.id_opport_prod = CInt(oDataBase.GetNextId(eSchemaTable.crmd_opport_prod))

        If _newRow.id_opport_prod = 0 Then
            ' Concatenating with "" turns a Nothing message into an empty string.
            _ErrorMsg = "" & oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'Tracer dans tbl_modif
        If Not _appModif.Trace_Add(eSchemaTable.crmd_opport_prod, _newRow.id_opport_prod) Then
            _ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _dataOpportProd.Update_Detail_opport_prod(ds) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'Tracer aussi la modif dans l'opportunité
        If Not _appOpport.Tracer_Modification_Opport(_newRow.id_opport) Then
            _ErrorMsg = _appOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'Tout OK, on commit !
        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

#Region "  Traitement Update "

    ''' <summary>
    ''' Works on the row at index 0, like the add, and uses its id_opport_prod and id_opport for the
    ''' change log and the parent trace.
    ''' </summary>
    Public Function Update_Detail_opport_prod(ds As dsOpportProd0) As Boolean
        Dim _newRow As dsOpportProd0.crmd_opport_prodRow
        Dim row As DataRow
        row = ds.crmd_opport_prod.Rows(0)
        _newRow = DirectCast(row, dsOpportProd0.crmd_opport_prodRow)

        f_Raz_indicateurs()

        'début de la transaction
        oDataBase.BeginTransaction()

        ' Changes are extracted from the dataset before it is written, inside the same
        ' transaction, so a failure in either step undoes both.
        If Not _appModif.Extract_Changes(ds, eSchemaTable.crmd_opport_prod, _newRow.id_opport_prod, "", "") Then
            _ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _dataOpportProd.Update_Detail_opport_prod(ds) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _appOpport.Tracer_Modification_Opport(_newRow.id_opport) Then
            _ErrorMsg = _appOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'Tout OK, on commit !
        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Traitement de suppression d'un produit "

    ''' <summary>
    ''' ds must be the list loaded by Fill_Liste_opport_prod; p_Num_Ordre_Annule is the order of the
    ''' removed product.
    ''' </summary>
    Public Function Remove_opport_prod(ds As dsOpportProd1, p_id_opport_prod As Integer, p_Num_Ordre_Annule As Integer, p_id_opport As Integer) As Boolean
        Dim oRow As dsOpportProd1.crmd_opport_prodRow

        f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        If Not _appModif.Trace_Logical_Remove(eSchemaTable.crmd_opport_prod, p_id_opport_prod) Then
            _ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'Suppression dans crmd_opport_prod
        If Not _dataOpportProd.Remove_opport_prod(p_id_opport_prod) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'renumérotation des ordres de prochains produits
        For Each oRow In ds.crmd_opport_prod.Rows
            ' Only rows ranked after the removed one move up by one. For example, with orders 1,
            ' 2, 3, 4 and order 2 removed, the rows at 3 and 4 are written as 2 and 3. The removed
            ' row itself, if still in ds, has an order equal to p_Num_Ordre_Annule and is skipped.
            If oRow.ordre_interet > p_Num_Ordre_Annule Then
                If Not Update_Ordre(oRow) Then
                    ' Update_Ordre has already set _ErrorMsg, so only the rollback is needed here.
                    oDataBase.Rollback()
                    Return False
                End If
            End If
        Next

        'tracer la modif dans les modif sur opportunité
        If Not _appOpport.Tracer_Modification_Opport(p_id_opport) Then
            _ErrorMsg = _appOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

#End Region

#Region " Traitement interne d'update d'ordre "

    ''' <summary>
    ''' Logs the current order as the old value, then writes that order minus one to the database.
    ''' The row object is not assigned, and no transaction is opened here, so callers must already
    ''' hold one.
    ''' </summary>
    Private Function Update_Ordre(r As dsOpportProd1.crmd_opport_prodRow) As Boolean

        If Not _appModif.Trace_Update(eSchemaTable.crmd_opport_prod, _Col_Index_Ordre, r.id_opport_prod, CInt(r.ordre_interet)) Then
            _ErrorMsg = _appModif.ErrorMsg
            Return False
        End If

        If Not _dataOpportProd.Update_Ordre(r.id_opport_prod, r.ordre_interet - 1) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Traitement pour echanger les ordres de 2 produit"

    ''' <summary>
    ''' Both old orders are logged before either write. The rows are not modified, so the second
    ''' write still reads the first row's original order. For example, orders 2 and 5 become 5 and
    ''' 2.
    ''' </summary>
    Public Function Echanger_Ordre(p_Row1 As dsOpportProd1.crmd_opport_prodRow, p_Row2 As dsOpportProd1.crmd_opport_prodRow, p_id_opport As Integer) As Boolean

        f_Raz_indicateurs()

        oDataBase.BeginTransaction()

        If Not _appModif.Trace_Update(eSchemaTable.crmd_opport_prod, _Col_Index_Ordre, p_Row1.id_opport_prod, CInt(p_Row1.ordre_interet)) Then
            _ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _appModif.Trace_Update(eSchemaTable.crmd_opport_prod, _Col_Index_Ordre, p_Row2.id_opport_prod, CInt(p_Row2.ordre_interet)) Then
            _ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _dataOpportProd.Update_Ordre(p_Row1.id_opport_prod, CInt(p_Row2.ordre_interet)) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _dataOpportProd.Update_Ordre(p_Row2.id_opport_prod, CInt(p_Row1.ordre_interet)) Then
            _ErrorMsg = _dataOpportProd.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' The parent opportunity is passed explicitly rather than read from the rows, unlike in
        ' the add and update methods.
        If Not _appOpport.Tracer_Modification_Opport(p_id_opport) Then
            _ErrorMsg = _appOpport.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'Tout OK, on commit !
        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

End Class
