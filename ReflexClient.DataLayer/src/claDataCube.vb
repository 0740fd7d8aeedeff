' Runs SQL against the tables of one data cube for one environment. It counts rows, finds minimum
' and maximum dates, deletes blocks or records, fills DataSets, builds column lists for copying
' cube rows, and bulk-inserts rows through configured adapters. Most statements are filtered on
' the _Id_env given to the constructor, and most block and record operations target _NomTableBase,
' optionally followed by the same statement on its "_J" twin table. Boolean methods return False
' after reporting through f_Catch_Error, and leave their values in the inherited _Result_Count,
' _Result_Date and _LastRequest fields; the measure-block count and the column update report
' through f_Throw_Error instead. Update_Liste_Generique depends on Init_Adapter_Insert_Bloc having
' been called first, because it reuses the adapter that call stores.
Imports ReflexClient
Imports ReflexClient.Common
Imports CalreVo.Data
''' <summary>
''' Data access for one cube, bound at construction to an environment id, a cube schema DataSet and
''' the base table name used by the block, record and update methods.
''' </summary>
Public Class claDataCube
 Inherits claDataAccess

#Region "Attributes"
    Private _SchemaBase As claSchemaBase
    Private _dsCubeSchema As dsCubeSchema
    ''' <summary>
    ''' First row of the schema's dtCubeInfo table; its PrimaryKeyTableCube list drives
    ''' ClauseWhere_Cle_TableCube.
    ''' </summary>
    Private _CubeInfo As dsCubeSchema.dtCubeInfoRow
    ''' <summary>
    ''' Table named in the block, record and update statements; appending "_J" to it gives the twin
    ''' table.
    ''' </summary>
    Protected _NomTableBase As String = ""
    ''' <summary>
    ''' Written only by Init_Adapter_Insert_Bloc and read by Update_Liste_Generique, so it stays
    ''' Nothing until the init call has run.
    ''' </summary>
    Private _AdapterInsertBloc As claDataAdapter ' (v) 08/07/2008
#End Region
#Region "Constructors"
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Base As claDataBase, ByVal p_dsCubeSchema As dsCubeSchema, ByVal p_NomTableBase As String)
        MyBase.New(p_Id_env, p_Base)
        _dsCubeSchema = p_dsCubeSchema
        _NomTableBase = p_NomTableBase
        ' Rows(0) throws when dtCubeInfo is empty, so the schema must carry at least one cube-info
        ' row; any further rows are ignored.
        _CubeInfo = CType(_dsCubeSchema.dtCubeInfo.Rows(0), dsCubeSchema.dtCubeInfoRow)
        _SchemaBase = New claSchemaBase()

    End Sub
#End Region
#Region "Properties"
    Public ReadOnly Property ClientDataBaseName As String
        Get
            Return _oCnx.DataBaseName
        End Get
    End Property
