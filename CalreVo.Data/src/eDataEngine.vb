
''' <summary>
''' Names three engines, SQLServer, Oracle and MySQL, with non-consecutive values 0, 3, 5.
''' </summary>
Public Enum eDataEngine

 SQLServer = 0
 Oracle = 3
 MySQL = 5

End Enum
