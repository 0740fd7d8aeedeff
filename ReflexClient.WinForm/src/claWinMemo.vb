Imports CalreVo.Wpf
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Doc

Public Class claWinMemo

   ''' <summary>
   ''' Shared context object: it supplies the localisation object read just below and the user
   ''' profile flag that Initialiser passes to the synchronisation layer.
   ''' </summary>
   Private _oBag As Common.claBag
   Private _oLocal As ClaLocalisation
   Private _oBaseCliente As AppLayer.ClaAppLayer

   ''' <summary>
   ''' The caller must assign this before Init_Combobox_Categorie or Init_Combobox_UserCreation
   ''' runs, because both read their rows from cached datasets on it.
   ''' </summary>
   Public _oUser As claWinUser
   Public _oCache As AppLayer.claAppCache

   ''' <summary>
   ''' Created in Initialiser; PJ_Synchro_Ponctuelle subscribes to its progress event only for the
   ''' length of one synchronisation and removes the handler on every return path.
   ''' </summary>
   Private WithEvents _AppSynchro As AppLayer.claAppSynchroCRM      'Synchro accé app serveur

   ''' <summary>
   ''' Set only by the second constructor; the grid setup, cell formatting and list loading and
   ''' filtering all dereference it.
   ''' </summary>
   Private _gri_ListeMemo As VSDataGrid
   Private _lvw_PJ As ListView


   Private _cbo_CategorieMemo As VSComboBox
   Private _cbo_UserCreation As VSComboBox


   ''' <summary>
   ''' View over _ds_ListeMemo.crmd_memo, rebuilt by Init_Liste and Charger_Liste; grid row numbers
   ''' index this filtered, sorted view rather than the table, so row lookups go through it, and
   ''' Count reports 0 while it is Nothing.
   ''' </summary>
   Private _dv_ListeMemo As DataView
   Private _ds_ListeMemo As Common.dsMemo1
   Private _ds_ListeContact As Common.dsContact1

   ''' <summary>
   ''' Schema table the memos belong to; it is given to claAppMemo and sent as
   ''' Id_SchemaTable_Associee in new and modify requests.
   ''' </summary>
   Private _Id_Table As eSchemaTable
   ''' <summary>
   ''' Key of the record whose memos are listed: 0 after Init_Liste, set by Charger_Liste, and
   ''' reused by Memo_Supprimer to reload the same list.
   ''' </summary>
   Private _Id_Cle As Integer
   ''' <summary>
   ''' Stays -1 unless the caller sets Id_Societe; it is forwarded as Id_Parent in memo requests.
   ''' </summary>
   Private _Id_Societe As Integer = -1
   ''' <summary>
   ''' Nothing until Initialiser runs, yet Charger_Liste, PJ_Consulter and Memo_Supprimer all call
   ''' into it.
   ''' </summary>
   Private _App_Memo As AppLayer.claAppMemo


   Private _oFileIcons As claFileIcons

   Private _Txt_VisuMemo As VSRichTextBox
   ''' <summary>
   ''' Guards every use of _Txt_VisuMemo; only Init_RichTextBox_Visu sets it, so without a preview
   ''' box the formatter and the reset leave the preview alone.
   ''' </summary>
   Private _VisuOK As Boolean = False

   ''' <summary>
   ''' Images are fetched by key ("vide", "trombone") in the cell formatter, so their order in the
   ''' list does not matter.
   ''' </summary>
   Private _ImageList1 As New ImageList
   ''' <summary>
   ''' Id of the leading "all categories" row; when it is selected, Filtrer_Liste adds no category
   ''' condition.
   ''' </summary>
   Private Const _iCategorieMemo_Tous As Int16 = 0

   ''' <summary>
   ''' Compared after conversion to Int16 in Filtrer_Liste; when the user combo holds this value, no
   ''' user condition is added.
   ''' </summary>
   Private Const _iUser_Tous As String = "-1"

   Private _dt_CategorieMemo As DataTable
   Private _dt_UserCreation As DataTable

   Private _frmParent As Windows.Forms.Form

   ''' <summary>
   ''' Exists only while PJ_Synchro_Ponctuelle runs; the progress handler writes to it.
   ''' </summary>
   Private _frmProg As frmProgression

#Region "Constructeur"
   ''' <summary>
   ''' Sets up an empty dataset and file icons and fills the image list, but does not create the
   ''' application-layer objects; Initialiser must follow before any loading.
   ''' </summary>
   Public Sub New(ByVal p_Bag As Common.claBag, ByRef p_oBaseCliente As AppLayer.ClaAppLayer, ByVal p_Id_Table As eSchemaTable)

      _oBag = p_Bag
      _oLocal = _oBag.Local
      _oBaseCliente = p_oBaseCliente
      _dv_ListeMemo = Nothing
      _ds_ListeMemo = New Common.dsMemo1
      _Id_Table = p_Id_Table
      _Id_Cle = 0

      _oFileIcons = New claFileIcons()

      f_Charger_Images()

   End Sub

   ''' <summary>
   ''' Chains to the base constructor first so the image list is already filled when the grid
   ''' columns are built and column 4 is given that list.
   ''' </summary>
   Public Sub New(ByVal p_Bag As Common.claBag, ByRef p_oBaseCliente As AppLayer.ClaAppLayer,
                      ByVal p_Grille As VSDataGrid, ByVal p_Id_Table As eSchemaTable,
                      ByRef p_frmParent As Windows.Forms.Form)

      Me.New(p_Bag, p_oBaseCliente, p_Id_Table)

      _gri_ListeMemo = p_Grille
      _frmParent = p_frmParent
      f_Memo_Init_Grille()

   End Sub

   ''' <summary>
   ''' Kept apart from the constructors; it must run before Charger_Liste, Memo_Supprimer or opening
   ''' an attachment, since those use _App_Memo or _AppSynchro.
   ''' </summary>
   Public Sub Initialiser()
      _App_Memo = New AppLayer.claAppMemo(_oBag, _oBaseCliente, _Id_Table)
      _AppSynchro = New AppLayer.claAppSynchroCRM(_oBag, _oBag.UserInfo.Profil_CRM_Acceder)
   End Sub


#End Region

#Region "Proprietes"


   Public Property Id_Cle() As Integer
      Get
         Id_Cle = _Id_Cle
      End Get
      Set(ByVal vNewValue As Integer)
         _Id_Cle = vNewValue
      End Set
   End Property

   Public Property Id_Societe() As Integer
      Get
         Id_Societe = _Id_Societe
      End Get
      Set(ByVal vNewValue As Integer)
         _Id_Societe = vNewValue
      End Set
   End Property


   ''' <summary>
   ''' Counts rows visible through the current filter, not all loaded rows.
   ''' </summary>
   Public ReadOnly Property Count() As Integer
      Get
         If _dv_ListeMemo Is Nothing Then
            Count = 0
         Else
            Count = _dv_ListeMemo.Count
         End If
      End Get
   End Property

   Public Property ds_ListeContact() As Common.dsContact1
      Get
         Return _ds_ListeContact
      End Get
      Set(ByVal value As Common.dsContact1)
         _ds_ListeContact = value
      End Set
   End Property

