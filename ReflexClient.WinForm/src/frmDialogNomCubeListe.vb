' A dialog that lets the user pick, name or rename a document, either from the files in a folder
' or from the user's document list. The caller sets Titre and LabelText, then calls one of the two
' Formulaire_Configurer overloads. Each overload fills lis_Noms, preselects the entry matching the
' default name and calls Formulaire_Agencer to lay out the mode. btn_OK_Click writes the outcome
' into Nom, Fichier, Id_doc, Aff_General and Aff_Detail_Societe and raises a flag, which OnClosing
' turns into DialogResult OK or Abort.
#Region "Imports"
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel
#End Region

Public Class frmDialogNomCubeListe
#Region "Declaration des variables"
    ''' <summary>
    ''' Set only by an OK click that completes. OnClosing reads it and clears it, so Escape, Annuler
    ''' or the close box all end as Abort.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Mode_Ecriture As Boolean = False
    Private _Mode_Renommage As Boolean = False
    ''' <summary>
    ''' Filled only by the folder overload, which stores the same file name in both columns.
    ''' </summary>
    Private _dt_ListeFichiers As DataTable
    ''' <summary>
    ''' Filled only by the document overload. btn_OK_Click and Liste_Contient_Nom read it.
    ''' </summary>
    Private _ds_ListeDoc As dsListeDoc
#End Region

#Region "Declaration des proprietes"
    Public Property Titre As String = ""
    Public Property LabelText As String = ""
    Public Property Nom As String = ""
    Public Property Fichier As String = ""
    ''' <summary>
    ''' Stays -1 when no document label matches the chosen name.
    ''' </summary>
    Public Property Id_doc As Integer = -1
    Public Property Contexte_Fichier As Boolean = False
    Public Property Voir_Option_General_Societe As Boolean = False
    Public Property Aff_General As Boolean = True
    Public Property Aff_Detail_Societe As Boolean = True
#End Region

