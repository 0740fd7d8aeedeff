
''' <summary>
''' Names two contexts: None at zero, and DDBB at one.
''' </summary>
Public Enum eDataContext

 None = 0
 DDBB = 1

End Enum
