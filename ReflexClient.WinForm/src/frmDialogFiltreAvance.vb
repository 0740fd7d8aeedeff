' A modal dialog for editing an extra SQL filter clause, attached either to a cube window or to a
' list window. The caller first runs one of the two Formulaire_Configurer overloads, which records
' the host form, sets the context flag that every later branch reads, and fills the controls from
' the host's stored filter. Columns can be double-clicked or dragged from the list into the text
' box at the caret. The syntax test and query display briefly swap the edited text into the host
' and then restore it. Closing writes the values back unless the dialog was cancelled.
Imports System.Collections.Generic
Imports ReflexClient.AppLayer


Public Class frmDialogFiltreAvance

#Region "Constructeurs"
    Public Sub New()

        InitializeComponent()

        ' Initializations personnelles
        ' ---------------------------------------------------------------------------
        Me.Formulaire_Initialiser()

    End Sub

#End Region

#Region "Attributs"
    ''' <summary>
    ''' Set to True at the end of either Formulaire_Configurer overload, once the controls are
    ''' filled.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False

    Private _frmCube As frmCube
    Private _frmListe As frmListe

    ''' <summary>
    ''' Chooses the host for every branch: True uses _frmCube, False uses _frmListe. Only the field
    ''' matching the configured overload is assigned.
    ''' </summary>
    Private _Contexte_Tableau_Cube As Boolean = False

    ''' <summary>
    ''' These two flags tell OnClosing which path to take. If neither is set (for example, the
    ''' window's close box), the values are still written back.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Private _DragObjectName As String = ""

#End Region

    ''' <summary>
    ''' Escape takes the same route as the Cancel button. F12 works only for a cube host, where it
    ''' copies the host's last extractor request to the clipboard and also shows it.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Escape '  Simulation du bouton annuler
                _Btn_Escape_clic = True
                Me.Close()
            Case System.Windows.Forms.Keys.F12
                If _Contexte_Tableau_Cube = True Then
                    ' Copie du Szl dans le presse-papier
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(_frmCube.AppCube.LastExtractorRequest)
                    ' Affichage du SZL
                    MsgBox(_frmCube.AppCube.LastExtractorRequest)
                End If
                '------------------------------------------------------------
            Case Else
                ' Rien à faire.
        End Select
        '-----------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Cancel or Escape leaves the host untouched and returns Abort instead of Cancel.
        If _Btn_Escape_clic = True Then
            ' Annuler - Aucun enregistrement !
            ' =============================================================================================
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            '------------------------------------------------------------------------------------------------------------

        Else
            ' The argument is True unless OK was clicked. If the save reports failure, the OK flag
            ' is reset and the close is cancelled, so the dialog stays open.
            If Me.Formulaire_Saisie_Enregistrer(Not _Btn_OK_clic) = True Then
                ' Indication mémoire du changement
                ' =============================================================================================
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                '------------------------------------------------------------------------------------------------------------

            Else
                ' Pour conserver le Windows Form ouvert si pas de sauvegarde
                ' =============================================================================================
                _Btn_OK_clic = False
                e.Cancel = True
                '------------------------------------------------------------------------------------------------------------

            End If
        End If

    End Sub
    '------------------------------------------------------------------------------------------------------------

#Region "Initialisations"

    ''' <summary>
    ''' Runs from the constructor, before any host is known, so only the captions can be set here.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        Me.Formulaire_Localiser()
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub Formulaire_Localiser()
        ' Each caption is looked up by resource key, with the French text passed as the third
        ' argument.
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0864", "Complément de sélection")
        Me.chk_Activer.Text = g_Local.GetText(Asy.IdRes, "_#1574", "Activer ce complément de sélection")
        Me.btn_TesterSyntaxe.Text = g_Local.GetText(Asy.IdRes, "_#0865", "Tester la syntaxe")
        Me.btn_AfficherRequete.Text = g_Local.GetText(Asy.IdRes, "_#0950", "Voir la requête")
        Me.btn_Aide.Text = g_Local.GetText(Asy.IdRes, "_#1575", "Aide SQL avancée")
        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub
    '------------------------------------------------------------------------------------------------------------

#End Region

#Region "Configurer"

    ''' <summary>
    ''' Cube variant. It must run before the dialog is shown, because the save, test and insert
    ''' actions dereference _frmCube. It loads the check box and filter text from the document's
    ''' table configuration. The column list comes from the cube's table, and the label shows that
    ''' table's name through the %1 placeholder.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_frmCube As frmCube)

        _frmCube = p_frmCube
        Me.Icon = _frmCube.Icon

        _Contexte_Tableau_Cube = True

        Me.btn_Aide.Visible = True

        Me.chk_Activer.Checked = _frmCube.WinCube.Doc.ConfigTableau.Activer_ComplementSQL
        Me.txt_Filtre.Text = _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL

        Dim _arr_Data As ArrayList
        _arr_Data = _frmCube.AppCube.Get_Liste_Colonnes_TableCube
        Me.lis_Colonnes.Items.AddRange(_arr_Data.ToArray)

        Me.lbl_Colonnes.Text = g_Local.GetText(Asy.IdRes, "_#0866", "Table %1", _frmCube.AppCube.NomTableCube)

        _FormulaireCharge = True

    End Sub


  ''' <summary>
  ''' List variant. It mirrors the cube overload but reads the enable flag, filter and column list
  ''' straight from the list form.
  ''' </summary>
  Public Sub Formulaire_Configurer(ByVal p_frmListe As frmListe)

        _frmListe = p_frmListe
        Me.Icon = _frmListe.Icon

        _Contexte_Tableau_Cube = False

        Me.btn_Aide.Visible = True

        Me.chk_Activer.Checked = _frmListe.Activer_ComplementSQL
        Me.txt_Filtre.Text = _frmListe.Filtre_ComplementSQL

        Dim _arr_Data As ArrayList
        _arr_Data = _frmListe.Switch_Get_ColumnList
        Me.lis_Colonnes.Items.AddRange(_arr_Data.ToArray)

        Me.lbl_Colonnes.Text = g_Local.GetText(Asy.IdRes, "_#0866", "Table %1", _frmListe.Switch_Get_NomTableBase)

        _FormulaireCharge = True

    End Sub
    '------------------------------------------------------------------------------------------------------------

