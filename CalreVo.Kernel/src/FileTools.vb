Imports System.IO

''' <summary>File helpers.</summary>
Public NotInheritable Class FileTools

    Private Sub New()
    End Sub

    ''' <summary>The text with every character a file name cannot hold replaced by "_".</summary>
    Public Shared Function Convert_String_to_FileName(ByVal p_Texte As String) As String
        Dim l_Nom As String = If(p_Texte, "")
        For Each c As Char In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c})
            l_Nom = l_Nom.Replace(c, "_"c)
        Next
        Return l_Nom.Trim()
    End Function

    ''' <summary>Deletes a file for good (not to the recycle bin), read-only or not. False if it could not be deleted.</summary>
    Public Shared Function Delete_Permanently(ByVal p_Fichier As String) As Boolean
        Try
            If Not File.Exists(p_Fichier) Then Return True
            File.SetAttributes(p_Fichier, FileAttributes.Normal)
            File.Delete(p_Fichier)
            Return True
        Catch
            Return False
        End Try
    End Function

End Class
