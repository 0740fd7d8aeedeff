Imports ReflexClient.Common
Imports ReflexClient.WinForm

Public Class PickerStandardTests

    <Fact>
    Public Sub APickerShownForATableItDoesNotListEndsWithAbort()
        Using oPicker As New frmPickerStandard()
            ' The picker is configured for crmd_contact, a table it does not list.
            oPicker.Formulaire_Configurer(New claBag(False), eSchemaTable.crmd_contact)

            ' Clicks OK if the picker stays open.
            Dim oTimer As New Timer With {.Interval = 500}
            ' The timer stops itself before clicking, so OK is pressed at most once, half a second
            ' after the modal loop starts.
            AddHandler oTimer.Tick, Sub()
                                        oTimer.Stop()
                                        CType(oPicker.Controls.Find("btn_OK", True)(0), Button).PerformClick()
                                    End Sub
            oTimer.Start()
            ' ShowDialog blocks until the form closes; the result must be Abort, not the OK the
            ' timer would give if the picker stayed open.
            Dim oResultat As DialogResult = oPicker.ShowDialog()
            oTimer.Stop()

            Assert.Equal(DialogResult.Abort, oResultat)
        End Using
    End Sub

End Class
