Imports CalreVo.Controls

''' <summary>What the VSTextBox kinds let through as typed, and what they accept once typed.</summary>
Public Class TextBoxTests

    ''' <summary>Opens the protected key and validation steps a form goes through.</summary>
    Private Class NumberBox
        Inherits VSTextBox
        ''' <summary>
        ''' Laisse passes one character through the box's protected KeyPress handler, as a form
        ''' would. It returns True when the handler leaves Handled False, meaning the key reaches
        ''' the text.
        ''' </summary>
        Public Function Laisse(ByVal c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            TextBox1_KeyPress(Me, e)
            Return Not e.Handled
        End Function
        ''' <summary>
        ''' Accepte calls the protected validation step directly. p_Valeur is ByRef, so the parsed
        ''' value comes back to the caller; for example, "42" gives 42.
        ''' </summary>
        Public Function Accepte(ByVal p_Texte As String, ByRef p_Valeur As Object) As Boolean
            Return f_Valider_Saisie(p_Texte, p_Valeur)
        End Function
    End Class

    ''' <summary>
    ''' PhoneBox opens the same KeyPress handler on VSPhoneTextBox, which applies its own key
    ''' filter.
    ''' </summary>
    Private Class PhoneBox
        Inherits VSPhoneTextBox
        Public Function Laisse(ByVal c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            TextBox1_KeyPress(Me, e)
            Return Not e.Handled
        End Function
    End Class

    <Fact>
    Public Sub IntegerBoxLetsDigitsAndSignThroughButNotLetters()
        ' The integer kind is checked key by key: digits and a minus sign pass, and letters are
        ' stopped before they reach the text.
        Dim lBox As New NumberBox With {.BoxDataType = eTextBoxDataType.Integer}
        Assert.True(lBox.Laisse("5"c))
        Assert.True(lBox.Laisse("-"c))
        Assert.False(lBox.Laisse("a"c))
    End Sub

    <Fact>
    Public Sub IntegerBoxAcceptsAValueInsideItsBoundsAndRefusesOneAbove()
        EnFrancais(Sub()
                       Dim lBox As New NumberBox With {.BoxDataType = eTextBoxDataType.Integer, .MinValue = 1, .MaxValue = 100}
                       Dim v As Object = Nothing
                       Assert.True(lBox.Accepte("42", v))
                       Assert.Equal(42, CInt(v))
                       Dim lRefus As Boolean
                       ' Inside the bounds 1 to 100, "42" passes with no message. "500" is above
                       ' MaxValue, so it is refused and must raise exactly one message, which
                       ' MessagesFermes collects.
                       Dim lMessages = MessagesFermes(Sub() lRefus = Not lBox.Accepte("500", v))
                       Assert.True(lRefus)
                       Assert.Single(lMessages)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DecimalBoxReadsTheFrenchDecimalComma()
        EnFrancais(Sub()
                       Dim lBox As New NumberBox With {.BoxDataType = eTextBoxDataType.Decimal}
                       ' The comma is let through as a key, and "12,5" must come back as the
                       ' decimal 12.5 rather than 125.
                       Assert.True(lBox.Laisse(","c))
                       Dim v As Object = Nothing
                       Assert.True(lBox.Accepte("12,5", v))
                       Assert.Equal(12.5D, CDec(v))
                   End Sub)
    End Sub

    <Fact>
    Public Sub RefusedTextSetFromCodeLeavesTheValueAsItWas()
        EnFrancais(Sub()
                       Dim lBox As New NumberBox With {.BoxDataType = eTextBoxDataType.Integer, .MinValue = 1, .MaxValue = 100}
                       Dim lAvant = lBox.BoxText
                       ' Setting Text from code goes through the same validation: "500" is refused
                       ' with one message, and BoxText keeps its earlier value.
                       Assert.Single(MessagesFermes(Sub() lBox.Text = "500"))
                       Assert.Equal(lAvant, lBox.BoxText)
                   End Sub)
    End Sub

    <Fact>
    Public Sub IntegerBoxTakesANumberBeyondTheLongRangeWithoutThrowing()
        Dim lBox As New NumberBox With {.BoxDataType = eTextBoxDataType.Integer}
        ' Twenty nines exceed the Long range. The box must take the text without throwing, and
        ' GetIntegerValue then gives 0.
        lBox.BoxText = "99999999999999999999"
        Assert.Equal(0, lBox.GetIntegerValue())
    End Sub

    ''' <summary>
    ''' Pays builds the country table that the phone box reads, keyed on code. FR has a pattern and
    ''' lengths; BE has an empty pattern and zero lengths.
    ''' </summary>
    Private Shared Function Pays() As DataTable
        Dim t As New DataTable("pays")
        For Each c In {"code", "name", "callingCode", "phoneFormat"}
            t.Columns.Add(c, GetType(String))
        Next
        t.Columns.Add("nationalLen", GetType(Integer))
        t.Columns.Add("callingCodeLen", GetType(Integer))
        t.PrimaryKey = {t.Columns("code")}
        t.Rows.Add("FR", "France", "33", "(0)X XX XX XX XX", 9, 10)
        t.Rows.Add("BE", "Belgique", "32", "", 0, 0)
        Return t
    End Function

    <Fact>
    Public Sub PhoneBoxFiltersKeysAndWritesTheNumberInItsCountryFormat()
        ' With FR as the default country, a number typed with a leading 0 takes the +33 calling
        ' code and the FR pattern.
        Dim lBox As New PhoneBox With {.CountryTable = Pays(), .DefaultCountryCode = "FR"}
        Assert.True(lBox.Laisse("0"c))
        Assert.True(lBox.Laisse("+"c))
        Assert.False(lBox.Laisse("z"c))
        lBox.BoxText = "0612345678"
        lBox.Format()
        ' Worked example: "0612345678" loses its leading 0, and the nine digits left fill the X
        ' places of "(0)X XX XX XX XX" after "+33 ". Black text marks a length the country
        ' accepts.
        Assert.Equal("(+33 (0)6 12 34 56 78", lBox.BoxText)
        Assert.Equal(Color.Black, lBox.BoxForeColor)
        ' Formatting a formatted number changes nothing.
        lBox.Format()
        ' Format must be idempotent: a second run on the formatted text gives the same string.
        Assert.Equal("(+33 (0)6 12 34 56 78", lBox.BoxText)
        ' A country without a pattern keeps the digits and spaces typed after its calling code.
        lBox.BoxText = "+32 2 555 12 12"
        lBox.Format()
        ' BE has an empty pattern, so the grouping typed after +32 is kept. The inner TextBox is
        ' read so that the text actually shown is checked.
        Assert.Equal("(+32 2 555 12 12", lBox.Controls.OfType(Of TextBox).Single().Text)
    End Sub

    <Fact>
    Public Sub PhoneNumberInThePlainXPatternKeepsItsDigitsWhenFormattedAgain()
        Dim lPays = Pays()
        ' The LU row uses "x" as its whole pattern, with zero lengths.
        lPays.Rows.Add("LU", "Luxembourg", "352", "x", 0, 0)
        Dim lBox As New PhoneBox With {.CountryTable = lPays, .DefaultCountryCode = "FR"}
        lBox.BoxText = "+352 123456"
        lBox.Format()
        ' After +352 the digits follow the x, and a second Format must not lose them.
        Assert.Equal("(+352 x123456", lBox.BoxText)
        lBox.Format()
        Assert.Equal("(+352 x123456", lBox.BoxText)
    End Sub

    <Fact>
    Public Sub PhoneNumberTooShortForItsCountryIsShownInRed()
        Dim lBox As New PhoneBox With {.CountryTable = Pays(), .DefaultCountryCode = "FR"}
        ' "06 12" has fewer digits than the FR nationalLen of 9, so Format turns the text red.
        lBox.BoxText = "06 12"
        lBox.Format()
        Assert.Equal(Color.Red, lBox.BoxForeColor)
    End Sub

End Class
