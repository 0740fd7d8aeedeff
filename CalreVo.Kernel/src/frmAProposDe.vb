''' <summary>
''' Fenêtre "A propos" : logiciel, version, copyright, liens et état de la licence, avec
''' l'installation d'un fichier de licence (claLicenceManager.LicenceModifiee passe alors à True).
''' </summary>
Public Class frmAProposDe
    Inherits Form

    ''' <summary>
    ''' Supplies the application name, version, icon, licence validity and licence text; OnLoad,
    ''' f_Texte_Fermer and f_Installer_Licence all read it, so the dialog always shows the manager's
    ''' current state.
    ''' </summary>
    Private ReadOnly _LicenceManager As claLicenceManager
    Private ReadOnly _Demarrage_Application As Boolean

    Public Property Texte_Copyright As String = ""
    Public Property Logo As Image
    Public Property IconPng As Image
    Public Property BackColorLogo As Color = Color.White
    ''' <summary>Liens affichés : texte du lien -> adresse.</summary>
    Public Property DicUrl As New Dictionary(Of String, String)
    ''' <summary>Propose le lien de recherche des mises à jour (première adresse de DicUrl).</summary>
    Public Property RechercheMAJActivee As Boolean

    ''' <summary>
    ''' Kept as a field rather than built in OnLoad because f_Installer_Licence rewrites its text
    ''' after an install; the maximum width of 440 with height 0 makes long licence text wrap onto
    ''' more lines instead of widening the dialog.
    ''' </summary>
    Private ReadOnly lbl_Licence As New Label With {.AutoSize = True, .MaximumSize = New Size(440, 0)}

    ''' <param name="p_Demarrage_Application">Ouverte au démarrage : le bouton de fermeture propose de quitter si la licence n'est pas valide.</param>
    Public Sub New(ByVal p_LicenceManager As claLicenceManager, ByVal p_Demarrage_Application As Boolean)
        _LicenceManager = p_LicenceManager
        _Demarrage_Application = p_Demarrage_Application
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' Shown in the taskbar only when opened at start-up, when no main window exists yet to own
        ' it.
        ShowInTaskbar = p_Demarrage_Application
        StartPosition = FormStartPosition.CenterScreen
        ' With GrowAndShrink the form sizes itself to the panel built in OnLoad, so no fixed
        ' ClientSize is needed.
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
    End Sub

    ''' <summary>
    ''' The controls are built here rather than in the constructor so that Logo, Texte_Copyright,
    ''' DicUrl and RechercheMAJActivee set after construction are used; changing them after the form
    ''' has loaded has no effect.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim oLm As claLicenceManager = _LicenceManager
        Text = "A propos de " & oLm.Texte_Application
        If oLm.Icon IsNot Nothing Then Icon = oLm.Icon

        Dim pnl As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .WrapContents = False,
                                             .Dock = DockStyle.Fill, .Padding = New Padding(12)}
        If Logo IsNot Nothing Then
            pnl.Controls.Add(New PictureBox With {.Image = Logo, .SizeMode = PictureBoxSizeMode.AutoSize, .BackColor = BackColorLogo})
        End If
        Dim pnlTitre As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        If IconPng IsNot Nothing Then pnlTitre.Controls.Add(New PictureBox With {.Image = IconPng, .SizeMode = PictureBoxSizeMode.AutoSize})
        pnlTitre.Controls.Add(New Label With {.AutoSize = True, .Font = New Font(Font, FontStyle.Bold),
                                              .Text = oLm.Texte_Application & " " & oLm.Version_Application})
        pnl.Controls.Add(pnlTitre)
        If Texte_Copyright <> "" Then pnl.Controls.Add(New Label With {.AutoSize = True, .Text = "Copyright " & Texte_Copyright})
        For Each kv As KeyValuePair(Of String, String) In DicUrl
            pnl.Controls.Add(f_Lien(kv.Key, kv.Value))
        Next
        ' The update link reuses the first address of DicUrl.Values; the Count test keeps First
        ' from throwing on an empty dictionary.
        If RechercheMAJActivee AndAlso DicUrl.Count > 0 Then
            pnl.Controls.Add(f_Lien("Rechercher les mises à jour", DicUrl.Values.First()))
        End If
        pnl.Controls.Add(lbl_Licence)

        Dim pnlBoutons As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        Dim btn_Licence As New Button With {.Text = "Installer une licence...", .AutoSize = True}
        Dim btn_Fermer As New Button With {.AutoSize = True, .DialogResult = DialogResult.OK}
        ' After an install attempt the close button is relabelled, since a licence that has just
        ' become valid at start-up turns "Quitter" into "Fermer".
        AddHandler btn_Licence.Click, Sub()
                                          f_Installer_Licence()
                                          btn_Fermer.Text = f_Texte_Fermer()
                                      End Sub
        btn_Fermer.Text = f_Texte_Fermer()
        pnlBoutons.Controls.AddRange({btn_Licence, btn_Fermer})
        pnl.Controls.Add(pnlBoutons)
        ' One button serves for Enter and Escape, so the dialog always returns DialogResult.OK; a
        ' caller that must quit on an invalid licence has to check Licence_Valide itself.
        AcceptButton = btn_Fermer
        CancelButton = btn_Fermer
        Controls.Add(pnl)

        lbl_Licence.Text = oLm.Texte_Etat_Licence()
        ' The base call comes after the layout is built, so Load handlers already see every
        ' control.
        MyBase.OnLoad(e)
    End Sub

    Private Function f_Texte_Fermer() As String
        ' Example: opened at start-up with an invalid licence gives "Quitter"; opened from the
        ' menu gives "Fermer" whatever the licence.
        Return If(_Demarrage_Application AndAlso Not _LicenceManager.Licence_Valide, "Quitter", "Fermer")
    End Function

    Private Shared Function f_Lien(ByVal p_Texte As String, ByVal p_Url As String) As LinkLabel
        Dim lnk As New LinkLabel With {.Text = p_Texte, .AutoSize = True}
        ' The lambda captures this call's p_Url, so each link opens its own address.
        AddHandler lnk.LinkClicked, Sub() claWebClient.Atteindre_URL(p_Url)
        Return lnk
    End Function

    Private Sub f_Installer_Licence()
        Using dlg As New OpenFileDialog With {.Title = "Fichier de licence", .Filter = "Licence (*.lic)|*.lic|Tous les fichiers (*.*)|*.*"}
            ' Cancelling the file choice returns before the licence label is refreshed.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' On failure the manager's ErrorMsg is shown, and the label below is still refreshed.
            If Not _LicenceManager.Installer_Licence(dlg.FileName) Then
                MsgBox(_LicenceManager.ErrorMsg, MsgBoxStyle.Exclamation, Text)
            End If
        End Using
        lbl_Licence.Text = _LicenceManager.Texte_Etat_Licence()
    End Sub

End Class
