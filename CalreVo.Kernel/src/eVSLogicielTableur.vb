''' <summary>
''' Logiciel tableur choisi par l'utilisateur pour les exports.
''' Les appelants emploient deux noms pour chaque logiciel : ils désignent la même valeur.
''' </summary>
Public Enum eVSLogicielTableur
    Microsoft_Excel = 0
    Excel = Microsoft_Excel
    OpenOffice_Calc = 1
    OpenOffice = OpenOffice_Calc
End Enum
