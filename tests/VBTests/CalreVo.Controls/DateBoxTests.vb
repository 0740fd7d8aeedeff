Imports CalreVo.Controls

''' <summary>The date and duration boxes: what they show for a value and what they read back.</summary>
Public Class DateBoxTests

    ''' <summary>
    ''' Exposes the protected f_Valider_Saisie. Valide passes False, while ValideDansLesBornes uses
    ''' the default argument, which is the call that refuses a date past the last allowed one.
    ''' </summary>
    Private Class DateBox
        Inherits VSDateTimeBox
        Public Function Valide() As Boolean
            Return f_Valider_Saisie(False)
        End Function
        Public Function ValideDansLesBornes() As Boolean
            Return f_Valider_Saisie()
        End Function
    End Class

    <Fact>
    Public Sub DateBoxShowsItsDateAndCompletesAShortTypedDate()
        EnFrancais(Sub()
                       Dim lBox As New DateBox With {.BoxDate = New Date(2024, 7, 14)}
                       Assert.Equal("14/07/2024", lBox.Text)
                       ' Day and month typed without the year take the current year.
                       lBox.Controls.OfType(Of TextBox).First(Function(t) t.Text = lBox.Text).Text = "0312"
                       Assert.True(lBox.Valide())
                       ' The expected date is built from Today.Year because the missing year is
                       ' filled with the current one.
                       Assert.Equal(New Date(Today.Year, 12, 3), lBox.BoxDate)
                       Assert.Equal("03/12/" & Today.Year, lBox.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DateBeyondTheLastAllowedDateIsRefused()
        EnFrancais(Sub()
                       ' The session sets this shared text at start; the refusal message is built from it.
                       VSDateTimeBox.Msg_MinMax = "La date doit être comprise entre {0} et {1}"
                       Dim lBox As New DateBox With {.BoxDate = New Date(2024, 7, 14)}
                       lBox.Controls.OfType(Of TextBox).First(Function(t) t.Text = lBox.Text).Text = "01/01/3000"
                       Dim lValide As Boolean
                       ' Exactly one message box is raised and closed; the validation returns
                       ' False and BoxDate keeps its earlier value of 14/07/2024.
                       Assert.Single(MessagesFermes(Sub() lValide = lBox.ValideDansLesBornes()))
                       Assert.False(lValide)
                       Assert.Equal(New Date(2024, 7, 14), lBox.BoxDate)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DateTimeBoxShowsTheTimeBesideTheDate()
        EnFrancais(Sub()
                       ' BoxDataType is set in the initializer, before BoxDate is assigned, so the
                       ' time is shown in its own box beside the date.
                       Dim lBox As New DateBox With {.BoxDataType = eDateTimeBoxDataType.DateTime}
                       lBox.BoxDate = New Date(2024, 7, 14, 9, 30, 0)
                       Dim lTextes = lBox.Controls.OfType(Of TextBox).Select(Function(t) t.Text).ToList()
                       Assert.Contains("14/07/2024", lTextes)
                       Assert.Contains("09:30", lTextes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DurationBoxSplitsMinutesIntoHoursAndMinutesAndReadsThemBack()
        ' 135 minutes splits into 2 in the hours box cstH and 15 in the minutes box cstM.
        Dim lBox As New VSDurationBox With {.BoxDuration = 135}
        Dim lMinutes = lBox.Controls.OfType(Of NumericUpDown).Single(Function(n) n.Name = "cstM")
        Dim lHeures = lBox.Controls.OfType(Of NumericUpDown).Single(Function(n) n.Name = "cstH")
        Assert.Equal(2D, lHeures.Value)
        Assert.Equal(15D, lMinutes.Value)
        Using f As New Form()
            f.Controls.Add(lBox)
            f.Show()
            ' After the minutes go to 3, validating the shown form makes the box read back 2 × 60
            ' + 3 = 123.
            lMinutes.Value = 3
            Assert.True(f.ValidateChildren())
            Assert.Equal(123, CInt(lBox.BoxDuration))
        End Using
    End Sub

End Class
