Imports CalreVo.Controls
Imports ReflexClient.WinForm

Public Class ProfileRestrictionsTests

    <Fact>
    Public Sub ARestrictionOnAPropertyOfABaseControlClassIsUndone()
        ' ReadOnly is declared by VSTextBox, the base class of the phone box.
        Using oPhone As New VSPhoneTextBox()
            Dim oModif As New Controle_Modification_Habilitation()
            Assert.True(oModif.Positionne_Propriete(oPhone, "ReadOnly", True))
            Assert.True(oPhone.ReadOnly)

            Assert.True(oModif.Retaure_Valeur())
            Assert.False(oPhone.ReadOnly)
        End Using
    End Sub

End Class
