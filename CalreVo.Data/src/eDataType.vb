
''' <summary>
''' Enumerates thirteen data types, zero to twelve; brackets let Visual Basic keywords serve as
''' names.
''' </summary>
Public Enum eDataType

 [String] = 0
 [Date] = 1
 [Boolean] = 2
 Tinyint = 3
 Smallint = 4
 [Integer] = 5
 Bigint = 6
 [Decimal] = 7
 [Double] = 8
 Text = 9
 Binary = 10
 Time = 11
 DateTimeOffset = 12

End Enum
