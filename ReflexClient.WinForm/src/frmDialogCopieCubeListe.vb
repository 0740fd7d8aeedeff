' Imports and exports saved model documents (cubes, or lists of a cube type or of a CRM page)
' between the user's database documents and files on disk. Formulaire_Configurer must run before
' the dialog is shown: it picks the document domain, file extension, minimum file version and
' candidate folders, and builds the claAppXmldoc used for all database access. The two list boxes
' move model names back and forth, and each name is the key into dt_ListeImport or dt_ListeModeles
' for its file name or database id. OK runs Action_Importer or Action_Exporter, which loop over
' the chosen names through the Document_* methods, and these share _ds_DetailDoc and row_DetailDoc
' as the current document. OnClosing turns the OK flag into the dialog result.
Imports System.IO
Imports System.Xml
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports System.ComponentModel
Imports CalreVo.Kernel

Public Class frmDialogCopieCubeListe

#Region "déclarations"
    ''' <summary>
    ''' Set only by Formulaire_Configurer; passed on to claAppXmldoc and to each confirmation
    ''' dialog.
    ''' </summary>
    Private _oBag As claBag '--Bag standard de ce composant
    Private _oLocal As ClaLocalisation

    ''' <summary>
    ''' Built in Formulaire_Configurer for the chosen domain and sub-domain; all reads and writes of
    ''' database documents go through it.
    ''' </summary>
    Private _oAppXmldoc As claAppXmldoc
    Private _oConvXML As ConvXmldocRoot
    ''' <summary>
    ''' Working dataset holding one document at a time; it is refilled or reset by each
    ''' Document_Lire_Base_par_* call.
    ''' </summary>
    Private _ds_DetailDoc As dsXmldoc0
    ''' <summary>
    ''' Current document row, set by Document_Lire_Base_par_id or Document_Lire_Base_par_nom;
    ''' Document_Importer_Fichier, Document_Exporter_Fichier and Document_Sauvegarder_Base read or
    ''' write it, so one of the Lire calls must come first.
    ''' </summary>
    Private row_DetailDoc As dsXmldoc0.crmd_xmldocRow

    ''' <summary>
    ''' The page value cast to eSchemaTable through its integer value; only
    ''' f_Set_Extension_Fichier_CRM reads it.
    ''' </summary>
    Private _Contexte_Page As eSchemaTable
    ''' <summary>
    ''' Set only by f_Set_Extension_Fichier_CRM, so it stays none in the two cube modes;
    ''' f_Lire_Path_Local_Liste uses its enum name as the local folder name for CRM lists.
    ''' </summary>
    Private _Contexte_Table_CRM As eSchemaTable = eSchemaTable.none
    Private _Contexte_TypeCube As eTypeCube
    Private _Contexte_Cube As Boolean = False
    Private _Contexte_Import As Boolean = False
    Private _Path_Fichier_Local As String = ""
    Private _Path_Fichier_Echange As String = ""
    Private _Path_Fichier_Standard As String = ""
    Private _Extension_Fichier As String = ""
    ''' <summary>
    ''' Imported files whose version is below this are refused: 3 for cubes, 1 for both kinds of
    ''' list.
    ''' </summary>
    Private _Version_Fichier_Minimale As Integer
    Private _Titre_Fenetre As String = ""
    ''' <summary>
    ''' Stays False while Formulaire_Configurer runs, so the CheckedChanged raised by
    ''' rad_Echange.Checked = True there does not refill the list; Configurer fills it itself right
    ''' after.
    ''' </summary>
    Private _Formulaire_charge As Boolean = False
    Private dt_ListeModeles As DataTable '--Liste des modèles à exporter
    Private dt_ListeImport As DataTable '--Liste des modèles importés
    ''' <summary>
    ''' Set only at the end of btn_OK_Click; OnClosing reads it to choose the dialog result.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False


    Private Const _ctSection_Document As String = "DOCUMENT"
    Private Const _ctSousRepertoireSauvegardeListe As String = "\Listes"
    Private Const _ctSousRepertoireSauvegardeCube As String = "\Cubes"

#End Region

