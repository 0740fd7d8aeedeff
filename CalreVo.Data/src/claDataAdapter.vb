' Provides a base data adapter that holds command texts, parameter bags and error state, and adds
' a recovery path for saving a DataSet when a plain update fails. ForceUpdate first calls the
' overridable Update. On failure it clones every table's schema into a temporary DataSet and calls
' the overridable Fill to load the stored rows. It then reconciles the pending added, modified and
' deleted rows of the table named by TableName against those rows through Check_Adds,
' Check_Updates and Check_Deletes, merges them in, and calls Update again on the copy. _Phase and
' _Phase_Cle track progress so an error names the step and key, and each adjusted row is appended
' to WarningMsg by Add_Warning.
Imports System.Text

Public Class claDataAdapter

   Protected _SelectText As String = ""
   Protected _UpdateText As String
   Protected _InsertText As String
   Protected _DeleteText As String
   ''' <summary>
   ''' Backing store for the indexed SelectParameters property; created empty by the constructor, so
   ''' lookups never hit Nothing.
   ''' </summary>
   Protected _ValSelectParameters As Hashtable
   Public Property TimeOut() As Integer
      Get
         Return _TimeOut
      End Get
      Set(value As Integer)
         _TimeOut = value
      End Set
   End Property
   Public Property SelectText() As String
      Get
         Return _SelectText
      End Get
      Set(value As String)
         _SelectText = value
      End Set
   End Property
   Public Property UpdateText() As String
      Get
         Return _UpdateText
      End Get
      Set(value As String)
         _UpdateText = value
      End Set
   End Property
   Public Property InsertText() As String
      Get
         Return _InsertText
      End Get
      Set(value As String)
         _InsertText = value
      End Set
   End Property
   Public Property DeleteText() As String
      Get
         Return _DeleteText
      End Get
      Set(value As String)
         _DeleteText = value
      End Set
   End Property
   Protected _BagSelectParameters As Hashtable
   Protected _BagInsertParameters As Hashtable
   Protected _BagUpdateParameters As Hashtable
   Protected _BagDeleteParameters As Hashtable
   Protected _BagWhereParameters As ArrayList
   ''' <summary>
   ''' Hashtable indexing returns Nothing for an absent key, and setting a key adds it or replaces
   ''' the earlier value.
   ''' </summary>
   Property SelectParameters(ByVal Key As Object) As Object
      Get
         Return _ValSelectParameters(Key)
      End Get
      Set(value As Object)
         _ValSelectParameters(Key) = value
      End Set
   End Property
   Protected _IdxTableMappings As Integer
   ''' <summary>
   ''' Prefix put before a column name to form a parameter name in the shorter overloads; the
   ''' constructor sets it to "@".
   ''' </summary>
   Protected _ParamSymbol As Char
   Public Property ParamSymbol() As Char
      Get
         Return _ParamSymbol
      End Get
      Set(value As Char)
         _ParamSymbol = value
      End Set
   End Property
   Protected _Connection As claDataConnection
   Protected _TimeOut As Integer
   Protected _ErrorMsg As String
   Protected _WarningMsg As String
   Protected _TraceLevel As Byte
   Protected _StackTrace As StringBuilder
   Protected _ErrorRow As DataRow
   Protected _LastPrimaryKey As Long
   Public ReadOnly Property ErrorMsg() As String
      Get
         Return _ErrorMsg
      End Get
   End Property
   Public ReadOnly Property WarningMsg() As String
      Get
         Return _WarningMsg
      End Get
   End Property
   Public ReadOnly Property StackTrace() As String
      Get
         Return _StackTrace.ToString
      End Get
   End Property
   Public ReadOnly Property ErrorRow() As DataRow
      Get
         Return _ErrorRow
      End Get
   End Property
   Public ReadOnly Property LastPrimaryKey() As Long
      Get
         Return _LastPrimaryKey
      End Get
   End Property
   Protected _TableName As String
   Public Property TableName() As String
      Get
         Return _TableName
      End Get
      Set(value As String)
         _TableName = value
      End Set
   End Property
   ''' <summary>
   ''' Sets every string to "", creates every parameter collection empty, sets the table mapping
   ''' index and LastPrimaryKey to -1, and sets TimeOut and the trace level to 0.
   ''' </summary>
   Public Sub New(ByVal Connection As claDataConnection)
      _ErrorRow = Nothing
      _WarningMsg = ""
      _InsertText = ""
      _ParamSymbol = "@"c
      _BagInsertParameters = New Hashtable
      _TableName = ""
      _IdxTableMappings = -1
      _TimeOut = 0
      _BagUpdateParameters = New Hashtable
      _UpdateText = ""
      _StackTrace = New StringBuilder
      _Phase_Cle = ""
      _TraceLevel = 0
      _BagDeleteParameters = New Hashtable
      _DeleteText = ""
      _Phase = ""
      _ErrorMsg = ""
      _ValSelectParameters = New Hashtable
      _BagSelectParameters = New Hashtable
      _BagWhereParameters = New ArrayList
      _LastPrimaryKey = -1
   End Sub
   ''' <summary>
   ''' Empty in this class, so it returns False; ForceUpdate relies on an override loading the
   ''' stored rows into the empty cloned tables it passes.
   ''' </summary>
   Public Overridable Function Fill(ByVal p_Dataset As DataSet) As Boolean

   End Function
   ' Function Update
   Public Overridable Function Update(ByVal p_Dataset As DataSet) As Boolean

   End Function
   Public Overridable Sub Cancel()

   End Sub
   Protected _Phase As String, _Phase_Cle As String
   ''' <summary>
   ''' Default overload: added rows whose key is already stored and modified rows whose key is not
   ''' stored are both converted, using ChangeStatus.
   ''' </summary>
   Public Function ForceUpdate(ByVal p_Dataset As DataSet) As Boolean
      Return ForceUpdate(p_Dataset, eAdapterUpdateOption.ChangeStatus, eAdapterUpdateOption.ChangeStatus)
   End Function
   '------------------------------ ForceUpdate 
   Public Function ForceUpdate(ByVal p_Dataset As DataSet, _
                                      ByVal p_Add_Option As eAdapterUpdateOption, _
                                      ByVal p_Update_Option As eAdapterUpdateOption) As Boolean

      Dim v_RetCode As Boolean
      _WarningMsg = "" : Dim v_Temp_DataSet As DataSet
      Dim v_DataTable_Source, v_DataTable_Target, v_DataTable_Changes As DataTable
      Dim L_PrimaryKey_Liste As List(Of String)
      Dim v_PrimaryKey_Columns() As DataColumn
      Dim v_IdxDataColumn As Integer
      Dim v_DataColumn As DataColumn
      '---- Sauve Insère Modifie Remplace Enlève Efface
      _StackTrace.Clear() : _ErrorMsg = "" : _Phase_Cle = ""
      _ErrorRow = Nothing
      _LastPrimaryKey = -1
      _Phase = "Rien à Mettre à jour"
      '-- Verifie si rien à Sauver
      If Update(p_Dataset) = True Then
         Return True
      End If
      '-- Crée un DataSet Temporaire
      v_Temp_DataSet = New DataSet
      L_PrimaryKey_Liste = New Generic.List(Of String)
      ' The first attempt's error is moved into the warning text before _ErrorMsg is cleared, so
      ' the second attempt starts with no error.
      _WarningMsg = "Première tentative : " & _ErrorMsg
      _WarningMsg &= vbCrLf
      _WarningMsg &= vbCrLf & DataTools.Find_Errors_In_Dataset(p_Dataset)
      _WarningMsg &= vbCrLf
      _WarningMsg &= "Table : " & _TableName
      _WarningMsg &= vbCrLf & "Seconde tentative"
      _ErrorMsg = ""
      ' Clone copies columns and constraints, including the primary key, but no rows; that key
      ' lets Rows.Contains look up stored rows later.
      For Each v_DataTable_Source In p_Dataset.Tables
         v_DataTable_Target = v_DataTable_Source.Clone
         v_Temp_DataSet.Tables.Add(v_DataTable_Target)
      Next
      ' The rows Fill loads here are the reference that every key check below compares against.
      If Fill(v_Temp_DataSet) = False Then
         _ErrorMsg = _WarningMsg & "Sauve impossible voir erreur suivante" & _ErrorMsg
         Return False
      End If
      '-- Parcours Toutes les datatables du dataset
      Try
         For Each v_DataTable_Source In p_Dataset.Tables
            ' Only the table named by TableName is reconciled; other tables in the temporary
            ' DataSet keep only what Fill loaded.
            If v_DataTable_Source.TableName <> _TableName Then Continue For
            _WarningMsg &= "Sauve Impossible sur " & _TableName
            v_DataTable_Target = v_Temp_DataSet.Tables(v_DataTable_Source.TableName)
            '-- Création des Index
            L_PrimaryKey_Liste.Clear()
            v_PrimaryKey_Columns = v_DataTable_Source.PrimaryKey
            '-- Parcourir toutes les colonnes composants l'index
            v_IdxDataColumn = 0
            Do While v_IdxDataColumn < v_PrimaryKey_Columns.Length
               v_DataColumn = v_PrimaryKey_Columns(v_IdxDataColumn)
               L_PrimaryKey_Liste.Add(v_DataColumn.ColumnName)
               '--
               v_IdxDataColumn += 1
            Loop
            '------------------ Ajouts
            _Phase = "Constitution Ajouts"
            ' GetChanges returns a separate table holding only rows in that state, or Nothing when
            ' there are none, which the test below skips; the caller's rows are not altered by the
            ' checks.
            v_DataTable_Changes = v_DataTable_Source.GetChanges(DataRowState.Added)
            ' Si Pas de Changements alors on passe au suivant
            If v_DataTable_Changes Is Nothing = False Then
               _Phase = "Doing Adds"
               Check_Adds(v_DataTable_Changes, v_DataTable_Target, L_PrimaryKey_Liste, p_Add_Option)
               _Phase = "Doing Adds / Merge"
               ' _Phase_Cle is emptied before each Merge so that a Merge failure is not reported
               ' against the last checked key.
               _Phase_Cle = ""
               ' Merge with preserveChanges False copies the adjusted rows and their row states
               ' onto the stored rows, matching by primary key, so the second Update sends them as
               ' inserts, updates or deletes.
               v_DataTable_Target.Merge(v_DataTable_Changes, False)
            End If
            '------------------ Update
            _Phase = "Constitution Updates"
            v_DataTable_Changes = v_DataTable_Source.GetChanges(DataRowState.Modified)
            If v_DataTable_Changes Is Nothing = False Then
               _Phase = "Doing Update"
               Check_Updates(v_DataTable_Changes, v_DataTable_Target, L_PrimaryKey_Liste, p_Update_Option)
               _Phase = "Doing Update / Merge"
               _Phase_Cle = ""
               v_DataTable_Target.Merge(v_DataTable_Changes, False)
            End If

            '------------------ Deletes
            _Phase = "Constitution Deletes"
            v_DataTable_Changes = v_DataTable_Source.GetChanges(DataRowState.Deleted)
            If v_DataTable_Changes Is Nothing = False Then
               _Phase = "Doing Deletes"
               ' Deletes take no option; rows that cannot be deleted are always dropped.
               Check_Deletes(v_DataTable_Changes, v_DataTable_Target, L_PrimaryKey_Liste)
               _Phase = "Doing Deletes / Merge"
               _Phase_Cle = ""
               v_DataTable_Target.Merge(v_DataTable_Changes, False)
            End If
         Next
      Catch ex As Exception
         ' Builds the error from the accumulated warnings, the phase reached and, if a row was
         ' being checked, its key text, for example "Phase Doing Adds en erreur suite à  Clé La
         ' clé 12; FR".
         _ErrorMsg = _WarningMsg
         _ErrorMsg &= "Phase " & _Phase & " en erreur suite à "
         If _Phase_Cle.Length > 0 Then
            _ErrorMsg &= " Clé " & _Phase_Cle
         End If
         _ErrorMsg &= vbCrLf & ex.Message
         Return False
      End Try
      '-- Premier Try
      _WarningMsg &= " ok "
      '---------------------- Seconde Tentative
      v_RetCode = Update(v_Temp_DataSet)
      If v_RetCode = True Then
         _WarningMsg &= vbCrLf & "Sauve impossible sans la colonne traitée précédemment, en voici la raison"
         _WarningMsg &= vbCrLf
      Else
         ' The second attempt's error is kept before _ErrorMsg is rebuilt from the warnings, and
         ' the errors found in the temporary copy are appended after it.
         Dim v_LastError As String = _ErrorMsg
         _ErrorMsg = _WarningMsg
         _ErrorMsg &= vbCrLf & "ici XXX Pendant la transmission: " & v_LastError
         _ErrorMsg &= vbCrLf & DataTools.Find_Errors_In_Dataset(v_Temp_DataSet)
      End If
      Return v_RetCode
   End Function
   ''' <summary>
   ''' Handles added rows whose key is already among the stored rows. With ChangeStatus such a row
   ''' is marked modified so it is sent as an update. With any option other than Ignore it is
   ''' removed from the changes, and with Ignore nothing is checked. Added rows with a new key stay
   ''' as inserts. Example: key 12 added while Fill loaded key 12 becomes an update of row 12.
   ''' </summary>
   Private Sub Check_Adds(ByRef v_Changes As DataTable,
                  ByRef v_Data_DataTable As DataTable,
                  ByVal p_DataColumn_List As Generic.List(Of String),
                  ByVal p_Add_Option As eAdapterUpdateOption)
      Dim v_DataRow, v_OriginalRow As DataRow
      Dim v_WhereValues As New Generic.List(Of Object)
      '----------------------------------------
      If p_Add_Option = eAdapterUpdateOption.Ignore Then Exit Sub
      ' Iterates over a Copy of the rows because rows of v_Changes may be removed inside the loop,
      ' which would break enumeration of that same collection.
      For Each v_DataRow In v_Changes.Copy.Rows
         '-- Construire la clef à rechercher
         v_WhereValues.Clear()
         For Each v_ColumnName As String In p_DataColumn_List
            v_WhereValues.Add(v_DataRow.Item(v_ColumnName))
         Next
         ' Key text kept for error reporting, e.g. values 12 and "FR" give "La clé 12; FR ".
         _Phase_Cle = "La clé " & String.Join("; ", v_WhereValues) & " "
         ' Rows.Contains with an object array searches on the stored table's primary key; keys not
         ' yet stored need no change.
         If v_Data_DataTable.Rows.Contains(v_WhereValues.ToArray) = False Then Continue For
         ' The row is looked up again in v_Changes itself, since the loop variable belongs to the
         ' copy and changing it would have no effect.
         v_OriginalRow = v_Changes.Rows.Find(v_WhereValues.ToArray)
         If p_Add_Option = eAdapterUpdateOption.ChangeStatus Then
            '-- Faire comme si rien avait changé
            v_OriginalRow.AcceptChanges()
            v_OriginalRow.SetModified()
            Add_Warning(v_Data_DataTable.TableName, v_WhereValues, "n'existait pas dans la base", "converti en update")
         Else
            v_Changes.Rows.Remove(v_OriginalRow)
            Add_Warning(v_Data_DataTable.TableName, v_WhereValues, "n'existait pas dans la base", "ignoré")
         End If
      Next
   End Sub
   ''' <summary>
   ''' Mirror of Check_Adds for modified rows whose key is not among the stored rows: ChangeStatus
   ''' turns them into added rows, any other option except Ignore removes them, and rows whose key
   ''' is stored stay as updates.
   ''' </summary>
   Private Sub Check_Updates(ByRef v_Changes As DataTable, _
                  ByRef v_Data_DataTable As DataTable, _
                  ByVal p_DataColumn_List As Generic.List(Of String), _
                  ByVal p_Update_Option As eAdapterUpdateOption)
      Dim v_DataRow, v_OriginalRow As DataRow
      Dim v_WhereValues As New Generic.List(Of Object)
      '----------------------------------------
      If p_Update_Option = eAdapterUpdateOption.Ignore Then Exit Sub
      For Each v_DataRow In v_Changes.Copy.Rows
         '-- Construire la clef à rechercher
         v_WhereValues.Clear()
         For Each v_ColumnName As String In p_DataColumn_List
            v_WhereValues.Add(v_DataRow.Item(v_ColumnName))
         Next
         _Phase_Cle = "La clé " & String.Join("; ", v_WhereValues) & " "
         ' Only keys missing from the stored rows are adjusted; the test is the reverse of the one
         ' in Check_Adds.
         If v_Data_DataTable.Rows.Contains(v_WhereValues.ToArray) = True Then Continue For
         v_OriginalRow = v_Changes.Rows.Find(v_WhereValues.ToArray)
         If p_Update_Option = eAdapterUpdateOption.ChangeStatus Then
            '-- Faire comme si rien avait changé
            v_OriginalRow.AcceptChanges()
            v_OriginalRow.SetAdded()
            Add_Warning(v_Data_DataTable.TableName, v_WhereValues, "n'existe pas dans la base", "converti en Add")
         Else
            v_Changes.Rows.Remove(v_OriginalRow)
            Add_Warning(v_Data_DataTable.TableName, v_WhereValues, "n'existe pas dans la base", "ignoré")
         End If
      Next
   End Sub
   ''' <summary>
   ''' Removes from the deleted changes every row whose original key has an empty part or whose key
   ''' is not among the stored rows, so the second Update only deletes rows that exist; each removal
   ''' is noted through Add_Warning.
   ''' </summary>
   Private Sub Check_Deletes(ByRef Delete_DataTable As DataTable, _
                  ByRef Data_DataTable As DataTable, ByVal p_DataColumn_List As Generic.List(Of String))
      Dim v_WhereValues As New Generic.List(Of Object)

      Dim LastDataViewRowState As DataView
      Dim LastIdxRow As Integer

      ' The current values of deleted rows cannot be read, so a view filtered on Deleted reaches
      ' them and the key is read from the Original version.
      LastDataViewRowState = New DataView(Delete_DataTable)
      LastDataViewRowState.RowStateFilter = DataViewRowState.Deleted
      ' Indices run from the last row down to zero because removing a row also drops it from the
      ' view; going backwards keeps the indices still to visit valid. With three deleted rows the
      ' visits are 2, 1, 0; with none the sub exits at once.
      LastIdxRow = LastDataViewRowState.Count - 1
      If LastIdxRow < 0 Then Exit Sub
