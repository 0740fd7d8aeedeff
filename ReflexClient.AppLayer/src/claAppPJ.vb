' Manages file attachments stored in two databases: a header row with the name, extension, sizes
' and owner, and a body row with the zipped bytes and their checksums. Adding a file runs in this
' order: validate it, check that compression round-trips, then save the header, the body and a
' trace record in one transaction. Reading a file loads the body, unzips it, checks it against the
' original checksum and writes it to a temp file. The class switches the active connection with
' UseBaseDoc/UseBaseCRM around every body access and switches back to the CRM base afterwards.
' Deletion, bulk purge and visibility filtering use the same header and body tables.
Imports System.IO
Imports ReflexClient.Common
Imports ReflexClient.Common.dsDocHeader1
Imports ReflexClient.DataLayer
Imports CalreVo.Doc
Imports CalreVo.Kernel

Partial Public Class claAppPJ
    Inherits claAppRoot
#Region "Constructeur"
    ''' <summary>
    ''' Records trace entries, an add after each saved document and a logical remove before each
    ''' deletion, under the crmd_doc schema id.
    ''' </summary>
    Private _oTrace As claAppModif

    ''' <summary>
    ''' Data-layer access to the header and body tables, built for this environment, table and
    ''' connection.
    ''' </summary>
    Private _oData As claDataDoc
    Private _Id_Table As eSchemaTable
    Private _DateDebut As DateTime
    Private _DateFin As DateTime

    ''' <summary>
    ''' The data object and the trace object are created once here and shared by every method, so
    ''' all calls use the same connection held by the base class.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Table As eSchemaTable)
        MyBase.New(p_Bag)
        _Id_Table = p_Id_Table
        _oData = New claDataDoc(_Id_env, p_Id_Table, oDataBase)
        _oTrace = New claAppModif()
    End Sub
#End Region

#Region "Fill_Liste_PJ"

    Public Sub Fill_Liste_PJ_1_Memo(ByVal ds As dsDocHeader1,
                                    ByVal p_id_memo As Integer)
        ' Clears the dataset first so rows from an earlier memo or entity are not mixed with the
        ' new list.
        ds.Clear()
        _oData.Fill_Liste_Doc_Header_ByIdMemo(ds, p_id_memo)
    End Sub

    Public Sub Fill_Liste_PJ_1_Entite(ByVal ds As dsDocHeader1,
                                          ByVal p_id_entite As Integer)
        ds.Clear()
        _oData.Fill_Liste_Doc_Header_Entite_ByCleTable(ds, p_id_entite)
    End Sub

#End Region

#Region "Fill_Detail_PJ"
    ''' <summary>
    ''' Ne remonne pas le fichier en base, juste les infos complémentaires
    ''' </summary>
    ''' <param name="p_id_doc"></param>
    ''' <returns></returns>
    Public Function Fill_Detail_Header1_PJ(ByVal ds As dsDocHeader1,
                                           ByVal p_id_doc As Integer) As Boolean
        ' Resets the error state so a stale _ErrorMsg from an earlier call is not reported after a
        ' success.
        f_Raz_indicateurs()

        ' Récupération du Header
        ds.Clear()
        ' On failure the data layer's message is copied so callers only need to read this object's
        ' error.
        If Not _oData.Fill_Detail_Doc_Header1_Entite_ByIdDoc(ds, p_id_doc) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Valider_PJ"


    Public Sub Fill_Liste_PJ_Tous_les_memos_1_Entite(ByVal ds As dsMemo1,
                                          ByVal p_id_entite As Integer)
        ' Clears only the header table of the memo dataset; the dataset's other tables keep their
        ' rows.
        ds.crmd_doc_header.Clear()
        _oData.Fill_Liste_Doc_Header_Memo_ByCleTable(ds, p_id_entite)
    End Sub

#End Region

