' Manages a client database for the REFLEX client: opening the connection, reading identifiers
' from the database's registry, creating, dropping and upgrading databases, loading tables from
' XML and producing new key values. Initialize or InitializeAdmin must run first, because they
' open _connection, set _NomBaseClient and create _oRegistre, which the registry, USE and
' identifier methods depend on. Database creation relies on DetermineNomBase and
' DetermineRepertoireBase to fill _NomBaseCree and _RepertoireBase. Upgrades run in three steps
' that share the two script lists: Charger_Script_MiseAJourDataBase fills _al_Script,
' MiseAJourDataBase runs it and defers some commands, and MiseAJourDataBase_HorsTransaction runs
' the deferred ones.
Imports ReflexClient.Common
Imports CalreVo.Data

Partial Public Class claDataBaseClient
	Inherits claDataBaseReflex

#Region "Constructeur"
	Sub New()
		' -1 marks the environment id as not yet known; Update_Id_Env only overwrites it while it
		' still holds -1.
		_Id_Env_Unique = -1
	End Sub
#End Region

#Region "Propriétés"
	Public ReadOnly Property Id_Env_Unique() As Int16
		Get
			Return _Id_Env_Unique
		End Get
	End Property

	''' <summary>
	''' Copied into the script loader by Charger_Script_MiseAJourDataBase before the upgrade scripts
	''' are loaded, so it must be set before that call to have any effect.
	''' </summary>
	Property Text_NonRenseigne() As String
		Get
			Return _Text_NonRenseigne
		End Get
		Set(ByVal Value As String)
			_Text_NonRenseigne = Value
		End Set
	End Property

	Public ReadOnly Property NomBaseCree() As String
		Get
			Return _NomBaseCree
		End Get
	End Property

	Public ReadOnly Property Base_Initialisee() As Boolean
		Get
			Return _Base_Initialisee
		End Get
	End Property

	Public ReadOnly Property NomBaseClient() As String
		Get
			Return _NomBaseClient
		End Get
	End Property
#End Region


#Region "Declarations"

	Private _Id_Env_Unique As Int16
	Private _RepertoireBase As String = ""
	''' <summary>
	''' Set by DetermineNomBase; CreateDataBase builds its scripts with this name, so it stays empty
	''' unless DetermineNomBase ran first.
	''' </summary>
	Private _NomBaseCree As String = ""
	Private _Base_Initialisee As Boolean = False
	Private _NomBaseClient As String = ""
	Private _Text_NonRenseigne As String = ""

	''' <summary>
	''' Upgrade commands loaded by Charger_Script_MiseAJourDataBase; it stays Nothing until that
	''' call, so MiseAJourDataBase must not run before it.
	''' </summary>
	Dim _al_Script As ArrayList
	''' <summary>
	''' Commands set aside by MiseAJourDataBase and run later by MiseAJourDataBase_HorsTransaction,
	''' outside the main pass.
	''' </summary>
	Dim _al_Script_HorsTransaction As ArrayList
#End Region


