Option Explicit On
Imports ReflexClient.DataLayer

Public Class claAppGenerique

    ''' <summary>
    ''' Data-layer object that every list operation here goes through. The constructor builds it
    ''' from the current environment id and the shared oDataBase.
    ''' </summary>
    Private m_DL_generique As claDataGenerique
    Private m_Id_env As Integer
    Private m_Id_user As Integer

    Private Const CRITICAL_ERROR As String = "* Critical Error *"
    Private m_msg As String = ""

    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Id_user As Integer)
        m_Id_env = p_Id_env
        Me.m_DL_generique = New claDataGenerique(p_Id_env, oDataBase)
        m_Id_user = p_Id_user
    End Sub

    ''' <summary>
    ''' Prepares the adapter for the first table of ds, using that table's name, before the save.
    ''' Update_Liste therefore always writes the rows of ds.Tables(0), and its Boolean result is
    ''' passed straight back.
    ''' </summary>
    Public Function Update_Liste_Generique(ByVal ds As DataSet) As Boolean
        With Me.m_DL_generique
            .Initialiser_Adapter_Liste(ds, ds.Tables(0).TableName)
            Return .Update_Liste(ds)
        End With
    End Function

    Public Sub Fill_Liste_Generique_Triee(ByVal ds As DataSet, ByVal p_nom_colonne_tri As String)
        With m_DL_generique
            ' The DataSet is emptied before the reload. Without this, the fetched rows would be
            ' merged into or added to the ones already held.
            ds.Clear()
            .Initialiser_Adapter_Liste(ds, ds.Tables(0).TableName)
            ' The sort column is applied after the adapter is initialised. The order of these
            ' three calls therefore matters: initialise, then add the ORDER BY, then fill.
            .Ajouter_Orderby_Adapter_Liste(ds, p_nom_colonne_tri)
            .Fill_Liste(ds)
        End With
    End Sub


    ''' <summary>
    ''' Returns the largest value in the first column plus one, skipping deleted rows because
    ''' reading their values throws. Example: ids 2, 5 and a deleted 9 give 6. An empty table gives
    ''' 1.
    ''' </summary>
    Private Function Get_Next_Id_Local(ByVal ds As DataSet) As Integer
        Dim intId As Integer = 0
        For Each dr As DataRow In ds.Tables(0).Rows
            If dr.RowState <> DataRowState.Deleted AndAlso dr(0) > intId Then
                intId = CType(dr(0), Integer)
            End If
        Next

        Return intId + 1
    End Function

    ''' <summary>
    ''' Ajoute une ligne dans le dataset passé en paramètre
    ''' Par défaut, Id_env = courant
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add_Row_Liste_Generique(ByVal ds As DataSet, Optional ByVal p_NextId As Integer = -1) As DataRow
        With Me.m_DL_generique
            ' The adapter is initialised for this table even though the new row is only added
            ' locally. Nothing is saved until Update_Liste_Generique runs.
            .Initialiser_Adapter_Liste(ds, ds.Tables(0).TableName)
            Dim dr As DataRow = ds.Tables(0).NewRow()
            For Each dc As DataColumn In ds.Tables(0).Columns
                If dc.Ordinal = 0 Then
                    ' Only the first column can receive the key, and only when its lowercased name
                    ' starts with Champ_Id. A first column with another name falls through to the
                    ' defaults below.
                    If dc.ColumnName.ToLower.StartsWith(claRefTableHelper.Champ_Id) Then
                        ' -1 means no id was imposed. The key is then taken from
                        ' oDataBase.GetNextId for the schema table matching the DataTable name.
                        If p_NextId = -1 Then
                            dr(0) = oDataBase.GetNextId(oDataBase.Schema.Get_eSchemaTable(ds.Tables(0).TableName))
                        Else
                            dr(0) = p_NextId ' Id imposé
                        End If
                        ' Skips the default-value step so the key just set is kept.
                        Continue For
                    End If
                End If

                ' Column names are compared in lowercase, so the helper constants must be
                ' lowercase to match.
                If dc.ColumnName.ToLower = claRefTableHelper.Champ_Id_env Then
                    ' Mettre l'id env courant
                    dr(dc.ColumnName) = m_Id_env
                ElseIf dc.ColumnName.ToLower = claRefTableHelper.Champ_Ordre_tri Then
                    ' Ordre de tri => nombre de lignes
                    dr(dc.ColumnName) = Me.Get_Next_Id_Local(ds)
                Else
                    ' Every other column gets a non-null default of its type, so the row can be
                    ' added and edited without DBNull checks. Dates get today at midnight.
                    Select Case dc.DataType
                        Case GetType(Boolean)
                            dr(dc.ColumnName) = False

                        Case GetType(Short), GetType(Integer), GetType(Long), GetType(Decimal), GetType(Single), GetType(Double)
                            dr(dc.ColumnName) = 0

                        Case GetType(Date)
                            dr(dc.ColumnName) = Today

                        Case Else
                            dr(dc.ColumnName) = ""
                    End Select
                End If
            Next
            ' The row is attached to ds.Tables(0) and returned, so the caller can fill real values
            ' into the same object.
            ds.Tables(0).Rows.Add(dr)
            Return dr
        End With
    End Function
    ' Insertion automatique du champ Id_env => Être conscient des conséquences en cas de synchro !
    ' Insertion automatique de la cle
    ' Insertion automatique de la colonne ordre

    Public Sub Update_Favori(ByVal p_Id_table As eSchemaTable, ByVal p_Id_cle As Integer, ByVal p_Favori As Boolean)
        ' Keys of zero or below are ignored without any error. The same holds in
        ' Update_Marquer_Lu.
        If p_Id_cle > 0 Then
            Me.m_DL_generique.Update_Favori(p_Id_table, p_Id_cle, p_Favori)
        End If
    End Sub

    Public Sub Update_Marquer_Lu(ByVal p_Id_table As eSchemaTable, ByVal p_Id_cle As Integer)
        If p_Id_cle > 0 Then
            Me.m_DL_generique.Update_Date_consultation_Marquer_Lu(p_Id_table, p_Id_cle)
        End If
    End Sub

End Class