#Region "Controls & Events"
    ''' <summary>
    ''' Must be set before Formulaire_Configurer, which copies it into Me.Text.
    ''' </summary>
    Public Property Titre_Fenetre() As String
        Get
            Return _Titre_Fenetre
        End Get
        Set(ByVal Value As String)
            Me._Titre_Fenetre = Value
        End Set
    End Property

    ''' <summary>
    ''' Optional; when Nothing, an imported file that passes the version check is stored without
    ''' conversion.
    ''' </summary>
    Public Property ConvXml() As ConvXmldocRoot
        Get
            Return _oConvXML
        End Get
        Set(ByVal Value As ConvXmldocRoot)
            Me._oConvXML = Value
        End Set
    End Property

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Prépare le formulaire avant ShowDialog : import (p_Import) des fichiers de modèles dans la
    ''' base, ou export des modèles de l'utilisateur vers un dossier d'échange. Les modèles sont des
    ''' cubes (p_Cube) ou des listes du type de cube donné, des listes CRM de la page quand le type
    ''' est 0.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Page As ePage, ByVal p_TypeCube As eTypeCube,
                                          ByVal p_Cube As Boolean, ByVal p_Import As Boolean) As Boolean
        ' Domain and sub-domain select which database documents claAppXmldoc lists and looks up.
        Dim l_Domaine As eDomaineDoc
        Dim l_Sous_Domaine As Byte

        _oBag = p_oBag
        _oLocal = g_Local
        _Contexte_Page = CType(CInt(p_Page), eSchemaTable)
        _Contexte_TypeCube = p_TypeCube
        _Contexte_Cube = p_Cube
        _Contexte_Import = p_Import

        ' Three modes, e.g. p_Cube True gives domain Cubes with the cube type as sub-domain and
        ' ".cube" plus the type's enum name as extension; a type of 0 gives CRM lists keyed by
        ' page; anything else gives cube lists.
        If _Contexte_Cube Then
            l_Domaine = eDomaineDoc.Cubes : l_Sous_Domaine = CByte(_Contexte_TypeCube)
            _Version_Fichier_Minimale = 3
            f_Set_Extension_Fichier_CUBE()
            f_Lire_Path_Local_Cube()
        ElseIf _Contexte_TypeCube = 0 Then
            l_Domaine = eDomaineDoc.Listes_CRM : l_Sous_Domaine = CByte(p_Page)
            _Version_Fichier_Minimale = 1
            ' The extension must be set first because it fills _Contexte_Table_CRM, which
            ' f_Lire_Path_Local_Liste uses to name the local folder.
            f_Set_Extension_Fichier_CRM()
            f_Lire_Path_Local_Liste()
        Else
            l_Domaine = eDomaineDoc.Listes_Cubes : l_Sous_Domaine = CByte(_Contexte_TypeCube)
            _Version_Fichier_Minimale = 1
            f_Set_Extension_Fichier_CUBE()
            f_Lire_Path_Local_Liste()
        End If
        ' The bundled models folder is StartupPath\Modeles\Cubes or \Listes plus the extension
        ' without its dot, e.g. ".listecontact" gives Modeles\Listes\listecontact; it is cleared
        ' when missing, which disables rad_Standard.
        _Path_Fichier_Standard = Path.Combine(Application.StartupPath, "Modeles", If(_Contexte_Cube, "Cubes", "Listes"), _Extension_Fichier.TrimStart("."c))
        If Not Directory.Exists(_Path_Fichier_Standard) Then _Path_Fichier_Standard = ""
        ' The exchange folder comes from the user's settings, with My Documents as fallback when
        ' none is saved.
        _Path_Fichier_Echange = g_AppLayer.UserBaseSettings.Pref_Echange_Dossier
        If String.IsNullOrEmpty(_Path_Fichier_Echange) Then _Path_Fichier_Echange = My.Computer.FileSystem.SpecialDirectories.MyDocuments

        _oAppXmldoc = New claAppXmldoc(_oBag, l_Domaine, l_Sous_Domaine)
        _ds_DetailDoc = New dsXmldoc0
        ' The import table is created once here; the export table is rebuilt inside
        ' Formulaire_Remplir_Liste_Choix_Export.
        dt_ListeImport = Formulaire_creer_table_modeles()

        Me.Text = _Titre_Fenetre
        pan_Importer.Visible = _Contexte_Import
        pan_Exporter.Visible = Not _Contexte_Import
        Pan_MessageAttente.Visible = False
        Formulaire_Charger_Images()

        ' Import starts on the exchange folder; the standard and local choices are enabled only
        ' when their folder was found above.
        If _Contexte_Import Then
            rad_Standard.Enabled = _Path_Fichier_Standard <> ""
            rad_Local.Enabled = _Path_Fichier_Local <> ""
            rad_Echange.Checked = True
            Formulaire_Remplir_Liste_Choix_Import()
        Else
            Formulaire_Remplir_Liste_Choix_Export()
        End If

        _Formulaire_charge = True
        Return True
    End Function

    ''' <summary>
    ''' Escape closes the form without setting the OK flag, so OnClosing reports Abort.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        '--une touche est appuyée
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' OK is returned only after btn_OK_Click has run an import or export; Escape, Annuler and
    ''' closing the window all give Abort.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        If _Btn_OK_clic Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub

    ''' <summary>
    ''' Maps the page to the CRM table used for the local folder name and to the file extension; the
    ''' event pages map to other tables, e.g. evtRdv_base gives evt_base with ".listerdv", and an
    ''' unknown page gives none with ".listegeneral".
    ''' </summary>
    Private Sub f_Set_Extension_Fichier_CRM()
        Select Case _Contexte_Page
            Case eSchemaTable.glbSociete_base  '--Sociétés
                _Contexte_Table_CRM = eSchemaTable.glbSociete_base
                _Extension_Fichier = ".listesociete"
            Case eSchemaTable.glbPersonne_base '--Contacts
                _Contexte_Table_CRM = eSchemaTable.glbPersonne_base
                _Extension_Fichier = ".listecontact"
            Case eSchemaTable.crmGroupePers_base  '--Groupe
                _Contexte_Table_CRM = eSchemaTable.crmGroupePers_base
                _Extension_Fichier = ".listegroupe"
            Case eSchemaTable.opp_info '--Opportunités
                _Contexte_Table_CRM = eSchemaTable.opp_info
                _Extension_Fichier = ".listeopport_info"
            Case eSchemaTable.evtRdv_base '--RDV
                _Contexte_Table_CRM = eSchemaTable.evt_base
                _Extension_Fichier = ".listerdv"
            Case eSchemaTable.evtTache_base '--Tâches
                _Contexte_Table_CRM = eSchemaTable.evt_tache
                _Extension_Fichier = ".listetache"
            Case eSchemaTable.evtIndispo_base  '--Indisponibilités
                _Contexte_Table_CRM = eSchemaTable.evt_indispo
                _Extension_Fichier = ".listeabsence"
            Case eSchemaTable.evtMail_base  '--Annonces
                _Contexte_Table_CRM = eSchemaTable.evt_mail
                _Extension_Fichier = ".listeannonce"
            Case eSchemaTable.crmNote_base  '--Notes
                _Contexte_Table_CRM = eSchemaTable.crm_note
                _Extension_Fichier = ".listenote"
            Case Else  '--Cas par défaut
                _Contexte_Table_CRM = eSchemaTable.none
                _Extension_Fichier = ".listegeneral"
        End Select
    End Sub
    ''' <summary>
    ''' The extension is the prefix followed by the enum member name of the cube type; a value with
    ''' no name in eTypeCube leaves only the prefix, since GetName returns Nothing there.
    ''' </summary>
    Private Sub f_Set_Extension_Fichier_CUBE()
        If _Contexte_Cube Then 'cube
            _Extension_Fichier = ".cube" & [Enum].GetName(GetType(eTypeCube), _Contexte_TypeCube)
        Else
            _Extension_Fichier = ".liste" & [Enum].GetName(GetType(eTypeCube), _Contexte_TypeCube)
        End If
    End Sub

    ''' <summary>
    ''' Each activation writes the current exchange folder back into the visible path box, then puts
    ''' focus on the list of choices.
    ''' </summary>
    Private Sub frmDialogCopieCubeListe_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If _Contexte_Import Then
            txt_Chemin_Importer.BoxText = _Path_Fichier_Echange
        Else
            txt_Chemin_Exporter.BoxText = _Path_Fichier_Echange
        End If
        lis_choix.Focus()
    End Sub

    Private Sub Formulaire_Charger_Images()

        '--Répertoires récents
        txt_Chemin_Importer.LbtnImage = iml_boutons.Images(1)
        txt_Chemin_Importer.RbtnImage = iml_boutons.Images(0)
        '--Répertoire favori
        txt_Chemin_Exporter.RbtnImage = iml_boutons.Images(0)

    End Sub

    ''' <summary>
    ''' Builds MyDocuments\&lt;localized folder&gt;\ReflexClient\&lt;base name&gt;, with "_" and the
    ''' environment id appended only when that id is above 1 (e.g. 3 gives "&lt;base&gt;_3"), then
    ''' \Cubes\&lt;type name&gt;.
    ''' </summary>
    Private Sub f_Lire_Path_Local_Cube()
        Dim _path As String
        Dim _x As String
        _Path_Fichier_Local = ""
        _x = _Contexte_TypeCube.ToString()
        Try
            _path = My.Computer.FileSystem.SpecialDirectories.MyDocuments _
                    & "\" & g_Local.GetText(Asy.IdRes, "_#0616", "Mes Programmes")
            _path &= "\ReflexClient\" & g_AppLayer.Nom_BaseClient
            If g_WinUser.Id_Env > 1 Then
                _path &= "_" & g_WinUser.Id_Env
            End If
            _path &= "\Cubes\" & _x

            ' A missing folder or any exception leaves _Path_Fichier_Local empty, which disables
            ' rad_Local in import mode.
            If My.Computer.FileSystem.DirectoryExists(_path) Then
            Else
                Return
            End If
        Catch
            Return
        End Try
        _Path_Fichier_Local = _path
    End Sub
    ''' <summary>
    ''' Rebuilds the import choices from the folder of the checked radio button, clearing both lists
    ''' and dt_ListeImport first so no stale name survives a folder change.
    ''' </summary>
    Private Sub Formulaire_Remplir_Liste_Choix_Import()
        Dim _fichier As String
        Dim infos As System.IO.FileInfo
        Dim _Path_Repertoire_Import As String
        Dim row As DataRow

        lis_choix.Items.Clear()
        lis_selectionnes.Items.Clear()
        dt_ListeImport.Clear()

        If rad_Standard.Checked Then
            _Path_Repertoire_Import = _Path_Fichier_Standard
            ' The path box can be edited only for the exchange folder; the standard and local
            ' folders are fixed.
            txt_Chemin_Importer.Enabled = False
        Else
            If rad_Local.Checked Then
                _Path_Repertoire_Import = _Path_Fichier_Local
                txt_Chemin_Importer.Enabled = False
            Else
                _Path_Repertoire_Import = _Path_Fichier_Echange
                txt_Chemin_Importer.Enabled = True
            End If
        End If
        ' An empty folder path, e.g. no local folder, leaves the list empty.
        If _Path_Repertoire_Import.Length > 0 Then
            ' Dir with a pattern starts a search and Dir() with no argument returns the next match
            ' of that same search, so no other Dir call may run inside this loop.
            _fichier = Dir(_Path_Repertoire_Import & "\*" & _Extension_Fichier)
            While _fichier <> ""
                infos = New FileInfo(_Path_Repertoire_Import & "\" & _fichier)
                ' Files whose name starts with "Defaut" are never offered for import.
                If Not infos.Name.StartsWith("Defaut") Then
                    row = dt_ListeImport.NewRow()
                    ' The model name is the file name up to its first dot, e.g.
                    ' "Ventes.old.listecontact" gives "Ventes"; the id stays 0 because the file is
                    ' not yet linked to a database document.
                    row("nom") = infos.Name.Substring(0, infos.Name.IndexOf("."))
                    row("fichier") = infos.Name
                    row("id") = 0
                    ' nom is the primary key, so a second file with the same name is skipped (the
                    ' first one found wins) instead of Rows.Add raising a constraint error.
                    If Not dt_ListeImport.Rows.Contains(row("nom")) Then
                        dt_ListeImport.Rows.Add(row)
                        lis_choix.Items.Add(row("nom"))
                    End If
                End If
                _fichier = Dir()
            End While
        End If
        lis_choix.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Same layout as f_Lire_Path_Local_Cube, but under \Listes and named after the CRM table for
    ''' CRM lists or the cube type otherwise.
    ''' </summary>
    Private Sub f_Lire_Path_Local_Liste()
        Dim _path As String
        Dim _x As String
        _Path_Fichier_Local = ""
        If _Contexte_TypeCube = 0 Then  '--c'est CRM
            _x = [Enum].GetName(GetType(eSchemaTable), _Contexte_Table_CRM)
        Else
            _x = [Enum].GetName(GetType(eTypeCube), _Contexte_TypeCube)
        End If
        Try
            _path = My.Computer.FileSystem.SpecialDirectories.MyDocuments _
                    & "\" & g_Local.GetText(Asy.IdRes, "_#0616", "Mes Programmes")
            _path &= "\ReflexClient\" & g_AppLayer.Nom_BaseClient
            If g_WinUser.Id_Env > 1 Then
                _path &= "_" & g_WinUser.Id_Env
            End If
            _path &= "\Listes\" & _x

            If My.Computer.FileSystem.DirectoryExists(_path) Then
            Else
                Return
            End If
        Catch
            Return
        End Try
        _Path_Fichier_Local = _path
    End Sub

    ''' <summary>
    ''' The table is keyed on nom because the list boxes hold only names, and Action_Importer and
    ''' Action_Exporter find a row back with Rows.Find on that text; with DataTable's default
    ''' case-insensitive comparison, names that differ only by case count as the same key.
    ''' </summary>
    Private Function Formulaire_creer_table_modeles() As DataTable
        '--retourne la description de la table
        Dim obj As New DataTable

        '--ajout des 3 colonnes
        obj.Columns.Add("nom", Type.GetType("System.String"))
        obj.Columns.Add("fichier", Type.GetType("System.String"))
        obj.Columns.Add("id", Type.GetType("System.Int32"))
        obj.PrimaryKey = New DataColumn() {obj.Columns(0)}

        Return obj
    End Function
    ''' <summary>
    ''' Lists the user's database documents of the configured domain; each row keeps the database id
    ''' so the export can reload the document later.
    ''' </summary>
    Private Sub Formulaire_Remplir_Liste_Choix_Export()
        Dim row As DataRow
        Dim _ds_ListeDoc As dsListeDoc
        dt_ListeModeles = Formulaire_creer_table_modeles()
        _ds_ListeDoc = _oAppXmldoc.Fill_Liste_Documents_User

        For Each _L_Row As dsListeDoc.dtDocRow In _ds_ListeDoc.dtDoc.Rows
            row = dt_ListeModeles.NewRow()
            row("nom") = _L_Row.libelle_doc
            row("fichier") = ""
            row("id") = _L_Row.id_doc
            ' Documents sharing a label collapse into one entry, keeping the first returned.
            If Not dt_ListeModeles.Rows.Contains(row("nom")) Then
                dt_ListeModeles.Rows.Add(row)
            End If
        Next


        '--Copie de la base dans la liste de choix
        lis_choix.Items.Clear()
        lis_selectionnes.Items.Clear()
        ' Select with an empty filter and "nom" as sort order fills the list alphabetically.
        For Each row In dt_ListeModeles.Select("", "nom")
            lis_choix.Items.Add(row("nom"))
        Next
        lis_choix.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' For each selected name, finds its file, asks before replacing a database document of the
    ''' same name, loads the file and saves it as a user document, then reports how many were saved.
    ''' </summary>
    Private Sub Action_Importer()
        Dim _Nom_Modele As String
        ' Upper bound Count - 1 gives an array of exactly Count items; btn_OK_Click ensures Count
        ' is at least 1. The copy lets the loop run on a fixed snapshot of the selection.
        Dim sTab_CodeCopies(lis_selectionnes.Items.Count - 1) As Object   '--Tableau de travail pour la copie de la liste de sélection
        Dim ItemScan As Object
        Dim row As DataRow
        Dim _txt_Path_Doc, _txt_Path_Repertoire As String
        Dim _form As frmDialogConfirmer
        Dim _msg As String
        Dim result As DialogResult = DialogResult.No
        Dim _nbModelesImport As Integer = 0

        Pan_MessageAttente.Visible = True

        '--Sélection du répertoire
        If rad_Standard.Checked Then
            _txt_Path_Repertoire = _Path_Fichier_Standard
        Else
            If rad_Local.Checked Then
                _txt_Path_Repertoire = _Path_Fichier_Local
            Else
                _txt_Path_Repertoire = _Path_Fichier_Echange
            End If
        End If

        '--Copie de la liste de sélection dans un tableau de travail
        lis_selectionnes.Items.CopyTo(sTab_CodeCopies, 0)

        For Each ItemScan In sTab_CodeCopies

            '--correspondance code <-> nom de colonne
            row = dt_ListeImport.Rows.Find(ItemScan.ToString)
            If row Is Nothing Then
                Continue For
            End If

            _txt_Path_Doc = _txt_Path_Repertoire & "\" & row("fichier")
            _Nom_Modele = row("nom")
            ' The name is cut to the lib_xmldoc column length, e.g. a 60-character name with a
            ' limit of 50 keeps its first 50 characters; the cut name is used both for the lookup
            ' and for the save.
            If _Nom_Modele.Length > _ds_DetailDoc.crmd_xmldoc.lib_xmldocColumn.MaxLength Then
                _Nom_Modele = _Nom_Modele.Substring(0, _ds_DetailDoc.crmd_xmldoc.lib_xmldocColumn.MaxLength)
            End If

            ' This call also loads row_DetailDoc, either with the existing document or with a new
            ' one, and returns True only when a document with that name exists.
            If Document_Lire_Base_par_nom(_Nom_Modele) Then
                ' result carries over between items: once the dialog returns Ignore, later
                ' existing models are replaced without asking; No skips this model, Cancel stops
                ' the loop, and any other answer replaces it.
                If result <> DialogResult.Ignore Then
                    ' The wait panel is hidden while the confirmation dialog is up and shown again
                    ' afterwards.
                    Pan_MessageAttente.Visible = False
                    _form = New frmDialogConfirmer
                    _msg = _oLocal.GetText(Asy.IdRes, "_#0741", "Le modèle '%1' existe déjà.%/Voulez-vous le remplacer ?", {System.IO.Path.GetFileNameWithoutExtension(_Nom_Modele)})
                    _form.Formulaire_Configurer(_oBag, _oLocal.GetText(Asy.IdRes, "_#1043", "Confirmer le remplacement du modèle"), _msg)
                    result = _form.ShowDialog
                    _form.Dispose()
                    Pan_MessageAttente.Visible = True
                    If result = DialogResult.No Then
                        Continue For
                    Else
                        If result = DialogResult.Cancel Then
                            Exit For
                        End If
                    End If
                End If
            End If

            ' The file's content and version go into row_DetailDoc, then the row is inserted or
            ' updated; a model counts only when both steps succeed.
            If Document_Importer_Fichier(_txt_Path_Doc) Then
                If Document_Sauvegarder_Base(_Nom_Modele) Then
                    _nbModelesImport += 1
                End If
            End If
        Next

        Pan_MessageAttente.Visible = False
        ' The exchange folder is saved to the user's settings only when the import read from it.
        If rad_Echange.Checked Then g_AppLayer.UserBaseSettings.Save_EchangeDossier(_Path_Fichier_Echange)

        If _nbModelesImport = 0 Then
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#0742", "Aucun modèle n'a été importé."), MsgBoxStyle.Exclamation, Me.Text)
        Else
            If _nbModelesImport = 1 Then
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0743", "1 modèle a été importé."), MsgBoxStyle.Information, Me.Text)
            Else
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0744", "%1 modèles ont été importés.", {_nbModelesImport}), MsgBoxStyle.Information, Me.Text)
            End If
        End If

    End Sub
    ''' <summary>
    ''' For each selected name, reloads the document by id and writes it to the exchange folder,
    ''' asking before overwriting an existing file, then reports how many were written.
    ''' </summary>
    Private Sub Action_Exporter()

        Dim sTab_CodeCopies(lis_selectionnes.Items.Count - 1) As Object   '--Tableau de travail pour la copie de la liste de sélection
        Dim ItemScan As Object
        Dim row As DataRow
        Dim _id_cible As Integer
        Dim _txt_Path_Doc As String
        Dim _form As frmDialogConfirmer
        Dim _msg As String
        Dim result As DialogResult = DialogResult.No
        Dim _nbModelesExport As Integer = 0

        Pan_MessageAttente.Visible = True

        '--Copie de la liste de sélection dans un tableau de travail
        lis_selectionnes.Items.CopyTo(sTab_CodeCopies, 0)

        For Each ItemScan In sTab_CodeCopies

            '--correspondance nom <-> id
            row = dt_ListeModeles.Rows.Find(ItemScan.ToString)
            If row Is Nothing Then
                Continue For
            End If

            _id_cible = row("id")
            ' The target file is the model name plus the configured extension in the exchange
            ' folder, e.g. "Ventes" with ".listecontact" gives Ventes.listecontact.
            _txt_Path_Doc = Path.Combine(_Path_Fichier_Echange, CStr(row("nom") & _Extension_Fichier))   '--Chemin du fichier

            If My.Computer.FileSystem.FileExists(_txt_Path_Doc) Then
                ' Same prompt handling as in Action_Importer: Ignore stops further prompts, No
                ' skips, Cancel ends the loop.
                If result <> DialogResult.Ignore Then
                    Pan_MessageAttente.Visible = False
                    _form = New frmDialogConfirmer
                    _msg = _oLocal.GetText(Asy.IdRes, "_#0741", "Le modèle '%1' existe déjà.%/Voulez-vous le remplacer ?", {System.IO.Path.GetFileNameWithoutExtension(_txt_Path_Doc)})
                    _form.Formulaire_Configurer(_oBag, _oLocal.GetText(Asy.IdRes, "_#1043", "Confirmer le remplacement du modèle"), _msg)
                    result = _form.ShowDialog
                    _form.Dispose()
                    Pan_MessageAttente.Visible = True
                    If result = DialogResult.No Then
                        Continue For
                    Else
                        If result = DialogResult.Cancel Then
                            Exit For
                        End If
                    End If
                End If
            End If

            ' Loading by id sets row_DetailDoc, whose serial is then written; a failed load skips
            ' the file without counting it.
            If Document_Lire_Base_par_id(_id_cible) Then
                If Document_Exporter_Fichier(_txt_Path_Doc) Then
                    _nbModelesExport += 1
                End If
            End If
        Next

        Pan_MessageAttente.Visible = False
        ' The export always records the exchange folder in the user's settings, whatever the
        ' count.
        g_AppLayer.UserBaseSettings.Save_EchangeDossier(_Path_Fichier_Echange)

        If _nbModelesExport = 0 Then
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#0745", "Aucun modèle n'a été exporté."), MsgBoxStyle.Exclamation, Me.Text)
        Else
            If _nbModelesExport = 1 Then
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0746", "1 modèle a été exporté."), MsgBoxStyle.Information, Me.Text)
            Else
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0747", "%1 modèles ont été exportés.", {_nbModelesExport}), MsgBoxStyle.Information, Me.Text)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Needs row_DetailDoc already set by Document_Lire_Base_par_nom, since the file's content and
    ''' version are written into it. Returns False after a message when the file cannot be read, has
    ''' no valid version, is too old, or fails conversion.
    ''' </summary>
    Public Function Document_Importer_Fichier(ByVal p_Path_Fichier_Doc As String) As Boolean
        Dim _sr As StreamReader
        Dim _serial As String
        Dim _version As Integer

        '--Lecture de la graine de l'objet
        Try
            ' The inner Finally closes the reader even when reading fails; the outer Catch covers
            ' both opening and reading.
            _sr = New StreamReader(p_Path_Fichier_Doc)
            Try
                _serial = _sr.ReadToEnd()
            Finally
                _sr.Close()
            End Try
        Catch ex As Exception
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf & ex.Message, MsgBoxStyle.Critical, "")
            Return False
        End Try

        '--Renvoie la version de la graine. Si la version n'est pas à jour, la graine sera convertie.
        _version = Document_Extraire_Version(_serial)

        ' Document_Extraire_Version has already shown its message when it returns -1, so this
        ' branch returns without another one. For a cube, where the minimum is 3, a file of
        ' version 2 is refused and version 3 goes on to conversion.
        If _version <= 0 Then
            '--il y a eu une erreur dans l'extraction de la version.
            Return False

        ElseIf _version < _Version_Fichier_Minimale Then
            '--c'est un fichier trop ancien pour être rechargé !
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf &
                   p_Path_Fichier_Doc & vbCrLf &
                   _oLocal.GetText(Asy.IdRes, "_#1431", "La version du fichier (%1) est trop ancienne.", {_version}),
                   MsgBoxStyle.Critical, "")
            Return False

        ElseIf _oConvXML IsNot Nothing Then
            '----conversion d'une ancienne version de la graine à la version en cours.
            If Not _oConvXML.Convertir(_serial, _version) Then
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf &
                              p_Path_Fichier_Doc & vbCrLf &
                              _oConvXML.ErrorMsg, MsgBoxStyle.Critical, "")
                Return False
            End If
        End If

        '--mission accomplie
        row_DetailDoc.version = _version
        row_DetailDoc.serial = _serial
        Return True

    End Function
    ''' <summary>
    ''' Returns the version read from the serialized document, or -1 after showing a message when
    ''' the text is not XML or no usable version is found.
    ''' </summary>
    Public Function Document_Extraire_Version(ByVal p_Serial As String) As Integer
        Dim _version As Integer = -1
        Dim _xml As XmlDocument
        Dim _node As XmlNode
        Dim _attribute As XmlAttribute

        _xml = New XmlDocument()
        Try
            _xml.LoadXml(p_Serial)
        Catch ex As Exception
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf & ex.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try

        '--Récupération de la valeur <version>6</version>
        _node = _xml.SelectSingleNode("//Version")
        If _node Is Nothing Then
            '-- Récupération de la valeur <item key="version" value="2" type="integer"/>
            _node = _xml.SelectSingleNode("//item[@key = " & Chr(34) & "version" & Chr(34) & "]")
            If _node Is Nothing Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf & "Node 'Version' Not Found", MsgBoxStyle.Critical, "")
                Return -1
            End If

            _attribute = _node.Attributes.Item("value")
            If _attribute Is Nothing Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf & "Attribute 'Value' of node 'Item' Not Found", MsgBoxStyle.Critical, "")
                Return -1
            End If

            If Not Integer.TryParse(_attribute.Value, _version) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf & "Node 'Version' Is Not Numeric", MsgBoxStyle.Critical, "")
                Return -1
            End If
        Else
            If Not Integer.TryParse(_node.InnerText, _version) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1430", "Echec à l'ouverture du fichier : ") & vbCrLf & "Node 'Version' Is Not Numeric", MsgBoxStyle.Critical, "")
                Return -1
            End If
        End If

        Return _version

    End Function
    ''' <summary>
    ''' Writes the serial of row_DetailDoc to the given path; StreamWriter replaces an existing file
    ''' rather than appending, and writes UTF-8 by default.
    ''' </summary>
    Public Function Document_Exporter_Fichier(ByVal p_Path_Fichier_Doc As String) As Boolean
        Dim _sw As StreamWriter

        Try
            _sw = New StreamWriter(p_Path_Fichier_Doc)
            Try
                _sw.Write(row_DetailDoc.serial)
            Finally
                _sw.Close()
            End Try
        Catch ex As Exception
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0648", "Echec à l'écriture du fichier : ") & vbCrLf & ex.Message, MsgBoxStyle.Critical, "")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Fills _ds_DetailDoc with the document of that id and points row_DetailDoc at its first row;
    ''' on failure row_DetailDoc keeps its previous value.
    ''' </summary>
    Public Function Document_Lire_Base_par_id(ByVal p_id As Integer) As Boolean

        If Not _oAppXmldoc.Fill_Detail_Document(_ds_DetailDoc, p_id) Then
            MsgBox("Internal error : " & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical, "")
            Return False
        End If
        row_DetailDoc = _ds_DetailDoc.crmd_xmldoc(0)
        Return True
    End Function


    ''' <summary>
    ''' Returns True only when a document with this label exists, and row_DetailDoc is then that
    ''' document. When none is found, or the lookup fails, a new document row from
    ''' New_Detail_Document becomes current and False is returned, so the import creates instead of
    ''' replacing.
    ''' </summary>
    Public Function Document_Lire_Base_par_nom(ByVal p_nom_cible As String) As Boolean
        Dim _on_ecrase As Boolean = False

        If Not _oAppXmldoc.Fill_Detail_Document_ByLibelle(_ds_DetailDoc, p_nom_cible) Then
            MsgBox("Internal error : " & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical, "")
            _oAppXmldoc.New_Detail_Document(_ds_DetailDoc)

        Else
            If _ds_DetailDoc.crmd_xmldoc.Rows.Count = 0 Then
                _oAppXmldoc.New_Detail_Document(_ds_DetailDoc)
            Else
                _on_ecrase = True
            End If
        End If
        row_DetailDoc = _ds_DetailDoc.crmd_xmldoc(0)
        Return _on_ecrase
    End Function


    ''' <summary>
    ''' Chooses insert or update from the row's state: a row still in Added state comes from
    ''' New_Detail_Document and is created, any other is updated. AcceptChanges after success resets
    ''' the row states; a failure shows a message and returns False.
    ''' </summary>
    Public Function Document_Sauvegarder_Base(ByVal p_nom_cible As String) As Boolean

        Document_Sauvegarder_Base = False

        '--enregistrement dans le DataSet
        row_DetailDoc.lib_xmldoc = p_nom_cible
        row_DetailDoc.visibilite = 1 '--C'est un document propre à l'utilisateur
        If row_DetailDoc.RowState = DataRowState.Added Then
            If _oAppXmldoc.Add_Detail_Document(_ds_DetailDoc) Then
                _ds_DetailDoc.AcceptChanges()
                Document_Sauvegarder_Base = True
            Else
                Dim _msg1 As String = _oLocal.GetText(Asy.IdRes, "_#2122", "Création d'un document")
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical, "")
            End If
        Else
            If _oAppXmldoc.Update_Detail_Document(_ds_DetailDoc) Then
                _ds_DetailDoc.AcceptChanges()
                Document_Sauvegarder_Base = True
            Else
                Dim _msg2 As String = _oLocal.GetText(Asy.IdRes, "_#2123", "Modification d'un document")
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _oAppXmldoc.ErrorMsg, MsgBoxStyle.Critical, "")
            End If
        End If
    End Function

    ''' <summary>
    ''' CheckedChanged fires for the button losing the check and for the one gaining it; only the
    ''' newly checked one triggers a refill, so a switch refills once.
    ''' </summary>
    Private Sub rad_xxx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Standard.CheckedChanged, rad_Local.CheckedChanged, rad_Echange.CheckedChanged

        If _Formulaire_charge Then
            If CType(sender, RadioButton).Checked Then
                Formulaire_Remplir_Liste_Choix_Import()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the right button of both path boxes; the folder browser opens on the current
    ''' exchange folder. Import refills the choices from the new folder, while export only records
    ''' it.
    ''' </summary>
    Private Sub txt_Chemin_xxx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Chemin_Importer.RightButtonClick, txt_Chemin_Exporter.RightButtonClick
        FolderBrowserDialog1.SelectedPath = _Path_Fichier_Echange
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If _Contexte_Import Then
                txt_Chemin_Importer.BoxText = FolderBrowserDialog1.SelectedPath
                '--import
                _Path_Fichier_Echange = txt_Chemin_Importer.BoxText
                Formulaire_Remplir_Liste_Choix_Import()
            Else
                txt_Chemin_Exporter.BoxText = FolderBrowserDialog1.SelectedPath
                _Path_Fichier_Echange = txt_Chemin_Exporter.BoxText
            End If
            lis_choix.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Selected items are gathered in a collection first and removed afterwards, so
    ''' lis_choix.SelectedItems is not changed while it is being enumerated.
    ''' </summary>
    Private Sub btn_ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ajouter.Click
        '--Déclaration des variables
        Dim lstCodesSelection As New Microsoft.VisualBasic.Collection
        Dim anItem As Object
        Dim OneItem As Object

        '--Boucle parcourant la liste des codes disponibles 
        For Each anItem In lis_choix.SelectedItems
            '--Ajout du code à la liste des codes sélectionnés 
            lis_selectionnes.Items.Add(anItem)
            '--Ajout à la collection des codes à supprimer
            lstCodesSelection.Add(anItem)
        Next
        '--Boucle parcourant la liste des codes à supprimer  
        For Each OneItem In lstCodesSelection
            '--Suppression du code de la liste des codes disponibles 
            lis_choix.Items.Remove(OneItem)
        Next
    End Sub

    ''' <summary>
    ''' Mirror of btn_ajouter_Click in the other direction, with the same two-pass removal.
    ''' </summary>
    Private Sub btn_retirer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Retirer.Click
        '--Déclaration des variables
        Dim lstCodesSelection As New Microsoft.VisualBasic.Collection
        Dim anItem As Object
        Dim OneItem As Object

        '--Boucle parcourant la liste des codes sélectionnés 
        For Each anItem In lis_selectionnes.SelectedItems
            '--Ajout du code à la liste des codes disponibles 
            lis_choix.Items.Add(anItem)
            '--Ajout à la collection des codes à supprimer
            lstCodesSelection.Add(anItem)
        Next
        '--Boucle parcourant la liste des codes à supprimer  
        For Each OneItem In lstCodesSelection
            '--Suppression du code de la liste des codes sélectionnés 
            lis_selectionnes.Items.Remove(OneItem)
        Next
    End Sub

    ''' <summary>
    ''' Adding to the other list does not touch the collection being enumerated, so the source can
    ''' be cleared in one step afterwards.
    ''' </summary>
    Private Sub btn_toutAjouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ToutAjouter.Click
        '--Déclaration de la variable loop
        Dim anItem As Object
        '--Boucle parcourant la liste des codes disponibles 
        For Each anItem In lis_choix.Items
            '--Ajout du code à la liste des codes sélectionnés 
            lis_selectionnes.Items.Add(anItem)

        Next
        '--Suppression de la liste des codes disponibles
        lis_choix.Items.Clear()
    End Sub

    ''' <summary>
    ''' Mirror of btn_toutAjouter_Click in the other direction.
    ''' </summary>
    Private Sub btn_toutRetirer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ToutRetirer.Click
        '--Déclaration de la variable loop
        Dim anItem As Object
        '--Boucle parcourant la liste des codes sélectionnés 
        For Each anItem In lis_selectionnes.Items
            '--Ajout du code à la liste des codes disponibles 
            lis_choix.Items.Add(anItem)
        Next
        '--Suppression de la liste des codes sélectionnés
        lis_selectionnes.Items.Clear()
    End Sub

    ''' <summary>
    ''' Moves only the item at SelectedIndex, which is the lowest selected index when several items
    ''' are selected.
    ''' </summary>
    Private Sub lis_choix_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lis_choix.DoubleClick

        Dim OneItem As Object
        If lis_choix.SelectedIndex <> -1 Then

            OneItem = lis_choix.Items(lis_choix.SelectedIndex)
            '--Ajout du code à la liste des codes sélectionnés 
            lis_selectionnes.Items.Add(OneItem)
            '--Suppression de la liste des codes disponibles
            lis_choix.Items.Remove(OneItem)
        End If

    End Sub

    ''' <summary>
    ''' Mirror of lis_choix_DoubleClick in the other direction.
    ''' </summary>
    Private Sub lis_selectionnes_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lis_selectionnes.DoubleClick

        Dim OneItem As Object
        If lis_selectionnes.SelectedIndex <> -1 Then

            OneItem = lis_selectionnes.Items(lis_selectionnes.SelectedIndex)
            '--Ajout du code à la liste des codes disponibles 
            lis_choix.Items.Add(OneItem)
            '--Suppression de la liste des codes sélectionnés
            lis_selectionnes.Items.Remove(OneItem)

        End If

    End Sub
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim _txt_Chemin As String

        '--on vide le managers d'erreurs
        Me.Select(True, True)

        '--Contrôle de répertoire si import/export avec fichiers
        If rad_Echange.Checked Then
            If _Contexte_Import Then
                _txt_Chemin = txt_Chemin_Importer.BoxText
            Else
                _txt_Chemin = txt_Chemin_Exporter.BoxText
            End If
            If Not My.Computer.FileSystem.DirectoryExists(_txt_Chemin) Then
                MsgBox(_oLocal.GetText(Asy.IdRes, "_#0749", "Ce répertoire n'existe pas.  Veuillez choisir un répertoire valide."), MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
        End If

        '--Le contrôle est terminé.  On déclare la saisie valide.
        If lis_selectionnes.Items.Count = 0 Then
            MsgBox(_oLocal.GetText(Asy.IdRes, "_#0748", "Veuillez sélectionner au moins un modèle."), MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ' Each action shows its own count message before the form closes.
        If _Contexte_Import Then '--Importation des modèles
            Action_Importer()
        Else '--Exportation des modèles
            Action_Exporter()
        End If

        ' The flag is set once the action has run, whatever its count, so the caller receives OK
        ' even when no model was copied.
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' A typed import path replaces the exchange folder and empties both lists; they are refilled
    ''' only when the folder exists, and the refill follows the checked radio button.
    ''' </summary>
    Private Sub txt_Chemin_Importer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Chemin_Importer.Validating
        lis_choix.Items.Clear()
        lis_selectionnes.Items.Clear()
        _Path_Fichier_Echange = txt_Chemin_Importer.BoxText
        If txt_Chemin_Importer.BoxText.Length > 0 Then
            If My.Computer.FileSystem.DirectoryExists(txt_Chemin_Importer.BoxText) Then
                Formulaire_Remplir_Liste_Choix_Import()
                lis_choix.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The export side only records the typed folder; its existence is checked again in
    ''' btn_OK_Click.
    ''' </summary>
    Private Sub txt_Chemin_Exporter_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Chemin_Exporter.Validating
        _Path_Fichier_Echange = txt_Chemin_Exporter.BoxText
        If txt_Chemin_Exporter.BoxText.Length > 0 Then
            If My.Computer.FileSystem.DirectoryExists(txt_Chemin_Exporter.BoxText) Then
                lis_choix.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes without setting the OK flag, so OnClosing returns Abort.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.Close()
    End Sub

#End Region

End Class