#Region "Add_PJ_Fichier"


    ''' <summary>
    ''' Controles sur le fichier à attacher
    ''' </summary>
    ''' <param name="p_Chemin"></param>
    ''' <returns></returns>
    Public Function Valider_PJ_Fichier(ByVal p_Chemin As String, ByRef p_TailleKo As Long) As Boolean
        ' Set to zero first so the caller gets 0 on every failure path.
        p_TailleKo = 0

        ' An existing file passes; a path that names a folder gets one message and a path that
        ' exists as neither gets another.
        If File.Exists(p_Chemin) Then
            ' ok on a trouvé le fichier
        ElseIf Directory.Exists(p_Chemin) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_introuvable_fichier")
            Return False
        Else
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_introuvable_dir")
            Return False
        End If

        Dim oFileInfo As FileInfo

        Try
            ' on charge du fichier avec le vbnamespace
            oFileInfo = My.Computer.FileSystem.GetFileInfo(p_Chemin)
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try

        ' Empty files are rejected because there would be nothing to compress or store.
        If oFileInfo.Length = 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_taille_vide")
            Return False
        End If

        ' on test s'il est pas trop gros 
        If oFileInfo.Length > (oDataBase.TailleMaxDoc_Mo * (Math.Pow(1024, 2))) Then
            ' Same size limit as Add_PJ_Buffer. Example: TailleMaxDoc_Mo = 10 gives 10 × 1048576 =
            ' 10485760 bytes; one byte more is refused.
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_taille_infosup", CStr(oDataBase.TailleMaxDoc_Mo))
            Return False
        End If

        ' Integer division rounds down, so a 2500-byte file reports 2 Ko and a 1023-byte file
        ' reports 0.
        p_TailleKo = oFileInfo.Length \ 1024

        Return True

    End Function


    ''' <summary>
    ''' The file path passes through Valider_PJ_Fichier, and Add_PJ then reads the bytes from disk
    ''' itself.
    ''' </summary>
    Public Function Add_PJ_Fichier(ByVal p_id_Table As Byte,
                                   ByVal p_id_Cle_Table As Integer,
                                   ByVal p_id_Memo As Integer,
                                   ByVal p_Chemin As String) As Boolean
        f_Raz_indicateurs()

        Dim l_taille As Long = 0

        If Not Valider_PJ_Fichier(p_Chemin, l_taille) Then
            Return False
        End If

        Return Add_PJ(p_id_Table, p_id_Cle_Table, p_id_Memo, p_Chemin, Nothing, True)
    End Function

    ''' <summary>
    ''' The path only supplies the stored name and extension; the bytes come from the array. It
    ''' applies the same empty-file and size-limit checks that Valider_PJ_Fichier applies to disk
    ''' files.
    ''' </summary>
    Public Function Add_PJ_Buffer(ByVal p_id_Table As Byte,
                                  ByVal p_id_Cle_Table As Integer,
                                  ByVal p_id_Memo As Integer,
                                  ByVal p_Chemin As String,
                                  ByRef p_Donnees_Ori() As Byte) As Boolean
        f_Raz_indicateurs()

        If p_Donnees_Ori.Length = 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_taille_vide")
            Return False
        End If

        If p_Donnees_Ori.Length > oDataBase.TailleMaxDoc_Mo * Math.Pow(1024, 2) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_taille_infosup", CStr(oDataBase.TailleMaxDoc_Mo))
            Return False
        End If

        Return Add_PJ(p_id_Table, p_id_Cle_Table, p_id_Memo, p_Chemin, p_Donnees_Ori, False)
    End Function

    ''' <summary>
    ''' Déplacer le fichier sélectionné dans la base de données
    ''' </summary>
    ''' <param name="p_id_Table"></param>
    ''' <param name="p_id_Cle_Table"></param>
    ''' <param name="p_Chemin"></param>
    ''' <param name="p_Donnees_Ori">Si chaine vide, alors lit le buffer de D</param>
    ''' <returns></returns>
    Private Function Add_PJ(ByVal p_id_Table As Byte,
                            ByVal p_id_Cle_Table As Integer,
                            ByVal p_id_Memo As Integer,
                            ByVal p_Chemin As String,
                            ByRef p_Donnees_Ori() As Byte,
                            ByVal p_Lire_Fichier As Boolean) As Boolean

        ' Header and body are kept in separate datasets because they are written to different
        ' databases.
        Dim oDs As New dsDocHeader0
        Dim oDsBody As New dsDocBody0
        Dim oDoc As claDocument

        ' initialiser l'objet claDoc
        oDoc = New claDocument(My.Computer.FileSystem.GetName(p_Chemin), oDataBase.TailleMaxDoc_Mo)

        Dim oDoc_MD5_Ori As String
        Dim l_Taille_Ori As Integer
        Dim oDoc_Zip() As Byte
        Dim oDoc_MD5_Zip As String
        Dim l_Taille_Zip As Integer

        ' Everything in this block works in memory. The database transaction starts only after
        ' compression has been proven reversible, so a bad archive never opens a transaction.
        Try
            If p_Lire_Fichier Then
                oDoc.ChargerDonnees(p_Chemin, False)
            Else
                ' On s'assure de charger les données du document dans l'objet claDocument 
                oDoc.ChargerDonnees(p_Donnees_Ori, False)
            End If

            ' Checksum of the uncompressed data, taken before compression; it is stored as crc_ori
            ' and checked again on every extraction.
            oDoc_MD5_Ori = oDoc.GetChaineMD5

            ' 1 - Compresser le buffer
            l_Taille_Ori = oDoc.Donnees.Length

            If Not oDoc.CompresserZIP Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_compress_pb") + eLibConst.MSG_SEPARATEUR_SAUT_LIGNE + oDoc.Message_Erreur
                Return False
            End If

            ' The zipped buffer and its size and checksum are taken here, before decompression,
            ' because the code afterwards reads oDoc.Donnees as the restored data.
            oDoc_Zip = oDoc.Donnees

            oDoc_MD5_Zip = oDoc.GetChaineMD5
            l_Taille_Zip = oDoc.Donnees.Length

            ' 2 - Décompresser le buffer
            If Not oDoc.DecompresserZIP Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_pb") + eLibConst.MSG_SEPARATEUR_SAUT_LIGNE + oDoc.Message_Erreur
                Return False
            End If

            ' Tester le MD5 de la dé-compression
            If oDoc.GetChaineMD5 = oDoc_MD5_Ori Then
                ' OK - les données décompressée sont identique
            Else
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_pb") + eLibConst.MSG_SEPARATEUR_SAUT_LIGNE + Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_erreurMD5")
                Return False
            End If
        Catch ex As Exception
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_compress_pb") + " : " + ex.Message
            Return False
        End Try

        ' From here on, every failure rolls back before returning, so a header is never kept
        ' without its body and trace.
        oDataBase.BeginTransaction()

        ' -- Préparer le header
        Dim odrw_Header As dsDocHeader0.crmd_doc_headerRow
        odrw_Header = oDs.crmd_doc_header.AddNewRow(_Id_env)

        With odrw_Header
            .id_table = p_id_Table
            .id_cle_table = p_id_Cle_Table
            .id_memo = p_id_Memo

            .nom_fichier = My.Computer.FileSystem.GetName(p_Chemin)
            .extension_doc = My.Computer.FileSystem.GetFileInfo(p_Chemin).Extension

            ' Strips the extension from the name. Example: "devis.final.xlsx" has extension
            ' ".xlsx" of length 5, leaving "devis.final" and storing "xlsx". A name without an
            ' extension stays unchanged.
            .nom_fichier = .nom_fichier.Remove(.nom_fichier.Length - .extension_doc.Length)
            If .extension_doc.Length > 0 Then
                ' on enlève le "." du début
                .extension_doc = .extension_doc.Substring(1)
            End If

            .taille_ori = l_Taille_Ori

            ' Creation and consultation dates start out equal.
            .date_creation = DateTimeTools.NowInMinutes()
            .date_consultation = .date_creation
            .id_user_creation = _Id_user

        End With

        ' On enregistre le header
        odrw_Header.id_doc = oDataBase.GetNextId(eSchemaTable.crmd_doc)
        ' A zero id is treated as failure of id generation.
        If odrw_Header.id_doc = 0 Then
            _ErrorMsg = "Impossible de générer l'identifiant du document : " + oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' The body shares the header's id_doc, which is the only link between the two databases.
        Dim odrw_Body As dsDocBody0.crmd_doc_bodyRow = oDsBody.crmd_doc_body.InitNewRow()

        With odrw_Body
            ' lien avec le header 
            .id_doc = odrw_Header.id_doc

            ' données 
            .data_bin = oDoc_Zip
            .crc_ori = oDoc_MD5_Ori
            .crc_zip = oDoc_MD5_Zip

            .taille_ori = l_Taille_Ori
            .taille_zip = l_Taille_Zip
        End With

        oDsBody.crmd_doc_body.Addcrmd_doc_bodyRow(odrw_Body)

        ' On enregistre le document sur la base REFLEX
        If Not _oData.Update_Detail_Doc_Header(oDs) Then
            _ErrorMsg = _oData.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' The body goes to the document database. On failure the connection is switched back to
        ' CRM after the rollback, so later calls do not run against the document database.
        oDataBase.UseBaseDoc()
        If Not _oData.Update_Detail_Doc_Body(oDsBody) Then
            _ErrorMsg = _oData.ErrorMsg
            oDataBase.Rollback()
            oDataBase.UseBaseCRM()
            Return False
        End If

        oDataBase.UseBaseCRM()
        ' The trace is written on the CRM base inside the same transaction, so a failed trace also
        ' undoes the header and body.
        If Not _oTrace.Trace_Add(eSchemaTable.crmd_doc, odrw_Header.id_doc) Then
            _ErrorMsg = _oTrace.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        ' If the commit fails, the database's error message is returned.
        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Remove_PJ"

    ''' <summary>
    ''' Runs the three deletion steps inside a transaction the caller must have opened. On failure
    ''' it returns without rolling back and may leave the document database active; Remove_PJ undoes
    ''' both.
    ''' </summary>
    Private Function Remove_PJ_sous_transaction(ByVal p_id_Doc As Integer) As Boolean
        ' The logical-remove trace is written before the rows are removed.
        Dim l_OK As Boolean = _oTrace.Trace_Logical_Remove(eSchemaTable.crmd_doc, p_id_Doc)
        If Not l_OK Then
            'Critical error
            _ErrorMsg = _oTrace.ErrorMsg
            Return False
        End If

        If Not _oData.Remove_Doc_Header(p_id_Doc) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If

        ' The body is deleted on the document database; the connection is restored to CRM only on
        ' success.
        oDataBase.UseBaseDoc()
        If Not _oData.Delete_Doc_Body(p_id_Doc) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If

        oDataBase.UseBaseCRM()
        Return True
    End Function

    Public Function Remove_PJ(ByVal p_id_Doc As Integer) As Boolean
        f_Raz_indicateurs()

        ' A single transaction covers the trace, header and body deletion of one document.
        oDataBase.BeginTransaction()

        If Not Remove_PJ_sous_transaction(p_id_Doc) Then
            oDataBase.Rollback()
            ' Restores the CRM connection in case the failure happened while the document database
            ' was active.
            oDataBase.UseBaseCRM()
            Return False
        End If

        If oDataBase.Commit Then
            Return True
        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

    End Function

    ''' <summary>
    ''' Removes every attachment of an entity, one document at a time, through the same steps as
    ''' Remove_PJ. This method issues no BeginTransaction, Commit or Rollback itself.
    ''' </summary>
    Public Function Remove_Toutes_PJ_Entite(ByVal p_id_entite As Integer) As Boolean
        f_Raz_indicateurs()

        ' Récupération du Header
        Dim ds As New dsDocHeader1
        _oData.Fill_Liste_Doc_Header_Entite_ByCleTable(ds, p_id_entite)

        For Each odrw As crmd_doc_headerRow In ds.crmd_doc_header.Rows
            ' Stops at the first document that fails and leaves that document's error in
            ' _ErrorMsg.
            If Not Remove_PJ_sous_transaction(odrw.id_doc) Then
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Same loop as Remove_Toutes_PJ_Entite, but the documents are selected by memo id.
    ''' </summary>
    Public Function Remove_Toutes_PJ_Memo(ByVal p_id_Memo As Integer) As Boolean
        f_Raz_indicateurs()

        ' Récupération du Header
        Dim ds As New dsDocHeader1
        _oData.Fill_Liste_Doc_Header_ByIdMemo(ds, p_id_Memo)

        For Each odrw As crmd_doc_headerRow In ds.crmd_doc_header.Rows
            If Not Remove_PJ_sous_transaction(odrw.id_doc) Then
                Return False
            End If
        Next

        Return True
    End Function

