' Reads data files for a cube from a working folder and either imports them into temporary tables
' or only preloads them to check which tables they fill. Connexion validates the data layer and
' the folder. Importer_Source_Donnees opens a log file in that folder and picks an Excel or CSV
' reader by file type. It then feeds each matching file, searched recursively and in sorted path
' order, to the import or preload helper, and finally checks that every configured cube table was
' filled. The per-table loaded flags in the dictionary are shared by all these steps and by the
' cleanup in Terminate, which drops temporary tables and closes the log.
Imports CalreVo.Kernel
Imports ReflexClient.Common

Public Class claAppBaseCubeFichier
    Inherits ReflexClient.AppLayer.claAppBaseCube

    ''' <summary>
    ''' Has one key per table name from the schema, cube tables and their twins, set to True once a
    ''' file has supplied that table; it also gives the list of temporary tables to drop.
    ''' </summary>
    Private _dic_Have_Been_Loaded As Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Set when an import run starts and never cleared again, so every later Terminate drops the
    ''' temporary tables.
    ''' </summary>
    Private _Drop_Temporary_Tables_On_Terminate As Boolean = False
    ''' <summary>
    ''' Log owned by this instance: it is created at the start of each import or preload run and
    ''' disposed in Terminate, and stays Nothing until the first run, so the Ecrire_* methods need a
    ''' run to have started.
    ''' </summary>
    Private _Journal As CalreVo.Kernel.claJournal

    ''' <summary>
    ''' Name of the log file, which is created inside the working folder.
    ''' </summary>
    Public Const ctNomFichierJournal As String = "import.log"

    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Env_Distant As Integer)
        MyBase.New(p_Bag, p_Id_Env_Distant, "DBF")

        _DataERP = New ReflexClient.DataLayer.claDataERPFichier(p_Id_Env_Distant)
        ' The file data layer's temporary tables get the shared temporary-table prefix.
        _DataERP.Prefixe_Tables_Temporaires = scConstantes.cPrefixeTableTemporaire
    End Sub

    Public Property Journal As CalreVo.Kernel.claJournal
        Get
            Journal = _Journal
        End Get
        Set(value As CalreVo.Kernel.claJournal)
            _Journal = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the indicators and the ERP identity, then requires both a successful data-layer
    ''' initialisation and an existing working folder; on either failure the message goes into both
    ''' _ErrorMsg and _CompteRendu.
    ''' </summary>
    Public Overrides Function Connexion(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo) As Boolean

        f_Raz_indicateurs()

        _BaseInfo = p_BaseInfo
        Me._Code_Societe_ERP = ""
        Me._Raison_Sociale_ERP = ""
        Me._CompteRendu = ""

        If Not Me._DataERP.Initialize_Cube_From_Cnx(p_BaseInfo, oDataBase) Then
            Me._ErrorMsg = Me._DataERP.ErrorMsg
            Me._CompteRendu = _ErrorMsg
            Return False
        End If

        If Not My.Computer.FileSystem.DirectoryExists(_BaseInfo.Folder) Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrRerpertoireTravailInvalide", "Erreur : le repertoire de travail est invalide")
            Me._CompteRendu = _ErrorMsg
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' No company or environment is selected for file sources, so this always succeeds.
    ''' </summary>
    Public Overrides Function Initialiser_Societe_et_Environnement_ERP(ByVal p_Cod_Societe_ERP As String) As Boolean

        'Rien a faire
        Return True
    End Function

    ''' <summary>
    ''' Always succeeds, after resetting the indicators; the file connector has no base version to
    ''' check.
    ''' </summary>
    Public Overrides Function Controler_Version_Base(ByVal p_Version_Base_Cube As String) As Boolean

        f_Raz_indicateurs()

        Return True
        'Rien a faire
    End Function

    ''' <summary>
    ''' Always succeeds after resetting the indicators, since no new product is created from files.
    ''' </summary>
    Public Overrides Function Controler_Version_Cube(ByVal p_RowCube As ReflexClient.Common.dsCubeSchema.dtCubeInfoRow) As Boolean

        f_Raz_indicateurs()

        'Pas de creation de nouveau produit depuis le connecteur fichier
        Return True
    End Function

    ''' <summary>
    ''' Temporary tables are dropped before the base class terminates, and the log is closed last so
    ''' it can be replaced on the next run.
    ''' </summary>
    Public Overrides Sub Terminate()

        Drop_Temporary_Tables()

        If Not _Journal Is Nothing Then
            _Journal.Dispose()
            _Journal = Nothing
        End If

        MyBase.Terminate()
    End Sub

    ''' <summary>
    ''' Returns True only if every file was read and processed, at least one file was found, and all
    ''' required tables were loaded; p_Importer chooses between creating temporary tables and a
    ''' preload that only records which tables were filled.
    ''' </summary>
    Public Overrides Function Importer_Source_Donnees(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo, p_Importer As Boolean) As Boolean

        Dim Schema_Base As New claAppSchemaBase
        Dim dsSource As claAppSourceCube = Nothing
        Dim dic_Fichiers_a_Traiter As New SortedList(Of String, String)
        Dim b_Importer_Preparer As Boolean = True
        Dim fichier_Journal_Filepath As String

        f_Raz_indicateurs()

        _BaseInfo = p_BaseInfo

        Me._Code_Societe_ERP = ""
        Me._Raison_Sociale_ERP = ""
        Me._CompteRendu = ""

        ' The previous log is disposed first so that its file is released before the same path is
        ' opened again.
        If Not _Journal Is Nothing Then
            _Journal.Dispose()
            _Journal = Nothing
        End If

        fichier_Journal_Filepath = My.Computer.FileSystem.CombinePath(p_BaseInfo.Folder, ctNomFichierJournal)
        _Journal = New claJournal(fichier_Journal_Filepath, False)

        Ecrire_Info_Journal(Loc.GetText(Asy.IdRes, "MsgBeginImportOfDirectory", "Debut de l'import du repertoire : {0}", _BaseInfo.Folder))

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "MsgBeginImportOfData", "Debut de l'import des données"))
        End If

        ' An unsupported type is logged and then Terminate is called, which also disposes the log,
        ' so nothing else may be written to it after this point.
        Select Case _BaseInfo.FileType

            Case scConstantes.cTypeFichierExcel
                dsSource = New claAppSourceCubeXLSX(_oBag, Me, p_Importer)

            ' CSV and TXT files share the CSV reader, which uses the separator configured on the
            ' base info.
            Case scConstantes.cTypeFichierCSV, scConstantes.cTypeFichierTXT
                dsSource = New claAppSourceCubeCSV(_oBag, Me, p_Importer)
                dsSource.FileSeparator = _BaseInfo.FileSeparator

            Case Else
                _ErrorMsg = "Type de fichier source non pris en compte : " & _BaseInfo.FileType
                _CompteRendu = _ErrorMsg
                Ecrire_Erreur_Journal(_ErrorMsg)
                Terminate()
                Return False
        End Select

        dsSource.dt_CubeInfoConfigures = _dt_CubeInfoConfigures

        ' Rebuilt on each call so that flags left from an earlier run cannot satisfy the final
        ' check.
        _dic_Have_Been_Loaded = New Dictionary(Of String, Boolean)
        'Lister les tables source

        Schema_Base.Init_TablesCube_Avec_Jumelles()

        For Each NomTable As String In Schema_Base.Tables.Values
            _dic_Have_Been_Loaded.Add(NomTable, False)
        Next

        ' The flag must be set before the call, because Drop_Temporary_Tables does nothing without
        ' it; this clears temporary tables left over before new ones are created.
        If p_Importer Then
            _Drop_Temporary_Tables_On_Terminate = True
            Drop_Temporary_Tables()
        End If

        ' Searches all subfolders with the pattern "*" plus the file type, so a type of ".csv"
        ' would match "*.csv"; full paths are unique, so adding them to the sorted list cannot
        ' collide and the files are processed in key order.
        For Each nkc_Elem As String In My.Computer.FileSystem.GetFiles(_BaseInfo.Folder, FileIO.SearchOption.SearchAllSubDirectories, "*" & _BaseInfo.FileType)
            dic_Fichiers_a_Traiter.Add(nkc_Elem, nkc_Elem)
        Next

        ' The progress maximum is the number of files, and each step reports index + 1, so three
        ' files report 1, 2 and 3.
        _MaxValue_Progression = dic_Fichiers_a_Traiter.Count

        'debut de chargement 
        For index As Integer = 0 To dic_Fichiers_a_Traiter.Count - 1

            Dim Nom_Fichier As String = dic_Fichiers_a_Traiter.Keys(index)

            fa_Progression_Raffraichir_Action(index + 1, Loc.GetText(Asy.IdRes, "MsgLoadTableCurrentFile", "Chargement de l'enregistrement : {0}", System.IO.Path.GetFileName(Nom_Fichier)) & "...")

            ' If reading fails, the reader's error is copied and the loop stops; if processing
            ' fails, the helper has already set the error, and the loop also stops.
            b_Importer_Preparer = dsSource.Importer_Fichier_Source(Nom_Fichier)

            If b_Importer_Preparer Then

                'mise a jour des objets
                If p_Importer Then
                    b_Importer_Preparer = Importer_Donnees_To_Base(dsSource.ds_Source)
                Else
                    b_Importer_Preparer = PreChargement_Donnees_dans_Base(dsSource.ds_Source)
                End If

                If Not b_Importer_Preparer Then
                    Exit For
                End If
            Else
                _ErrorMsg = dsSource.ErrorMsg
                Exit For
            End If

        Next

        ' An empty folder leaves the flag True after the loop, so it has to be turned into a
        ' failure here.
        If b_Importer_Preparer Then
            If dic_Fichiers_a_Traiter.Count = 0 Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgNoFileToProcess", "Aucun fichier {0} dans le repertoire a traiter", _BaseInfo.FileType)
                Ecrire_Erreur_Journal(_ErrorMsg)
                b_Importer_Preparer = False
            End If
        End If

        ' The table check runs only after every file has been processed.
        If b_Importer_Preparer Then
            b_Importer_Preparer = Controler_Tables_Chargees()
        End If

        If b_Importer_Preparer Then

            'journal des infos
            If p_Importer Then
                _CompteRendu = Loc.GetText(Asy.IdRes, "MsgCompleteImportFile", "Import de données du repertoire réalisé avec succès")
            Else
                _CompteRendu = Loc.GetText(Asy.IdRes, "MsgCompletePreloadFile", "Préchargement des données du repertoire réalisé avec succès")
            End If
            Ecrire_Info_Journal(_CompteRendu)
        Else

            If p_Importer Then
                _CompteRendu = Loc.GetText(Asy.IdRes, "MsgCancelImportFile", "Import de données du repertoire annulé")
            Else
                _CompteRendu = Loc.GetText(Asy.IdRes, "MsgCancelPreloadFile", "Préchargement des données du repertoire annulé")
            End If
            Ecrire_Info_Journal(_CompteRendu)
            ' The error detail is appended after the cancel line has been logged, so the log gets
            ' only the cancel line while the report also shows the cause.
            _CompteRendu = _CompteRendu & ", " & ControlChars.NewLine & _ErrorMsg

        End If

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(_CompteRendu)
        End If

        Return b_Importer_Preparer
    End Function

    ''' <summary>
    ''' Every configured cube table must have been loaded. When a table has a measure suffix and the
    ''' file data layer reports a maximum measure number above 0, its twin must also be loaded; for
    ''' a table T, that twin is "T_Jumelle".
    ''' </summary>
    Private Function Controler_Tables_Chargees() As Boolean

        For Each row_Cube As ReflexClient.Common.dsCubeSchema.dtCubeInfoRow In _dt_CubeInfoConfigures.Rows

            If Not _dic_Have_Been_Loaded(row_Cube.NomTableCube) Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrTableNotLoaded", "Erreur : la table {0} n'a pas été chargée", row_Cube.NomTableCube)
                Ecrire_Erreur_Journal(_ErrorMsg)
                Return False
            End If

            If Not String.IsNullOrWhiteSpace(row_Cube.SuffixeMesureERP) AndAlso DirectCast(_DataERP, DataLayer.claDataERPFichier).GetNumeroMesureERP_Max(row_Cube.SuffixeMesureERP) > 0 Then

                Dim Nom_Table_Jumelle As String = row_Cube.NomTableCube & "_Jumelle"

                If Not _dic_Have_Been_Loaded(Nom_Table_Jumelle) Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrTableNotLoaded", "Erreur : la table {0} n'a pas été chargée", Nom_Table_Jumelle)
                    Ecrire_Erreur_Journal(_ErrorMsg)
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Preload only rejects table names that are not in the schema and marks the others as loaded;
    ''' nothing is written to the database.
    ''' </summary>
    Private Function PreChargement_Donnees_dans_Base(ex_Base As System.Data.DataSet) As Boolean

        For Each tbl As DataTable In ex_Base.Tables

            'on ne charge que les tables du schéma du cube
            If Not _dic_Have_Been_Loaded.ContainsKey(tbl.TableName) Then
                _ErrorMsg = "Chargement table non prevu : " & tbl.TableName
                Ecrire_Erreur_Journal(_ErrorMsg)
                Return False
            End If

            _dic_Have_Been_Loaded(tbl.TableName) = True
        Next

        Return True
    End Function

    ''' <summary>
    ''' The first file that supplies a table creates its temporary table, and later files that
    ''' supply the same table complete the existing one. For example, if two files both contain T,
    ''' the first call creates T and the second appends to it.
    ''' </summary>
    Private Function Importer_Donnees_To_Base(ex_Base As System.Data.DataSet) As Boolean

        Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, "MsgPrepareTempTables", "Préparation des tables temporaires"))

        For Each tbl As DataTable In ex_Base.Tables

            'on ne charge que les tables du schéma du cube
            If Not _dic_Have_Been_Loaded.ContainsKey(tbl.TableName) Then
                _ErrorMsg = "Chargement table non prevu : " & tbl.TableName
                Ecrire_Erreur_Journal(_ErrorMsg)
                Return False
            End If

            'il y a de l'information
            'il y a de l'information dans cette table

            If _dic_Have_Been_Loaded(tbl.TableName) Then

                Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, "MsgCheckTempTable", "Vérification de la table temporaire existante", tbl.TableName, tbl.Rows.Count), 1)

                If Not DirectCast(_DataERP, DataLayer.claDataERPFichier).Completer_Table_Temporaire(tbl) Then
                    Me._ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrSetTempTable", "Erreur à la preparation de la table temporaire") _
                                   & " " & _DataERP.ErrorMsg
                    Ecrire_Erreur_Journal("Erreur : " & _ErrorMsg)
                    Return False
                End If

                Continue For
            End If

            Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, "MsgCreateTempTableDef", "Création de la table temporaire: {0} ({1} enregistrements)", tbl.TableName, tbl.Rows.Count), 1)

            If Not DirectCast(_DataERP, DataLayer.claDataERPFichier).Creer_Table_Temporaire(tbl) Then
                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrSetTempTable", "Erreur à la preparation de la table temporaire") _
                               & " " & _DataERP.ErrorMsg
                Ecrire_Erreur_Journal("Erreur : " & _ErrorMsg)
                Return False
            End If

            _dic_Have_Been_Loaded(tbl.TableName) = True
        Next

        Return True
    End Function

    ''' <summary>
    ''' Tries to destroy a temporary table for every schema table, whether or not it was loaded; the
    ''' flag is only set after the dictionary has been built, so the dictionary is never Nothing
    ''' here.
    ''' </summary>
    Private Sub Drop_Temporary_Tables()

        If _Drop_Temporary_Tables_On_Terminate Then
            For Each NomTable As String In _dic_Have_Been_Loaded.Keys
                DirectCast(_DataERP, DataLayer.claDataERPFichier).Detruire_Table_Temporaire(NomTable)
            Next
        End If
    End Sub

    Public Sub Ecrire_Info_Journal(ByVal p_Message As String)

        p_Message = p_Message
        _Journal.AjouterInfo(p_Message)

    End Sub

    ''' <summary>
    ''' Errors are written at warning level in the log.
    ''' </summary>
    Public Sub Ecrire_Erreur_Journal(ByVal p_Message As String)

        _Journal.AjouterWarning(p_Message)

    End Sub


    ''' <summary>
    ''' Indents by four spaces per level, so level 1 adds 4 spaces and level 0 or a negative value
    ''' adds none.
    ''' </summary>
    Public Sub Ecrire_Info_Journal_Parse(ByVal p_Message As String, Optional ByVal p_retrait As Integer = 0)

        Dim indice As Integer = p_retrait

        If indice > 0 Then
            p_Message = Space(p_retrait * 4) & p_Message
        End If

        _Journal.AjouterInfo(p_Message)
    End Sub
End Class