#End Region

#Region "Grille Memo"

   ''' <summary>
   ''' Clearing first means a second call does not add duplicate keys; both images are 16 by 16 to
   ''' fit the narrow attachment column.
   ''' </summary>
   Private Sub f_Charger_Images()

      Dim rm As Resources.ResourceManager
      rm = New Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)
      _ImageList1.ImageSize = New Size(16, 16)
      With _ImageList1.Images
         .Clear()
         .Add("vide", My.Resources.resImages.vide)
         .Add("trombone", My.Resources.resImages.trombone)
      End With

   End Sub
   ''' <summary>
   ''' Builds one table style with eight columns, each constructed with its own index and wired to
   ''' f_Memo_FormatterCellules, so all colouring and images happen in that handler. MappingName
   ''' "crmd_memo" binds the style to the view's table, and the width-0 columns stay readable by
   ''' index from the formatter.
   ''' </summary>
   Private Sub f_Memo_Init_Grille()

      Dim t As New DataGridTableStyle
      Dim c(7) As VSDataGridTextBoxColumn
      Dim i As Int32

      For i = 0 To 7
         c(i) = New VSDataGridTextBoxColumn(i)
         AddHandler c(i).CellFormat, AddressOf f_Memo_FormatterCellules
      Next

      ' The style is attached to the grid first and configured afterwards.
      With _gri_ListeMemo
         .TableStyles.Clear()
         .TableStyles.Add(t)
         .RowHeaderWidth = 16
         .ReadOnly = True
         .RowHeadersVisible = False
         .AllowNavigation = False
      End With

      With t
         .GridColumnStyles.AddRange(c)
         .GridLineStyle = DataGridLineStyle.None

         .HeaderForeColor = SystemColors.ControlText
         .MappingName = "crmd_memo"
         .ReadOnly = True
         .RowHeadersVisible = True
         .RowHeaderWidth = 16
         .ColumnHeadersVisible = True
         .AlternatingBackColor = Color.LightYellow
         .AllowSorting = True
         .GridLineStyle = DataGridLineStyle.Solid
      End With

      ' Date de la création du memo
      With c(0)
         .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0274", "Créée le")
         .MappingName = "date_creation"
         .Width = 70
         .ReadOnly = True
         .Format = "d"
         .ColumnType = eTextBoxColumnType.[DateTime]
         .LineAlignment = StringAlignment.Near
      End With

      With c(1)
         .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0275", "Créée par")
         .MappingName = "lib_user_creation"
         .Width = 80
         .ReadOnly = True
         .LineAlignment = StringAlignment.Near
      End With

      ' Width 0 keeps the modification date hidden while it stays bound.
      With c(2)
         .HeaderText = _oLocal.GetText(Asy.IdRes, "_#1089", "Modifiée le")
         .MappingName = "date_modif"
         .Width = 0
         .ReadOnly = True
         .Format = "d"
         .ColumnType = eTextBoxColumnType.[DateTime]
         .LineAlignment = StringAlignment.Near
      End With

      ' Titre du memo
      With c(3)
         .LineAlignment = StringAlignment.Near
         .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0028", "Titre")
         .MappingName = "titre"
         .Width = 300
         .Autosize = True
         .ReadOnly = True
         .Autosize = True
      End With

      ' Image pour signaler la présence de documents lies
      With c(4)
         .HeaderText = ""
         .MappingName = "nb_doc"
         .Width = 20
         .ImageList = _ImageList1
         .ValueVisible = False

      End With

      With c(5)
         .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0277", "Catégorie")
         .MappingName = "lib_categorie_memo"
         .Width = 80
         .ReadOnly = True
      End With

      ' Hidden colour column; the formatter reads it by index 6 as an ARGB integer for the row
      ' background.
      With c(6)
         .HeaderText = ""
         .MappingName = "code_couleur"
         .Width = 0
         .ReadOnly = True
      End With

      ' Hidden column holding the full RTF body, which the formatter copies into the preview box
      ' by index 7.
      With c(7)
         .HeaderText = ""
         .MappingName = "memo"
         .Width = 0
         .ReadOnly = True
      End With

      ' Recalculer les colonnes
      _gri_ListeMemo.CalcAutosize()

   End Sub
   ''' <summary>
   ''' Detaches the CellFormat handler from every text column of the first table style; any
   ''' exception while walking the columns is ignored.
   ''' </summary>
   Private Sub f_Memo_Deconnecter_Evenements()

      Dim cst As DataGridColumnStyle

      Try
         If _gri_ListeMemo.TableStyles.Count > 0 Then

            For Each cst In _gri_ListeMemo.TableStyles(0).GridColumnStyles

               If TypeOf cst Is VSDataGridTextBoxColumn Then
                  RemoveHandler CType(cst, VSDataGridTextBoxColumn).CellFormat, AddressOf f_Memo_FormatterCellules
               End If

            Next
         End If

      Catch

      End Try


   End Sub
   ''' <summary>
   ''' Runs for each cell painted: the row colour comes from hidden column 6, and the text is black
   ''' or white by brightness. For example, -16777088 (ARGB FF000080) has brightness (128/255 + 0)/2
   ''' ≈ 0.25, not above 0.4, so the text turns white, while -1 (white) gives 1.0 and black text.
   ''' </summary>
   Private Sub f_Memo_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)


      Dim col As System.Drawing.Color

      ' Default row brushes are set first, then both brushes are replaced by the memo colour just
      ' below.
      _gri_ListeMemo.SetRowBrushes(e)
      col = Color.FromArgb(CInt(_gri_ListeMemo.Item(e.Row, 6)))
      e.BackBrush = New SolidBrush(col)
      e.ForeBrush = New SolidBrush(IIf(col.GetBrightness() > 0.4, Color.Black, Color.White))

      Select Case e.Column

         Case 0
            ' Painting column 0 of the selected row is the trigger that refreshes the preview and
            ' attachment list, so they follow the selection each time that cell is drawn.
            If (e.RowState = eDataGridRowState.Selected) AndAlso _VisuOK Then
               _Txt_VisuMemo.Rtf = _gri_ListeMemo.Item(e.Row, 7)
               _Txt_VisuMemo.BackColor = CType(e.BackBrush, SolidBrush).Color
               PJ_Remplir_Listview(e.Row)
            End If

         Case 4

            ' A count of 0 shows the blank image; any other count, such as 3 linked documents,
            ' shows the paperclip.
            If _gri_ListeMemo.Item(e.Row, 4) = 0 Then
               e.ImageIndex = _ImageList1.Images.IndexOfKey("vide")
            Else
               e.ImageIndex = _ImageList1.Images.IndexOfKey("trombone")
            End If

      End Select

   End Sub

#End Region

#Region "Gestion de la visualisation et de la grille"

   ''' <summary>
   ''' Does nothing until a preview box has been registered.
   ''' </summary>
   Private Sub f_RAZ_VisuMemo()

      If _VisuOK Then
         _Txt_VisuMemo.Text = ""
         _Txt_VisuMemo.BackColor = SystemColors.Control
      End If

   End Sub

