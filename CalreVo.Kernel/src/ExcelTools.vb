''' <summary>
''' Outils pour l'export vers Excel : adresses de plages (lignes et colonnes comptées à partir de 1)
''' et limites selon la version d'Excel (valeur entière de Application.Version).
''' Module : ses membres sont aussi accessibles sans qualification là où CalreVo.Kernel est importé.
''' </summary>
Public Module ExcelTools

    ''' <summary>Nom de colonne d'une feuille : 1 -> A, 26 -> Z, 27 -> AA.</summary>
    Public Function GetColumnText(ByVal p_Colonne As Integer) As String
        Dim s As String = ""
        Dim n As Integer = p_Colonne
        While n > 0
            s = ChrW(AscW("A"c) + (n - 1) Mod 26) & s
            n = (n - 1) \ 26
        End While
        Return s
    End Function

    ''' <summary>Adresse d'une plage, par exemple (1, 1, 5, 3) -> "A1:C5".</summary>
    Public Function GetRangeText(ByVal p_Ligne1 As Integer, ByVal p_Colonne1 As Integer, ByVal p_Ligne2 As Integer, ByVal p_Colonne2 As Integer) As String
        Return GetColumnText(p_Colonne1) & p_Ligne1.ToString() & ":" & GetColumnText(p_Colonne2) & p_Ligne2.ToString()
    End Function

    ''' <summary>Nom commercial d'une version d'Excel (12 -> "2007").</summary>
    Public Function GetVersionText(ByVal p_Version As Integer) As String
        Select Case p_Version
            Case 8 : Return "97"
            Case 9 : Return "2000"
            Case 10 : Return "XP"
            Case 11 : Return "2003"
            Case 12 : Return "2007"
            Case 14 : Return "2010"
            Case 15 : Return "2013"
            Case 16 : Return "2016"
            Case Else : Return p_Version.ToString()
        End Select
    End Function

    ''' <summary>Nombre de colonnes d'une feuille : 16384 depuis Excel 2007 (version 12), 256 avant.</summary>
    Public Function GetMaxColumns(ByVal p_Version As Integer) As Integer
        If p_Version >= 12 Then Return 16384
        Return 256
    End Function

End Module
