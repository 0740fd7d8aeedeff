' Builds and runs Oracle commands for a DataSet: select text and parameters are set up first, then
' Fill or FillSchema load data, and Update writes added, modified and deleted rows back. Insert,
' update and delete text can be set through the inherited text fields or generated by
' BuildWriteCommands and BuildDeleteCommand from the registered parameters and the first table
' mapping, so AddTableMappings and the Add...Parameter calls must come before the builders. All
' four commands share the wrapper's Oracle connection and pick up its open transaction at run
' time. Errors from the adapter call come back as False, with the text left in _ErrorMsg.
Imports Oracle.DataAccess.Client
Public Class claOraAdapter : Inherits claDataAdapter
    ''' <summary>
    ''' The adapter owns the four commands below; each is configured once and reused, so parameters
    ''' added later accumulate on the same objects for the adapter's lifetime.
    ''' </summary>
    Dim _oOracleAdapter As New OracleDataAdapter
    Dim _oOracleSelect As New OracleCommand
    Dim _oOracleInsert As New OracleCommand
    Dim _oOracleUpdate As New OracleCommand
    Dim _oOracleDelete As New OracleCommand

    Sub New(ByVal Connection As claOraConnection)
        MyBase.New(Connection)
        ' Each command gets a 900-second timeout and binds by name, so the order in which
        ' parameters are added need not match the order of the :name placeholders in the SQL text.
        _oOracleSelect.CommandTimeOut = 900
        _oOracleUpdate.CommandTimeOut = 900
        _oOracleInsert.CommandTimeOut = 900
        _oOracleDelete.CommandTimeOut = 900
        _oOracleSelect.BindByName = True
        _oOracleUpdate.BindByName = True
        _oOracleInsert.BindByName = True
        _oOracleDelete.BindByName = True

        '-- Asocio Connecciones a los objetos ...
        _oOracleSelect.Connection = Connection.OracleConnection
        _oOracleUpdate.Connection = Connection.OracleConnection
        _oOracleInsert.Connection = Connection.OracleConnection
        _oOracleDelete.Connection = Connection.OracleConnection

        '-- asocio objetos al Adaptador..
        _oOracleAdapter.SelectCommand = _oOracleSelect
        ' Wiring the commands into the adapter here lets Fill and Update use whatever CommandText
        ' and Transaction the methods set just before each adapter call.
        _oOracleAdapter.UpdateCommand = _oOracleUpdate
        _oOracleAdapter.InsertCommand = _oOracleInsert
        _oOracleAdapter.DeleteCommand = _oOracleDelete

        ' Later code casts _Connection to claOraConnection for the transaction, error formatting
        ' and parameter helpers, which relies on it holding the connection passed in here.
        MyBase._Connection = Connection
    End Sub

    ''' <summary>
    ''' Loads only column definitions, no rows, into a table named by p_NewTableName; the Mapped
    ''' schema type applies the adapter's table mappings. Unlike Fill, it neither clears the
    ''' previous error state nor sets parameter values or a transaction.
    ''' </summary>
    Public Overrides Function FillSchema(ByRef p_DataSet As System.Data.DataSet, ByVal p_NewTableName As String) As Boolean
        ' Every @ in the text is replaced, so select text written with @name placeholders becomes
        ' Oracle's :name form; e.g. WHERE ID=@id turns into WHERE ID=:id.
        _oOracleSelect.CommandText = _SelectText.Replace("@", ":")
        '-- AHORA LLENO LA TABLA DE RECORDSET CON LOS DATOS
        Try
            Me._oOracleAdapter.FillSchema(p_DataSet, SchemaType.Mapped, p_NewTableName)
            Return True
        Catch ex As Oracle.DataAccess.Client.OracleException
            ' Oracle errors are formatted by the connection; any other exception keeps its plain
            ' message.
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the DataSet overload, but fills the schema of a table the caller already
    ''' holds.
    ''' </summary>
    Public Overrides Function FillSchema(ByRef p_DataTable As System.Data.DataTable) As Boolean
        _oOracleSelect.CommandText = _SelectText.Replace("@", ":")
        '-- AHORA LLENO LA TABLA DE RECORDSET CON LOS DATOS
        Try
            Me._oOracleAdapter.FillSchema(p_DataTable, SchemaType.Mapped)
            Return True
        Catch ex As Oracle.DataAccess.Client.OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the previous error state, points the select command at the current SQL and
    ''' transaction, copies stored parameter values onto the command, then fills through the table
    ''' mappings; returns True only when the adapter fill succeeds.
    ''' </summary>
    Public Overrides Function Fill(ByVal p_Dataset As DataSet) As Boolean
        Dim oDataTable As System.Data.DataTable = p_Dataset.Tables(0)
        Dim o_val As Object
        Dim l_Ok As Boolean

        _ErrorMsg = ""
        _ErrorRow = Nothing
        _StackTrace.Clear()

        '-- ASOCIO COMMENDTEXT AL COMMENDO DE RECUPERO
        _oOracleSelect.CommandText = _SelectText.Replace("@", ":")
        ' The transaction is read again on every call, so the select joins whichever transaction
        ' the connection holds at that moment, or none.
        If _Connection.TransactionStarted Then
            _oOracleSelect.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            _oOracleSelect.Transaction = Nothing
        End If

        '-- CARGO PARAMETROS SI ES QUE EXISTEN SI NO SE EJECUTARA EL SETAT FALLARA..
        If _ValSelectParameters.Count > 0 Then
            ' Keys are the lower-cased names registered by AddSelectParameter, so stripping @
            ' gives the name stored on the OracleParameter; e.g. key "@id" finds parameter "id".
            ' This loop runs outside the Try, so a key with no matching parameter throws to the
            ' caller instead of returning False.
            For Each o_val In _ValSelectParameters
                _oOracleSelect.Parameters(o_val.Key.Replace("@", "")).value = o_val.Value
            Next
        End If

        '-- AHORA LLENO LA TABLA DE RECORDSET CON LOS DATOS
        Try
            ' Rows land in the DataSet tables named by the mappings; with no mapping the adapter
            ' uses its default table naming.
            Me._oOracleAdapter.Fill(p_Dataset)
            l_Ok = True
        Catch ex As Oracle.DataAccess.Client.OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            l_Ok = False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            l_Ok = False
        End Try
        Return l_Ok
    End Function

    ''' <summary>
    ''' Sends pending changes to Oracle through the insert, update and delete commands. It works on
    ''' a copy, so the blank-to-space and euro replacements never reach the caller's rows, and the
    ''' caller's rows keep their Added, Modified or Deleted state after the write because only the
    ''' copy is accepted.
    ''' </summary>
    Public Overrides Function Update(ByVal p_Dataset As System.Data.DataSet) As Boolean
        Dim l_NewDataset As DataSet = p_Dataset.Copy()
        Dim oDataRow As DataRow
        Dim oDataColumn As DataColumn
        Dim oDataTable As DataTable = l_NewDataset.Tables(0)

        _ErrorMsg = ""
        _ErrorRow = Nothing
        _StackTrace.Clear()

        '-- ASOCIO COMMENDTEXT AL COMMENDO DE RECUPERO
        _oOracleUpdate.CommandText = _UpdateText.Replace("@", ":")
        ' Generated text already uses :name, so the replacement only changes hand-written text
        ' that uses @name.
        _oOracleInsert.CommandText = _InsertText.Replace("@", ":")
        _oOracleDelete.CommandText = _DeleteText.Replace("@", ":")
        ' All three write commands join the same open transaction, so their effects commit or roll
        ' back together with it.
        If _Connection.TransactionStarted Then
            _oOracleUpdate.Transaction = CType(_Connection, claOraConnection).OracleTransaction
            _oOracleInsert.Transaction = CType(_Connection, claOraConnection).OracleTransaction
            _oOracleDelete.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            _oOracleUpdate.Transaction = Nothing
            _oOracleInsert.Transaction = Nothing
            _oOracleDelete.Transaction = Nothing
        End If

        '-- REEMPLAZO STRING VACIOS Ó NOTHING POR UN ESPACO..
        For Each oDataRow In oDataTable.Rows
            ' Deleted rows are skipped because reading their current values would throw.
            If oDataRow.RowState = DataRowState.Added Or oDataRow.RowState = DataRowState.Modified Then
                For Each oDataColumn In oDataTable.Columns
                    ' A zero-length string becomes a single space because Oracle stores an empty
                    ' string as NULL; a DBNull value stays NULL. E.g. a modified NAME of "" is
                    ' sent as " ", while NAME = DBNull is left untouched.
                    If oDataColumn.DataType Is GetType(System.String) _
                    AndAlso Not IsDBNull(oDataRow(oDataColumn.ColumnName)) _
                    AndAlso oDataRow(oDataColumn.ColumnName).ToString.Length = 0 Then
                        oDataRow(oDataColumn.ColumnName) = " "
                    End If
                Next
            End If
        Next

        '-- PARCHE INAPROPIADO PERO NECESARIO
        '   EN ESTE CONTEXTO SE PIERDE EL CARACTER EURO...
        If CType(_Connection, claOraConnection).DataContext = eDataContext.DDBB Then
            ' Runs only in the TalreZo data context and after the blank-to-space step. Each euro
            ' sign in a non-null string of an added or modified row becomes Chr(199).
            For Each oDataRow In oDataTable.Rows
                If oDataRow.RowState = DataRowState.Added Or oDataRow.RowState = DataRowState.Modified Then
                    For Each oDataColumn In oDataTable.Columns
                        If oDataColumn.DataType Is GetType(System.String) _
                        AndAlso Not IsDBNull(oDataRow(oDataColumn.ColumnName)) _
                        AndAlso oDataRow(oDataColumn.ColumnName).ToString.IndexOf("€") > -1 Then
                            ' Replace changes every occurrence in the value, not just the first
                            ' one.
                            oDataRow(oDataColumn.ColumnName) = oDataRow(oDataColumn.ColumnName).ToString.Replace("€", Chr(199))
                        End If
                    Next
                End If
            Next
        End If

        '-- AHORA ACTUALIZO EL RECORDSET CON LOS DATOS
        Try
            ' The adapter picks the insert, update or delete command by each row's state;
            ' Unchanged rows send nothing. An error on one row stops the call, and rows already
            ' written stay written unless the surrounding transaction is rolled back.
            Me._oOracleAdapter.Update(l_NewDataset)
            Return True
        Catch ex As Oracle.DataAccess.Client.OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a source-table alias to a DataSet table; the first mapping also names the table used by
    ''' the generated INSERT, UPDATE and DELETE. The counter is bumped before the alias is formed,
    ''' so the alias is "Table" plus the new value, and plain "Table" only when the new value is
    ''' zero.
    ''' </summary>
    Public Overrides Sub AddTableMappings(ByVal DatasetTable As String)
        '-- Bombo el Contador de Mapeos
        _IdxTableMappings += 1

        '-- inserto el maping del dataset y el resultado...
        Dim l_Alias As String = IIf(_IdxTableMappings = 0, "Table", "Table" & _IdxTableMappings.ToString)
        Me._oOracleAdapter.TableMappings.Add(l_Alias, DatasetTable)
    End Sub

    ''' <summary>
    ''' Adds a parameter to the select command and registers its lower-cased name, @ kept, in
    ''' _ValSelectParameters with an empty value; Fill later copies the stored values onto the
    ''' parameters.
    ''' </summary>
    Public Overrides Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim o_Pam As New OracleParameter
        With o_Pam
            ' The name is trimmed, lower-cased and stripped of @, so "@ID " and "id" both name the
            ' Oracle parameter "id".
            .ParameterName = Name.Trim.ToLower.Replace("@", "")
            .OracleDbType = claOraConnection.OracleDataType(Type)
            .SourceColumn = Column.Trim
            ' Original makes the adapter read the row's pre-edit value, e.g. for a key column that
            ' was edited in the row.
            .SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        End With

        _oOracleSelect.Parameters.Add(o_Pam)
        _ValSelectParameters.Add(Name.Trim.ToLower, "")
    End Sub

    ''' <summary>
    ''' Update parameters go straight onto the update command; BuildWriteCommands later appends the
    ''' WHERE parameters after them.
    ''' </summary>
    Public Overrides Sub AddUpdateParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim o_Pam As New OracleParameter
        With o_Pam
            .ParameterName = Name.Trim.ToLower.Replace("@", "")
            .OracleDbType = claOraConnection.OracleDataType(Type)
            .SourceColumn = Column.Trim
            .SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        End With

        ' Insert and update parameters pass through the connection's Set_size_Parameter before
        ' use; select and delete parameters do not.
        CType(_Connection, claOraConnection).Set_size_Parameter(o_Pam)

        _oOracleUpdate.Parameters.Add(o_Pam)

    End Sub

    Public Overrides Sub AddInsertParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim o_Pam As New OracleParameter
        With o_Pam
            .ParameterName = Name.Trim.ToLower.Replace("@", "")
            .OracleDbType = claOraConnection.OracleDataType(Type)
            .SourceColumn = Column.Trim
            .SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        End With

        CType(_Connection, claOraConnection).Set_size_Parameter(o_Pam)

        _oOracleInsert.Parameters.Add(o_Pam)
    End Sub

    ''' <summary>
    ''' Delete parameters added here sit alongside any WHERE parameters that BuildDeleteCommand adds
    ''' later.
    ''' </summary>
    Public Overrides Sub AddDeleteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim o_Pam As New OracleParameter
        With o_Pam
            .ParameterName = Name.Trim.ToLower.Replace("@", "")
            .OracleDbType = claOraConnection.OracleDataType(Type)
            .SourceColumn = Column.Trim
            .SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        End With

        _oOracleDelete.Parameters.Add(o_Pam)
    End Sub

    ''' <summary>
    ''' Registers the same column on both the insert and the update command, each with its own
    ''' OracleParameter object.
    ''' </summary>
    Public Overrides Sub AddWriteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        AddInsertParameter(Name, Column, Type, Original)
        AddUpdateParameter(Name, Column, Type, Original)
    End Sub

    ''' <summary>
    ''' WHERE parameters are only stored here; BuildWriteCommands and BuildDeleteCommand each create
    ''' a new OracleParameter from every stored entry, so one registration serves both the UPDATE
    ''' and the DELETE.
    ''' </summary>
    Public Overrides Sub AddWhereParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim o_Whr As New claBagParameter
        With o_Whr
            .Name = Name.Trim.ToLower.Replace("@", "")
            .DataType = Type
            .Column = Column.Trim
            .Original = Original
        End With
        _BagWhereParameters.Add(o_Whr)
    End Sub

    ''' <summary>
    ''' Generates INSERT and UPDATE text from the registered parameters and the first mapping's
    ''' DataSet table name; without a mapping there is no table name, so nothing is generated.
    ''' </summary>
    Public Overrides Sub BuildWriteCommands()
        '-- Si ah retornado 0 Tables Saldra con error LO EVITO..
        If _oOracleAdapter.TableMappings.Count = 0 Then Exit Sub

        Dim Idx As Integer
        Dim oWhrPam As claBagParameter
        Dim o_Sql As System.Text.StringBuilder
        Dim o_enum As System.Collections.IEnumerator
        Dim o_Parameter As OracleParameter
        Dim o_SbWhere As System.Text.StringBuilder

        ' INSERT is built only when insert parameters exist; the column list uses each
        ' SourceColumn and VALUES the matching :name, in registration order. E.g. parameters id→ID
        ' and name→NAME on table CLIENT give INSERT INTO CLIENT (ID,NAME) VALUES (:id,:name).
        If _oOracleInsert.Parameters.Count > 0 Then
            o_Sql = New System.Text.StringBuilder("INSERT INTO ")

            '-- fijo el nombre del INSERT BASADA EN EL NOMBRE DEL DATASTABLE
            o_Sql.Append(_oOracleAdapter.TableMappings(0).DataSetTable)

            '-- ITERO POR LOS PARAMETROS PARA AGREGAR LOS SOURCECOLUMN EN EL INSERT
            With _oOracleInsert
                o_Sql.Append(" (")
                o_Sql.Append(.Parameters(0).SourceColumn)
                For Idx = 1 To .Parameters.Count - 1
                    o_Sql.Append(",")
                    o_Sql.Append(.Parameters(Idx).SourceColumn)
                Next
                '-- PARMETROS QUE LUEGO SE ASOCIARAN AL INSERT
                o_Sql.Append(") VALUES (:")
                o_Sql.Append(.Parameters(0).ParameterName)
                For Idx = 1 To .Parameters.Count - 1
                    o_Sql.Append(",:")
                    o_Sql.Append(.Parameters(Idx).ParameterName)
                Next
                o_Sql.Append(")")
            End With

            '-- asocio command text
            Me.InsertText = o_Sql.ToString
        End If

        '-- IDEM PARA EL UPDATE
        If _oOracleUpdate.Parameters.Count > 0 AndAlso _BagWhereParameters.Count > 0 Then
            ' UPDATE needs both SET and WHERE parameters, so text for an update without a WHERE
            ' clause is never generated.
            o_Sql = New System.Text.StringBuilder
            o_SbWhere = New System.Text.StringBuilder

            '-- ASOCIO LOS PARAMETROS DEL UPDATE
            With _oOracleUpdate
                ' The first parameter opens the clause with SET; each later one adds a comma
                ' before its column=:name pair.
                For Idx = 0 To .Parameters.Count - 1
                    If o_Sql.Length = 0 Then
                        o_Sql.Append(" SET ")
                        o_Sql.Append(.Parameters(Idx).SourceColumn)
                        o_Sql.Append("=:")
                        o_Sql.Append(.Parameters(Idx).ParameterName)
                    Else
                        o_Sql.Append(",")
                        o_Sql.Append(.Parameters(Idx).SourceColumn)
                        o_Sql.Append("=:")
                        o_Sql.Append(.Parameters(Idx).ParameterName)
                    End If
                Next
            End With

            '-- Tengo que agregar los parametros WHERE...
            '   PUEDEN SER ORIGINALES EN UN UPDATE
            '-- BUSCO POR LOS WHERE X SI HAY PARAMETROS..
            o_enum = _BagWhereParameters.GetEnumerator
            ' Each WHERE entry becomes column=:name joined with AND and is also added to the
            ' update command, with Original choosing the row version it reads.
            While o_enum.MoveNext
                oWhrPam = CType(o_enum.Current, claBagParameter)
                If o_SbWhere.Length = 0 Then
                    o_SbWhere.Append(" WHERE ")
                    o_SbWhere.Append(oWhrPam.Column)
                    o_SbWhere.Append("=:")
                    o_SbWhere.Append(oWhrPam.Name)
                Else
                    o_SbWhere.Append(" AND ")
                    o_SbWhere.Append(oWhrPam.Column)
                    o_SbWhere.Append("=:")
                    o_SbWhere.Append(oWhrPam.Name)
                End If
                '-- ASOCIO Y AGREGO EL PARAMETRO AL COMMANDO.
                o_Parameter = New OracleParameter
                With o_Parameter
                    .ParameterName = oWhrPam.Name
                    .OracleDbType = claOraConnection.OracleDataType(oWhrPam.DataType)
                    .SourceColumn = oWhrPam.Column
                    .SourceVersion = IIf(oWhrPam.Original, DataRowVersion.Original, DataRowVersion.Current)
                End With

                _oOracleUpdate.Parameters.Add(o_Parameter)
            End While

            ' E.g. SET parameter name→NAME and WHERE parameter id→ID on table CLIENT give UPDATE
            ' CLIENT SET NAME=:name WHERE ID=:id.
            Me.UpdateText = "UPDATE " & _oOracleAdapter.TableMappings(0).DataSetTable & _
                             o_Sql.ToString & _
                             o_SbWhere.ToString
        End If
    End Sub

    ''' <summary>
    ''' Generates DELETE text for the first mapping's table from the stored WHERE parameters, adding
    ''' one parameter per entry to the delete command; with no mapping or no WHERE parameter,
    ''' DeleteText keeps its previous value.
    ''' </summary>
    Public Overrides Sub BuildDeleteCommand()
        '-- Si ah retornado 0 Tables Saldra con error LO EVITO..
        If _oOracleAdapter.TableMappings.Count = 0 Then Exit Sub

        If _BagWhereParameters.Count > 0 Then
            Dim oWhrPam As claBagParameter
            Dim o_Sql As New System.Text.StringBuilder
            Dim o_enum As System.Collections.IEnumerator
            Dim o_Parameter As OracleParameter
            Dim o_SbWhere As New System.Text.StringBuilder

            '-- BUSCO POR LOS WHERE X SI HAY PARAMETROS..
            o_enum = _BagWhereParameters.GetEnumerator
            While o_enum.MoveNext
                oWhrPam = CType(o_enum.Current, claBagParameter)
                If o_SbWhere.Length = 0 Then
                    o_SbWhere.Append(" WHERE ")
                    o_SbWhere.Append(oWhrPam.Column)
                    o_SbWhere.Append("=:")
                    o_SbWhere.Append(oWhrPam.Name)
                Else
                    o_SbWhere.Append(" AND ")
                    o_SbWhere.Append(oWhrPam.Column)
                    o_SbWhere.Append("=:")
                    o_SbWhere.Append(oWhrPam.Name)
                End If
                '-- ASOCIO Y AGREGO EL PARAMETRO AL COMMANDO.
                o_Parameter = New OracleParameter
                With o_Parameter
                    .ParameterName = oWhrPam.Name
                    .OracleDbType = claOraConnection.OracleDataType(oWhrPam.DataType)
                    .SourceColumn = oWhrPam.Column
                    .SourceVersion = IIf(oWhrPam.Original, DataRowVersion.Original, DataRowVersion.Current)
                End With

                _oOracleDelete.Parameters.Add(o_Parameter)
            End While
            ' E.g. WHERE parameters id→ID and line→LINE on table CLIENT give DELETE FROM CLIENT
            ' WHERE ID=:id AND LINE=:line.
            DeleteText = "DELETE FROM " & _oOracleAdapter.TableMappings(0).DataSetTable & _
                            o_Sql.ToString & _
                            o_SbWhere.ToString
        End If
    End Sub

End Class
