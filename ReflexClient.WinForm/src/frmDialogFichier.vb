''' <summary>
''' A modal dialog that lets the user pick an existing, non-empty file within a size limit, then
''' returns its path and its size in KB. The caller sets TailleMaxFichierEnKo and calls
''' Formulaire_Configurer before showing the form. The text box's right button opens a file picker
''' that fills the box. OK runs the validation, which stores the path and size and raises the flag
''' that OnClosing turns into DialogResult.OK. Escape, Cancel or closing the window leaves the flag
''' unset, which gives Abort.
''' </summary>
Public Class frmDialogFichier

#Region "Déclaration des variables globales"

    Dim _Btn_OK_clic As Boolean = False
    Dim _Path_Fichier As String = ""
    ''' <summary>
    ''' Int32.MaxValue acts as "no limit" until the caller sets one.
    ''' </summary>
    Dim _TailleMaxFichierEnKo As Integer = Int32.MaxValue
    Dim _Taille_Fichier_Ko As Integer = 0

#End Region

#Region "Déclaration des propriétés"

    Public Property TailleMaxFichierEnKo() As Integer
        Get
            Return _TailleMaxFichierEnKo
        End Get
        Set(ByVal Value As Integer)
            _TailleMaxFichierEnKo = Value
        End Set
    End Property

    ReadOnly Property Taille_Fichier_Ko() As Integer
        Get
            Return _Taille_Fichier_Ko
        End Get
    End Property

    ReadOnly Property Path_Fichier() As String
        Get
            Return _Path_Fichier
        End Get
    End Property

#End Region

#Region "Gestion formulaire"

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Every way of closing passes through here, so the dialog result is decided only from the OK
    ''' flag.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If _Btn_OK_clic = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        End If
    End Sub

    Public Sub Formulaire_Configurer(ByVal p_Titre As String, _
                              ByVal p_Desc As String, _
                              ByVal p_Path_Defaut As String)

        Me.Text = p_Titre
        Me.lbl_Chemin.Text = p_Desc
        Me.txt_Chemin.BoxText = p_Path_Defaut
        ' The default path is also the starting folder of the file picker.
        Me._Path_Fichier = p_Path_Defaut
        Formulaire_Charger_Images()

    End Sub

    Private Sub Formulaire_Charger_Images()
        ' Images pour les boutons
        Me.txt_Chemin.RbtnImage = Me.iml_boutons.Images(0)

    End Sub

    Private Function Formulaire_Valider_Saisie(ByVal p_Chemin As String) As Boolean

        If String.IsNullOrEmpty(p_Chemin) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#2124", "Veuillez choisir un chemin valide."), _
                        MsgBoxStyle.Critical, _
                        "")
            Return False
        End If

        If Not My.Computer.FileSystem.FileExists(txt_Chemin.BoxText) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1133", "Ce fichier n'existe pas.  Veuillez choisir un chemin valide."), _
                    MsgBoxStyle.Critical, _
                        "")
            Return False
        End If

        Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(p_Chemin)
        ' The size limit is widened to Long before multiplying, so even Int32.MaxValue KB does not
        ' overflow. For example, 2048 KB allows at most 2,097,152 bytes.
        If fi.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1134", "Le fichier ne peut pas être vide"), _
                       MsgBoxStyle.Critical, _
                           "")
            Return False

        ElseIf fi.Length > CLng(_TailleMaxFichierEnKo) * 1024 Then
            ' The limit is shown in MB using floating division, so 5120 KB displays as 5 and 1500
            ' KB displays as 1.46484375.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1135", "La taille du fichier dépasse la limite autorisée de %1 Mo", CStr(_TailleMaxFichierEnKo / 1024)), _
                          MsgBoxStyle.Critical, _
                              "")
            Return False

        Else
            _Path_Fichier = txt_Chemin.BoxText
            ' Integer division truncates, so a 1,500-byte file reports 1 KB.
            _Taille_Fichier_Ko = CInt(fi.Length \ 1024)
            Return True

        End If


    End Function

    Private Sub txt_Chemin_xxx_Click(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) Handles txt_Chemin.RightButtonClick

        Dim dlg As New OpenFileDialog

        dlg.InitialDirectory = _Path_Fichier
        dlg.Filter = "All files (*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = False
        dlg.Multiselect = False
        dlg.Title = Me.Text

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txt_Chemin.BoxText = dlg.FileName
        End If

        dlg = Nothing

    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btn_OK.Click

        ' If validation fails, the form stays open with focus back on the path box and the OK flag
        ' still False.
        If Formulaire_Valider_Saisie(txt_Chemin.BoxText) = False Then
            txt_Chemin.Focus()
            Exit Sub

        Else
            ' The flag must be set before Close so that OnClosing picks OK.
            _Btn_OK_clic = True
            Me.Close()
        End If

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.Close()

    End Sub

#End Region

End Class
