Imports System.IO

''' <summary>
''' Choix du dossier qui contient la licence nommée (Nom_Produit.sln) ; le dossier est enregistré
''' dans le fichier CA. Se ferme sur DialogResult.OK une fois le dossier enregistré.
''' </summary>
Public Class frmConfigLicenceNommee
    Inherits Form

    Private ReadOnly _LicenceManager As claLicenceManager
    Private ReadOnly _Nom_Produit As String

    Private ReadOnly txt_Dossier As New TextBox With {.Location = New Point(12, 52), .Width = 390}
    Private ReadOnly lbl_Message As New Label With {.Location = New Point(12, 82), .Size = New Size(476, 40), .ForeColor = Color.DarkRed}

    Public Sub New(ByRef p_LicenceManager As claLicenceManager, ByVal p_Nom_Produit As String)
        _LicenceManager = p_LicenceManager
        ' An empty or Nothing product name falls back to the manager's; it is used only for the
        ' title, while the file searched for always comes from Nom_Fichier.
        _Nom_Produit = If(String.IsNullOrEmpty(p_Nom_Produit), p_LicenceManager.Nom_Produit, p_Nom_Produit)

        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(500, 170)

        Dim btn_Parcourir As New Button With {.Text = "Parcourir...", .Location = New Point(408, 50), .Width = 80}
        Dim btn_OK As New Button With {.Text = "OK", .Location = New Point(322, 130), .Width = 80}
        ' Only Annuler carries a DialogResult; OK keeps the form open until f_Valider has checked
        ' and saved the folder.
        Dim btn_Annuler As New Button With {.Text = "Annuler", .Location = New Point(408, 130), .Width = 80, .DialogResult = DialogResult.Cancel}
        AddHandler btn_Parcourir.Click, AddressOf f_Parcourir
        AddHandler btn_OK.Click, AddressOf f_Valider
        AcceptButton = btn_OK
        CancelButton = btn_Annuler

        Controls.Add(New Label With {.Location = New Point(12, 12), .Size = New Size(476, 36),
                                     .Text = "Dossier partagé qui contient le fichier de licence nommée :"})
        Controls.AddRange({txt_Dossier, btn_Parcourir, lbl_Message, btn_OK, btn_Annuler})
    End Sub

    ''' <summary>
    ''' Example: a manager product name of "Paie" makes the dialog look for "Paie.sln".
    ''' </summary>
    Private ReadOnly Property Nom_Fichier As String
        Get
            Return _LicenceManager.Nom_Produit & ".sln"
        End Get
    End Property

    ''' <summary>
    ''' Must be called before the form is shown; it fills the box with the folder currently saved in
    ''' SLN_Path and clears any earlier message.
    ''' </summary>
    Public Sub Formulaire_Configurer()
        Text = "Licence nommée - " & _Nom_Produit
        txt_Dossier.Text = _LicenceManager.SLN_Path
        lbl_Message.Text = ""
        If _LicenceManager.Icon IsNot Nothing Then Icon = _LicenceManager.Icon
    End Sub

    Private Sub f_Parcourir(ByVal sender As Object, ByVal e As EventArgs)
        ' The browser opens at the folder already typed, if there is one.
        Using dlg As New FolderBrowserDialog With {.SelectedPath = txt_Dossier.Text}
            If dlg.ShowDialog(Me) = DialogResult.OK Then txt_Dossier.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub f_Valider(ByVal sender As Object, ByVal e As EventArgs)
        Dim sDossier As String = txt_Dossier.Text.Trim()
        ' An empty entry is rejected first; otherwise the folder must already hold the licence
        ' file, so a wrong folder is never saved.
        If sDossier = "" OrElse Not File.Exists(Path.Combine(sDossier, Nom_Fichier)) Then
            lbl_Message.Text = "Le fichier " & Nom_Fichier & " est introuvable dans ce dossier."
            Return
        End If
        ' On a failed save the manager's ErrorMsg is shown and the dialog stays open for another
        ' try.
        If Not _LicenceManager.Enregistrer_SLN_Path(sDossier) Then
            lbl_Message.Text = _LicenceManager.ErrorMsg
            Return
        End If
        ' Setting DialogResult on a modal form closes it, so OK is returned only after a
        ' successful save.
        DialogResult = DialogResult.OK
    End Sub

End Class
