Imports System.Reflection
Imports CalreVo.Controls
Imports ReflexClient.WinForm

Public Class DialogPasswordTests

    ' Runs p_Action and answers the first message box it opens; gives back the box's text.
    Private Shared Function Message(ByVal p_Action As Action) As String
        ' sTexte stays Nothing when no box opens during the action, and Nothing is then returned.
        Dim sTexte As String = Nothing
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        If oForm.GetType().Name = "MessageBoxForm" AndAlso oForm.Visible Then
                                            ' The timer stops at the first box found, so only that
                                            ' box's text is captured.
                                            oTimer.Stop()
                                            ' msgbox_text is a non-public field of the box's form,
                                            ' read by reflection before the form is closed.
                                            sTexte = CStr(oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm))
                                            oForm.Close()
                                            Return
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        p_Action()
        oTimer.Stop()
        Return sTexte
    End Function

    Private Shared Function Valider(ByVal p_Dialogue As frmDialogPassword, ByVal p_Nouveau As String, ByVal p_Confirmation As String) As String
        ' Controls.Find searches nested containers because its second argument is True; both boxes
        ' are filled through VSTextBox.BoxText before OK is clicked.
        CType(p_Dialogue.Controls.Find("txt_Nouveau_Mot_de_Passe", True)(0), VSTextBox).BoxText = p_Nouveau
        CType(p_Dialogue.Controls.Find("txt_Confirmation_Mot_de_Passe", True)(0), VSTextBox).BoxText = p_Confirmation
        Return Message(Sub() CType(p_Dialogue.Controls.Find("btn_OK", True)(0), Button).PerformClick())
    End Function

    <Fact>
    Public Sub TheDialogRefusesAShortPasswordAMissingAndAWrongConfirmationAndStaysOpen()
        Using oDialogue As New frmDialogPassword()
            oDialogue.Show()

            ' The three checks run in turn on the same open dialog: "ab" has two characters, below
            ' the range of 3 to 10, then an empty confirmation, then "secreT", which differs only
            ' in case, is refused.
            Assert.Equal("Le mot de passe doit être renseigné et comporter de 3 à 10 caractères.", Valider(oDialogue, "ab", "ab"))
            Assert.Equal("Vous devez confirmer le mot de passe saisi.", Valider(oDialogue, "secret", ""))
            Assert.Equal("Erreur dans la confirmation du mot de passe.", Valider(oDialogue, "secret", "secreT"))

            Assert.True(oDialogue.Visible)
            Assert.NotEqual(DialogResult.OK, oDialogue.DialogResult)
        End Using
    End Sub

End Class