Next_Row:
      '-- si reactiviation alors rechercher les colonnes
      v_WhereValues.Clear()
      ' Until the key values are read, the key text holds only the view index.
      _Phase_Cle = "La clé " & LastIdxRow.ToString
      Dim v_Row_Suppressed As Boolean = False
      For Each v_Fieldname As String In p_DataColumn_List
         ' A key part that is null, or that compares equal to Nothing, marks the row for removal
         ' and stops reading the key.
         If LastDataViewRowState.Item(LastIdxRow).Row.IsNull(Delete_DataTable.Columns(v_Fieldname), DataRowVersion.Original) = False Then
            If LastDataViewRowState.Item(LastIdxRow).Row(v_Fieldname, DataRowVersion.Original) <> Nothing Then
               v_WhereValues.Add(LastDataViewRowState.Item(LastIdxRow).Row(v_Fieldname, DataRowVersion.Original))
               Continue For
            End If
         End If
         v_Row_Suppressed = True
         Exit For
      Next
      If v_Row_Suppressed = True Then
         Delete_DataTable.Rows.Remove(LastDataViewRowState.Item(LastIdxRow).Row)
         Add_Warning(Data_DataTable.TableName, v_WhereValues, "n'existe pas dans la base", "Enlevé car la clé contient un champ null")
      Else
         _Phase_Cle = "La clé " & String.Join("; ", v_WhereValues) & " "
         ' Rows whose key is stored are left as deletes; only keys absent from the stored rows are
         ' removed.
         If Data_DataTable.Rows.Contains(v_WhereValues.ToArray) = False Then
            Delete_DataTable.Rows.Remove(LastDataViewRowState.Item(LastIdxRow).Row)
            Add_Warning(Data_DataTable.TableName, v_WhereValues, "n'existe pas dans la base", "converti en add")
         End If
      End If
      ' Loops back through the Next_Row label until index 0 has been handled.
      LastIdxRow -= 1
      If LastIdxRow >= 0 Then GoTo Next_Row
   End Sub
   ''' <summary>
   ''' Appends a multi-line note to _WarningMsg naming the table, the key values joined by commas,
   ''' the situation text and the action text; ForceUpdate exposes it through WarningMsg or copies
   ''' it into ErrorMsg on failure.
   ''' </summary>
   Private Sub Add_Warning(ByVal p_DataTableName As String,
                  ByVal p_WhereValues As Generic.List(Of Object),
                  ByVal [like] As String,
                  ByVal p_Réponse As String)
      _WarningMsg &= vbCrLf & "l'enregistrement de la table " & p_DataTableName & vbCrLf &
                     "ayant les valeurs " & String.Join(",", p_WhereValues) & vbCrLf & [like] & vbCrLf &
                     "L'action converti en add (ajout)." & p_Réponse
   End Sub

   ''' <summary>
   ''' Trace, auto-increment, command-building, mapping and schema members have empty bodies here,
   ''' so they do nothing (functions return False) unless overridden.
   ''' </summary>
   Public Overridable Sub SetTraceOn(ByVal p_ErrorOnly As Boolean)

   End Sub
   Public Overridable Sub SetTraceOff()

   End Sub
   Public Overridable Sub SetAutoIncrementOn(ByVal Name As String, ByVal Column As String, ByVal Increment1000 As Boolean)

   End Sub
   Public Overridable Sub SetAutoIncrementOn(ByVal dataColumn As DataColumn, ByVal Increment1000 As Boolean)
      ' Derives the parameter name from ParamSymbol and the column name, so column Id with the
      ' default symbol gives @Id.
      Call SetAutoIncrementOn(_ParamSymbol & dataColumn.ColumnName, dataColumn.ColumnName, Increment1000)
   End Sub
   Public Overridable Sub BuildWriteCommands()

   End Sub
   Public Overridable Sub BuildDeleteCommand()

   End Sub
   Public Overridable Sub AddTableMappings(ByVal DatasetTable As String)

   End Sub
   Public Overridable Function FillSchema(ByRef p_DataSet As DataSet,
                                 ByVal p_NewTableName As String) As Boolean

   End Function
   Public Overridable Function FillSchema(ByRef p_DataTable As DataTable) As Boolean

   End Function
   ' Ajouter Un Parametre à BagselectParameters
   ' Existe en deux programmes/fonctions
   Public Overridable Sub AddSelectParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)

   End Sub
   ''' <summary>
   ''' These four-argument forms are what every shorter overload calls; their bodies are empty here,
   ''' so parameters are recorded only by an overriding class.
   ''' </summary>
   Public Overridable Sub AddInsertParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
   End Sub
   Public Overridable Sub AddUpdateParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
   End Sub
   Public Overridable Sub AddDeleteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
   End Sub
   Public Overridable Sub AddWriteParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
   End Sub
   Public Overridable Sub AddWhereParameter(ByVal Name As String, ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
   End Sub

   Public Sub AddSelectParameter(ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Call AddSelectParameter(_ParamSymbol & Column, Column, Type, Original)
   End Sub
   Public Sub AddInsertParameter(ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Call AddInsertParameter(_ParamSymbol & Column, Column, Type, Original)
   End Sub
   Public Sub AddUpdateParameter(ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Call AddUpdateParameter(_ParamSymbol & Column, Column, Type, Original)
   End Sub
   Public Sub AddDeleteParameter(ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Call AddDeleteParameter(_ParamSymbol & Column, Column, Type, Original)
   End Sub
   Public Sub AddWriteParameter(ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Call AddWriteParameter(_ParamSymbol & Column, Column, Type, Original)
   End Sub
   Public Sub AddWhereParameter(ByVal Column As String, ByVal Type As eDataType, Optional ByVal Original As Boolean = False)
      Call AddWhereParameter(_ParamSymbol & Column, Column, Type, Original)
   End Sub
   ' Ajouter Un Parametre à BagselectParameters
   Public Sub AddSelectParameter(ByVal dataColumn As DataColumn, Optional ByVal Original As Boolean = False)
      ' The DataColumn overloads also take the type from
      ' claDataObjectProvider.Get_eDataType_DataColumn, so only the column and the Original flag
      ' are needed.
      Call AddSelectParameter(_ParamSymbol & dataColumn.ColumnName, dataColumn.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dataColumn), Original)
   End Sub
   Public Sub AddInsertParameter(ByVal dataColumn As DataColumn, Optional ByVal Original As Boolean = False)
      Call AddInsertParameter(_ParamSymbol & dataColumn.ColumnName, dataColumn.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dataColumn), Original)
   End Sub
   Public Sub AddUpdateParameter(ByVal dataColumn As DataColumn, Optional ByVal Original As Boolean = False)
      Call AddUpdateParameter(_ParamSymbol & dataColumn.ColumnName, dataColumn.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dataColumn), Original)
   End Sub
   Public Sub AddDeleteParameter(ByVal dataColumn As DataColumn, Optional ByVal Original As Boolean = False)
      Call AddDeleteParameter(_ParamSymbol & dataColumn.ColumnName, dataColumn.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dataColumn), Original)
   End Sub
   Public Sub AddWriteParameter(ByVal DataColumn As DataColumn, Optional ByVal Original As Boolean = False)
      Call AddWriteParameter(_ParamSymbol & DataColumn.ColumnName, DataColumn.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(DataColumn), Original)
   End Sub
   Public Sub AddWhereParameter(ByVal dataColumn As DataColumn, Optional ByVal Original As Boolean = False)
      Call AddWhereParameter(_ParamSymbol & dataColumn.ColumnName, dataColumn.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dataColumn), Original)
   End Sub
End Class
