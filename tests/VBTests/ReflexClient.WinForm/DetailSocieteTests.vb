Imports ReflexClient.WinForm

Public Class DetailSocieteTests

    <Fact>
    Public Sub UnloadingTheCompanyFormBeforeItsInitialisationClosesAndDisposesIt()
        Dim oForm As New frmDetailSociete()

        ' UnloadDefInstance runs on a form that was never shown; it must dispose that form and
        ' clear DefInstance.
        frmDetailSociete.UnloadDefInstance()

        Assert.True(oForm.IsDisposed)
        Assert.Null(frmDetailSociete.DefInstance)
    End Sub

End Class
