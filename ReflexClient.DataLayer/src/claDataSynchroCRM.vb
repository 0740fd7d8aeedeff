' Compares and synchronises CRM data between a client database and a server database, each wrapped
' in a claDataSynchroCRMBase built from its connection. The constructor also prepares two adapters
' on the client connection: one reads and saves crms_modif rows for a given table, the other reads
' and saves crms_reference_erp rows keyed by table, key and column. Key comparison runs in two
' steps per direction. First an Initialiser method clears the shared key list, takes a key reader
' from one side and takes an existence command from the other. Then the matching Construit method
' walks the reader and collects every key whose existence check does not return 1. Both directions
' fill the same Cles_a_Creer list, so it must be read before the next Initialiser call.
Imports ReflexClient.Common
Imports CalreVo.Data

Partial Public Class claDataSynchroCRM
    Inherits claDataRoot

    ''' <summary>
    ''' Wrapper over the client connection; both adapters and the key reader for the
    ''' client-to-server pass come from it.
    ''' </summary>
    Private _Client As claDataSynchroCRMBase
    Private _Serveur As claDataSynchroCRMBase
    Private _Da_Liste_Modif As claDataAdapter
    ''' <summary>
    ''' Adapter for crms_reference_erp rows keyed by id_table, id_cle_table and id_colonne, shared
    ''' by the Fill and Update ERP reference methods.
    ''' </summary>
    Private _Da_Detail_Reference As claDataAdapter
    ''' <summary>
    ''' Set by Initialiser_Liste_Cle_Client and read by Construit_Liste_Cle_Client; Nothing until
    ''' the first Initialiser call.
    ''' </summary>
    Private _Datareader_Liste_Client As claDataReader
    Private _Datareader_Liste_Serveur As claDataReader
    ''' <summary>
    ''' Existence check run against the client for each server key; set by
    ''' Initialiser_Liste_Cle_Serveur.
    ''' </summary>
    Private _Dc_Exist_Client As claDataCommand
    ''' <summary>
    ''' Existence check run against the server for each client key; set by
    ''' Initialiser_Liste_Cle_Client.
    ''' </summary>
    Private _Dc_Exist_Serveur As claDataCommand

    Private _Schema_Base As claSchemaBase
    ''' <summary>
    ''' Keys found on one side whose existence check on the other side did not return 1. Each
    ''' Initialiser call clears it and the Construit methods fill it, but the Construit methods
    ''' never clear it themselves.
    ''' </summary>
    Private _Cles_a_Creer As New ArrayList

    '==========================================================================================
    Public Sub New(ByRef p_Base_Client As claDataBase, _
                   ByRef p_Base_Serveur As claDataBase)

        ' Only the connections are used; the claDataBase objects themselves are not kept.
        _Client = New claDataSynchroCRMBase(p_Base_Client.Connection)

        _Serveur = New claDataSynchroCRMBase(p_Base_Serveur.Connection)

        _Schema_Base = New claSchemaBase

        ' Both calls need _Client to be set above, because both adapters are created from the
        ' client provider.
        initialiser_Datareader_Datacommand()
        initialiser_Adaptaters()

    End Sub
    '==========================================================================================
    Public Property Client() As claDataSynchroCRMBase
        Get
            Return _Client
        End Get
        Set(ByVal Value As claDataSynchroCRMBase)
            ' Replacing the client here does not rebuild the adapters, which stay bound to the
            ' provider of the client passed to the constructor.
            _Client = Value
        End Set
    End Property
    '==========================================================================================
    Public Property Serveur() As claDataSynchroCRMBase
        Get
            Return _Serveur
        End Get
        Set(ByVal Value As claDataSynchroCRMBase)
            _Serveur = Value
        End Set
    End Property
    '==========================================================================================
    Public ReadOnly Property Cles_a_Creer() As ArrayList
        Get
            ' The same instance is returned each time, so callers see later Clear and Add calls
            ' made by the Initialiser and Construit methods.
            Return _Cles_a_Creer
        End Get
    End Property

    '==========================================================================================
    Public Function Existe_Modifs_Attente_Client() As Boolean
        ' The command comes from the client provider, so only pending modifications in the client
        ' database are counted.
        Dim Dc As claDataCommand = _Client.DataObjectProvider.NewDataCommand

        ' Pending modifications are the crms_modif rows whose synchro_modif is null.
        Dc.CommandText = "SELECT COUNT(id_modif) FROM crms_modif WHERE synchro_modif" & " is null"
        ' On failure f_Throw_Error reports the error; if it returns, the function returns False.
        ' In this file, each If Not ... Exit Function that follows a False assignment always
        ' exits, since the value was just set to False.
        If Not Dc.ExecuteScalar Then
            f_Throw_Error(Dc.ErrorMsg, Dc.CommandText, "Existe_Modifs_Attente_Client", "")
            Existe_Modifs_Attente_Client = False
            If Not Existe_Modifs_Attente_Client Then Exit Function
        End If

        ' A NULL count is treated as no pending modification.
        If IsDBNull(Dc.Result) Then
            Existe_Modifs_Attente_Client = False
            If Not Existe_Modifs_Attente_Client Then Exit Function
        End If

        ' Only a positive count gives True; for example a count of 3 returns True and a count of 0
        ' returns False.
        If Dc.Result <= 0 Then
            Existe_Modifs_Attente_Client = False
            If Not Existe_Modifs_Attente_Client Then Exit Function
        End If
        Existe_Modifs_Attente_Client = True
    End Function
    '==========================================================================================
    Public Function Fill_Liste_Modif(ByVal ds As dsModif0, ByVal p_id_table As Integer) As Boolean
        Dim Da As claDataAdapter = _Da_Liste_Modif

        ' The parameter is set on the shared adapter at each call, so the last table id given
        ' stays in place until the next fill.
        Da.SelectParameters("@id_modif_table") = p_id_table
        ' Fill loads the matching rows into ds; on failure the error and the select text go to
        ' f_Throw_Error.
        If Not Da.Fill(ds) Then
            f_Throw_Error(Da.ErrorMsg, Da.SelectText, "Fill_Liste_Modif", "")
            Fill_Liste_Modif = False
            If Not Fill_Liste_Modif Then Exit Function
        End If
        ' Clears only the local variable; the _Da_Liste_Modif field keeps the adapter for later
        ' calls.
        Da = Nothing
        Fill_Liste_Modif = True
    End Function
    '==========================================================================================
    Public Function Update_Liste_Modif(ByVal ds As dsModif0) As Boolean
        Dim Da As claDataAdapter = _Da_Liste_Modif

        ' Writes the changes held in ds back through the same adapter that fills it in
        ' Fill_Liste_Modif.
        If Not Da.Update(ds) Then
            f_Throw_Error(Da.ErrorMsg, "", "Update_Liste_Modif", "")
            Update_Liste_Modif = False
            If Not Update_Liste_Modif Then Exit Function
        End If
        Update_Liste_Modif = True
    End Function
    '==========================================================================================
    Private Sub initialiser_Datareader_Datacommand()
        ' Creates the crms_modif adapter from the client provider, typed on the crms_modif table
        ' of dsModif0; no reader or command is created here.
        _Da_Liste_Modif = _Client.DataObjectProvider.NewGenericDataAdapter(New dsModif0.crms_modifDataTable)
        _Da_Liste_Modif.SelectText = "SELECT * FROM crms_modif WHERE id_table = @id_modif_table"
        ' @id_modif_table maps to the id_table column as a Smallint.
        _Da_Liste_Modif.AddSelectParameter("@id_modif_table", "id_table", eDataType.Smallint, False)
    End Sub
    '==========================================================================================
    Private Sub initialiser_Adaptaters()
        ' Created from the client provider, so ERP references are read and written in the client
        ' database.
        _Da_Detail_Reference = _Client.DataObjectProvider.NewDataAdapter
        _Da_Detail_Reference.AddTableMappings("crms_reference_erp")

        Dim Da As claDataAdapter = _Da_Detail_Reference

        Da.SelectText = "SELECT * FROM crms_reference_erp WHERE (id_table = @id_table" _
                                                          & " AND id_cle_table = @id_cle_table" _
                                                          & " AND id_colonne = @id_colonne)"
        Da.AddSelectParameter("@id_table", "id_table", eDataType.Smallint, False)
        Da.AddSelectParameter("@id_cle_table", "id_cle_table", eDataType.Integer, False)
        Da.AddSelectParameter("@id_colonne", "id_colonne", eDataType.Smallint, False)

        ' Insert parameters carry the three key columns of a new row, write parameters carry the
        ' two value columns, and where parameters identify a row by the same three key columns.
        Da.AddInsertParameter("@id_table", "id_table", eDataType.Smallint, False)
        Da.AddInsertParameter("@id_cle_table", "id_cle_table", eDataType.Integer, False)
        Da.AddInsertParameter("@id_colonne", "id_colonne", eDataType.Smallint, False)

        Da.AddWriteParameter("@cle_ref_erp", "cle_ref_erp", eDataType.Integer, False)
        Da.AddWriteParameter("@lib_ref_erp", "lib_ref_erp", eDataType.String, False)

        Da.AddWhereParameter("@id_table", "id_table", eDataType.Smallint, False)
        Da.AddWhereParameter("@id_cle_table", "id_cle_table", eDataType.Integer, False)
        Da.AddWhereParameter("@id_colonne", "id_colonne", eDataType.Smallint, False)

        ' Called only after every insert, write and where parameter is registered, so the commands
        ' it builds can use them.
        Da.BuildWriteCommands()

    End Sub
    '==========================================================================================
    Public Function Fill_Detail_Reference_ERP(ByVal ds As dsReferenceErp0, _
                                              ByVal p_id_table As Int16, _
                                              ByVal p_id_cle_table As Int32, _
                                              ByVal p_id_colonne As Int16) As Boolean
        Dim da As claDataAdapter = _Da_Detail_Reference

        ' The three values must all match; for example table 5, key 120, column 2 selects only
        ' rows with id_table 5, id_cle_table 120 and id_colonne 2.
        da.SelectParameters("@id_table") = p_id_table
        da.SelectParameters("@id_cle_table") = p_id_cle_table
        da.SelectParameters("@id_colonne") = p_id_colonne

        If Not da.Fill(ds) Then
            f_Throw_Error(da.ErrorMsg, da.SelectText, "Fill_Detail_Reference_ERP", "")
            Fill_Detail_Reference_ERP = False
            If Not Fill_Detail_Reference_ERP Then Exit Function
        End If
        da = Nothing
        Fill_Detail_Reference_ERP = True
    End Function
    '==========================================================================================
    Public Function Update_Detail_Reference_ERP(ByVal ds As dsReferenceErp0) As Boolean
        Dim Da As claDataAdapter = _Da_Detail_Reference

        ' Saves ds through the write commands built in initialiser_Adaptaters, against the client
        ' database.
        If Not Da.Update(ds) Then
            f_Throw_Error(Da.ErrorMsg, "", "Update_Detail_Reference_ERP", "")
            Update_Detail_Reference_ERP = False
            If Not Update_Detail_Reference_ERP Then Exit Function
        End If
        Update_Detail_Reference_ERP = True
    End Function
    '==========================================================================================
    Public Function Construit_Liste_Cle_Client() As Boolean

        ' Nothing unless Initialiser_Liste_Cle_Client was called first; that call also sets
        ' _Dc_Exist_Serveur, which this method pairs with the reader.
        Dim Dr As claDataReader = _Datareader_Liste_Client

        ' Errors here go through f_Catch_Error rather than f_Throw_Error, and the reader is closed
        ' before the error is reported.
        If Not Dr.ExecuteReader Then
            Dr.Close()
            f_Catch_Error(Dr.ErrorMsg, Dr.CommandText, "Construit_Liste_Cle_Client", "")
            Construit_Liste_Cle_Client = False
            If Not Construit_Liste_Cle_Client Then Exit Function
        End If
        Dim id_cle_client As Integer

        ' The outer Do runs once: both branches leave it with Exit Do, so an empty reader goes
        ' straight to closing.
        Do ' Construction Liste Clés Client
            If Dr.HasRows Then
                Do While Dr.Read
                    ' The key is read from the first column as a 32-bit integer.
                    id_cle_client = Dr.GetInt32(0)
                    '------------------------------------------------------------------------------------------
                    ' Test : clé serveur existante
                    '------------------------------------------------------------------------------------------
                    With _Dc_Exist_Serveur
                        ' Each client key is bound in turn to parameter k of the server existence
                        ' command, which is reused for every row.
                        .Parameters("k") = id_cle_client
                        If Not .ExecuteScalar Then
                            f_Catch_Error(.ErrorMsg, .CommandText, "nombre de clés serveurs", CStr(id_cle_client))
                            Construit_Liste_Cle_Client = False
                            If Not Construit_Liste_Cle_Client Then Exit Function
                        End If
                        ' Any result other than 1 marks the key as to be created; for example key
                        ' 42 with result 0 is added, and so is a key with result 2.
                        If .Result <> 1 Then
                            _Cles_a_Creer.Add(id_cle_client)
                        End If
                    End With
                    '------------------------------------------------------------------------------------------
                Loop
                Exit Do
            Else
                Exit Do
            End If
        Loop

        '------------------------------------------------------------------------------------------
        ' Fermeture Datareader
        '------------------------------------------------------------------------------------------
        Dr.Close()
        Dr = Nothing
        ' True means the whole reader was walked; the keys found are now in Cles_a_Creer.
        Construit_Liste_Cle_Client = True

        '------------------------------------------------------------------------------------------

    End Function
    '==========================================================================================
    Public Sub Initialiser_Liste_Cle_Client(ByVal p_id_table As eSchemaTable, ByVal p_id_base As Int16, ByVal p_id_env_unique As Int16)
        ' The results are reset and the shared key list is emptied before the new reader and
        ' command are fetched, so each pass starts from an empty list.
        f_Raz_Result()
        _Cles_a_Creer.Clear()
        ' The reader lists the client keys of the table for the given base and p_id_env_unique;
        ' the existence command for the same table comes from the server.
        _Datareader_Liste_Client = _Client.Get_Datareader_Liste_Cles(p_id_table, p_id_base, p_id_env_unique)
        _Dc_Exist_Serveur = _Serveur.Get_Datacommand_Existence_Cle(p_id_table)
    End Sub
    '==========================================================================================
    ' février 2009 : ajout de p_id_env_unique dans la liste des paramètres de Get_Datareader_Liste_Cles
    Public Sub Initialiser_Liste_Cle_Serveur(ByVal p_id_table As eSchemaTable, ByVal p_id_env_unique As Int16)

        ' Mirrors Initialiser_Liste_Cle_Client with the sides swapped: server keys are listed and
        ' checked with a client existence command. The server reader is asked with -1 in place of
        ' the base id the client side takes from its caller. The shared key list is cleared here
        ' too, which discards any client keys not yet read.
        f_Raz_Result()

        '------------------------------------------------------------------------------------------
        ' Vidage liste des clés serveurs à créer
        '------------------------------------------------------------------------------------------
        _Cles_a_Creer.Clear()
        '------------------------------------------------------------------------------------------
        ' Récupération Datareader Liste Clés serveurs
        '------------------------------------------------------------------------------------------
        _Datareader_Liste_Serveur = _Serveur.Get_Datareader_Liste_Cles(p_id_table, -1, p_id_env_unique)
        '------------------------------------------------------------------------------------------
        ' Récupération Datacommand Existence Clé serveur
        '------------------------------------------------------------------------------------------
        _Dc_Exist_Client = _Client.Get_Datacommand_Existence_Cle(p_id_table)
    End Sub
    '==========================================================================================
    Public Function Construit_Liste_Cle_Serveur() As Boolean

        ' Needs Initialiser_Liste_Cle_Serveur first; walks the server keys and checks each one in
        ' the client database.
        Dim Dr As claDataReader = _Datareader_Liste_Serveur

        If Not Dr.ExecuteReader Then
            Dr.Close()
            f_Catch_Error(Dr.ErrorMsg, Dr.CommandText, "Construit_Liste_Cle_Serveur", "")
            Construit_Liste_Cle_Serveur = False
            If Not Construit_Liste_Cle_Serveur Then Exit Function
        End If
        Dim id_cle_serveur As Integer

        ' As on the client side, this outer Do runs once and exists only so that Exit Do can leave
        ' it.
        Do ' Construction Liste Clés Serveur
            If Dr.HasRows Then
                Do While Dr.Read
                    id_cle_serveur = Dr.GetInt32(0)
                    '------------------------------------------------------------------------------------------
                    ' Test : clé serveur existante
                    '------------------------------------------------------------------------------------------
                    With _Dc_Exist_Client
                        ' Each server key is bound in turn to parameter k of the client existence
                        ' command.
                        .Parameters("k") = id_cle_serveur
                        If Not .ExecuteScalar Then
                            f_Catch_Error(.ErrorMsg, .CommandText, "nombre de clés clients", CStr(id_cle_serveur))
                            Construit_Liste_Cle_Serveur = False
                            If Not Construit_Liste_Cle_Serveur Then Exit Function
                        End If
                        ' Any result but 1 adds the key, so after this pass Cles_a_Creer lists
                        ' server keys.
                        If .Result <> 1 Then
                            _Cles_a_Creer.Add(id_cle_serveur)
                        End If
                    End With
                    '------------------------------------------------------------------------------------------
                Loop
                Exit Do
            Else
                Exit Do
            End If
        Loop

        '------------------------------------------------------------------------------------------
        ' Fermeture Datareader
        '------------------------------------------------------------------------------------------
        Dr.Close()
        Dr = Nothing
        ' Returns True after closing the reader; calling again without
        ' Initialiser_Liste_Cle_Serveur appends to the list instead of replacing it.
        Construit_Liste_Cle_Serveur = True

        '------------------------------------------------------------------------------------------

    End Function
    '==========================================================================================
End Class