#Region "Initialisation DataBase"

	'''Préparer le dataadapter de la table passée en paramètre
	'''à partir des colonnes de la première DataTable du dataset
	Private Sub MiseAJour_Dataset_viaXML(ByVal ds As DataSet, ByVal p_nom_table As String, ByVal da As claDataAdapter)

		' The first column of the table is treated as its key: it gets the insert, where and
		' delete parameters, while every later column only gets a write parameter.
		Dim FirstDataColumn As Boolean

		''Chargement de la table 
		Dim dc As DataColumn
		Dim dtb As DataTable
		Dim dcPrimaryKey(1) As DataColumn

		FirstDataColumn = True

		DefinirDataSchema()

		' The select and the table mapping are set even when the dataset holds no table; the write
		' commands are built only when a table exists.
		da.SelectText = "select * from " & p_nom_table
		da.AddTableMappings(p_nom_table)

		Dim nbre_Tables As Integer = ds.Tables.Count
		If nbre_Tables <> 0 Then

			dtb = ds.Tables.Item(0)

			For Each dc In dtb.Columns
				If FirstDataColumn = False Then
					da.AddWriteParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
					Continue For
				Else
					FirstDataColumn = False

					da.AddInsertParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
					da.AddWhereParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)
					' Rows are deleted by matching the first column alone.
					da.DeleteText = "delete from " & p_nom_table & " where " & dc.ColumnName & " = @" & dc.ColumnName
					da.AddDeleteParameter("@" & dc.ColumnName, dc.ColumnName, claDataObjectProvider.Get_eDataType_DataColumn(dc), False)

					''Initialisation des tables critiques, dont l'id
					If p_nom_table.StartsWith("crmt_transaction") = True OrElse p_nom_table.StartsWith("crmt_ref") = True OrElse p_nom_table.StartsWith("") = True Then
						' The key column is marked unique and becomes the primary key of the
						' in-memory table, so rows can be matched on it during the update.
						dc.Unique = True
						dcPrimaryKey(0) = dc
						ds.Tables.Item(0).PrimaryKey = dcPrimaryKey
					End If
				End If

			Next
			' Called once after the loop, so that the write commands are built from the full set
			' of parameters registered above.
			da.BuildWriteCommands()

		End If

	End Sub
#End Region


