Imports System.IO
Imports System.Reflection
Imports ReflexClient.WinForm

Public Class DialogNomCubeListeTests

    ' Runs p_Action while answering any message box it opens.
    Private Shared Sub SansMessage(ByVal p_Action As Action)
        ' A Windows Forms timer ticks on the UI thread, so every 50 ms it can act only while the
        ' action's modal box runs its own message loop.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        ' Boxes are recognised by the type name alone, and at most
                                        ' one is closed per tick.
                                        If oForm.GetType().Name = "MessageBoxForm" AndAlso oForm.Visible Then
                                            oForm.Close()
                                            Return
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        p_Action()
        oTimer.Stop()
    End Sub

    <Fact>
    Public Sub OpeningWithNoFileSelectedKeepsTheDialogOpen()
        Dim sDossier As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sDossier)
        ' The empty Ventes.xlsx gives the folder a file under the *.xlsx filter, while the default
        ' name Achats.xlsx matches none.
        File.WriteAllText(Path.Combine(sDossier, "Ventes.xlsx"), "")
        Try
            Using oDialogue As New frmDialogNomCubeListe()
                ' Read mode: the default matches no file of the folder, so nothing is selected.
                oDialogue.Formulaire_Configurer(False, False, "Achats.xlsx", sDossier, {"*.xlsx"})
                oDialogue.Show()

                ' OK is clicked with nothing selected; any box this opens is closed, and the
                ' dialog must stay visible without an OK result.
                SansMessage(Sub() CType(oDialogue.Controls.Find("btn_OK", True)(0), Button).PerformClick())

                Assert.True(oDialogue.Visible)
                Assert.NotEqual(DialogResult.OK, oDialogue.DialogResult)
            End Using
        Finally
            ' Deletes the folder and its file even when an assertion fails.
            Directory.Delete(sDossier, True)
        End Try
    End Sub

End Class
