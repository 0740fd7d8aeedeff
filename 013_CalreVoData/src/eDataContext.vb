
Public Enum eDataContext

 None = 0
 PrileZa = 1

End Enum