#Region "Initialisation Connexion Gestion des Erreurs"

	''' Ouvrir la connexion  à la base de données
	Public Function Initialize(ByVal p_rowBase As dsBase0.crmx_baseRow) As Boolean
		' Uses a default timeout of 10.
		Return Initialize(p_rowBase, 10)
	End Function

	''' Ouvrir la connexion  à la base de données
	Public Function Initialize(ByVal p_rowBase As dsBase0.crmx_baseRow, ByVal p_TimeOut As Integer) As Boolean
		DefinirDataSchema()

		' On failure the error is left to fb_Initialiser_Infos_Connexion, and no connection is
		' opened.
		If Me.fb_Initialiser_Infos_Connexion(p_rowBase, p_TimeOut) = False Then
			Initialize = False
			Exit Function
		End If

		_NomBaseClient = p_rowBase.databasename

		Try
			If _connection.Open = False Then
				_ErrorMsg = _connection.ErrorMsg
				Return False
			End If

		Catch ex As System.Exception
			_ErrorMsg = ex.Message
			' Exit Function returns the Boolean default, False, with the exception text kept in
			' _ErrorMsg.
			Exit Function
		End Try

		' The registry object is created only after a successful open, so
		' Lire_Identifiants_Registre and Update_Id_Env need a successful Initialize first.
		_oRegistre = New claDataRegistre(_connection)
		Return True

	End Function


	Public Function Lire_Identifiants_Registre() As Boolean

		' When the registry is not available, the base id is reset to -1 and the function returns
		' False with an empty message.
		If _oRegistre.TestRegistry = False Then
			_connection.Id_Base = -1
			_ErrorMsg = ""
			Lire_Identifiants_Registre = False
			Exit Function
		End If

		Try
			' The key value is converted into the Int16 id, so a missing or non-numeric value
			' raises inside the Try and sets the id back to -1.
			_connection.Id_Base = _oRegistre.ReadKey("Id_Base", "")
		Catch
			_connection.Id_Base = -1
			_ErrorMsg = ""
			Return False
		End Try

		Try
			' Stops at the first id that cannot be read, so a failure here keeps the base id read
			' just above.
			Me._Id_Env_Unique = _oRegistre.ReadKey("Id_Env_Unique", "")
		Catch
			Me._Id_Env_Unique = -1
			_ErrorMsg = ""
			Return False
		End Try

		Return True

	End Function

	''' Ouvrir la connexion  à la base de données
	Public Function InitializeAdmin(ByVal p_rowBase As dsBase0.crmx_baseRow) As Boolean
		DefinirDataSchema()

		' Clears any previous connection before new connection data is set up.
		Me._connection = Nothing

		If Me.fb_Initialiser_Infos_Connexion(p_rowBase, 10) = False Then
			InitializeAdmin = False
			Exit Function
		End If

		_NomBaseClient = p_rowBase.databasename

		Try
			If _connection.Open = False Then
				_ErrorMsg = _connection.ErrorMsg
				Return False
			End If

		Catch ex As System.Exception
			_ErrorMsg = ex.Message
			Exit Function
		End Try

		' Registry and initialisation checks run only when a database name is given; without one
		' the method returns True with only the connection opened.
		If p_rowBase.databasename <> "" Then

			_oRegistre = New claDataRegistre(_connection)

			'pb tant que la base n'est pas initialisée .. 
			Try
				_connection.Id_Base = _oRegistre.ReadKey("Id_Base", "")
			Catch
				_connection.Id_Base = -1
			End Try

			Try
				Me._Id_Env_Unique = _oRegistre.ReadKey("Id_Env_Unique", "")
			Catch
				Me._Id_Env_Unique = -1
			End Try

			' The connection kind passed to DetermineBaseInitialisee is chosen from the database
			' name prefix.
			If p_rowBase.databasename.StartsWith("crmdoc_") Then
				_Base_Initialisee = Me.DetermineBaseInitialisee(eConnexion.CRM)
			Else
				_Base_Initialisee = Me.DetermineBaseInitialisee(eConnexion.DOCUMENT)
			End If

		End If

		Return True

	End Function

	''' Fermer la connexion  à la base de données
	Public Sub Terminate()
		Me.fb_Close()
	End Sub

	'''Mettre à jour l'Id_Env_Unique fourni par le serveur REFLEX.
	Public Sub Update_Id_Env(ByVal p_id_env_unique As Int16)
		Dim id_env_unique_temp As Int16

		id_env_unique_temp = Me._Id_Env_Unique

		' Only the first id supplied is kept: once the id differs from -1, later calls change
		' neither the field nor the registry.
		If id_env_unique_temp <> -1 Then
			Exit Sub
		End If

		Me._Id_Env_Unique = p_id_env_unique

		' Persists the id in the database registry, so the next Lire_Identifiants_Registre finds
		' it; _oRegistre must exist, so Initialize or InitializeAdmin must have run.
		_oRegistre.WriteKey("Id_Env_Unique", CType(p_id_env_unique, String))
	End Sub

	'''Mettre à jour le dataset passé en paramètres
	'''Utiliser un dataadapter
	Public Sub Update_Dataset_Generique(ByVal ds As DataSet)
		Dim da_Generique As claDataAdapter

		Call DefinirDataSchema()

		' Only the first table of the dataset is written; a dataset with no table is ignored
		' without error.
		If ds.Tables.Count > 0 Then

			da_Generique = _oDataObjectProvider.NewGenericDataAdapter(ds.Tables(0))

			If da_Generique.Update(ds) = False Then
				' Failure is passed to f_Throw_Error rather than returned, since the method has no
				' result.
				f_Throw_Error(da_Generique.ErrorMsg, "", "DataBaseClient.Update_Dataset_Generique", "")
			End If

		End If

	End Sub

	''' Effectue un BulkCopy de la table dont le nom est passé en paramètre
	Public Function BulkCopy_DataTable(ByVal ds As DataSet, ByVal p_nom_table As String, Optional ByVal p_TimeOut As Integer = 180, Optional ByVal p_BatchSize As Integer = 1000) As Boolean

		Dim oBulkCopy As CalreVo.Data.claDataBulkCopy

		DefinirDataSchema()

		Dim nb_dataTables As Integer = ds.Tables.Count
		Dim cpt_table As Integer = 0

		' Only the first table is copied; with no table the function does nothing and still
		' returns True.
		If nb_dataTables > cpt_table Then

			oBulkCopy = _oDataObjectProvider.NewBulkCopy
			oBulkCopy.TimeOut = p_TimeOut
			oBulkCopy.BatchSize = p_BatchSize
			' Columns are mapped by the source table before writing, so the names of the DataTable
			' drive the target columns.
			oBulkCopy.Set_ColumnMapping_DataTable(ds.Tables(0), p_nom_table)

			If oBulkCopy.Write(ds.Tables(0), p_nom_table) = False Then
				f_Catch_Error(oBulkCopy.ErrorMsg, "", "OBCH", "")
				BulkCopy_DataTable = False
				Exit Function
			End If

			' Pauses for 100 milliseconds after each successful write before returning.
			System.Threading.Thread.Sleep(100)

		End If

		BulkCopy_DataTable = True

	End Function