#End Region
#Region "Methods"


    ''' <summary>
    ''' Creates a new adapter on each call, replacing the stored one, and gives it insert parameters
    ''' only for the DataSet columns that also exist in the database table.
    ''' </summary>
    Public Sub Init_Adapter_Insert_Bloc(ByVal ds As DataSet, ByVal p_nom_table As String)
        f_Raz_Result()

        _AdapterInsertBloc = _oDataObjectProvider.NewDataAdapter()
        Init_Adapter_Insert_ColonnesTable(ds, p_nom_table, _AdapterInsertBloc)

    End Sub
    ''' <summary>
    ''' Treats the first column of the DataSet's first table as the key and every later column as a
    ''' write column. For columns Id, Code and Label, Id gets insert, where and delete parameters,
    ''' while Code and Label each get one write parameter. Every parameter is named "@" plus the
    ''' column name.
    ''' </summary>
    Private Sub Init_Adapter_Insert_Cle(ByVal ds As DataSet, ByVal p_nom_table As String, ByVal p_Adapter As claDataAdapter)

        Dim _Ci(1) As DataColumn
        Dim _IsIdentity As Boolean = True
        Dim dt As DataTable
        Dim dc As DataColumn
        Dim adpt As claDataAdapter

        f_Raz_Result()

        adpt = p_Adapter
        adpt.SelectText = "select * from " & p_nom_table

        adpt.AddTableMappings(p_nom_table)

        ' With no table in the DataSet, only the select text and the table mapping are set and no
        ' write commands are built.
        If ds.Tables.Count > 0 Then

            dt = ds.Tables(0)
            ' parametrage des requetes 
            For Each dc In dt.Columns
                ' _IsIdentity starts True and is cleared on the first pass, so only column index 0
                ' takes this branch.
                If _IsIdentity Then
                    _IsIdentity = False
                    adpt.AddInsertParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
                    adpt.AddWhereParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
                    adpt.DeleteText = "" & p_nom_table & "" & dc.ColumnName & "" & dc.ColumnName
                    adpt.AddDeleteParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
                Else
                    adpt.AddWriteParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
                End If
            Next

            ' Called once, after every parameter has been added, so the generated commands see the
            ' full parameter set.
            adpt.BuildWriteCommands()

        End If

        ' Clears only the local reference; the caller's adapter keeps the configuration set above.
        adpt = Nothing

    End Sub
    ''' <summary>
    ''' Builds insert parameters for the columns of the DataSet's first table that the database
    ''' table actually has. Columns present only in the DataSet are skipped silently.
    ''' </summary>
    Private Sub Init_Adapter_Insert_ColonnesTable(ByVal ds As DataSet, ByVal p_nom_table As String, ByVal p_Adapter As claDataAdapter)
        Dim adpt As claDataAdapter
        Dim _Ci(1) As DataColumn
        ' Static locals live across calls on the same instance, so the column list acts as a cache
        ' keyed by the last table name.
        Static Liste_Cols As New ArrayList
        Static Nom_Table As String = ""

        ' The column list is fetched only when the table name changes. Two calls in a row for "T1"
        ' read the columns once; a following call for "T2" fetches again.
        If Nom_Table = p_nom_table Then

        Else
            _oCnx.FillColumnList(p_nom_table, Liste_Cols, eDataLetterCase.eMajuscule)
            Nom_Table = p_nom_table
        End If

        f_Raz_Result()

        adpt = p_Adapter
        adpt.AddTableMappings(p_nom_table)

        If ds.Tables.Count > 0 Then

            Dim dt As DataTable
            Dim dc As DataColumn
            dt = ds.Tables(0)
            ' parametrage des requetes 
            For Each dc In dt.Columns
                ' The column list is requested in upper case and the DataSet name is upper-cased
                ' too, so the match ignores letter case.
                If Liste_Cols.Contains(dc.ColumnName.ToUpper) Then
                    adpt.AddInsertParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
                End If
            Next

            adpt.BuildWriteCommands()

        End If

        adpt = Nothing

    End Sub
    ''' <summary>
    ''' Pushes the DataSet through the adapter prepared by Init_Adapter_Insert_Bloc.
    ''' </summary>
    Public Function Update_Liste_Generique(ByVal ds As DataSet) As Boolean
        Dim Result As Boolean
        f_Raz_Result()

        Dim adpt As claDataAdapter
        adpt = _AdapterInsertBloc
        If Not adpt.Update(ds) Then
            ' On failure the adapter's message is copied straight into _ErrorMsg rather than going
            ' through f_Catch_Error.
            _ErrorMsg = adpt.ErrorMsg
            Return False
        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Counts the rows of any table for the current environment; the table must have an Id_env
    ''' column.
    ''' </summary>
    Public Function Count_NbEnr_Table(ByVal p_nom_table As String) As Boolean

        ' Role :     Retourne le nombre d'enregistrement d'une table
        '           Fixe la propriete : _Result_count
        Dim Result As Boolean
        Dim CmdCount As claDataCommand
        f_Raz_Result()

        CmdCount = _oDataObjectProvider.NewDataCommand()
        CmdCount.CommandText = "select COUNT(*) from " & p_nom_table & " where Id_env=" & _Id_env

        If CmdCount.ExecuteScalar Then

            ' When the command reports NotFound, the method returns True without writing
            ' _Result_Count.
            If CmdCount.NotFound Then
                Return True
            End If

            _Result_Count = CmdCount.Result

        Else

            f_Catch_Error(CmdCount.ErrorMsg, CmdCount.CommandText, "Compter le nombre d'enregistrement de la table :", p_nom_table)
            Return False

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Same count as Count_NbEnr_Table, restricted to rows whose column is not null and differs
    ''' from a single space.
    ''' </summary>
    Public Function Count_NbEnrRenseigne_Colonne_Alpha(ByVal p_nom_table As String, ByVal p_nom_colonne As String) As Boolean

        ' Role :     Retourne le nombre d'enregistrement renseigne correctement d'une colonne alpha
        '           Fixe la propriete : _Result_count
        Dim Result As Boolean
        Dim CmdCount As claDataCommand
        f_Raz_Result()

        CmdCount = _oDataObjectProvider.NewDataCommand()
        CmdCount.CommandText = "select COUNT(*) from " & p_nom_table & " where Id_env=" & _Id_env & " and " & p_nom_colonne & " is not null and " & p_nom_colonne & "<> ' '"

        If CmdCount.ExecuteScalar Then

            If CmdCount.NotFound Then
                Return True
            End If

            _Result_Count = CmdCount.Result

        Else

            f_Catch_Error(CmdCount.ErrorMsg, CmdCount.CommandText, "Compter le nombre d'enregistrement de la table :", p_nom_table)
            Return False

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Earliest MesureERPDate for the environment; no rows or only nulls give DBNull, which becomes
    ''' DateTime.MinValue.
    ''' </summary>
    Public Function Get_Min_Date_Table(ByVal p_nom_table As String) As Boolean

        ' Role :     Retourne la plus petite date d'une table
        '           Fixe la propriete : _Result_date
        Dim Result As Boolean
        Dim CmdCount As claDataCommand
        f_Raz_Result()

        '21/01/2008
        CmdCount = _oDataObjectProvider.NewDataCommand()
        CmdCount.CommandText = "select min(MesureERPDate) from " & p_nom_table & " where Id_env=" & _Id_env

        If CmdCount.ExecuteScalar Then

            If IsDBNull(CmdCount.Result) Then
                _Result_Date = DateTime.MinValue
            Else
                _Result_Date = CmdCount.Result
            End If

        Else

            '21/01/2008
            f_Catch_Error(CmdCount.ErrorMsg, CmdCount.CommandText, "Determination de la date minimum de la table :", p_nom_table)
            Return False

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Latest MesureERPDate for the environment, with DateTime.MinValue standing for no data.
    ''' </summary>
    Public Function Get_Max_Date_Table(ByVal p_nom_table As String) As Boolean

        ' Role :     Retourne la plus grande date d'une table
        '           Fixe la propriete : _Result_date
        Dim Result As Boolean
        Dim CmdCount As claDataCommand
        f_Raz_Result()

        '21/01/2008
        CmdCount = _oDataObjectProvider.NewDataCommand()
        CmdCount.CommandText = "select max(MesureERPDate) from " & p_nom_table & " where Id_env=" & _Id_env

        If CmdCount.ExecuteScalar Then

            If IsDBNull(CmdCount.Result) Then
                _Result_Date = DateTime.MinValue
            Else
                _Result_Date = CmdCount.Result
            End If

        Else

            '21/01/2008
            f_Catch_Error(CmdCount.ErrorMsg, CmdCount.CommandText, "Determination de la date maximum de la table :", p_nom_table)
            Return False

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Loads the index maintenance script for the current database, then runs its statements one by
    ''' one on a single command object.
    ''' </summary>
    Public Function Reorganize_Or_rebuild_All_Indexes() As Boolean

        ' Role :     Exécution du script de réorganisation des index
        Dim Result As Boolean
        Dim CmdRead As claDataCommand
        f_Raz_Result()

        CmdRead = _oDataObjectProvider.NewDataCommand()
        CalreVo.Data.SQLServerTool.LoadScript_Reorganize_Or_rebuild_All_Indexes(_oCnx.DataBaseName)

        ' execution du script
        Dim Rcol As IEnumerator = CalreVo.Data.SQLServerTool.al_ScriptTool.GetEnumerator
        ' Stops at the first failing statement and returns False; statements already run stay
        ' applied.
        While Rcol.MoveNext()
            CmdRead.CommandText = CStr(Rcol.Current)
            If CmdRead.ExecuteNonQuery() Then
            Else
                f_Catch_Error(CmdRead.ErrorMsg, CmdRead.CommandText, "Exécution de la reconstruction des index", "")
                Return False
            End If
        End While

        Result = True

        Return Result

    End Function
    ''' <summary>
    ''' Deletes rows of a schema table for the environment. The table name minus its first five
    ''' characters is used inside the condition, so Nom_Table must be at least five characters long
    ''' or Substring throws.
    ''' </summary>
    Public Function Delete_Record_Table(ByVal p_SchemaTable As claSchemaTable, ByVal p_Code1 As String, ByVal p_Code2 As String) As Boolean

        ' Role :    Supprime un enreg par rapport a son code
        '           Pour les tables d'axes : Passer le code cle de filtre en parametre1 ou parametrer 
        '           Pour les tables Faits  : Passer le code cle de base en parametre1 et de filtre en parametre2
        Dim Result As Boolean
        Dim _Table As String = p_SchemaTable.Nom_Table.Substring(5)
        Dim CmdDelete As claDataCommand

        Dim _TableParent As String

        _TableParent = p_SchemaTable.Col_Cle_Parent
        p_Code1 = p_Code1.Replace("", "")
        p_Code2 = p_Code2.Replace("", "")
        f_Raz_Result()

        CmdDelete = _oDataObjectProvider.NewDataCommand()
        CmdDelete.CommandText = "delete from " & p_SchemaTable.Nom_Table & " where Id_env=" & _Id_env

        ' A non-empty Col_Cle_Parent switches to an exists test against the parent table, using
        ' both codes; otherwise only p_Code1 is used.
        If String.IsNullOrEmpty(_TableParent) = False Then
            CmdDelete.CommandText &= " and exists (select * from " & _TableParent & "" & p_Code1 & "" & _Table & "" & p_Code2 & ""
        Else
            CmdDelete.CommandText &= "" & _Table & "" & p_Code1 & ""
        End If

        If CmdDelete.ExecuteNonQuery() Then
            ' RowCount gives the number of deleted rows, stored for the caller in _Result_Count.
            _Result_Count = CmdDelete.RowCount
            CmdDelete = Nothing
            Result = True
        Else
            f_Catch_Error(CmdDelete.ErrorMsg, CmdDelete.CommandText, "Suppression d'un enregistrement de la table", p_SchemaTable.Nom_Table)
            Return False
        End If

        Return Result
    End Function
    ''' <summary>
    ''' Fills the DataSet with one block of cube rows, selecting the given column list from
    ''' p_CubeInfo.NomTableCube. The key join for the twin check comes from the constructor's
    ''' _CubeInfo, not from p_CubeInfo.
    ''' </summary>
    Public Function Fill_Bloc(ByVal ds As DataSet, ByVal p_CubeInfo As dsCubeSchema.dtCubeInfoRow, ByVal p_num_bloc_data As String, ByVal p_DateMin As DateTime, ByVal p_ListeColonnesSelect As String,
                              ByVal p_TableJumelleAGerer As Boolean) As Boolean

        ' Role : Chargement du bloc de données d'un cube dans un dataset
        Dim Result As Boolean
        Dim a_Fill As claDataAdapter
        a_Fill = _oDataObjectProvider.NewDataAdapter()
        f_Raz_Result()

        a_Fill.SelectText = "select " & p_ListeColonnesSelect & " from " & p_CubeInfo.NomTableCube & ""

        If p_TableJumelleAGerer Then
            ' The exists subquery equates the cube's key columns through
            ' ClauseWhere_Cle_TableCube.
            a_Fill.SelectText &= " and exists (select 1 from " & p_CubeInfo.NomTableCube & " t where " & ClauseWhere_Cle_TableCube() & ")"
        End If
        a_Fill.SelectText &= " and Id_env=" & _Id_env

        ' A Nothing block number becomes an empty string, and apostrophes are doubled so the value
        ' stays one literal: A'1 is sent as 'A''1'.
        a_Fill.SelectText &= " and l.Num_Bloc='" & If(p_num_bloc_data, "").Replace("'", "''") & "'"

        ' Nothing for a DateTime is DateTime.MinValue, so the date filter is added only for a real
        ' date. This matches the date methods here, which return MinValue when no data exists.
        If p_DateMin > Nothing Then

            a_Fill.SelectText &= " and l.MesureERP_DateTime >=" & _oDataObjectProvider.SQLvalue_DateTime(p_DateMin)

        End If

        ' Rows land in the DataSet under the "RPTTABLE" mapping, whatever the cube table is named.
        a_Fill.AddTableMappings("RPTTABLE")
        ' Saved before Fill runs, so the select text is still available after a failure.
        _LastRequest = a_Fill.SelectText

        If a_Fill.Fill(ds) Then
        Else
            f_Catch_Error(a_Fill.ErrorMsg, a_Fill.SelectText, "Remplissage du dataset spécifique", "")
            Return False
        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Builds one equality per key column listed in PrimaryKeyTableCube, split on ';' and joined
    ''' with " And ". A two-key value such as "A;B" yields two terms, and an empty list yields an
    ''' empty string.
    ''' </summary>
    Private Function ClauseWhere_Cle_TableCube() As String
        Dim Res As String = ""
        Dim _Sep As String()
        Dim p_code As String
        Dim i As Integer
        If _CubeInfo.PrimaryKeyTableCube.Length > 0 Then
        Else
            Return ("")
        End If

        _Sep = _CubeInfo.PrimaryKeyTableCube.Split(";"c)

        For i = 0 To _Sep.Length - 1

            p_code = _Sep(i)

            If Res.Length > 0 Then
                Res &= " And "
            End If

            Res &= "" & p_code & "=" & p_code

        Next


        Return (Res)
    End Function


    ''' <summary>
    ''' Deletes one block from the base table and, when asked, from the "_J" twin table.
    ''' _Result_Count keeps the base table's row count. A twin failure returns False after the base
    ''' rows are already gone, since the two run as separate commands.
    ''' </summary>
    Public Function Delete_Bloc_TableCube(ByVal p_num_bloc_data As String, Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        ' Role :    Suppression d'un bloc d'enregistrement 
        Dim Result As Boolean
        Dim CmdDelete As claDataCommand
        f_Raz_Result()

        CmdDelete = _oDataObjectProvider.NewDataCommand()
        CmdDelete.CommandText = "delete from " & _NomTableBase & " where Id_env=" & _Id_env & " and Num_Bloc='" & If(p_num_bloc_data, "").Replace("'", "''") & "'"

        If CmdDelete.ExecuteNonQuery() Then

            _Result_Count = CmdDelete.RowCount

        Else

            f_Catch_Error(CmdDelete.ErrorMsg, CmdDelete.CommandText, "Suppression d'un dataset spécifique", "")
            Return False

        End If

        If p_Delete_Aussi_Table_Jumelle Then

            CmdDelete.CommandText = "delete from " & _NomTableBase & "_J where Id_env=" & _Id_env & " and Num_Bloc='" & If(p_num_bloc_data, "").Replace("'", "''") & "'"

            If CmdDelete.ExecuteNonQuery() Then
            Else
                f_Catch_Error(CmdDelete.ErrorMsg, CmdDelete.CommandText, "Suppression d'un dataset spécifique", "")
                Return False
            End If

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Row count for one block, with the same apostrophe doubling as the other block methods;
    ''' NotFound leaves _Result_Count unwritten.
    ''' </summary>
    Public Function Count_NbEnr_Bloc_TableCube(ByVal p_num_bloc_data As String) As Boolean

        ' Role :   Retourne le nb d'enregistrement d'un bloc de données du cube
        '           Fixe la propriete : _Result_count
        Dim Result As Boolean
        Dim CmdCount As claDataCommand
        f_Raz_Result()

        '21/01/2008
        CmdCount = _oDataObjectProvider.NewDataCommand()
        CmdCount.CommandText = "select COUNT(*) from " & _NomTableBase & " where Id_env=" & _Id_env & " and Num_Bloc='" & If(p_num_bloc_data, "").Replace("'", "''") & "'"

        If CmdCount.ExecuteScalar Then

            If CmdCount.NotFound Then
                Return True
            End If

            _Result_Count = CmdCount.Result

        Else

            f_Catch_Error(CmdCount.ErrorMsg, CmdCount.CommandText, "Décompter le nombre d'enregistrement pour le bloc de données du cube", "")
            Return False

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Latest MesureERP_DateTime within one block, a different column from the one read by
    ''' Get_Max_Date_Table; an empty block gives DateTime.MinValue.
    ''' </summary>
    Public Function Max_Date_Bloc_TableCube(ByVal p_num_bloc_data As String) As Boolean

        ' Role :   Retourne la plus grande date d'un bloc
        '           Fixe la propriete : _Result_Date
        Dim Result As Boolean
        Dim CmdRead As claDataCommand
        f_Raz_Result()

        '21/01/2008
        CmdRead = _oDataObjectProvider.NewDataCommand()
        CmdRead.CommandText = "select MAX(MesureERP_DateTime) from " & _NomTableBase & " where Id_env=" & _Id_env & " and Num_Bloc='" & If(p_num_bloc_data, "").Replace("'", "''") & "'"

        If CmdRead.ExecuteScalar Then

            If IsDBNull(CmdRead.Result) Then
                _Result_Date = DateTime.MinValue
            Else
                _Result_Date = CmdRead.Result
            End If

        Else

            '21/01/2008
            f_Catch_Error(CmdRead.ErrorMsg, CmdRead.CommandText, "Determination de la date minimum pour le bloc de données du cube", "")
            Return False

        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Loads every column of a table for the environment into the DataSet under the table's own
    ''' name.
    ''' </summary>
    Public Function Fill_Table(ByVal ds As DataSet, ByVal p_NomTable As String, ByVal p_Col_Code As String, ByVal p_Avec_NonRenseigne As Boolean) As Boolean

        Dim Result As Boolean
        Dim al As claDataAdapter
        al = _oDataObjectProvider.NewDataAdapter()
        ' REM : recopie d'un select valable généralement pour les tables d'axes des cubes
        ' mais non défini au niveau du schéma car trops d'impact (J'Y perd mes mots cléfs !)

        al.SelectText = "select * from " & p_NomTable

        al.SelectText &= " where Id_env=" & _Id_env

        ' When unfilled codes are not wanted, rows whose code column equals the provider's
        ' empty-string literal are left out.
        If p_Avec_NonRenseigne = False Then

            al.SelectText &= " and " & p_Col_Code & "<>" & _oDataObjectProvider.SQLvalue_String("")
        End If

        al.AddTableMappings(p_NomTable)

        If al.Fill(ds) Then

        Else
            f_Catch_Error(al.ErrorMsg, al.SelectText, "Remplissage d'une table de cube", p_NomTable)
            Return False
        End If

        Result = True

        Return Result
    End Function
    ''' <summary>
    ''' Returns the base table's columns in lower case, followed by one mesureerpdate_i name per
    ''' measure block. With three blocks the list ends with mesureerpdate_1, mesureerpdate_2 and
    ''' mesureerpdate_3; with none, nothing is added.
    ''' </summary>
    Public Function Get_Liste_Colonnes_TableCube(ByVal p_SuffixeMesureERP_DansRegistre As String) As ArrayList

        ' Role : Retourne la liste des colonnes de la table du cube avec pivotement des mesures
        Dim Result As New ArrayList
        Dim _list_col As New ArrayList
        Dim _Max_OrderMultiMesure As Integer
        Dim _col As String
        Dim v As Boolean
        ' Result serves only as the fetch buffer; the lower-cased copy is what gets returned.
        v = _oCnx.FillColumnList(_NomTableBase, Result, eDataLetterCase.eMajuscule)

        For Each _col In Result
            _list_col.Add(_col.ToLower)
        Next

        _Max_OrderMultiMesure = Get_Nb_Bloc_Mesures(p_SuffixeMesureERP_DansRegistre)

        For i As Integer = 1 To _Max_OrderMultiMesure

            _list_col.Add("mesureerpdate_" & i.ToString(""))

        Next

        Return _list_col
    End Function

    ''' <summary>
    ''' Builds a comma-separated select list for copying cube rows into another environment. It
    ''' leaves out measure columns, puts the literal local environment id in place of id_env, and
    ''' appends one counter per measure block.
    ''' </summary>
    Public Function Get_Liste_Colonnes_TableCube_Synchro(ByVal p_id_env_local As Integer, ByVal p_Remplacer_env As Boolean, ByVal p_Contexte_Passerelle_Consolidation As Boolean, ByVal p_SuffixeMesureERP_DansRegistre As String) As String

        ' Role : Retourne la liste des colonnes de la table du cube avec pivotement des mesures
        Dim Result As String
        Dim _Max_OrderMultiMesure As Integer
        Dim _col As String
        Dim _list_col As New ArrayList

        Result = ""
        _Max_OrderMultiMesure = 0

        ' Outside consolidation, and with neither environment replacement nor a suffix, the method
        ' returns a fixed qualified column reference instead of a list.
        If p_Contexte_Passerelle_Consolidation Then
        Else
            If p_Remplacer_env = False Then
                If String.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre) Then
                    Return ("DArsflexfin_BI_UNI.dbo.dm_env.Id_Env")
                End If
            End If
        End If

        _oCnx.FillColumnList(_NomTableBase, _list_col, eDataLetterCase.eMinuscule)

        If String.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre) Then
        Else

            If p_Contexte_Passerelle_Consolidation Then
                ' In consolidation the block count is read for environment 1; otherwise it is read
                ' for this instance's environment.
                _Max_OrderMultiMesure = Get_Nb_Bloc_Mesures_Env(1, p_SuffixeMesureERP_DansRegistre)
            Else
                _Max_OrderMultiMesure = Get_Nb_Bloc_Mesures(p_SuffixeMesureERP_DansRegistre)
            End If

        End If

        For Each _col In _list_col

            ' Columns starting with mesureerp or mesuresco are dropped here, since the measure
            ' part is expressed by the counters appended below.
            If _col.StartsWith("mesureerp") Then

            ElseIf _col.StartsWith("mesuresco") Then

            Else

                If _col = "mesureerp_libevt" Then

                    If p_Contexte_Passerelle_Consolidation Then
                    Else
                        Continue For
                    End If

                End If

                ' With columns id_env, code and mesureerp_x, a local environment of 7 and two
                ' blocks, the text grows to ", 7, code,1,2".
                If _col = "id_env" Then
                    Result &= ", " & p_id_env_local & ""
                Else
                    Result &= ", " & _col
                End If

            End If

        Next

        For _Verrou_Rupture_Compteur As Integer = 1 To _Max_OrderMultiMesure

            Result &= "," & _Verrou_Rupture_Compteur.ToString("")

        Next

        ' Strips the leading comma and space, so the example becomes "7, code,1,2"; with no
        ' columns and no blocks the result is empty.
        Result = Result.TrimStart(" "c, ","c)

        Return (Result)
    End Function
    ''' <summary>
    ''' Shorthand for the block count of the instance's own environment.
    ''' </summary>
    Private Function Get_Nb_Bloc_Mesures(ByVal p_SuffixeMesureERP_DansRegistre As String) As Integer
        Return Get_Nb_Bloc_Mesures_Env(_Id_env, p_SuffixeMesureERP_DansRegistre)
    End Function
    ''' <summary>
    ''' Returns the number of measure pivot blocks registered for an environment. A blank suffix
    ''' returns 0 without querying, and a null scalar also gives 0.
    ''' </summary>
    Private Function Get_Nb_Bloc_Mesures_Env(ByVal p_Id_env As Integer, ByVal p_SuffixeMesureERP_DansRegistre As String) As Integer

        ' Role : retourne le nombre de bloc de colonnes DE PIVOTEMENT DES MESURES par rapport a un ID_ENV
        Dim NbBloc As Integer = 0
        Dim CmdRead As claDataCommand
        f_Raz_Result()

        If String.IsNullOrWhiteSpace(p_SuffixeMesureERP_DansRegistre) Then
            Return 0
        End If

        CmdRead = _oDataObjectProvider.NewDataCommand()
        CmdRead.CommandText = "" & p_Id_env.ToString.Trim & "" & p_SuffixeMesureERP_DansRegistre & ""

        If CmdRead.ExecuteScalar() Then

            If IsDBNull(CmdRead.Result) Then
                NbBloc = 0
            Else
                NbBloc = CmdRead.Result
            End If

        Else

            ' A failure goes through f_Throw_Error rather than a False result, and whatever that
            ' call leaves behind, 0 is returned.
            f_Throw_Error(CmdRead.ErrorMsg, CmdRead.CommandText, "", "")

        End If

        CmdRead = Nothing

        Return NbBloc

    End Function
    ''' <summary>
    ''' Sets one column of the base table for the environment. p_valeur is inserted as raw SQL, so
    ''' string values must arrive already quoted.
    ''' </summary>
    Public Sub Update_Colonne_Configurable_TableCube(ByVal p_nom_colonne As String, ByVal p_valeur As String, ByVal p_condition As String, ByVal p_demande As eDemandeRequeteSQL)

        ' Role : modifie la valeur d'une colonne pour une table
        '       Fixe les Propriétés : _LastResquest, _Result_count
        Dim CmdUpdate As claDataCommand
        f_Raz_Result()

        CmdUpdate = _oDataObjectProvider.NewDataCommand()
        p_condition = p_condition.Trim

        CmdUpdate.CommandText = "update " & _NomTableBase & " set " & p_nom_colonne & "=" & p_valeur & " from " & _NomTableBase & ""

        If p_valeur.ToLower.Contains("") OrElse p_condition.ToLower.Contains("") Then
            CmdUpdate.CommandText &= " where exists (select 1 from " & _NomTableBase & " t where " & ClauseWhere_Cle_TableCube() & ")"
        End If

        CmdUpdate.CommandText &= " and Id_env=" & _Id_env

        ' A trimmed condition of three characters or fewer is ignored. One starting with AND is
        ' appended as given; otherwise " and " is put in front. For example, code='X' becomes "
        ' and code='X'".
        If p_condition.Length > 3 Then

            If p_condition.ToUpper.StartsWith("AND") = True Then
                CmdUpdate.CommandText &= " " & p_condition
            Else
                CmdUpdate.CommandText &= " and " & p_condition
            End If

        End If

        ' Recorded before the request-mode switch, so the statement text is available even when it
        ' is not run.
        _LastRequest = CmdUpdate.CommandText

        Select Case p_demande
            ' In this mode the method exits without running the command.
            Case eDemandeRequeteSQL.eRequeteFichier_Executer_Uniquement
                Exit Sub

            ' In this mode " print" is appended before the command runs.
            Case eDemandeRequeteSQL.eRequeteFichier_Executer_Et_Enregistrer_Uniquement
                CmdUpdate.CommandText &= " print"

        End Select

        If CmdUpdate.ExecuteScalar() Then
            _Result_Count = CmdUpdate.Result
        Else
            f_Throw_Error(CmdUpdate.ErrorMsg, CmdUpdate.CommandText, "modifier des colonnes d'une table", "")
        End If

        CmdUpdate = Nothing

    End Sub
    ''' <summary>
    ''' Deletes the base-table rows matching p_where, a bare condition appended after " and ". With
    ''' the twin flag set, _Result_Count and _LastRequest end up describing the "_J" delete, unlike
    ''' Delete_Bloc_TableCube, which keeps the base count.
    ''' </summary>
    Public Function Delete_Record_TableCube(ByVal p_where As String, Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        ' Role :    Suppression d'un enregistrement de la table du cube
        ' Parametre 1 : code du l'enregistrement table cube
        Dim Result As Boolean
        Dim CmdDelete As claDataCommand
        f_Raz_Result()

        CmdDelete = _oDataObjectProvider.NewDataCommand()
        CmdDelete.CommandText = "delete from " & _NomTableBase & " where Id_env=" & _Id_env & " and " & p_where
        _LastRequest = CmdDelete.CommandText

        If CmdDelete.ExecuteNonQuery() Then

            _Result_Count = CmdDelete.RowCount

        Else

            f_Catch_Error(CmdDelete.ErrorMsg, CmdDelete.CommandText, "Suppression d'un enregistrement de la table du cube", "")
            Return False

        End If

        If p_Delete_Aussi_Table_Jumelle Then

            CmdDelete.CommandText = "delete from " & _NomTableBase & "_J where Id_env=" & _Id_env & " and " & p_where
            _LastRequest = CmdDelete.CommandText

            If CmdDelete.ExecuteNonQuery() Then

                _Result_Count = CmdDelete.RowCount

            Else

                f_Catch_Error(CmdDelete.ErrorMsg, CmdDelete.CommandText, "Suppression d'un enregistrement de la table du cube", "")
                Return False

            End If

        End If

        Result = True

        Return Result
    End Function
    ' MODULE MAINTENANCE DES DONNEES POUR SAUVEGARDE ET RESTAURATION 
    Public Function InitDataTableCube_viaXML(ByVal p_nom_table As String, ByVal p_nom_fichier_xml As String) As Boolean
        ' Restores table rows from an XML file. The file is read with its inline schema, and its
        ' rows are then inserted through an adapter keyed on the first column.
        Dim Result As Boolean
        Dim _dsDestination As New DataSet
        Dim apt As claDataAdapter

        Try

            ' A missing or malformed file raises here; the message is reported and False is
            ' returned before any adapter is built.
            _dsDestination.ReadXml(p_nom_fichier_xml, XmlReadMode.ReadSchema)

        Catch ex As Exception
            f_Catch_Error(ex.Message, "", "", "")
            Return False
        End Try

        ' creation de l'adapter pour l'inserttion des enregistrements
        apt = _oDataObjectProvider.NewDataAdapter()

        ' Init_Adapter_Insert_Cle takes the first column of the XML's first table as the key, so
        ' the file's column order decides the key.
        Init_Adapter_Insert_Cle(_dsDestination, p_nom_table, apt)

        If apt.Update(_dsDestination) Then
        Else
            f_Catch_Error(apt.ErrorMsg, "", "", "")
            Return False
        End If

        apt = Nothing

        Result = True

        Return Result

    End Function

#End Region
End Class