#Region "Evènements Formulaire"
    ''' <summary>
    ''' Enter acts as OK only while btn_OK is enabled, so an empty list in open mode cannot be
    ''' validated from the keyboard.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.Enter  'Validation
                If btn_OK.Enabled Then
                    btn_OK.Focus()
                    btn_OK_Click(Me, e)
                End If
        End Select
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        If _Btn_OK_clic Then
            _Btn_OK_clic = False
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

    ''' <summary>
    ''' GetFiles takes p_Extensions as wildcard patterns and searches only the top level of the
    ''' folder. A missing folder leaves the list empty, and open mode then disables OK.
    ''' </summary>
    Public Sub Formulaire_Configurer(p_Ecriture As Boolean, p_Renommage As Boolean, p_Defaut As String, p_Dossier As String, p_Extensions As String())
        Dim ind_Defaut As Integer = -1
        Dim dr As DataRow
        Dim Nom As String
        Dim funcResult_ReadOnlyCollection_String As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim Ind As Integer

        _dt_ListeFichiers = New DataTable()
        _dt_ListeFichiers.Columns.Add("nom", System.Type.GetType("System.String"))
        _dt_ListeFichiers.Columns.Add("fichier", System.Type.GetType("System.String"))
        _dt_ListeFichiers.PrimaryKey = New DataColumn() {_dt_ListeFichiers.Columns(0)}
        If My.Computer.FileSystem.DirectoryExists(p_Dossier) Then
            funcResult_ReadOnlyCollection_String = My.Computer.FileSystem.GetFiles(p_Dossier, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, p_Extensions)
            For Each sFichier As String In funcResult_ReadOnlyCollection_String
                Nom = My.Computer.FileSystem.GetName(sFichier)
                dr = _dt_ListeFichiers.NewRow
                dr("nom") = Nom
                dr("fichier") = Nom
                _dt_ListeFichiers.Rows.Add(dr)
            Next
        End If

        ' Localising runs before Me.Text is set, and Titre must already hold its value because it
        ' is read here.
        Formulaire_Localiser()
        Me.Text = _Titre
        _Mode_Ecriture = p_Ecriture
        _Mode_Renommage = p_Renommage
        _Nom = p_Defaut
        ' Tells btn_OK_Click to look the name up in the file table rather than in the document
        ' list.
        _Contexte_Fichier = True
        lis_Noms.Items.Clear()
        For Each dr In _dt_ListeFichiers.Rows
            Ind = lis_Noms.Items.Add(dr.Item("nom"))
            ' The comparison ignores case. If no row matches, ind_Defaut stays -1 and nothing is
            ' selected; if several rows match, the last one wins.
            If String.Compare(CType(dr.Item("nom"), String), p_Defaut, True) = 0 Then
                ind_Defaut = Ind
            End If
        Next dr
        lis_Noms.SelectedIndex = ind_Defaut

        Formulaire_Agencer()
    End Sub

    ''' <summary>
    ''' Same flow as the folder overload, but the names come from the libelle_doc column returned by
    ''' Fill_Liste_Documents_User.
    ''' </summary>
    Public Sub Formulaire_Configurer(p_Ecriture As Boolean, p_Renommage As Boolean, p_Defaut As String, p_oAppXmlDoc As claAppXmldoc)
        Dim ind_Defaut As Integer = -1
        Dim dr As dsListeDoc.dtDocRow
        Dim Ind As Integer

        Formulaire_Localiser()
        Me.Text = _Titre
        _Mode_Ecriture = p_Ecriture
        _Mode_Renommage = p_Renommage
        _Nom = p_Defaut
        _Contexte_Fichier = False
        lis_Noms.Items.Clear()
        _ds_ListeDoc = p_oAppXmlDoc.Fill_Liste_Documents_User()
        For Each dr In _ds_ListeDoc.dtDoc
            Ind = lis_Noms.Items.Add(dr.Item("libelle_doc"))
            If String.Compare(dr.Item("libelle_doc"), p_Defaut, True) = 0 Then
                ind_Defaut = Ind
            End If
        Next dr
        lis_Noms.SelectedIndex = ind_Defaut

        Formulaire_Agencer()
    End Sub

    ''' <summary>
    ''' The presentation options are always hidden and reset, with the general list checked. Rename
    ''' and write modes show the name box with its text selected for overwriting. Open mode hides
    ''' the box and shrinks the form: with a 200-pixel list and a 30-pixel button, the height
    ''' becomes 200 + 30 + 80 = 310.
    ''' </summary>
    Public Sub Formulaire_Agencer()

        lbl_affectation.Visible = False
        chk_General.Visible = False
        chk_Detail_Societe.Visible = False
        chk_General.Checked = True
        chk_Detail_Societe.Checked = False

        If _Mode_Renommage Then
            txt_Nom.Visible = True
            txt_Nom.LabelText = _LabelText
            txt_Nom.BoxText = _Nom
            txt_Nom.Select()
            txt_Nom.Focus()
            txt_Nom.SelectAll()
            btn_OK.Text = g_Local.GetText(IdRes, "_#0802", "Renommer")
            Me.Height = lis_Noms.Height + txt_Nom.Height + btn_OK.Height + 100
        Else
            If _Mode_Ecriture Then
                txt_Nom.Visible = True
                txt_Nom.LabelText = _LabelText
                txt_Nom.BoxText = _Nom

                txt_Nom.Select()
                txt_Nom.Focus()
                txt_Nom.SelectAll()
                btn_OK.Text = g_Local.GetText(IdRes, "_#0824", "Enregistrer")
            Else
                txt_Nom.Visible = False
                btn_OK.Text = g_Local.GetText(IdRes, "_#0825", "Ouvrir")
                ' Open mode with nothing to choose cannot be confirmed.
                If lis_Noms.Items.Count = 0 Then
                    btn_OK.Enabled = False
                End If
                Me.Width = lis_Noms.Width + 30
                Me.Height = lis_Noms.Height + btn_OK.Height + 80
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does a case-insensitive search for the current Nom among the document labels, so it relies
    ''' on the document overload having filled _ds_ListeDoc.
    ''' </summary>
    Public Function Liste_Contient_Nom() As Boolean
        Dim Bool_Doc As Boolean = False

        For Each dr As dsListeDoc.dtDocRow In _ds_ListeDoc.dtDoc()
            If String.Compare(dr.libelle_doc, Nom, True) = 0 Then
                Bool_Doc = True
                Exit For
            End If
        Next dr

        Return Bool_Doc
    End Function

    Private Sub Formulaire_Localiser()
        btn_Annuler.Text = g_Local.GetText(IdRes, "_#0426", "Annuler")
        lbl_affectation.Text = g_Local.GetText(IdRes, "_#0827", "Présenter ce modèle dans") + " :"
        chk_General.Text = g_Local.GetText(IdRes, "_#0828", "La liste générale")
        chk_Detail_Societe.Text = g_Local.GetText(IdRes, "_#0829", "La liste d'un détail société")
    End Sub
    Private Sub btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles btn_OK.Click
        If _Mode_Renommage Then
            ' Every dot left by the conversion becomes an underscore. For example, if the
            ' conversion keeps "v1.2" as it is, Nom ends up as "v1_2".
            _Nom = FileTools.Convert_String_to_FileName(txt_Nom.BoxText)
            _Nom = _Nom.Replace(".", "_")
        Else
            If _Mode_Ecriture Then
                ' Exit Sub leaves the dialog open and the flag unset, so the user can correct the
                ' choice.
                If (chk_General.Checked = False AndAlso chk_Detail_Societe.Checked = False) Then
                    MsgBox(g_Local.GetText(IdRes, "_#0830", "Au moins une des options de présentation doit être cochée."), MsgBoxStyle.Exclamation, Text)
                    chk_General.Focus()
                    Exit Sub
                End If
                _Nom = FileTools.Convert_String_to_FileName(txt_Nom.BoxText)
                _Nom = _Nom.Replace(".", "_")
                _Aff_General = chk_General.Checked
                _Aff_Detail_Societe = chk_Detail_Societe.Checked
            Else
                ' With no selection the click does nothing and the dialog stays open.
                If lis_Noms.SelectedIndex < 0 Then
                    Exit Sub
                End If
                _Nom = CStr(lis_Noms.SelectedItem)
                If Contexte_Fichier Then
                    _Fichier = ""
                    ' Maps the displayed name back to its stored file name, ignoring case.
                    For Each dr_x As Object In _dt_ListeFichiers.Rows
                        If String.Compare(CType(dr_x.Item("nom"), String), _Nom, True) = 0 Then
                            _Fichier = CType(dr_x.Item("fichier"), String)
                            Exit For
                        End If
                    Next dr_x
                    If _Fichier.Length() = 0 Then
                        MsgBox("internal error - Nom fichier non trouvé")
                    End If
                Else
                    ' The loop does not stop at the first match, so the last matching row sets
                    ' Id_doc.
                    _Id_doc = -1
                    For Each dr As dsListeDoc.dtDocRow In _ds_ListeDoc.dtDoc()
                        If String.Compare(dr.libelle_doc, Nom, True) = 0 Then
                            _Id_doc = dr.id_doc
                        End If
                    Next dr
                End If
            End If
        End If
        ' Set just before closing so that OnClosing reports OK.
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As System.Object, e As System.EventArgs) Handles btn_Annuler.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the selection into the name box even when the box is hidden. In write mode it also
    ''' selects the text so the user can overwrite it.
    ''' </summary>
    Private Sub lis_Noms_Click(sender As System.Object, e As System.EventArgs) Handles lis_Noms.Click
        txt_Nom.BoxText = CStr(lis_Noms.SelectedItem)
        If _Mode_Ecriture Then
            txt_Nom.Select()
            txt_Nom.Focus()
            txt_Nom.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Acts as OK whenever _Mode_Ecriture is False, which includes a rename configured without
    ''' write mode.
    ''' </summary>
    Private Sub lis_Noms_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lis_Noms.DoubleClick
        If _Mode_Ecriture = False Then
            btn_OK_Click(sender, e)
        End If
    End Sub
#End Region

End Class
