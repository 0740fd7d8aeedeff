Imports AdminReflexClient

Public Class LoginTests

    ''' <summary>Shows the login form, validates it empty, then with a name typed; returns what the
    ''' user saw and the form's answer.</summary>
    Private Shared Function Saisir(ByVal p_Form As Form, ByRef p_Resultat As DialogResult) As List(Of String)
        ' Set inside the pilot while the dialog is still open, but asserted only after ShowDialog
        ' has returned and Fenetres has handed back what was seen.
        Dim lRestee As Boolean
        Dim lResultat As DialogResult
        ' ShowDialog blocks this call, so the pilot runs from the Fenetres timer while the form is
        ' modal; the dialog's answer reaches the caller through lResultat.
        Dim lVues = Fenetres(Sub() lResultat = p_Form.ShowDialog(),
                             p_Pilote:=Sub(f)
                                           ' Find with True searches nested containers too, and
                                           ' Single fails the test unless exactly one button named
                                           ' btn_Ok turns up.
                                           Dim lOk = f.Controls.Find("btn_Ok", True).OfType(Of Button).Single()
                                           lOk.PerformClick()
                                           ' With both fields empty, the click must leave the form
                                           ' visible with DialogResult still None; the warning box
                                           ' it raises is recorded by Fenetres and answered Yes.
                                           lRestee = f.Visible AndAlso f.DialogResult = DialogResult.None
                                           CType(f.Controls.Find("txt_Login", True)(0), CalreVo.Controls.VSTextBox).BoxText = "dupont"
                                           CType(f.Controls.Find("txt_Password", True)(0), CalreVo.Controls.VSTextBox).BoxText = "secret"
                                           ' This second click, with a name and password typed, is
                                           ' the one expected to close the form with OK; the pilot
                                           ' must leave the form closed.
                                           lOk.PerformClick()
                                       End Sub)
        Assert.True(lRestee)
        p_Resultat = lResultat
        Return lVues
    End Function

    <Fact>
    Public Sub BothLoginFormsRefuseAnEmptyNameThenGiveBackTheLoginTyped()
        Dim lResultat As DialogResult
        Dim lUser As New frmLoginUser
        ' Configured before it is shown; the SA form below instead starts from Login and Password
        ' set to empty strings, so both begin blank.
        lUser.Formulaire_Configurer()
        Dim lVues = Saisir(lUser, lResultat)
        Assert.Contains("Veuillez saisir un nom d'utilisateur", lVues)
        Assert.Equal(DialogResult.OK, lResultat)
        Assert.Equal("dupont", lUser.Login)
        Assert.Equal("secret", lUser.Password)

        Dim lSA As New frmLoginSA With {.Login = "", .Password = ""}
        lVues = Saisir(lSA, lResultat)
        Assert.Contains("Veuillez saisir un nom d'utilisateur", lVues)
        Assert.Equal(DialogResult.OK, lResultat)
        Assert.Equal("dupont", lSA.Login)
        Assert.Equal("secret", lSA.Password)
    End Sub

End Class
