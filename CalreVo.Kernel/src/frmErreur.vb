''' <summary>
''' Rapport d'une erreur non traitée : l'utilisateur peut copier le rapport, continuer
''' (DialogResult.Ignore) ou quitter l'application (DialogResult.Abort).
''' Renseigner les propriétés puis appeler Formulaire_Configurer avant ShowDialog.
''' </summary>
Public Class frmErreur
    Inherits Form

    ''' <summary>
    ''' All default to empty and are copied into the report as they are, so any field not set leaves
    ''' a blank entry.
    ''' </summary>
    Public Property AppName As String = ""
    Public Property Version As String = ""
    Public Property Organisation As String = ""
    Public Property AdminName As String = ""
    Public Property AdminEmail As String = ""
    Public Property SupportEmail As String = ""
    Public Property UserName As String = ""
    Public Property UserEmail As String = ""
    ''' <summary>Où l'erreur a été interceptée.</summary>
    Public Property Source_Exception As String = ""

    Private ReadOnly lbl_Message As New Label With {.Dock = DockStyle.Top, .Height = 60}
    Private ReadOnly txt_Rapport As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True,
                                                      .ScrollBars = ScrollBars.Both, .WordWrap = False}

    Public Sub New()
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(640, 420)
        MinimizeBox = False
        ShowInTaskbar = True
        Padding = New Padding(10)

        ' RightToLeft flow puts the first button added, Quitter, at the far right.
        Dim pnlBoutons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft,
                                                    .AutoSize = True, .Padding = New Padding(0, 8, 0, 0)}
        Dim btn_Quitter As New Button With {.Text = "Quitter l'application", .AutoSize = True, .DialogResult = DialogResult.Abort}
        Dim btn_Continuer As New Button With {.Text = "Continuer", .AutoSize = True, .DialogResult = DialogResult.Ignore}
        Dim btn_Copier As New Button With {.Text = "Copier le rapport", .AutoSize = True}
        ' Copier carries no DialogResult, so copying leaves the form open.
        AddHandler btn_Copier.Click, Sub() Clipboard.SetText(txt_Rapport.Text)
        pnlBoutons.Controls.AddRange({btn_Quitter, btn_Continuer, btn_Copier})
        ' Enter and Escape both continue; quitting the application takes an explicit click.
        AcceptButton = btn_Continuer
        CancelButton = btn_Continuer

        Controls.Add(txt_Rapport)
        Controls.Add(lbl_Message)
        Controls.Add(pnlBoutons)
    End Sub

    ''' <summary>Construit le rapport de l'erreur p_Exception.</summary>
    Public Sub Formulaire_Configurer(ByVal p_Exception As Exception)
        Text = AppName & " - Erreur"
        ' When SupportEmail is empty the sentence ends after the administrator, with no support
        ' address.
        lbl_Message.Text = "Une erreur inattendue s'est produite : " & p_Exception.Message & vbCrLf &
                           "Transmettez ce rapport à votre administrateur (" & AdminName & " " & AdminEmail & ")" &
                           If(SupportEmail = "", ".", " ou au support (" & SupportEmail & ").")
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Application : " & AppName & " " & Version)
        sb.AppendLine("Organisation : " & Organisation)
        sb.AppendLine("Utilisateur : " & UserName & " " & UserEmail)
        sb.AppendLine("Date : " & Now.ToString("yyyy-MM-dd HH:mm:ss"))
        sb.AppendLine("Système : " & Environment.OSVersion.ToString() & ", poste " & Environment.MachineName)
        If Source_Exception <> "" Then sb.AppendLine("Source : " & Source_Exception)
        sb.AppendLine()
        sb.AppendLine(p_Exception.ToString())
        ' Line endings become CRLF so the multiline TextBox breaks lines: "a\r\nb\nc" turns into
        ' "a\r\r\nb\r\nc" after the first Replace, then into "a\r\nb\r\nc" after the second.
        txt_Rapport.Text = sb.ToString().Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf)
    End Sub

End Class