#End Region

#Region "Extract_PJ_Fichier"

    ''' <summary>
    ''' Builds a free path in the temp folder's REFLEX_TEMP subfolder and creates that folder if
    ''' needed. It returns an empty string with _ErrorMsg set when the folder cannot be found or
    ''' created.
    ''' </summary>
    Public Function Get_TempFile_Name(ByVal p_nom_fichier As String,
                                     ByVal p_extension_doc As String) As String
        Dim l_TempDir As String = String.Empty

        Dim l_Count As Integer = 1
        Dim l_FichierTemp As String

        f_Raz_indicateurs()

        ' With no extension given, it is taken from the name. Example: "rapport.pdf" gives ".pdf"
        ' and "rapport". A name without a dot falls back to ".doc".
        If String.IsNullOrWhiteSpace(p_extension_doc) Then
            If p_nom_fichier.Contains(".") Then
                p_extension_doc = System.IO.Path.GetExtension(p_nom_fichier)
                p_nom_fichier = System.IO.Path.GetFileNameWithoutExtension(p_nom_fichier)
            Else
                p_extension_doc = ".doc"
            End If
        End If

        '29.09.2014 correction bug nom_fich trop long
        p_nom_fichier = FileTools.Convert_String_to_FileName(p_nom_fichier)
        ' The cleaned name is cut to 150 characters to keep the full temp path short.
        If p_nom_fichier.Length > 150 Then
            p_nom_fichier = p_nom_fichier.Substring(0, 150)
        End If

        Try
            l_TempDir = My.Computer.FileSystem.SpecialDirectories.Temp + "\REFLEX_TEMP\"
        Catch ex As Exception
            _ErrorMsg = "Impossible de déterminer le répertoire temporaire : " + ex.Message
            Return String.Empty
        End Try

        If Not My.Computer.FileSystem.DirectoryExists(l_TempDir) Then
            Try
                My.Computer.FileSystem.CreateDirectory(l_TempDir)
            Catch ex As Exception
                _ErrorMsg = "Impossible de créer le répertoire temporaire : " + ex.Message
                Return String.Empty
            End Try
        End If

        ' The extension is appended exactly as received, so any separating dot must already be
        ' part of it.
        l_FichierTemp = l_TempDir + p_nom_fichier + p_extension_doc

        ' If the name is taken, numbered names are tried from 2 upward. Example: "rapport.pdf"
        ' exists, so "Copy of rapport (2).pdf" is tried next, then "(3)", and so on.
        Do While My.Computer.FileSystem.FileExists(l_FichierTemp)
            ' on recommence avec le prochain 
            l_Count = l_Count + 1
            l_FichierTemp = l_TempDir + "Copy of " + p_nom_fichier + " (" + l_Count.ToString + ")" + p_extension_doc
        Loop

        Return l_FichierTemp

    End Function
    ''' <summary>
    ''' Convenience overload that takes the id, name and extension from a header row.
    ''' </summary>
    Public Function Extract_PJ_To_TempFile(ByVal p_Row As crmd_doc_headerRow,
                                           ByRef p_NomFichier_Temp As String) As Boolean
        Return Extract_PJ_To_TempFile(p_Row.id_doc, p_Row.nom_fichier, p_Row.extension_doc, p_NomFichier_Temp)
    End Function
    Public Function Extract_PJ_To_TempFile(ByVal p_id_doc As Integer,
                                           ByVal p_nom_fichier As String,
                                           ByVal p_extension_doc As String,
                                           ByRef p_NomFichier_Temp As String) As Boolean

        '--- Déterminer le nom du fichier temporaire -----------------
        Dim l_TempDir As String = String.Empty
        Try
            l_TempDir = My.Computer.FileSystem.SpecialDirectories.Temp + "\REFLEX_TEMP\"
        Catch ex As Exception
            _ErrorMsg = "Impossible de déterminer le répertoire temporaire : " & ex.Message
            Return False
        End Try
        If Not My.Computer.FileSystem.DirectoryExists(l_TempDir) Then
            Try
                My.Computer.FileSystem.CreateDirectory(l_TempDir)
            Catch ex As Exception
                _ErrorMsg = "Impossible de créer le répertoire temporaire : " & ex.Message
                Return False
            End Try
        End If

        ' Putting id_doc in the temp name gives each document its own file, so two attachments
        ' with the same name do not collide.
        p_NomFichier_Temp = l_TempDir & "/" & p_nom_fichier & "." & CStr(p_id_doc) & "." & p_extension_doc

        ' An already extracted file is reused without reading the database again. In that case
        ' only the consultation date is refreshed below; otherwise Extract_PJ refreshes it.
        If Not My.Computer.FileSystem.FileExists(p_NomFichier_Temp) Then
            If Extract_PJ(p_id_doc, p_NomFichier_Temp, True) Then
                Return True
            Else
                Return False
            End If
        End If

        '--- actualiser la dernière date de consultation             
        Call _oData.Actualiser_Date_Consultation_Doc(p_id_doc,
                                                     DateTimeTools.NowInMinutes)

        Return True
    End Function

    ''' <summary>
    ''' Écrire le document dans un fichier : lecture du corps dans la base Doc, décompression et
    ''' contrôle du MD5 des données d'origine.
    ''' </summary>
    ''' <param name="p_Actualiser_Consultation">Actualiser la date de dernière consultation du document.</param>
    Private Function Extract_PJ(ByVal p_id_doc As Integer,
                                ByVal p_Fichier As String,
                                ByVal p_Actualiser_Consultation As Boolean) As Boolean
        Dim oDsBody As New dsDocBody0

        ' The body lives in the document database. The CRM connection is restored on both the
        ' failure and the success path.
        oDataBase.UseBaseDoc()
        If Not _oData.Fill_Detail_Doc_Body(oDsBody, p_id_doc) Then
            _ErrorMsg = _oData.ErrorMsg
            oDataBase.UseBaseCRM()
            Return False
        End If
        oDataBase.UseBaseCRM()

        ' No body row for this id is reported with the same "file not found" message used
        ' elsewhere.
        If oDsBody.crmd_doc_body.Rows.Count = 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_introuvable_fichier")
            Return False
        End If

        ' Only the first body row is used.
        Dim odrw_Body As dsDocBody0.crmd_doc_bodyRow = oDsBody.crmd_doc_body(0)
        Dim oDoc As New claDocument(My.Computer.FileSystem.GetName(p_Fichier), oDataBase.TailleMaxDoc_Mo)

        Try
            oDoc.ChargerDonnees(odrw_Body.data_bin, True)
            If Not oDoc.DecompresserZIP Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_pb") + eLibConst.MSG_SEPARATEUR_SAUT_LIGNE + oDoc.Message_Erreur
                Return False
            End If
            ' Compares the unzipped data with crc_ori saved by Add_PJ, so corrupted data is never
            ' written to disk.
            If oDoc.GetChaineMD5 <> odrw_Body.crc_ori Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_pb") + eLibConst.MSG_SEPARATEUR_SAUT_LIGNE + Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_erreurMD5")
                Return False
            End If
            ' WriteAllBytes overwrites any existing file at this path.
            File.WriteAllBytes(p_Fichier, oDoc.Donnees)
        Catch ex As Exception
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Messages", "doc_decompress_pb") + " : " + ex.Message
            Return False
        End Try

        If p_Actualiser_Consultation Then
            Call _oData.Actualiser_Date_Consultation_Doc(p_id_doc, DateTimeTools.NowInMinutes)
        End If

        Return True
    End Function

#End Region

#Region "Auto_Epurer PJ"

    '/// <summary>
    '/// Selection des pièces jointes anciennes puis suppression
    '/// </summary>
    '/// <param name="p_Taille_Base_Ko"></param>
    '/// <returns></returns>
    Public Function AutoEpuration_PJ(ByVal p_Taille_Base_Ko As Long) As Boolean
        ' Deletes documents in the order the data layer lists them until the estimated base size
        ' drops below the configured capacity.
        Dim ds_Count As New DataSet

        _ErrorMsg = ""

        ' Both values are in Ko: the base size given by the caller and CapaciteMax_Mo × 1024.
        Dim nTailleTotale As Double = p_Taille_Base_Ko
        Dim nCapaciteMaxi_Ko As Double = oDataBase.CapaciteMax_Mo * 1024

        '--- Calculer au plus juste le nombre de document à purger
        oDataBase.UseBaseCRM()
        If Not _oData.Fill_Liste_Id_Body_Taille(ds_Count) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If

        For Each drw_Doc As DataRow In ds_Count.Tables(0).Rows

            ' D'abord on supprime dans BODY 
            oDataBase.UseBaseDoc()
            ' The body is deleted first, on the document database. Only the header cleanup's
            ' result decides whether the purge stops.
            _oData.Delete_Doc_Body(CInt(drw_Doc("id_doc")))
            oDataBase.UseBaseCRM()

            ' Puis on nettoie HEADER
            If Not _oData.Epurer_Doc_Header(CInt(drw_Doc("id_doc"))) Then
                _ErrorMsg = _oData.ErrorMsg
                Return False
            End If

            ' taille_zip is in bytes, so it is divided by 1024 to get Ko. Example: base 120000 Ko,
            ' capacity 100 Mo = 102400 Ko, documents of 10240 Ko each: 109760 after the first,
            ' 99520 after the second, so the loop stops. The check runs after each deletion, so at
            ' least one listed document is removed.
            nTailleTotale = nTailleTotale - drw_Doc("taille_zip") / 1024
            If nTailleTotale < nCapaciteMaxi_Ko Then
                Exit For
            End If

        Next

        Return True
    End Function

#End Region

#Region "Filtrer_Table"
    ''' <summary>
    ''' Filtrer les document selon la table cliente
    ''' </summary>
    ''' <param name="p_id_table"></param>
    ''' <param name="p_row"></param>
    ''' <param name="p_niveau"></param>
    ''' <returns></returns>
    Public Function Filtrer_Synchro_par_Table(ByVal p_id_table As Integer,
                                              ByVal p_row As dsDocHeader2.crmd_doc_headerRow,
                                              ByVal p_niveau As Int16) As Boolean


        ' The creator always sees the document, whatever the filter level.
        If p_row.id_user_creation = _Id_user Then
            Return True
        End If
        ' Below the AFfaffecteCOMMERCIAUX level, users who are not the creator are refused before
        ' any other rule is checked.
        If p_niveau < eNiveauFiltre.AFfaffecteCOMMERCIAUX Then
            Return False
        End If

        If p_row.id_user_table = _Id_user Then
            Return True
        End If
        ' Salesperson matching is skipped when the user has no salesperson id (0 or less), so a 0
        ' never matches empty salesperson columns.
        If _oBag.UserInfo.Id_Commercial > 0 Then
            If p_row.id_commercial = _oBag.UserInfo.Id_Commercial Then
                Return True
            ElseIf p_row.id_commercial_2 = _oBag.UserInfo.Id_Commercial Then
                Return True
            ElseIf p_row.id_commercial_3 = _oBag.UserInfo.Id_Commercial Then
                Return True
            End If
        End If
        ' A document marked as favourite passes when none of the ownership rules matched.
        If p_row.favori Then
            Return True
        End If

        Return False
    End Function

#End Region

End Class
