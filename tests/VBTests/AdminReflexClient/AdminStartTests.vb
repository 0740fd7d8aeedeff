Imports AdminReflexClient

Public Class AdminStartTests

    <Fact>
    Public Sub WithNoLicenceTheStartShowsItsSplashThenTheAboutDialogAndEnds()
        Dim lVues = Fenetres(Sub() [Global].Main())

        ' The About dialog stood over the splash, and nothing else opened.
        Assert.Equal({"[frmAProposDe] frmDemarrage"}, lVues)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Visible)
    End Sub

End Class
