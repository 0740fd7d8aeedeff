' Reads and writes the crmks_consolidation table, where each row holds a consolidation code and
' label against a table id, source environment, parent source code and source code. The
' constructor creates a claDataObjectProvider on the given connection, then PopulateCommands
' prepares the reusable adapters once. The Fill methods set select parameters and load a dataset,
' while the insert and delete methods build SQL text for one-off commands. Every failure branch
' calls RaiseError, which stores the message and raises a VB error, so callers get an exception
' rather than a False result. Adapters are shared fields, so parameter values set by one call stay
' until the next call overwrites them.
#Region "Options"
Option Explicit On
#End Region

Imports CalreVo.Data
Imports ReflexClient.Common

Public Class claDataCubeConso

#Region "Attributes"

    ''' <summary>
    ''' Factory for every adapter and command in this class, bound to the connection passed to the
    ''' constructor; also quotes string values for the hand-built SQL.
    ''' </summary>
    Private omObject As claDataObjectProvider

    Private omFill_Liste_Conso_parEnv As claDataAdapter
    Private omFill_Liste_Conso_parTable As claDataAdapter
    Private omFill_Liste_Conso_parCodeConso As claDataAdapter
    Private omFill_Detail_Conso As claDataAdapter
    Private omFill_Liste_Codes_Table As claDataAdapter

    ''' <summary>
    ''' Serves both Fill_Detail_Conso and Update_Detail_Conso, so the rows it loads are the rows its
    ''' write commands later save.
    ''' </summary>
    Private omUpdate_Detail_Conso As claDataAdapter

    Private msErrorMsg As String = ""
    Private msErrorSource As String = ""
    Private msErrorDetail As String = ""
    Private mlResult_Count As Integer = 0

#End Region

#Region "Constructors"

    ''' <summary>
    ''' PopulateCommands must run after omObject is created, because every adapter it builds comes
    ''' from that provider.
    ''' </summary>
    Public Sub New(ByVal p_Base As claDataBase)
        MyBase.New()
        omObject = New claDataObjectProvider(p_Base.Connection)
        PopulateCommands()
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Returns the detail text built by RaiseError; only the methods that call Init_ErrorState
    ''' clear it, so after other calls it can still hold an earlier message.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return msErrorDetail
        End Get
    End Property
    Public ReadOnly Property Result_Count() As Integer
        Get
            Return mlResult_Count
        End Get
    End Property

#End Region

#Region "Error Handling"

    ''' <summary>
    ''' Err.Raise throws at once, so in the callers nothing after RaiseError runs and their False
    ''' return values are never reached. Example: message "timeout" from "Fill_Liste_Codes" stores
    ''' "timeout - (Function Fill_Liste_Codes" and raises error number vbObjectError + 513.
    ''' </summary>
    Private Sub RaiseError(ByVal sErrorMessage As String, ByVal sProcedureName As String)
        msErrorDetail = sErrorMessage & " - (Function " & sProcedureName
        Err.Raise(vbObjectError + 513, sProcedureName, msErrorDetail)
    End Sub

