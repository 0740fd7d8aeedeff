Imports System.Text

''' <summary>
''' Approximate search of names. A list row stores CalcSpellingSoundex of its name (the Soundex
''' code of each word, then the name spelt in capitals without accents). InitSearchRank takes the
''' typed text and gives the three search keys (Ref_Exactly: the text as typed, Ref_Spelling: its
''' spelling, Ref_Soundex: its codes) that SqlTools turns into LIKE filters; CalcSearchRank then
''' ranks each row found, from 0 (unrelated) to 8 (same name).
''' </summary>
Public Class claSoundex

    Private _Mots As String() = {}
    Private _Codes As String() = {}

    Public ReadOnly Property Ref_Exactly As String = ""
    Public ReadOnly Property Ref_Spelling As String = ""
    Public ReadOnly Property Ref_Soundex As String = ""

    ''' <summary>Sets the searched text; False when it is empty (no search, no ranking).</summary>
    Public Function InitSearchRank(ByVal p_Texte As String) As Boolean
        _Ref_Exactly = If(p_Texte, "").Trim()
        _Mots = f_Mots(_Ref_Exactly)
        _Codes = _Mots.Select(Function(m) CalcSoundex(m)).ToArray()
        _Ref_Spelling = String.Join(" ", _Mots)
        _Ref_Soundex = String.Join(" ", _Codes)
        Return _Mots.Length > 0
    End Function

    ''' <summary>
    ''' Rank of a name against the searched text: 8 same spelling, 7 starts with it, 6 contains
    ''' it, 5 every searched word starts one of its words, 4 every searched word sounds like one
    ''' of its words, 3 some searched word starts or sounds like one of its words, 2 some
    ''' searched word appears in it, 1 same first letter, 0 nothing in common.
    ''' </summary>
    Public Function CalcSearchRank(ByVal p_Texte As String) As Integer
        If _Mots.Length = 0 Then Return 0
        Dim l_Mots As String() = f_Mots(p_Texte)
        Dim l_Spelling As String = String.Join(" ", l_Mots)
        If l_Spelling = _Ref_Spelling Then Return 8
        If l_Spelling.StartsWith(_Ref_Spelling) Then Return 7
        If l_Spelling.Contains(_Ref_Spelling) Then Return 6
        Dim l_Codes As String() = l_Mots.Select(Function(m) CalcSoundex(m)).ToArray()
        Dim l_Debuts = _Mots.Select(Function(s) l_Mots.Any(Function(m) m.StartsWith(s))).ToArray()
        If l_Debuts.All(Function(b) b) Then Return 5
        Dim l_Sons = _Codes.Select(Function(c) l_Codes.Contains(c)).ToArray()
        If l_Sons.All(Function(b) b) Then Return 4
        If l_Debuts.Any(Function(b) b) OrElse l_Sons.Any(Function(b) b) Then Return 3
        If _Mots.Any(Function(s) l_Spelling.Contains(s)) Then Return 2
        If l_Spelling.Length > 0 AndAlso l_Spelling(0) = _Ref_Spelling(0) Then Return 1
        Return 0
    End Function

    ''' <summary>The search column of a name: its words' codes, "|", its spelling; cut to p_Longueur when above 0.</summary>
    Public Function CalcSpellingSoundex(ByVal p_Texte As String, ByVal p_Longueur As Integer) As String
        Dim l_Mots As String() = f_Mots(p_Texte)
        Dim l_Resultat As String = String.Join(" ", l_Mots.Select(Function(m) CalcSoundex(m))) & "|" & String.Join(" ", l_Mots)
        If p_Longueur > 0 AndAlso l_Resultat.Length > p_Longueur Then l_Resultat = l_Resultat.Substring(0, p_Longueur)
        Return l_Resultat
    End Function

    ''' <summary>Soundex code of a word: its first letter and three digits for the next consonant sounds.</summary>
    Public Function CalcSoundex(ByVal p_Mot As String) As String
        Dim l_Mot As String = String.Join("", f_Mots(p_Mot))
        If l_Mot.Length = 0 Then Return ""
        Const l_Table As String = "01230120022455012623010202" ' A..Z
        Dim l_Code As New StringBuilder(l_Mot.Substring(0, 1))
        Dim l_Precedent As Char = f_Chiffre(l_Table, l_Mot(0))
        For i As Integer = 1 To l_Mot.Length - 1
            If l_Code.Length = 4 Then Exit For
            Dim c As Char = l_Mot(i)
            Dim l_Chiffre As Char = f_Chiffre(l_Table, c)
            If l_Chiffre <> "0"c AndAlso l_Chiffre <> l_Precedent Then l_Code.Append(l_Chiffre)
            ' H and W do not separate two equal codes; vowels do.
            If c <> "H"c AndAlso c <> "W"c Then l_Precedent = l_Chiffre
        Next
        Return l_Code.ToString().PadRight(4, "0"c)
    End Function

    Private Shared Function f_Chiffre(ByVal p_Table As String, ByVal c As Char) As Char
        Return If(c >= "A"c AndAlso c <= "Z"c, p_Table(AscW(c) - AscW("A"c)), "0"c)
    End Function

    ''' <summary>The words of a text in capitals without accents, other characters dropped.</summary>
    Private Shared Function f_Mots(ByVal p_Texte As String) As String()
        Dim l_Texte As String = If(StringTools.Remplacer_Caracteres_Accentues(p_Texte), "").ToUpperInvariant()
        Dim l_Sb As New StringBuilder()
        For Each c As Char In l_Texte
            l_Sb.Append(If((c >= "A"c AndAlso c <= "Z"c) OrElse Char.IsDigit(c), c, " "c))
        Next
        Return l_Sb.ToString().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

End Class