#End Region

#Region "Creation Utilisateur"

	''' Créer un nouvel utilisateur 
	''' ayant les droit minimaux d'acces à la base de données 
	''' via le programme d'exploitation.
	Public Function CreateUserReflexClient() As Boolean
		Dim st_txt As String

		DefinirDataSchema()

		''Pour SQL 2012
		st_txt = "CREATE LOGIN reflexclient WITH PASSWORD = '<PASSWORD>'"
		' Returns False as soon as either command throws; a login created by the first command
		' stays in place if the second one fails.
		Try
			Executer_Commande(st_txt)
		Catch
			Return False
		End Try

		st_txt = ""
		Try
			Executer_Commande(st_txt)
		Catch
			Return False
		End Try

		Return True

	End Function

#End Region


#Region "Creation Suppression Base"

	''' Créer une nouvelle base de données 
	'''   - la base client 
	Public Function CreateDataBase() As Boolean
		Dim _col As IEnumerator
		Dim DetermineRepertoireBaseOK As Boolean

		Dim scriptCommande As ReflexClient.Common.claDataBaseScripts		
		Dim _strScript_Structure_Client As String

		scriptCommande = New ReflexClient.Common.claDataBaseScripts

		DefinirDataSchema()

		' The data file folder must be known before the scripts are loaded, because the creation
		' scripts are built with it.
		DetermineRepertoireBaseOK = Me.DetermineRepertoireBase

		If DetermineRepertoireBaseOK = False Then
			_ErrorMsg = "Impossible de récupérer l'emplacement des bases (répertoire de la base Master)"
			Return False
		End If

		scriptCommande.LoadScript_CreateTables(Me._NomBaseCree, Me._RepertoireBase)

		_col = scriptCommande.al_Script.GetEnumerator

		' Scripts run in load order and the loop stops at the first failure, leaving earlier
		' scripts applied and returning False.
		While _col.MoveNext

			_strScript_Structure_Client = CType(_col.Current, String)

			Try
				Executer_Commande(_strScript_Structure_Client)
			Catch
				Return False
			End Try

		End While

		Return True

	End Function

	''' Créer une nouvelle base de données 
	''' - la base documentaire
	Public Function CreateDataBase_Doc(ByVal p_NomBase_CRM As String) As Boolean
		Dim _col As IEnumerator
		Dim _strScript_Structure_Client As String
		Dim DetermineRepertoireBaseOK As Boolean

		Dim scriptCommande As ReflexClient.Common.claDataBaseScripts

		scriptCommande = New ReflexClient.Common.claDataBaseScripts

		DefinirDataSchema()

		DetermineRepertoireBaseOK = Me.DetermineRepertoireBase

		If DetermineRepertoireBaseOK = False Then
			_ErrorMsg = "Impossible de récupérer l'emplacement des bases création BASE DOC(répertoire de la base Master)"
			Return False
		End If

		' Unlike CreateDataBase, the script is built from the caller's CRM base name rather than
		' from _NomBaseCree.
		scriptCommande.LoadScript_CreateTables_Doc(p_NomBase_CRM, Me._RepertoireBase)

		_col = scriptCommande.al_Script.GetEnumerator

		While _col.MoveNext

			_strScript_Structure_Client = CType(_col.Current, String)

			Try
				Executer_Commande(_strScript_Structure_Client)
			Catch
				Return False
			End Try

		End While

		Return True

	End Function

	''' Supprimer la base de données dont le nom est passé en paramètre
	Public Function DropDataBase(ByVal p_Nom_Base As String) As Boolean
		Dim st As String

		' Detachment runs first, and its errors are swallowed, so the drop is attempted whatever
		' happens there.
		Detach_DataBase(p_Nom_Base)

		' Closing brackets are doubled so that the name stays one bracketed identifier: a name
		' like a]b becomes [a]]b].
		st = "drop database [" & Replace(p_Nom_Base, "]", "]]") & "]"

		Try
			Executer_Commande(st)
		Catch
			Return False
		End Try

		Return True

	End Function

	''' Detacher la base de données
	Private Sub Detach_DataBase(ByVal p_NomBase As String)
		Dim rdr As claDataReader
		Dim Id_Base As Int16
		Dim al_id_base As New ArrayList

		''Determination de id_base par rapport à p_NomBase
		Do
			rdr = _oDataObjectProvider.NewDataReader
			rdr.CommandText = ""

			If rdr.ExecuteReader = False Then
				f_Throw_Error(rdr.ErrorMsg, rdr.CommandText, "DataBaseClient.Detach_DataBase", "")
				Exit Do
			End If

			If rdr.HasRows = False Then Exit Do

			While rdr.Read = True
				Id_Base = rdr.GetInt16(0)
				' Rows are matched on their seventh column (index 6) against the name; every
				' matching id is collected, so several ids can be detached.
				If rdr.GetString(6) = p_NomBase Then
					al_id_base.Add(Id_Base)
				End If
			End While

		Loop While 1 = -1

		rdr.Close()
		rdr = Nothing

		For Each Id_Base In al_id_base
			Try
				Executer_Commande("exec sp_detach_db '" & CType(Id_Base, String))
			Catch
			End Try
		Next

	End Sub

#End Region


#Region "Determination Propriétés Base Client"

	''' Détermine un nom de base non encore utilisé, pour une base CRM client ou pour une base documentaire.
	Public Function DetermineNomBase(ByVal p_connexion As eConnexion) As Boolean
		Dim base_num As Integer = 0

		Dim DatabaseName_lst_final As New List(Of String)
		Dim DatabaseName_lst_crm As New List(Of String)
		Dim DatabaseName_lst_doc As New List(Of String)

		Dim base_prefix As String

		DefinirDataSchema()

		_NomBaseCree = ""

		''Prendre la liste des bases existantes sur le serveur
		If Fill_Liste_Bases_Reflex_SQLServer(DatabaseName_lst_crm, DatabaseName_lst_doc) = False Then
			Return False
		End If

		If p_connexion = eConnexion.CRM Then
			base_prefix = ""
			DatabaseName_lst_final = DatabaseName_lst_crm

		Else
			base_prefix = ""
			DatabaseName_lst_final = DatabaseName_lst_doc
		End If

		''Détermine un nom de base
		''non encore utilisé
		Do
			base_num += 1
			_NomBaseCree = base_prefix & base_num.ToString
		Loop While DatabaseName_lst_final.Contains(_NomBaseCree) = True

		DetermineNomBase = True

	End Function

	''' Détermine le répertoire des bases de données
	Public Function DetermineRepertoireBase() As Boolean
		Dim rdr As claDataReader
		Dim chemin As String

		DefinirDataSchema()

		' Single-pass block, like in Detach_DataBase, so Exit Do can jump to the success path.
		Do
			'' Determination de l'emplacement des bases REFLEX (partition de la base master)
			rdr = _oDataObjectProvider.NewDataReader

			Me._RepertoireBase = ""

			Try
				Executer_Commande("")
			Catch
				Return False
			End Try

			With rdr
				.CommandText = ""
				If rdr.ExecuteReader = False Then
					f_Catch_Error(rdr.ErrorMsg, rdr.CommandText, "DatB", "")
					Return False
				End If

				If .HasRows = True Then
					If .Read = True Then
						chemin = .GetString(2)
						' Keeps the path up to and including the last backslash: a file path
						' D:\Data\master.mdf gives D:\Data\. With no backslash, LastIndexOf gives
						' -1 and the result is empty.
						Me._RepertoireBase = chemin.Substring(0, chemin.LastIndexOf("\") + 1)
						If _RepertoireBase.EndsWith("\") = False Then _RepertoireBase = ""
					End If
				End If
			End With
			rdr.Close()
			rdr = Nothing

			' An empty folder, from no row or no backslash in the path, makes the method return
			' False.
			If _RepertoireBase.Length <> 0 Then Exit Do

			DetermineRepertoireBase = False
			Exit Function

		Loop While 1 = -1

		DetermineRepertoireBase = True

	End Function

#End Region

#Region "Execution Commande "
	''' <summary>
	''' Both methods switch to the database named in _NomBaseClient, as set by Initialize or
	''' InitializeAdmin.
	''' </summary>
	Public Sub UseBaseDoc()
		Me.Executer_Commande("USE [" & Replace(_NomBaseClient, "]", "]]") & "]")
	End Sub
	Public Sub UseBaseCRM()
		Me.Executer_Commande("USE [" & Replace(_NomBaseClient, "]", "]]") & "]")
	End Sub

#End Region

#Region "Changement de Version "
	
	''' Charger les scripts de changement de version
	Public Function Charger_Script_MiseAJourDataBase(ByVal p_NomBase As String, ByVal p_VersionBaseCourante As String, ByVal p_VersionBaseCubeCourante As String) As Boolean
		Dim _scriptMAJ As ReflexClient.Common.claDataBaseScripts

		_scriptMAJ = New ReflexClient.Common.claDataBaseScripts()

		DefinirDataSchema()

		' Both lists are reset on each call, so commands deferred during an earlier upgrade are
		' discarded.
		_al_Script = New ArrayList
		_al_Script_HorsTransaction = New ArrayList

		_scriptMAJ.Text_NonRenseigne = _Text_NonRenseigne

		_scriptMAJ.LoadScript_ChangementVersion(p_NomBase, p_VersionBaseCourante)

		' Cube scripts are loaded into the same loader after the version scripts, so _al_Script
		' holds both, in that order.
		_scriptMAJ.LoadScript_Cubes_ChangementVersion(p_NomBase, p_VersionBaseCubeCourante)
		_al_Script = _scriptMAJ.al_Script

		Return True

	End Function
	