#End Region

    ''' <summary>
    ''' Resets the values read through ErrorMsg and Result_Count before a new operation.
    ''' </summary>
    Private Sub Init_ErrorState()
        msErrorDetail = ""
        mlResult_Count = 0
    End Sub

#Region "Initialisation des commandes"

    ''' <summary>
    ''' Runs once from the constructor; each adapter gets its table mapping, its select parameters
    ''' and its query text here, and the Fill methods only assign parameter values.
    ''' </summary>
    Private Sub PopulateCommands()
        omUpdate_Detail_Conso = omObject.NewDataAdapter()
        omUpdate_Detail_Conso.AddTableMappings(L_Remanent.Table_Consolidation)
        With omUpdate_Detail_Conso
            .AddSelectParameter(L_Remanent.Champ_Conso, L_Remanent.Champ_Conso_TYP, eDataType.Bigint, False)
            .AddSelectParameter(L_Remanent.Champ_Id_env_source, L_Remanent.Champ_Id_env_source_TYP, eDataType.Bigint, False)
            .AddSelectParameter(L_Remanent.Champ_cod_parent_source, L_Remanent.Champ_cod_parent_source_TYP, eDataType.String, False)
            .AddSelectParameter(L_Remanent.Champ_cod_source, L_Remanent.Champ_cod_source_TYP, eDataType.String, False)
            .SelectText = L_Remanent.Requete_Detail_Conso

            ' Write, insert and where parameters are all registered before BuildWriteCommands,
            ' which builds the write commands from them.
            .AddWriteParameter(L_Remanent.Champ_Code, L_Remanent.Champ_Code_TYP, eDataType.String, False)
            .AddWriteParameter(L_Remanent.Champ_Libelle, L_Remanent.Champ_Libelle_TYP, eDataType.String, False)
            .AddWriteParameter(L_Remanent.Champ_id_env_consolidante, L_Remanent.Champ_id_env_consolidante_TYP, eDataType.String, False)

            .AddInsertParameter(L_Remanent.Champ_Conso, L_Remanent.Champ_Conso_TYP, eDataType.Bigint, False)
            .AddInsertParameter(L_Remanent.Champ_Id_env_source, L_Remanent.Champ_Id_env_source_TYP, eDataType.Bigint, False)
            .AddInsertParameter(L_Remanent.Champ_cod_parent_source, L_Remanent.Champ_cod_parent_source_TYP, eDataType.String, False)
            .AddInsertParameter(L_Remanent.Champ_cod_source, L_Remanent.Champ_cod_source_TYP, eDataType.String, False)

            ' Rows are matched on the four key columns: consolidation, source environment, parent
            ' source code and source code.
            .AddWhereParameter(L_Remanent.Champ_Conso, L_Remanent.Champ_Conso_TYP, eDataType.Bigint, False)
            .AddWhereParameter(L_Remanent.Champ_Id_env_source, L_Remanent.Champ_Id_env_source_TYP, eDataType.Bigint, False)
            .AddWhereParameter(L_Remanent.Champ_cod_parent_source, L_Remanent.Champ_cod_parent_source_TYP, eDataType.String, False)
            .AddWhereParameter(L_Remanent.Champ_cod_source, L_Remanent.Champ_cod_source_TYP, eDataType.String, False)

            .BuildWriteCommands()
        End With

        omFill_Detail_Conso = omObject.NewFillAdapter
        omFill_Detail_Conso.AddTableMappings(L_Remanent.Table_Consolidation)
        With omFill_Detail_Conso
            .AddSelectParameter(L_Remanent.Champ_Conso, L_Remanent.Champ_Conso_TYP, eDataType.Bigint, False)
            .AddSelectParameter(L_Remanent.Champ_Libelle, L_Remanent.Champ_Libelle_TYP, eDataType.String, False)
            .SelectText = L_Remanent.Requete_Detail_Conso_parLibelle
        End With

        omFill_Liste_Conso_parEnv = omObject.NewFillAdapter
        omFill_Liste_Conso_parEnv.AddTableMappings(L_Remanent.Table_Consolidation)
        With omFill_Liste_Conso_parEnv
            .AddSelectParameter(L_Remanent.Champ_Id_env_source, L_Remanent.Champ_Id_env_source_TYP, eDataType.Bigint, False)
            .SelectText = L_Remanent.Requete_Liste_Conso_parEnv
        End With

        omFill_Liste_Conso_parTable = omObject.NewFillAdapter
        omFill_Liste_Conso_parTable.AddTableMappings(L_Remanent.Table_Consolidation)
        With omFill_Liste_Conso_parTable
            .AddSelectParameter(L_Remanent.Champ_Conso, L_Remanent.Champ_Conso_TYP, eDataType.Bigint, False)
            .SelectText = L_Remanent.Requete_Liste_Conso_parTable
        End With

        omFill_Liste_Conso_parCodeConso = omObject.NewFillAdapter
        omFill_Liste_Conso_parCodeConso.AddTableMappings(L_Remanent.Table_Consolidation)
        With omFill_Liste_Conso_parCodeConso
            .AddSelectParameter(L_Remanent.Champ_Conso, L_Remanent.Champ_Conso_TYP, eDataType.Bigint, False)
            .AddSelectParameter(L_Remanent.Champ_Code, L_Remanent.Champ_Code_TYP, eDataType.String, False)
            .SelectText = L_Remanent.Requete_Liste_Conso_parCodeConso
        End With

    End Sub

#End Region

#Region "Consolidation ERP"

#Region "Conso par liste d' X"

    ''' <summary>
    ''' Loads the consolidation rows for one source code under a parent, in a table and environment,
    ''' into ds through the same adapter that Update_Detail_Conso later uses to save them.
    ''' </summary>
    Public Function Fill_Detail_Conso(ByVal ds As dsConsolidation0 _
                                      , ByVal p_id_table As Integer _
                                      , ByVal p_id_env_source As Integer _
                                      , ByVal p_cod_parent_source As String _
                                      , ByVal p_cod_source As String _
                                      ) As Boolean

        Dim fOK As Boolean

        With Me.omUpdate_Detail_Conso
            .SelectParameters(L_Remanent.Champ_id_table) = p_id_table
            .SelectParameters(L_Remanent.Champ_id_env_source) = p_id_env_source
            .SelectParameters(L_Remanent.Champ_cod_parent_source) = p_cod_parent_source
            .SelectParameters(L_Remanent.Champ_cod_source) = p_cod_source
            If Not .Fill(ds) Then
                RaiseError(.ErrorMsg, "Fill_Detail_Conso")
            End If
        End With
        ' Reached only when Fill succeeded, since a failed Fill raises inside RaiseError.
        fOK = True

        Return fOK

    End Function

    ''' <summary>
    ''' Sends the changes pending in ds through the write commands prepared in PopulateCommands; the
    ''' dataset is expected to come from Fill_Detail_Conso on the same adapter.
    ''' </summary>
    Public Function Update_Detail_Conso(ByVal ds As dsConsolidation0) As Boolean

        Dim fOK_Update As Boolean

        With Me.omUpdate_Detail_Conso
            fOK_Update = .Update(ds)
            If Not fOK_Update Then
                RaiseError(.ErrorMsg, "Update_Detail_Conso")
            End If
        End With

        Return fOK_Update

    End Function

#End Region

#End Region

#Region "Remanent Stock"

#Region "Maj dsConsolidationX"

    ''' <summary>
    ''' Inserts one row and updates nothing: the table id comes from p_id_table, while every other
    ''' value comes from p_row_liste.
    ''' </summary>
    Public Function Update_Consolidation(ByVal p_id_table As Short _
                                         , ByVal p_row_liste As dsConsolidation1.crmks_consolidationRow) As Boolean

        Dim fOK As Boolean

        Dim oRowsAffected As claDataCommand
        oRowsAffected = omObject.NewDataCommand

        With oRowsAffected

            ' String fields pass through SQLvalue_String and numbers are put in as text. Example:
            ' p_id_table 3 and id_env_source 12 put ",3,12," between the quoted label and the
            ' quoted parent code.
            .CommandText = "INSERT INTO crmks_consolidation" _
                                & "(cod_consolidation" _
                                & ",lib_consolidation" _
                                & ",id_table" _
                                & ",id_env_source" _
                                & ",cod_parent_source" _
                                & ",cod_source" _
                                & ")" _
                            & " VALUES( " _
                            & "" & omObject.SQLvalue_String(p_row_liste.cod_consolidation) & "" _
                            & "," & omObject.SQLvalue_String(p_row_liste.lib_consolidation) & "" _
                            & "," & p_id_table.ToString & "" _
                            & "," & CStr(p_row_liste.id_env_source) & "" _
                            & "," & omObject.SQLvalue_String(p_row_liste.cod_parent_source) & "" _
                            & "," & omObject.SQLvalue_String(p_row_liste.cod_source) & "" _
                            & ")"

            fOK = .ExecuteNonQuery
            If Not fOK Then
                RaiseError(.ErrorMsg, "Update_Consolidation")
            End If

        End With

        Return fOK

    End Function

    ''' <summary>
    ''' Deletes all child rows for one parent source code within a table and an environment,
    ''' clearing them before new ones are inserted with Update_Consolidation.
    ''' </summary>
    Public Function RAZ_Consolidation_Enfant(ByVal p_id_table As Short, ByVal p_id_env_source As Short, ByVal p_cod_parent_source As String) As Boolean

        Dim fOK As Boolean

        Dim oRowsAffected As claDataCommand
        oRowsAffected = omObject.NewDataCommand

        With oRowsAffected

            ' p_id_env_source is a Short joined to the string by implicit conversion, so 5 becomes
            ' "5" in the WHERE clause.
            .CommandText = "DELETE  FROM crmks_consolidation" _
                          & " WHERE  id_table          = " & p_id_table.ToString & "" _
                          & "   AND  id_env_source     = " & p_id_env_source & "" _
                          & "   AND  cod_parent_source = " & omObject.SQLvalue_String(p_cod_parent_source) & ""

            fOK = .ExecuteNonQuery
            If Not fOK Then
                RaiseError(.ErrorMsg, "RAZ_Consolidation_Enfant")
            End If

        End With

        Return fOK
    End Function

#End Region

#Region "Consolidation pour une liste de remanents"

    ''' <summary>
    ''' Lists the consolidation rows of one source environment; ds is filled through the shared
    ''' adapter, whose env parameter keeps this value until the next call.
    ''' </summary>
    Public Function Fill_Liste_Conso_parEnv(ByRef ds As dsConsolidation0, ByVal p_Id_Env_Source As Integer) As Boolean

        Dim fOK_Fill As Boolean

        With omFill_Liste_Conso_parEnv
            .SelectParameters(L_Remanent.Champ_id_env_source) = p_Id_Env_Source
            fOK_Fill = .Fill(ds)
            If Not fOK_Fill Then
                RaiseError(.ErrorMsg, "Fill_Liste_Conso_parEnv")
            End If
        End With

        Return fOK_Fill

    End Function

    ''' <summary>
    ''' The table id goes into the parameter keyed by Champ_Conso, the only select parameter this
    ''' adapter has.
    ''' </summary>
    Public Function Fill_Liste_Conso_parTable(ByRef ds As dsConsolidation0, ByVal p_Id_Table As eSchemaTable) As Boolean

        Dim fOK_Fill As Boolean

        With omFill_Liste_Conso_parTable
            .SelectParameters(L_Remanent.Champ_Conso) = p_Id_Table
            fOK_Fill = .Fill(ds)
            If Not fOK_Fill Then
                RaiseError(.ErrorMsg, "Fill_Liste_Conso_parTable")
            End If
        End With

        Return fOK_Fill

    End Function

    ''' <summary>Les codes sources d'une table rattachés à un code de consolidation.</summary>
    Public Function Fill_Liste_Conso_parCodeConso(ByRef ds As dsConsolidation0, ByVal p_Id_Table As eSchemaTable, ByVal p_Cod_Consolidation As String) As Boolean

        Dim fOK_Fill As Boolean

        ' Both filters are set on every call, so no value carries over from a previous call on
        ' this shared adapter.
        With omFill_Liste_Conso_parCodeConso
            .SelectParameters(L_Remanent.Champ_Conso) = p_Id_Table
            .SelectParameters(L_Remanent.Champ_Code) = p_Cod_Consolidation
            fOK_Fill = .Fill(ds)
            If Not fOK_Fill Then
                RaiseError(.ErrorMsg, "Fill_Liste_Conso_parCodeConso")
            End If
        End With

        Return fOK_Fill

    End Function

