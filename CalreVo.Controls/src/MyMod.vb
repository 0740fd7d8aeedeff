''' <summary>Characters that the column formats put around their units, and the number reading the boxes share.</summary>
Friend Module MyMod
    Friend Const cstrGuillemet As String = """"
    Friend Const cstrPointVirgule As String = ";"

    ''' <summary>
    ''' Reads a number bound to a box with the box's number format; when that fails, Val reads a
    ''' leading number with a period as the decimal point, so "12.5abc" gives 12.5.
    ''' </summary>
    Friend Function ParseNumber(ByVal p_Text As String, ByVal p_Format As Globalization.NumberFormatInfo) As Double
        Dim d As Double
        If Double.TryParse(p_Text, Globalization.NumberStyles.Number, p_Format, d) Then Return d
        Return Val(p_Text)
    End Function
End Module