#End Region

#Region "Mise a jour base client hors changement version "
	''Effectuer la mise à jour de la DataBase suivant les scripts ad hoc présents
	''pour la version origine
	Public Function MiseAJourDataBase(ByVal p_NomBase As String) As Boolean

		DefinirDataSchema()

		' Each command is routed by its leading text: migration commands, XML import commands,
		' commands deferred for the out-of-transaction pass, or plain SQL run with no timeout. The
		' first command that fails stops the loop and returns False.
		For Each Sql_Commande As String In _al_Script

			''Commandes de migration
			If Sql_Commande.StartsWith("") = True Then
				If Migrer_Base(Sql_Commande) = False Then
					Return False
				End If
				Continue For
			End If

			''Commandes d'import de table via XML
			If Sql_Commande.StartsWith("") = True Then
				If Importer_Table_XML(Sql_Commande) = False Then
					Return False
				End If
				Continue For
			End If

			''Commandes à exécuter hors transaction
			If Sql_Commande.StartsWith("") = True Then
				_al_Script_HorsTransaction.Add(Sql_Commande)
			Else
				Try
					' Runs without a timeout, so long upgrade statements are not cut off.
					Executer_Commande_Sans_TimeOut(Sql_Commande)
				Catch
					Return False
				End Try
			End If
		Next

		Return True
	End Function

	''Importer une table à partir d'un fichier XML
	''dont le nom de table et le fichier figurent dans la commande.
	Private Function Importer_Table_XML(ByVal p_commande As String) As Boolean
		Dim NomTable As String
		Dim Fichier As String
		Dim position As Integer

		position = p_commande.IndexOf("")

		If position = -1 Then
			_ErrorMsg = "" & p_commande
			Return False
		End If

		' The table name is the text from index 4 up to the separator, and the file path is
		' everything after the separator.
		NomTable = p_commande.Substring(4, position - 4)
		Fichier = p_commande.Substring(position + 1)

		' Dir returns an empty string when the file is not found, which stops the import before
		' the XML is read.
		If Dir(Fichier, FileAttribute.Normal) = "" Then
			_ErrorMsg = "" & Fichier
			Return False
		End If

		If InitDataTable_viaXML(NomTable, Fichier) = False Then
			Return False
		End If

		Return True
	End Function

	''Charger une table de la base à partir d'un fichier XML (schéma et données)
	Public Function InitDataTable_viaXML(ByVal p_nom_table As String, ByVal p_nom_fichier_xml As String) As Boolean
		Dim ds As New DataSet
		Dim da As claDataAdapter

		Try
			' ReadSchema makes the column types come from the schema in the XML file, and
			' MiseAJour_Dataset_viaXML then builds its parameters from them.
			ds.ReadXml(p_nom_fichier_xml, XmlReadMode.ReadSchema)
		Catch ex As Exception
			f_Catch_Error(ex.Message, "", "InitDataTable_viaXML", p_nom_table)
			Return False
		End Try

		da = _oDataObjectProvider.NewDataAdapter
		MiseAJour_Dataset_viaXML(ds, p_nom_table, da)

		' Update writes the rows read from the file into the table through the commands built from
		' its first column.
		If da.Update(ds) = False Then
			f_Catch_Error(da.ErrorMsg, "", "InitDataTable_viaXML", p_nom_table)
			Return False
		End If

		Return True
	End Function

	''Effectuer la migration de la base vers la version indiquée dans la commande.
	Private Function Migrer_Base(ByVal p_commande As String) As Boolean
		' The command must split on '=' into exactly two parts, the second being the target
		' version; any other shape fails with the command in _ErrorMsg.
		Dim elements As String() = p_commande.Split(New Char() {"="c})
		Dim version As String
		Dim base_serveur As Boolean
		Dim migration As claDataMigration

		base_serveur = _NomBaseClient.ToLower().StartsWith("")

		If elements.Length <> 2 Then
			_ErrorMsg = "" & p_commande
			Return False
		End If

		version = elements(1)

		migration = New claDataMigration(Me)

		' The first recognised version migrates only server bases and forces server mode; the
		' second migrates every base and passes the server flag through. Any other version fails.
		If version = "" Then
			If base_serveur = False Then
				Return True
			End If

			If migration.Migrer_Base_Client_et_Serveur_v_4_2(True) = False Then
				_ErrorMsg = migration.ErrorMsg
				Return False
			End If

		ElseIf version = "" Then
			If migration.Migrer_Base_Client_et_Serveur_v_4_2(base_serveur) = False Then
				_ErrorMsg = migration.ErrorMsg
				Return False
			End If

		Else
			_ErrorMsg = "" & p_commande
			Return False
		End If

		Return True
	End Function

	Public Function MiseAJourDataBase_HorsTransaction(ByVal p_NomBase As String) As Boolean

		DefinirDataSchema()

		' Runs the commands deferred by MiseAJourDataBase, so it must follow that call; it stops
		' at the first failure.
		For Each Sql_Commande As String In _al_Script_HorsTransaction

			Try
				Executer_Commande(Sql_Commande)
			Catch
				Return False
			End Try
		Next

		Return True
	End Function