#End Region

#Region "Maj d'un remanent Entier"

    ''' <summary>
    ''' Builds a new adapter on each call because the query text depends on the table id; the
    ''' fragments are joined in a fixed order, with the id placed just before the final fragment.
    ''' </summary>
    Public Function Fill_Liste_Codes(ByRef ds As dsConsolidation1, ByVal p_Id_Table As eSchemaTable) As Boolean

        Dim fOK_Fill As Boolean

        With omObject.NewFillAdapter
            Init_ErrorState()
            .SelectText = L_Remanent.Requete_Liste_Codes
            .SelectText += L_Remanent.Requete_Liste_Codes_Suite1
            .SelectText += L_Remanent.Requete_Liste_Codes_Suite2
            .SelectText += L_Remanent.Requete_Liste_Codes_Suite3
            .SelectText += L_Remanent.Requete_Liste_Codes_Suite4
            .SelectText += L_Remanent.Requete_Liste_Codes_Suite5
            ' CStr on the enum gives its numeric value, so table id 4 becomes "4" in the query
            ' text.
            .SelectText += L_Remanent.Requete_Liste_Codes_Table & CStr(p_Id_Table)
            .SelectText += L_Remanent.Requete_Liste_Codes_Fin
            ' Maps to the table name of the typed crmks_consolidation table so that Fill writes
            ' into ds.crmks_consolidation.
            .AddTableMappings(ds.crmks_consolidation.TableName)
            If Not .Fill(ds) Then
                RaiseError(.ErrorMsg, "Fill_Liste_Codes")
            Else
                fOK_Fill = True
            End If
        End With

        Return fOK_Fill

    End Function

    ''' <summary>
    ''' Same as the one-table overload, but the query also filters on the parent table: the parent
    ''' id goes in before Suite7 and the child table id goes in before the final fragment.
    ''' </summary>
    Public Function Fill_Liste_Codes(ByRef ds As dsConsolidation1 _
                                        , ByVal p_Id_Table As eSchemaTable _
                                        , ByVal p_Id_Table_Parent As eSchemaTable _
                                        ) As Boolean

        Dim fOK As Boolean

        With omObject.NewFillAdapter
            Init_ErrorState()
            .SelectText = L_Remanent.Requete_Liste_Codes_Enfant
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite1
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite2
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite3
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite4
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite5
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite6
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Parent & CStr(p_Id_Table_Parent)
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Suite7
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Table & CStr(p_Id_Table)
            .SelectText += L_Remanent.Requete_Liste_Codes_Enfant_Fin
            .AddTableMappings(ds.crmks_consolidation.TableName)
            If Not .Fill(ds) Then
                RaiseError(.ErrorMsg, "Fill_Liste_Codes")
            Else
                fOK = True
            End If
        End With

        Return fOK

    End Function

