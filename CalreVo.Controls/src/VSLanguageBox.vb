' Maps a language code to a French display name: five two-letter codes are fixed, any other code
' goes to the CultureInfo display name, and a code that CultureInfo rejects comes back unchanged.
Option Strict On
Option Explicit On

Imports System.Globalization

''' <summary>
''' Contrôle d'affichage de la sélection des langues du produit.
''' </summary>
Public Class VSLanguageBox
    Inherits VSComboBox

    Public Function GetLanguageName(ByVal p_Code As String) As String
        Select Case p_Code
            Case "ES" : Return "Espagnol"
            Case "DE" : Return "Allemand"
            Case "EN" : Return "Anglais"
            Case "FR" : Return "Français"
            Case "IT" : Return "Italien"
            Case Else
                Try
                    Return (New CultureInfo(p_Code)).DisplayName
                Catch : Return p_Code
                End Try
        End Select
    End Function

End Class
