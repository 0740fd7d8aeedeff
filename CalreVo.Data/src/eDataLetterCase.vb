
''' <summary>
''' Selects whether letter case stays unchanged or becomes lower or upper.
''' </summary>
Public Enum eDataLetterCase

 Unchanged = 0
 ToLower = 1
 ToUpper = 2

End Enum