#End Region

    ''' <summary>
    ''' Takes an untyped DataSet; rows go into the table named by L_Remanent.Table_Consolidation,
    ''' which the caller reads by that name.
    ''' </summary>
    Public Function Fill_Liste_Codes_Consolides(ByRef ds As DataSet, ByVal p_Id_Table As eSchemaTable) As Boolean

        Dim fOK As Boolean

        With omObject.NewFillAdapter
            Init_ErrorState()
            .SelectText = L_Remanent.Requete_Liste_Codes_Consolides
            .SelectText += L_Remanent.Requete_Liste_Codes_Consolides_Suite1
            .SelectText += L_Remanent.Requete_Liste_Codes_Consolides_Suite2
            ' The table id sits between its own opening and closing fragments, so the SQL text
            ' stays well formed when the id is spliced in.
            .SelectText += L_Remanent.Requete_Liste_Codes_Consolides_Table & CStr(p_Id_Table) & L_Remanent.Requete_Liste_Codes_Consolides_Table_Fin
            .SelectText += L_Remanent.Requete_Liste_Codes_Consolides_Fin
            .AddTableMappings(L_Remanent.Table_Consolidation)
            If Not .Fill(ds) Then
                RaiseError(.ErrorMsg, "Fill_Liste_Codes_Consolides")
            Else
                fOK = True
            End If
        End With

        Return fOK
    End Function

    ''' <summary>
    ''' Deletes every row of crmks_consolidation for all tables and environments.
    ''' </summary>
    Public Function RAZ_TableConso_Entiere() As Boolean

        Dim fOK As Boolean

        Init_ErrorState()
        Dim oCommand As claDataCommand = omObject.NewDataCommand
        With oCommand
            .CommandText = "DELETE FROM crmks_consolidation"
            If Not .ExecuteNonQuery() Then
                ' An empty procedure name is passed, so the stored error detail does not name this
                ' method.
                RaiseError(.ErrorMsg, "")
            Else
                fOK = True
            End If
        End With

        Return fOK

    End Function

#End Region

#Region "Controlers"

    ''' <summary>
    ''' Deletes the consolidation rows of one table using the Deb and Tout query fragments followed
    ''' by the numeric table id.
    ''' </summary>
    Public Function RAZ_TableConso_1_Table(ByVal p_Id_Table As eSchemaTable) As Boolean

        Dim fOK As Boolean

        Init_ErrorState()

        Dim oCommand As claDataCommand

        ' Every table id falls into Case Else, so each one gets the same delete.
        Select Case p_Id_Table
            Case Else
                oCommand = omObject.NewDataCommand
                With oCommand
                    .CommandText = L_Remanent.Requete_RAZ_Conso_1_table_Deb
                    .CommandText = .CommandText + L_Remanent.Requete_RAZ_Conso_1_table_Tout & CStr(p_Id_Table)
                    If Not .ExecuteNonQuery() Then
                        RaiseError(.ErrorMsg, "")
                    End If
                End With

        End Select
        ' Set without a condition, because a failed delete has already raised in RaiseError.
        fOK = True

        Return fOK

    End Function

    ''' <summary>
    ''' Tells whether any consolidation row exists for a source environment, whatever the table.
    ''' </summary>
    Public Function Exists_1_Row_ByEnvTable(ByVal p_Id_Env As Integer) As Boolean

        Dim fOK As Boolean

        Dim oExists As claDataCommand
        oExists = omObject.NewDataCommand

        With oExists
            .CommandText = "SELECT 1 FROM crmks_consolidation" _
            & " WHERE  id_env_source     = " & CStr(p_Id_Env) _
            & ""

            ' ExecuteScalar reports whether the command ran; the selected value is read afterwards
            ' from Result.
            If Not .ExecuteScalar Then
                RaiseError(.ErrorMsg, "Exists_1_Row_ByEnvTable")
            End If

        End With

        ' The query selects the constant 1, so any matching row gives a Result of 1 and the method
        ' returns True; otherwise fOK keeps its default False.
        If oExists.Result >= 1 Then
            fOK = True
        End If

        Return fOK

    End Function

#End Region

End Class
