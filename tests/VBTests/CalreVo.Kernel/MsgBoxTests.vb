Imports CalreVo.Kernel

Public Class MsgBoxTests

    Private Shared Function Boutons(ByVal p_Parent As Control) As IEnumerable(Of Button)
        Return p_Parent.Controls.OfType(Of Button)().Concat(p_Parent.Controls.Cast(Of Control)().SelectMany(AddressOf Boutons))
    End Function

    ' Shows the box and clicks the button that bears p_Texte once the box is on screen.
    Private Shared Function Cliquer(ByVal p_Texte As String) As eMsgBoxResult
        Using oTimer As New Timer With {.Interval = 100}
            AddHandler oTimer.Tick, Sub()
                                        For Each oForm As Form In Application.OpenForms
                                            If TypeOf oForm Is frmMsgBox AndAlso oForm.Visible Then
                                                Boutons(oForm).First(Function(b) b.Text = p_Texte).PerformClick()
                                                Return
                                            End If
                                        Next
                                    End Sub
            oTimer.Start()
            Return frmMsgBox.ShowMsg("Message", "", "Excel", "Continuer", "Annuler", eMsgBoxIcon.Question, "Test")
        End Using
    End Function

    <Fact>
    Public Sub EachButtonAnswersWithItsPosition()
        ' The callers rely on: 2nd text = eYes/Choice1, 3rd text = eNo/Choice2 (value 3), last text = Cancel.
        Assert.Equal(eMsgBoxResult.eYes, Cliquer("Excel"))
        Dim r = Cliquer("Continuer")
        Assert.Equal(eMsgBoxResult.eNo, r)
        Assert.Equal(3, CInt(r))
        Assert.Equal(eMsgBoxResult.Cancel, Cliquer("Annuler"))
    End Sub

End Class
