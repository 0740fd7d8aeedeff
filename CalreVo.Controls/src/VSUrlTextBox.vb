Imports System.Drawing
Imports System.Text.RegularExpressions

''' <summary>
''' Represents a text box control to saisie a valid Internet address to connect,
''' the control checks that the URL is in the right form.
''' </summary>
Public Class VSUrlTextBox
    Inherits VSTextBox

    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        ' No parsed value is needed here, so Nothing is passed for it.
        Return f_Valider_Saisie(p_Text, Nothing)
    End Function

    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        Dim mUrl As String = p_Text
        Dim mPrefixRegex As New Regex(StringTable.cmj(44038))
        Dim mUrlRegex As New Regex(StringTable.cmj(44169))

        ' Blank or whitespace-only input is accepted, but LbtnEnabled is cleared.
        If p_Text.Trim().Length > 0 Then
            ' The prefix is added only to the copy being checked; the text stored below is
            ' what was typed.
            If Not mPrefixRegex.IsMatch(mUrl) Then
                mUrl = StringTable.cmj(44526) & mUrl
            End If
            If mUrlRegex.IsMatch(mUrl) Then
                LbtnEnabled = True
            Else
                ' Invalid input is selected whole and tinted so it can be retyped, and False
                ' returns without storing it.
                InnerBox.Select(0, InnerBox.Text.Length)
                LbtnEnabled = False
                BoxBackColor = Color.LightSalmon
                Return False
            End If
        Else
            LbtnEnabled = False
        End If

        BoxBackColor = SystemColors.Window
        ' Unchanged text returns True early, leaving p_Value and the inner box untouched.
        If BoxText = p_Text Then Return True

        BoxText = p_Text
        MyBase.InnerBox.Text = BoxText
        p_Value = p_Text
        Return True
    End Function
End Class