#End Region

#Region "Enregistrer"
    ''' <summary>
    ''' Copies the check box and the filter text into whichever host is active and returns True.
    ''' p_Confirmer is not read in the body.
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        If _Contexte_Tableau_Cube = True Then
            _frmCube.WinCube.Doc.ConfigTableau.Activer_ComplementSQL = Me.chk_Activer.Checked
            _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL = Me.txt_Filtre.Text
        Else
            _frmListe.Activer_ComplementSQL = Me.chk_Activer.Checked
            _frmListe.Filtre_ComplementSQL = Me.txt_Filtre.Text
        End If


        Return True

    End Function

#End Region

#Region "Actions"
    ''' <summary>
    ''' Tests the edited text without committing it. The host's current filter is saved, replaced by
    ''' the text box content, and the host's load routine runs in test-syntax mode. The saved filter
    ''' is then put back, so the host keeps its previous value whatever the outcome. The host's
    ''' message field is read after the call and shown only on failure.
    ''' </summary>
    Private Sub Action_Tester_Syntaxe()

        Dim _Titre As String = g_Local.GetText(Asy.IdRes, "_#0867", "Test de syntaxe SQL.")
        Dim _SyntaxeCorrecte As Boolean
        Dim _SauvFiltre As String = ""
        Dim _MsgTestSyntaxe As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If _Contexte_Tableau_Cube = True Then

            _SauvFiltre = _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL
            _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL = txt_Filtre.Text
            ' For a cube, the measure list is prepared before the dataset load, in both this
            ' action and the query display.
            _frmCube.Mesure_Preparer_Liste()
            _SyntaxeCorrecte = _frmCube.Cube_Charger_Dataset_Donnees(eDemandeRequeteSQL.eCommandeSQL_TestSyntaxe)
            _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL = _SauvFiltre

            _MsgTestSyntaxe = _frmCube._Msg_Test_Syntaxe

        Else
            _SauvFiltre = _frmListe.Filtre_ComplementSQL
            _frmListe.Filtre_ComplementSQL = txt_Filtre.Text
            _SyntaxeCorrecte = _frmListe.Liste_Remplir_Dataset(False, eDemandeRequeteSQL.eCommandeSQL_TestSyntaxe)
            _frmListe.Filtre_ComplementSQL = _SauvFiltre

            _MsgTestSyntaxe = _frmListe.Msg_Test_Syntaxe

        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Brings the dialog back to the front, because the host's load may have brought another
        ' window forward.
        Me.BringToFront()

        If _SyntaxeCorrecte = True Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), MsgBoxStyle.Information, _Titre)

        Else
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") _
                   & vbCrLf _
                   & vbCrLf _
                   & _MsgTestSyntaxe, MsgBoxStyle.Critical, _Titre)
        End If
        '------------------------------------------------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub Action_Afficher_Requete()

        Dim _Titre As String = g_Local.GetText(Asy.IdRes, "_#0868", "Requête SQL")
        Dim _SauvFiltre As String = ""
        Dim _MsgTestSyntaxe As String = ""

        If _Contexte_Tableau_Cube = True Then

            _SauvFiltre = _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL
            _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL = txt_Filtre.Text
            _frmCube.Mesure_Preparer_Liste()
            _frmCube.Cube_Charger_Dataset_Donnees(eDemandeRequeteSQL.eCommandeSQL_AfficherRequete)
            _frmCube.WinCube.Doc.ConfigTableau.Filtre_ComplementSQL = _SauvFiltre
            _MsgTestSyntaxe = _frmCube._Msg_Test_Syntaxe

        Else
            _SauvFiltre = _frmListe.Filtre_ComplementSQL
            _frmListe.Filtre_ComplementSQL = txt_Filtre.Text
            _frmListe.Liste_Remplir_Dataset(False, eDemandeRequeteSQL.eCommandeSQL_AfficherRequete)
            _frmListe.Filtre_ComplementSQL = _SauvFiltre
            _MsgTestSyntaxe = _frmListe.Msg_Test_Syntaxe

        End If

        Me.BringToFront()
        ' The clipboard is always cleared. SetText is skipped for an empty string because the
        ' clipboard API rejects null or empty text, so an empty result leaves the clipboard empty.
        My.Computer.Clipboard.Clear()
        If String.IsNullOrEmpty(_MsgTestSyntaxe) = False Then
            My.Computer.Clipboard.SetText(_MsgTestSyntaxe)
        End If
        MsgBox(_MsgTestSyntaxe, MsgBoxStyle.Information, _Titre)

    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub Action_Inserer_Colonne(ByVal p_ColumnName As String)
        ' The column name passes through the host's aliasing routine before insertion: the shared
        ' claAppCubeAbstract method for a cube, or the list form's method for a list.
        If _Contexte_Tableau_Cube = True Then
            Action_Inserer_Texte(claAppCubeAbstract.Ajouter_Alias_Table_Principale(p_ColumnName))
        Else
            Action_Inserer_Texte(_frmListe.Switch_Ajouter_Alias(p_ColumnName))
        End If
    End Sub

    ''' <summary>
    ''' Inserts at the caret without replacing any selected text, since the part after the insertion
    ''' starts at SelectionStart. A trailing space is added unless the text already ends with a line
    ''' break. For example, text "a = 1" with the caret at 0 and input "T.COL" becomes "T.COL a =
    ''' 1". The caret lands at 0 + 6 = 6, just after the added space.
    ''' </summary>
    Private Sub Action_Inserer_Texte(ByVal p_Texte As String)
        Dim _Insert As String
        If p_Texte.EndsWith(vbCrLf) = True Then
            _Insert = p_Texte
        Else
            _Insert = p_Texte & " "
        End If
        Dim _TextBeforeSelection As String = txt_Filtre.Text.Substring(0, txt_Filtre.SelectionStart)
        Dim _TextAfterSelection As String = txt_Filtre.Text.Substring(txt_Filtre.SelectionStart)
        With Me.txt_Filtre
            .Text = _TextBeforeSelection & _Insert & _TextAfterSelection
            .SelectionStart = _TextBeforeSelection.Length + _Insert.Length
            .SelectionLength = 0
            .ScrollToCaret()
            .Focus()
        End With
    End Sub

#End Region

#Region "Evenements Controls"
    ''' <summary>
    ''' Marks OK before Close so that OnClosing saves without the confirm flag.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Shares the Escape path: the flag makes OnClosing return Abort and skip saving.
        _Btn_Escape_clic = True
        Me.Close()
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub btn_TesterSyntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TesterSyntaxe.Click
        Me.Action_Tester_Syntaxe()
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub btn_AfficherRequete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AfficherRequete.Click
        Me.Action_Afficher_Requete()
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub btn_Aide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Aide.Click
        ' {0} is filled with the interface language by Ouvrir_Doc.
        Me.Ouvrir_Doc("SQL_Help_{0}.txt")
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub lis_Colonnes_DoubleClick1(ByVal sender As Object, ByVal e As System.EventArgs) Handles lis_Colonnes.DoubleClick
        ' A double-click on empty space leaves SelectedItem as Nothing, so nothing is inserted.
        If Me.lis_Colonnes.SelectedItem IsNot Nothing Then
            Me.Action_Inserer_Colonne(Me.lis_Colonnes.SelectedItem.ToString)
        End If
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub txt_Filtre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filtre.KeyDown
        ' Ctrl+A selects all the filter text. Marking the event handled stops the text box from
        ' processing the keystroke further.
        Select Case e.KeyValue
            Case Keys.A
                If e.Control = True Then
                    txt_Filtre.SelectAll()
                    e.Handled = True
                End If
            Case Else
        End Select
    End Sub
    '------------------------------------------------------------------------------------------------------------

    Private Sub lis_colonnes_mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lis_Colonnes.MouseDown
        If Me.lis_Colonnes.SelectedItem IsNot Nothing Then

            ' This name is stored but not read anywhere in this class.
            _DragObjectName = "lis_colonnes"

            ' The drag starts only on a single left click. A double-click reaches this handler
            ' with Clicks = 2 and goes to the double-click insert instead.
            If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                Me.lis_Colonnes.DoDragDrop(Me.lis_Colonnes.SelectedItem, DragDropEffects.Copy Or DragDropEffects.Move)
            End If
        End If
    End Sub

    Private Sub txt_Filtre_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Filtre.DragDrop
        ' The dropped text goes through the same aliasing and insertion as a double-click. The
        ' insert position is the text box caret, not the drop point.
        Me.Action_Inserer_Colonne(e.Data.GetData(DataFormats.Text).ToString)
    End Sub

    Private Sub txt_Filtre_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Filtre.DragEnter

        ' Only text data is accepted, so drops from other sources show the no-drop cursor and
        ' never reach DragDrop.
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Builds the file path from the startup folder and the pattern with the current language. For
    ''' example, if the language were "en", the path would be StartupPath\SQL_Help_en.txt. If that
    ''' file is missing, it tries the "fr" file instead. Errors from launching the file are
    ''' swallowed, and nothing happens if neither file exists.
    ''' </summary>
    Private Sub Ouvrir_Doc(ByVal p_Fichier As String)
        Dim _Fichier As String = System.Windows.Forms.Application.StartupPath & "\" & String.Format(p_Fichier, g_Local.Language)
        If My.Computer.FileSystem.FileExists(_Fichier) = True Then
            Try
                System.Diagnostics.Process.Start(_Fichier)
            Catch
            End Try
        Else
            _Fichier = System.Windows.Forms.Application.StartupPath & "\" & String.Format(p_Fichier, "fr")
            If My.Computer.FileSystem.FileExists(_Fichier) = True Then
                Try
                    System.Diagnostics.Process.Start(_Fichier)
                Catch
                End Try
            End If
        End If
    End Sub
End Class
'------------------------------------------------------------------------------------------------------------
