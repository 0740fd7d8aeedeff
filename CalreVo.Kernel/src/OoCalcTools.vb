''' <summary>
''' Outils pour l'export vers OpenOffice Calc piloté par automation (liaison tardive).
''' Lignes et colonnes comptées à partir de 1, comme pour ExcelTools.
''' </summary>
Public Class OoCalcTools

    Private Shared _Locale As Object

    ''' <summary>Adresse d'une plage pour getCellRangeByName, par exemple (1, 1, 5, 3) -> "A1:C5".</summary>
    Public Shared Function GetRangeText(ByVal p_Ligne1 As Integer, ByVal p_Colonne1 As Integer, ByVal p_Ligne2 As Integer, ByVal p_Colonne2 As Integer) As String
        Return ExcelTools.GetRangeText(p_Ligne1, p_Colonne1, p_Ligne2, p_Colonne2)
    End Function

    ''' <summary>Couleur au format des propriétés UNO (entier 0xRRGGBB).</summary>
    Public Shared Function Color_to_Integer(ByVal p_Couleur As Color) As Integer
        Return (CInt(p_Couleur.R) << 16) Or (CInt(p_Couleur.G) << 8) Or CInt(p_Couleur.B)
    End Function

    ''' <summary>
    ''' Identifiant du format numérique p_Format dans le document (le format est ajouté au
    ''' document s'il n'y existe pas encore).
    ''' </summary>
    Public Shared Function GetFormatId(ByVal p_Document As Object, ByVal p_Format As String) As Integer
        If _Locale Is Nothing Then
            _Locale = CreateObject("com.sun.star.ServiceManager").Bridge_GetStruct("com.sun.star.lang.Locale")
        End If
        Dim oFormats As Object = p_Document.getNumberFormats()
        Dim iId As Integer = CInt(oFormats.queryKey(p_Format, _Locale, False))
        If iId = -1 Then iId = CInt(oFormats.addNew(p_Format, _Locale))
        Return iId
    End Function

End Class