#End Region

#Region "Document lie"

   ''' <summary>
   ''' p_RowIndex is an index into the view; linked documents come from the memo row's child
   ''' crmd_doc_header rows. Each item shows the file name with an icon chosen by extension and
   ''' keeps id_doc in Tag for PJ_Consulter, and the list stays hidden when a memo has no documents.
   ''' </summary>
   Private Sub PJ_Remplir_Listview(ByVal p_RowIndex As Integer)

      Dim dm_row As Common.dsMemo1.crmd_memoRow
      Dim doc_row As Common.dsMemo1.crmd_doc_headerRow
      Dim lvi As ListViewItem

      _lvw_PJ.BeginUpdate()
      _lvw_PJ.Clear()
      dm_row = CType(_dv_ListeMemo(p_RowIndex).Row, Common.dsMemo1.crmd_memoRow)

      For Each doc_row In dm_row.Getcrmd_doc_headerRows
         lvi = New ListViewItem(doc_row.nom_fichier, _oFileIcons.GetIndexOfLargeImage(doc_row.extension_doc))
         lvi.Tag = doc_row.id_doc
         _lvw_PJ.Items.Add(lvi)
      Next

      _lvw_PJ.Visible = _lvw_PJ.Items.Count > 0
      _lvw_PJ.EndUpdate()

   End Sub

   Private Sub PJ_RAZ_Listview()

      _lvw_PJ.Clear()
      _lvw_PJ.Visible = False

   End Sub

   ''' <summary>
   ''' Opens the focused attachment: Tag gives id_doc, which is looked up in the loaded header
   ''' table, the file is extracted to a temporary file and started with its associated application.
   ''' </summary>
   Private Sub PJ_Consulter()

      Dim doc_row As Common.dsMemo1.crmd_doc_headerRow
      Dim fichier_temp As String = ""
      Dim p_Titre As String


      p_Titre = _oLocal.GetText(Asy.IdRes, "_#1090", "Visualisation d'une pièce jointe")

      If _lvw_PJ.FocusedItem IsNot Nothing Then
         doc_row = _ds_ListeMemo.crmd_doc_header.FindByid_doc(CInt(Val(_lvw_PJ.FocusedItem.Tag)))

         If doc_row IsNot Nothing Then

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()

            ' A taille_zip_body of 0 means the body is not yet local, so it is fetched from the
            ' server first; setting it to 1 afterwards lets later opens of the same document skip
            ' the fetch.
            If doc_row.taille_zip_body = 0 Then
               ' If the fetch fails, the method leaves without extracting; the synchronisation
               ' routine has already reported the error.
               If Not PJ_Synchro_Ponctuelle(doc_row.id_doc) Then GoTo liSortir
               doc_row.taille_zip_body = 1
            End If

            If Not _App_Memo.Extract_PJ_To_TempFile(doc_row.id_doc, doc_row.nom_fichier, doc_row.extension_doc, fichier_temp) Then
               Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
               MsgBox(_App_Memo.ErrorMsg, MsgBoxStyle.Exclamation, p_Titre)
               Exit Sub
            End If

            ' Only the file name is given, so the launch relies on the file's associated
            ' application; Close in Finally frees the Process object without stopping the launched
            ' program.
            Dim p As New Process
            p.StartInfo.FileName = fichier_temp

            Try
               p.Start()
            Catch
               MsgBox(_oLocal.GetText(Asy.IdRes, "_#1091", "Le démarrage de l'application associée au fichier a échoué"), MsgBoxStyle.Exclamation, p_Titre)
            Finally
               p.Close()
            End Try

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

         End If
      End If

liSortir:

   End Sub

   ''' <summary>
   ''' Runs one server session for a single document in a fixed order: start, transfer, end. A
   ''' progress window shows 10% before and 90% after the transfer. If starting fails, the end step
   ''' is skipped; if the transfer fails, the end step still runs. Either failure shows the session
   ''' report and returns False.
   ''' </summary>
   Private Function PJ_Synchro_Ponctuelle(ByVal p_id_doc As Integer) As Boolean

      Dim _doc_lst As List(Of Integer)
      Dim p_Titre As String
      ' Kept in one local so AddHandler and RemoveHandler receive the same delegate instance.
      Dim progressHandler As Common.ProcessingStepEventHandler = AddressOf PJ_Synchro_Rafraichir_Fenetre_Progression

      p_Titre = _oLocal.GetText(Asy.IdRes, "_#1092", "Synchronisation ponctuelle d'une pièce jointe")

      ' Afficher une fenetre de progress
      _frmProg = New frmProgression
      _frmProg.Titre = _oLocal.GetText(Asy.IdRes, "_#1093", "Récupération du document sur le serveur")
      _frmProg.ConfigurerMinimum()
      _frmProg.Show()
      _frmProg.ModifierProgression1(10S, "")

      AddHandler _AppSynchro.ev_RafraichirFenetreProgression, progressHandler
      System.Windows.Forms.Application.DoEvents()


      ' Debuter une session de synchro ponctuelle des documents
      If Not _AppSynchro.Debute_Synchro_Documents_Ponctuelle Then
         RemoveHandler _AppSynchro.ev_RafraichirFenetreProgression, progressHandler
         _frmProg.Close()
         _frmProg.Dispose()
         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
         MsgBox(_AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, p_Titre)
         Return False
      End If

      ' Synchro ponctuelle d'un seul document 
      _doc_lst = New List(Of Integer)
      _doc_lst.Add(p_id_doc)

      If Not _AppSynchro.Effectue_Session_Synchro_Documents_Ponctuelle(_doc_lst) Then
         _AppSynchro.Termine_Synchro_Documents_Ponctuelle()
         RemoveHandler _AppSynchro.ev_RafraichirFenetreProgression, progressHandler
         _frmProg.Close()
         _frmProg.Dispose()
         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
         MsgBox(_AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, p_Titre)
         Return False
      End If

      _frmProg.ModifierProgression1(90S, "")

      ' Terminer la session de synchro ponctuelle
      _AppSynchro.Termine_Synchro_Documents_Ponctuelle()

      RemoveHandler _AppSynchro.ev_RafraichirFenetreProgression, progressHandler
      _frmProg.Close()
      _frmProg.Dispose()

      Return True

   End Function

   ''' <summary>
   ''' Raised by the synchronisation layer; it copies its percentage to the window and keeps the
   ''' window in front during the transfer.
   ''' </summary>
   Private Sub PJ_Synchro_Rafraichir_Fenetre_Progression()
      _frmProg.ModifierProgression1(_AppSynchro.PourcentageProgression, "")
      _frmProg.BringToFront()
   End Sub

#End Region

#Region "Initialisation des comboboxe"

   ''' <summary>
   ''' Builds a local table with the "all" row (id 0) first, followed by the cached categories, and
   ''' starts the combo on that first row. The combo is kept for Filtrer_Liste, which reads it
   ''' without a Nothing check.
   ''' </summary>
   Public Sub Init_Combobox_Categorie(ByRef p_cbo_CategorieMemo As VSComboBox)

      Dim categ_row As Common.dsCategorieMem0.crmp_categorie_memRow
      Dim row As DataRow

      _dt_CategorieMemo = New DataTable
      With _dt_CategorieMemo

         .Columns.Add("id", GetType(Byte))
         .Columns.Add("libelle", GetType(String))

         row = .NewRow
         row("id") = _iCategorieMemo_Tous
         row("libelle") = _oLocal.GetText(Asy.IdRes, "_#0278", "Toutes les catégories")
         .Rows.Add(row)

         For Each categ_row In _oCache.ds_CategorieMem.crmp_categorie_mem.Rows
            row = .NewRow
            row("id") = categ_row.id_categorie_memo
            row("libelle") = categ_row.lib_categorie_memo
            .Rows.Add(row)
         Next

      End With

      With p_cbo_CategorieMemo
         .DataSource = _dt_CategorieMemo
         .DisplayMember = "libelle"
         .ValueMember = "id"
         .SelectedIndex = 0

      End With

      _cbo_CategorieMemo = p_cbo_CategorieMemo

   End Sub

   ''' <summary>
   ''' Copies the cached user table without rows whose code is '0'; ToTable gives the combo its own
   ''' table instead of a view on the cache. Registering this combo is optional, since Filtrer_Liste
   ''' skips the user condition when it is Nothing.
   ''' </summary>
   Public Sub Init_Combobox_UserCreation(ByRef p_cbo_UserCreation As VSComboBox)

      Dim t_dv As DataView

      t_dv = New DataView(_oCache.ds_User_CodeLibelle.Tables(0))
      t_dv.RowFilter = "code <> '0'"
      _dt_UserCreation = t_dv.ToTable

      With p_cbo_UserCreation
         .DataSource = _dt_UserCreation
         .DisplayMember = "libelle"
         .ValueMember = "code"
         .SelectedIndex = 0
      End With

      _cbo_UserCreation = p_cbo_UserCreation

   End Sub

#End Region

#Region "Declaration des zones de visualisation"

   ''' <summary>
   ''' _VisuOK is set before the reset so the new box starts blank with the neutral back colour;
   ''' hyperlinks in it are opened by Txt_VisuMemo_LinkClicked.
   ''' </summary>
   Public Sub Init_RichTextBox_Visu(ByRef p_richtextboxVisu As CalreVo.Controls.VSRichTextBox)

      _Txt_VisuMemo = p_richtextboxVisu
      _VisuOK = True
      f_RAZ_VisuMemo()

      ' Delegue pour gerer le click sur un lien hypertexte

      AddHandler _Txt_VisuMemo.LinkClicked, AddressOf Txt_VisuMemo_LinkClicked

   End Sub

   ''' <summary>
   ''' The list view uses the same large image list that claFileIcons indexes, so the icon indexes
   ''' returned by GetIndexOfLargeImage match.
   ''' </summary>
   Public Sub Init_ListView_PJ(ByRef p_lvw_PJ As System.Windows.Forms.ListView)

      _lvw_PJ = p_lvw_PJ
      _lvw_PJ.LargeImageList = _oFileIcons.LargeImageList
      AddHandler _lvw_PJ.DoubleClick, AddressOf lvw_PJ_DoubleClick

   End Sub

#End Region

#Region "Gestion Memo"


   ''' <summary>
   ''' Creates nothing itself: it sends a request with memo id -1 through Messenger in the EdMemos
   ''' context, carrying the owning table, key, company and parent window.
   ''' </summary>
   Public Sub Memo_Nouveau()

      Dim argsNouveau As Common.ActionRequestEventArgs = New Common.ActionRequestEventArgs(Common.eActionRequest.NouveauMemo, eSchemaTable.crmd_memo, -1)

      argsNouveau.Parent_Window = _frmParent
      argsNouveau.Id_SchemaTable_Associee = _Id_Table
      argsNouveau.Id_Cle_Table = _Id_Cle
      argsNouveau.Id_Parent = _Id_Societe

      Messenger.Default.Send(argsNouveau, Common.eMessengerContext.EdMemos)

   End Sub

   ''' <summary>
   ''' Uses the grid's current row as an index into the view; nothing is sent when no row is current
   ''' (-1).
   ''' </summary>
   Public Sub Memo_Modifier()

      Dim Memo_row As Common.dsMemo1.crmd_memoRow
      Dim i As Integer


      If _gri_ListeMemo.CurrentRowIndex <> -1 Then
         i = _gri_ListeMemo.CurrentRowIndex
         Memo_row = CType(_dv_ListeMemo(_gri_ListeMemo.CurrentRowIndex).Row, Common.dsMemo1.crmd_memoRow)

         Dim argsModif As Common.ActionRequestEventArgs = New Common.ActionRequestEventArgs(Common.eActionRequest.ModifierMemo, eSchemaTable.crmd_memo, Memo_row.id_memo)

         argsModif.Parent_Window = _frmParent
         argsModif.Id_SchemaTable_Associee = _Id_Table
         argsModif.Id_Cle_Table = _Id_Cle
         argsModif.Id_Parent = _Id_Societe

         Messenger.Default.Send(argsModif, Common.eMessengerContext.EdMemos)

      End If

   End Sub

   ''' <summary>
   ''' Asks for confirmation, then removes the memo through _App_Memo. On success it reloads the
   ''' list for the same key and notifies other views; on failure it shows the layer's ErrorMsg.
   ''' </summary>
   Public Sub Memo_Supprimer()

      Dim Memo_row As Common.dsMemo1.crmd_memoRow
      Dim i, p_Id_Memo As Integer
      Dim p_Titre, p_Memo_Titre As String

      If _gri_ListeMemo.CurrentRowIndex <> -1 Then
         i = _gri_ListeMemo.CurrentRowIndex
         Memo_row = CType(_dv_ListeMemo(_gri_ListeMemo.CurrentRowIndex).Row, Common.dsMemo1.crmd_memoRow)

         ' Recuperer la cle de la ligne et le titre
         p_Id_Memo = Memo_row.id_memo
         p_Memo_Titre = Memo_row.titre

         ' Demander confirmation
         p_Titre = _oLocal.GetText(Asy.IdRes, "_#0279", "Suppression d'une note")
         If MsgBox(_oLocal.GetText(Asy.IdRes, "_#0280", "La note %1 va être supprimée.", p_Memo_Titre) & ControlChars.NewLine &
                   _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, p_Titre) = MsgBoxResult.No Then
            Exit Sub

         Else
            If _App_Memo.Remove_Memo(p_Id_Memo) Then
               ' The reload happens before the broadcast, so this grid already reflects the
               ' deletion when listeners react.
               Charger_Liste(_Id_Cle)
               Memo_Rafraichir_Liste_Update_WPF(p_Id_Memo)
            Else
               p_Titre = _oLocal.GetText(Asy.IdRes, "_#0279", "Suppression d'une note")
               MsgBox(_oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Memo.ErrorMsg, MsgBoxStyle.Critical, p_Titre)
               Exit Sub
            End If
         End If
      End If

   End Sub


   ''' <summary>
   ''' Notifies MajMemos listeners with a selection holding only the given memo id under the
   ''' crmd_memo table.
   ''' </summary>
   Private Sub Memo_Rafraichir_Liste_Update_WPF(ByVal p_Id_Memo As Integer)

      Dim msgSelection = New Common.claMessengerSelection(Nothing, -1)
      msgSelection.Id_Table = eSchemaTable.crmd_memo
      msgSelection.ItemList.Add(p_Id_Memo, "", False)
      Messenger.Default.Send(msgSelection, Common.eMessengerContext.MajMemos)

   End Sub

   ''' <summary>
   ''' Empties the list: the grid is unbound before the dataset is cleared, the preview and
   ''' attachments are reset, and the key goes back to 0.
   ''' </summary>
   Public Sub Init_Liste()

      _gri_ListeMemo.DataSource = Nothing
      _gri_ListeMemo.DataMember = ""

      f_RAZ_VisuMemo()
      PJ_RAZ_Listview()

      _Id_Cle = 0
      _ds_ListeMemo.Clear()
      _dv_ListeMemo = New DataView
      _dv_ListeMemo.Table = _ds_ListeMemo.crmd_memo
      _gri_ListeMemo.DataSource = _dv_ListeMemo
      _gri_ListeMemo.DataMember = ""

   End Sub

   ''' <summary>
   ''' Same unbind and rebind sequence as Init_Liste, but fills the dataset for the given key. The
   ''' fresh view has no RowFilter or Sort, so any earlier filtering is lost until Filtrer_Liste
   ''' runs again.
   ''' </summary>
   Public Sub Charger_Liste(ByVal p_id_Cle As Integer)

      _gri_ListeMemo.DataSource = Nothing
      _gri_ListeMemo.DataMember = ""

      f_RAZ_VisuMemo()
      PJ_RAZ_Listview()

      _Id_Cle = p_id_Cle
      _App_Memo.Fill_Liste_Memo(_ds_ListeMemo, p_id_Cle)
      _dv_ListeMemo = New DataView
      _dv_ListeMemo.Table = _ds_ListeMemo.crmd_memo
      _gri_ListeMemo.DataSource = _dv_ListeMemo

      _gri_ListeMemo.DataMember = ""

   End Sub

   ''' <summary>
   ''' Builds a RowFilter from the combos with SqlTools.addAnd. For example, category 3 and user 12
   ''' contribute "id_categorie_memo = 3", "id_user_creation = 12 OR id_user_modif = 12" and "
   ''' id_Memo &gt; 0", then the view is sorted newest first.
   ''' </summary>
   Public Sub Filtrer_Liste()

      Dim p_filtre As String = ""
      Dim p_Id_User_Choisi As Integer = 0
      Dim code_categ As Int16

      _gri_ListeMemo.UnSelectAllRows()

      ' The category combo must be registered before filtering; unlike the user combo, it is not
      ' checked for Nothing.
      code_categ = CType(_cbo_CategorieMemo.SelectedValueMember, Int16)

      If code_categ <> _iCategorieMemo_Tous Then
         SqlTools.addAnd(p_filtre, "id_categorie_memo = " & _cbo_CategorieMemo.SelectedValueMember)
      End If

      ' filtre sur id_user_creation
      If _cbo_UserCreation IsNot Nothing Then
         If CType(_cbo_UserCreation.SelectedValueMember, Int16) <> CType(_iUser_Tous, Int16) Then
            p_Id_User_Choisi = CInt(_cbo_UserCreation.SelectedValueMember)
            SqlTools.addAnd(p_filtre, "id_user_creation = " & p_Id_User_Choisi & _
                                       " OR id_user_modif = " & p_Id_User_Choisi)
         End If
      End If

      ' Rows with id_Memo of 0 or less are always excluded, whatever the combos hold.
      SqlTools.addAnd(p_filtre, " id_Memo > 0")

      ' If the filter string is rejected, the filter is cleared and a message is shown; Sort is
      ' then not applied, because the exception skips it.
      Try
         ' Makes string comparisons in the filter ignore case for the whole table.
         _dv_ListeMemo.Table.CaseSensitive = False
         _dv_ListeMemo.RowFilter = p_filtre
         _dv_ListeMemo.Sort = "date_creation DESC"
      Catch
         _dv_ListeMemo.RowFilter = ""
         MsgBox("Internal error : Invalid Filter String")
      End Try

      ' Vider Zone HTML si aucun memo
      If _dv_ListeMemo.Count > 0 Then
         _gri_ListeMemo.Select(0)

      Else
         f_RAZ_VisuMemo()
      End If

   End Sub

   ''' <summary>
   ''' Starts a new empty document and walks the view, so printing follows the current filter and
   ''' sort. Each memo gets a 150-dash rule, a header line with date, author and category, another
   ''' rule, its RTF body and a blank line.
   ''' </summary>
   Public Sub Preparer_impression_Liste(ByVal p_Win_Print As claWinPrint)

      Dim Memo_row As Common.dsMemo1.crmd_memoRow
      Dim drv1 As DataRowView

      p_Win_Print.Nouveau_Rtf("")  ' On vide le document
      For Each drv1 In _dv_ListeMemo
         Memo_row = CType(drv1.Row, Common.dsMemo1.crmd_memoRow)
         p_Win_Print.Ajouter_Texte_Fin(New String("-"c, 150))
         p_Win_Print.Ajouter_Texte_Fin("Note créée le : " & Memo_row.date_creation.ToShortDateString & "        par : " & Memo_row.lib_user_creation & "                   Catégorie : " & Memo_row.lib_categorie_memo)
         p_Win_Print.Ajouter_Texte_Fin(New String("-"c, 150) & ControlChars.NewLine)
         p_Win_Print.Ajouter_Rtf_Fin(Memo_row.memo)
         p_Win_Print.Ajouter_Texte_Fin(ControlChars.NewLine)
      Next

   End Sub

   ''' <summary>
   ''' The link text is started as a process; any failure to open it is ignored.
   ''' </summary>
   Protected Sub Txt_VisuMemo_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs)

      Try
         System.Diagnostics.Process.Start(e.LinkText)

      Catch

      End Try

   End Sub

   Private Sub lvw_PJ_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

      PJ_Consulter()

   End Sub

#End Region

#Region "Gestion StyleText"
   ''' <summary>
   ''' Localise le Notepad
   ''' </summary>
   ''' <param name="p_NotePad">Notepad a localiser</param>
   ''' <param name="p_Local">Objet de localtisation</param>
   Public Shared Sub Localiser_NotePad(ByVal p_NotePad As VSNotePad, ByVal p_Local As CalreVo.Kernel.ClaLocalisation)

      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatStyle, p_Local.GetText(Asy.IdRes, "_#0547", "Modifier le style"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatBold, p_Local.GetText(Asy.IdRes, "_#0550", "Mettre le texte sélectionné en gras"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatItalic, p_Local.GetText(Asy.IdRes, "_#0567", "Mettre le texte sélectionné en italique"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatUnderline, p_Local.GetText(Asy.IdRes, "_#0568", "Souligner"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatHighLight, p_Local.GetText(Asy.IdRes, "_#0570", "Modifier la couleur de surbrillance"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatColor, p_Local.GetText(Asy.IdRes, "_#0571", "Modifier la couleur du texte"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatList, p_Local.GetText(Asy.IdRes, "_#0577", "Liste à puces"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditCopy, p_Local.GetText(Asy.IdRes, "_#1401", "Copier"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditCut, p_Local.GetText(Asy.IdRes, "_#1769", "Couper"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditPast, p_Local.GetText(Asy.IdRes, "_#1770", "Coller"))
      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditDelete, p_Local.GetText(Asy.IdRes, "_#0948", "Supprimer"))

      p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.AttachFiles, p_Local.GetText(Asy.IdRes, "_#0579", "Insérer un lien vers un ou plusieurs fichiers"))

      ' The short button labels and style names go through the same localisation lookup as the
      ' tooltips above.
      p_NotePad.SetFontText(p_Local.GetText(Asy.IdRes, "_#0580", "G"), p_Local.GetText(Asy.IdRes, "_#0584", "I"), p_Local.GetText(Asy.IdRes, "_#0585", "S"))
      p_NotePad.SetStyleText(p_Local.GetText(Asy.IdRes, "_#0632", "Style"), p_Local.GetText(Asy.IdRes, "_#0640", "Normal"), p_Local.GetText(Asy.IdRes, "_#0028", "Titre"))

   End Sub

#End Region

End Class
