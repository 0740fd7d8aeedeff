Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>Text helpers shared by the parts.</summary>
Public NotInheritable Class StringTools

    Private Sub New()
    End Sub

    ''' <summary>Appends a line: p_Texte becomes p_Ajout when empty, otherwise gets a new line and p_Ajout.</summary>
    Public Shared Sub ConcatNewLine(ByRef p_Texte As String, ByVal p_Ajout As String)
        Concat(p_Texte, Environment.NewLine, p_Ajout)
    End Sub

    ''' <summary>Appends p_Ajout after p_Separateur, or alone when p_Texte is empty.</summary>
    Public Shared Sub Concat(ByRef p_Texte As String, ByVal p_Separateur As String, ByVal p_Ajout As String)
        If String.IsNullOrEmpty(p_Texte) Then
            p_Texte = p_Ajout
        Else
            p_Texte &= p_Separateur & p_Ajout
        End If
    End Sub

    ''' <summary>
    ''' The text up to its first line break. With replaceVerticalTab, vertical tabs (line breaks
    ''' of some stored texts) end the line too.
    ''' </summary>
    Public Shared Function Get_1stLine(ByVal p_Texte As String, Optional ByVal replaceVerticalTab As Boolean = False) As String
        If String.IsNullOrEmpty(p_Texte) Then Return ""
        If replaceVerticalTab Then p_Texte = p_Texte.Replace(vbVerticalTab, vbLf)
        Dim l_Fin As Integer = p_Texte.IndexOfAny(New Char() {ChrW(13), ChrW(10)})
        Return If(l_Fin < 0, p_Texte, p_Texte.Substring(0, l_Fin))
    End Function

    ''' <summary>
    ''' Compares two dotted versions number by number ("4.1.131.1"): 1 when p_Version1 is newer,
    ''' -1 when older, 0 when equal. p_NbNiveaux limits the numbers compared (0: all). A missing
    ''' or non-numeric part counts as 0.
    ''' </summary>
    Public Shared Function Comparer_Versions(ByVal p_Version1 As String, ByVal p_Version2 As String, ByVal p_NbNiveaux As Integer) As SByte
        Dim l_V1 As String() = If(p_Version1, "").Trim().Split("."c)
        Dim l_V2 As String() = If(p_Version2, "").Trim().Split("."c)
        Dim l_Nb As Integer = Math.Max(l_V1.Length, l_V2.Length)
        If p_NbNiveaux > 0 Then l_Nb = Math.Min(l_Nb, p_NbNiveaux)
        For i As Integer = 0 To l_Nb - 1
            Dim l_N1 As Long = 0, l_N2 As Long = 0
            If i < l_V1.Length Then Long.TryParse(l_V1(i), l_N1)
            If i < l_V2.Length Then Long.TryParse(l_V2(i), l_N2)
            If l_N1 > l_N2 Then Return 1
            If l_N1 < l_N2 Then Return -1
        Next
        Return 0
    End Function

    Public Shared Function FirstLetterToUpper(ByVal p_Texte As String) As String
        If String.IsNullOrEmpty(p_Texte) Then Return p_Texte
        Return Char.ToUpper(p_Texte(0)) & p_Texte.Substring(1)
    End Function

    ''' <summary>Removes the lines that start with the comment marker ("--" when none is given).</summary>
    Public Shared Function Retirer_Lignes_Commentaire(ByVal p_Texte As String, Optional ByVal p_Marqueur As String = "--") As String
        If String.IsNullOrEmpty(p_Texte) Then Return ""
        If String.IsNullOrEmpty(p_Marqueur) Then p_Marqueur = "--"
        Dim l_Lignes = p_Texte.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None) _
                              .Where(Function(l) Not l.TrimStart().StartsWith(p_Marqueur))
        Return String.Join(Environment.NewLine, l_Lignes).Trim()
    End Function

    Public Shared Function Est_Adresse_Email(ByVal p_Texte As String) As Boolean
        If String.IsNullOrWhiteSpace(p_Texte) Then Return False
        Return Regex.IsMatch(p_Texte.Trim(), "^[^@\s]+@[^@\s]+\.[^@\s.]+$")
    End Function

    ''' <summary>True for an absolute http(s) address; with p_AvecSchema False, "www.x.com" passes too.</summary>
    Public Shared Function Est_URL(ByVal p_Texte As String, ByVal p_AvecSchema As Boolean) As Boolean
        If String.IsNullOrWhiteSpace(p_Texte) Then Return False
        Dim l_Texte As String = p_Texte.Trim()
        If Not p_AvecSchema AndAlso Not l_Texte.Contains("://") Then l_Texte = "http://" & l_Texte
        Dim l_Uri As Uri = Nothing
        Return Uri.TryCreate(l_Texte, UriKind.Absolute, l_Uri) AndAlso
               (l_Uri.Scheme = Uri.UriSchemeHttp OrElse l_Uri.Scheme = Uri.UriSchemeHttps) AndAlso l_Uri.Host.Contains(".")
    End Function

    Public Shared Function Remplacer_Caracteres_Accentues(ByVal p_Texte As String) As String
        If String.IsNullOrEmpty(p_Texte) Then Return p_Texte
        Dim l_Sb As New StringBuilder()
        For Each c As Char In p_Texte.Normalize(NormalizationForm.FormD)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark Then l_Sb.Append(c)
        Next
        Return l_Sb.ToString().Normalize(NormalizationForm.FormC).Replace("æ", "ae").Replace("œ", "oe").Replace("Æ", "AE").Replace("Œ", "OE")
    End Function

    ''' <summary>The plain text of an RTF text; any other text is returned as it is.</summary>
    Public Shared Function ConvertRTF_ToText(ByVal p_Texte As String) As String
        If String.IsNullOrEmpty(p_Texte) OrElse Not p_Texte.TrimStart().StartsWith("{\rtf") Then Return p_Texte
        Try
            Using l_Rtb As New RichTextBox()
                l_Rtb.Rtf = p_Texte
                Return l_Rtb.Text
            End Using
        Catch
            Return p_Texte
        End Try
    End Function

    Public Shared Function Compter_Occurences(ByVal p_Texte As String, ByVal p_Recherche As String) As Integer
        If String.IsNullOrEmpty(p_Texte) OrElse String.IsNullOrEmpty(p_Recherche) Then Return 0
        Dim l_Nb As Integer = 0
        Dim l_Pos As Integer = p_Texte.IndexOf(p_Recherche, StringComparison.Ordinal)
        While l_Pos >= 0
            l_Nb += 1
            l_Pos = p_Texte.IndexOf(p_Recherche, l_Pos + p_Recherche.Length, StringComparison.Ordinal)
        End While
        Return l_Nb
    End Function

End Class
