''' <summary>
''' Réponse de frmMsgBox.ShowMsg : CustomN est le bouton du N-ième texte, Cancel le bouton du
''' dernier texte (ou la touche Echap), Abort la fenêtre fermée sans choisir de bouton.
''' Pour les usages Oui/Non ou à deux choix, eYes et Choice1 désignent le 2e bouton, eNo et
''' Choice2 le 3e.
''' </summary>
Public Enum eMsgBoxResult
    Abort = 0
    Custom1 = 1
    Custom2 = 2
    Custom3 = 3
    Cancel = 4
    eYes = Custom2
    Choice1 = Custom2
    eNo = Custom3
    Choice2 = Custom3
End Enum

Public Enum eMsgBoxIcon
    Question = 1
    [Error] = 2
    Critical = 3
    ShowError = 4
End Enum

''' <summary>
''' Boîte de message dont les boutons portent les textes de l'appelant (un texte vide : pas de bouton).
''' </summary>
Public Class frmMsgBox
    Inherits Form

    Private _Resultat As eMsgBoxResult = eMsgBoxResult.Abort

    ''' <summary>
    ''' Affiche p_Message avec jusqu'à quatre boutons, de gauche à droite : p_Bouton1 (Custom1),
    ''' p_Bouton2 (Custom2 = eYes = Choice1), p_Bouton3 (Custom3 = eNo = Choice2) et p_Annuler (Cancel).
    ''' </summary>
    Public Shared Function ShowMsg(ByVal p_Message As String, ByVal p_Bouton1 As String, ByVal p_Bouton2 As String,
                                   ByVal p_Bouton3 As String, ByVal p_Annuler As String,
                                   ByVal p_Icone As eMsgBoxIcon, ByVal p_Titre As String) As eMsgBoxResult
        Using oFrm As New frmMsgBox(p_Message, {p_Bouton1, p_Bouton2, p_Bouton3, p_Annuler}, p_Icone, p_Titre)
            oFrm.ShowDialog()
            Return oFrm._Resultat
        End Using
    End Function

    Private Sub New(ByVal p_Message As String, ByVal p_Boutons() As String, ByVal p_Icone As eMsgBoxIcon, ByVal p_Titre As String)
        Text = p_Titre
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Padding = New Padding(12)

        Dim pnlBoutons As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True,
                                                    .WrapContents = False, .Anchor = AnchorStyles.Right, .Padding = New Padding(0, 12, 0, 0)}
        ' Ajoutés de droite à gauche : Annuler, puis les textes 3, 2 et 1.
        For i As Integer = p_Boutons.Length - 1 To 0 Step -1
            If String.IsNullOrEmpty(p_Boutons(i)) Then Continue For
            Dim btn As New Button With {.Text = p_Boutons(i), .AutoSize = True, .MinimumSize = New Size(90, 26),
                                        .Tag = If(i = 3, eMsgBoxResult.Cancel, CType(i + 1, eMsgBoxResult))}
            AddHandler btn.Click, AddressOf f_Bouton_Click
            pnlBoutons.Controls.Add(btn)
            If i = 3 Then CancelButton = btn
            AcceptButton = btn
        Next

        Dim pnlMessage As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        Dim oIcone As Icon = If(p_Icone = eMsgBoxIcon.Question, SystemIcons.Question,
                                If(p_Icone = 0, Nothing, SystemIcons.Error))
        If oIcone IsNot Nothing Then
            pnlMessage.Controls.Add(New PictureBox With {.Image = oIcone.ToBitmap(), .Size = New Size(40, 40), .SizeMode = PictureBoxSizeMode.CenterImage})
        End If
        pnlMessage.Controls.Add(New Label With {.Text = p_Message, .AutoSize = True, .MaximumSize = New Size(520, 0),
                                                .Padding = New Padding(6, 10, 0, 0)})

        Dim tlp As New TableLayoutPanel With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ColumnCount = 1, .RowCount = 2}
        tlp.Controls.Add(pnlMessage, 0, 0)
        tlp.Controls.Add(pnlBoutons, 0, 1)
        Controls.Add(tlp)
    End Sub

    Private Sub f_Bouton_Click(ByVal sender As Object, ByVal e As EventArgs)
        _Resultat = CType(CType(sender, Button).Tag, eMsgBoxResult)
        Close()
    End Sub

End Class
