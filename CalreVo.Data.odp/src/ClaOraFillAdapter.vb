' Read-only adapter: one select command on the wrapper's Oracle connection loads schema or rows
' into a DataSet, with no write commands. Select text and parameters are registered first; Fill
' then applies the current transaction, the stored timeout and the parameter values before filling
' through the table mappings. Errors from the adapter call come back as False, with the text in
' _ErrorMsg.
Imports Oracle.DataAccess.Client
Public Class ClaOraFillAdapter
    Inherits claDataAdapter

    Dim _oOracleAdapter As New OracleDataAdapter
    Dim _oOracleSelect As New OracleCommand

    ''' <summary>
    ''' The 900-second timeout is kept in the inherited _TimeOut field and applied at each Fill
    ''' rather than set on the command here.
    ''' </summary>
    Sub New(ByVal Connection As claOraConnection)
        MyBase.New(Connection)

        '-- TIMEOUT AL MAXIMO...
        _TimeOut = 900
        ' Parameters are matched to :name placeholders by name, not by position.
        _oOracleSelect.BindByName = True

        '-- Asocio Connecciones a los objetos ...
        _oOracleSelect.Connection = Connection.OracleConnection

        '-- asocio objetos al Adaptador..
        _oOracleAdapter.SelectCommand = _oOracleSelect

        MyBase._Connection = Connection
    End Sub

    ''' <summary>
    ''' Only Fill applies _TimeOut, the transaction and the parameter values; both FillSchema
    ''' overloads run the select text without them.
    ''' </summary>
    Public Overrides Function FillSchema(ByRef p_DataSet As System.Data.DataSet, ByVal p_NewTableName As String) As Boolean
        _oOracleSelect.CommandText = _SelectText.Replace("@", ":")
        '-- AHORA LLENO LA TABLA DE RECORDSET CON LOS DATOS
        Try
            Me._oOracleAdapter.FillSchema(p_DataSet, SchemaType.Mapped, p_NewTableName)
            Return True
        Catch ex As Oracle.DataAccess.Client.OracleException
            _ErrorMsg = CType(_Connection, claOraConnection).SetErrorMsg(ex)
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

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
    ''' Same flow as the read-write adapter's Fill, plus applying _TimeOut on every call, so a
    ''' timeout changed after construction takes effect at the next fill.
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
        If _Connection.TransactionStarted Then
            _oOracleSelect.Transaction = CType(_Connection, claOraConnection).OracleTransaction
        Else
            _oOracleSelect.Transaction = Nothing
        End If
        _oOracleSelect.CommandTimeout = _TimeOut

        '-- CARGO PARAMETROS SI ES QUE EXISTEN SI NO SE EJECUTARA EL SETAT FALLARA..
        If _ValSelectParameters.Count > 0 Then
            ' Keys keep any @ from registration, and stripping it finds the parameter; a key with
            ' no matching parameter throws here, outside the Try.
            For Each o_val In _ValSelectParameters
                _oOracleSelect.Parameters(o_val.Key.Replace("@", "")).value = o_val.Value
            Next
        End If

        '-- AHORA LLENO LA TABLA DE RECORDSET CON LOS DATOS
        Try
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
    ''' The counter is bumped before the alias is formed, so the alias is "Table" plus the new
    ''' value, and plain "Table" only when that value is zero.
    ''' </summary>
    Public Overrides Sub AddTableMappings(ByVal DatasetTable As String)
        '-- Bombo el Contador de Mapeos
        _IdxTableMappings += 1

        '-- inserto el maping del dataset y el resultado...
        Dim l_Alias As String = IIf(_IdxTableMappings = 0, "Table", "Table" & _IdxTableMappings.ToString)
        Me._oOracleAdapter.TableMappings.Add(l_Alias, DatasetTable)
    End Sub

    ''' <summary>
    ''' The parameter name is trimmed, lower-cased and stripped of @, while the registered key keeps
    ''' any @; Fill bridges the two by stripping @ from the key.
    ''' </summary>
    Public Overrides Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
        Dim o_Pam As New OracleParameter
        With o_Pam
            .ParameterName = Name.Trim.ToLower.Replace("@", "")
            .OracleDbType = claOraConnection.OracleDataType(Type)
            .SourceColumn = Column.Trim
            .SourceVersion = IIf(Original, DataRowVersion.Original, DataRowVersion.Current)
        End With

        _oOracleSelect.Parameters.Add(o_Pam)
        _ValSelectParameters.Add(Name.Trim.ToLower, "")
    End Sub

End Class