#End Region

#Region "Determination du type de connexion Moteur"
	
	Public Function DetermineStatsDispo() As Boolean
		Dim _dc As claDataConnection

		_dc = Me._connection

		' Returns False when no connection exists; otherwise True only when the engine is SQL
		' Server.
		If _dc Is Nothing Then Return False

		Return Me._connection.DataEngine = eDataEngine.SqlServer

	End Function

#End Region

#Region "Creation Fonctions Database :Utiles SQL Express "

	''' Créer les fonctions nécessaires aux traitements locaux sur des bases SQLExpress
	Public Sub CreateSQLFunctions()
		Dim _scriptAccueil As ReflexClient.Common.claDataBaseScripts
		Dim _col As IEnumerator
		Dim _scriptSQLFunctions As String
		_scriptAccueil = New ReflexClient.Common.claDataBaseScripts

		Call DefinirDataSchema()

		_scriptAccueil.LoadScript_CreateFunctions()
		_col = _scriptAccueil.al_Script.GetEnumerator

		' There is no Try here, so an exception from any script reaches the caller, and scripts
		' already run stay applied.
		While _col.MoveNext
			_scriptSQLFunctions = CType(_col.Current, String)
			Executer_Commande(_scriptSQLFunctions)
		End While

	End Sub


#End Region


#Region "Id Table"

	'''Déterminer l'identifiant suivant de la table à partir de la plus grande valeur de sa clé.
	Public Function GetNextId(ByVal p_id_Table As eSchemaTable) As Long

		Dim TypeCle As eTypeCle = _oSchema.Get_eTypeCleTable(p_id_Table)
		Dim dr_cmd As claDataCommand
		Dim next_id As Long
		Dim last_id As Long
		Dim NomTable As String
		Dim NomChampValeur As String
		Dim ElementUnique As Boolean
		Dim Moteur As eDataEngine

		dr_cmd = _oDataObjectProvider.NewDataCommand
		NomTable = _oSchema.Get_NomTable(p_id_Table)
		NomChampValeur = _oSchema.Get_PrimaryKeyTable(p_id_Table, ElementUnique)

		' The next id is computed from the largest existing key, not from a sequence, so two
		' callers reading at the same time get the same value.
		dr_cmd.CommandText = "select max(" & NomChampValeur & ") from " & NomTable

		If TypeCle = eTypeCle.CLE_ID_BASE_IDENTITY Then

			Moteur = _connection.DataEngine

			If Moteur.ToString() = "Access" Then
				dr_cmd.CommandText &= "" & NomChampValeur & "" & _connection.Id_Base.ToString()
			Else
				dr_cmd.CommandText &= "" & NomChampValeur & "" & _connection.Id_Base.ToString()
			End If

		End If

		If dr_cmd.ExecuteScalar = False Then
			f_Catch_Error(dr_cmd.ErrorMsg, dr_cmd.CommandText, "Ref0", "")
			' Returns 0 when the query fails, after the error has been recorded by f_Catch_Error.
			Return 0
		End If

		' An empty table returns DBNull, which counts as a counter of 0, so the first id is 1 for
		' plain keys or 1000 + Id_Base for base-suffixed keys.
		If IsDBNull(dr_cmd.Result) = True Then
			last_id = 0
		ElseIf TypeCle = eTypeCle.CLE_ID_BASE_IDENTITY Then
			' For keys that carry the base id in their last three digits, integer division by 1000
			' drops it: a maximum of 5003 gives a counter of 5.
			last_id = CLng(dr_cmd.Result \ 1000)
		Else
			last_id = CLng(dr_cmd.Result)
		End If

		dr_cmd = Nothing

		' Negative maxima are clamped to 0 so the next id is never negative.
		If last_id < 0 Then
			last_id = 0
		End If

		If TypeCle = eTypeCle.CLE_ID_BASE_IDENTITY Then
			' Rebuilds the key from the next counter and this base's id: counter 5 with Id_Base 3
			' gives (5 + 1) * 1000 + 3 = 6003.
			next_id = (last_id + 1) * 1000 + _connection.Id_Base
		Else
			next_id = last_id + 1
		End If

		Return next_id

	End Function


	''' <summary>
	''' Gives the id after one already handed out without querying the table, which keeps a batch of
	''' new rows distinct.
	''' </summary>
	Public Function GetNextIdFollowing(ByVal p_id_Table As eSchemaTable, ByVal p_last_id As Long) As Long

		Dim TypeCle As eTypeCle = _oSchema.Get_eTypeCleTable(p_id_Table)

		If TypeCle = eTypeCle.CLE_ID_BASE_IDENTITY Then
			' Adding 1000 raises the counter by one and keeps the base suffix: 6003 becomes 7003.
			Return p_last_id + 1000
		Else
			Return p_last_id + 1
		End If

	End Function

#End Region

End Class
