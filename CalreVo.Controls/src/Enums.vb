''' <summary>Zero display rule of the numeric boxes and columns.</summary>
Public Enum eTextBoxZero
    ZeroNo
    ZeroNoHide
    ZeroYes
    ZeroYesHide
    ZeroEmptyYes
End Enum

''' <summary>Kind of value a text box holds.</summary>
Public Enum eTextBoxDataType
    [String]
    [Integer]
    [Decimal]
    MinTimeSpan
End Enum

Public Enum eDateTimeBoxDataType
    [Date]
    [DateTime]
    Time
End Enum

Public Enum eDurationBoxUnit
    HourMinute
    Day
End Enum

Public Enum eUniteBoxDataType
    [String]
    [Integer]
    [Decimal]
    Duree
End Enum

''' <summary>Column kinds of the grids; the first five keep the values of VSDataGridViewLiteTextBoxColumn.eTextBoxColumnType.</summary>
Public Enum eTextBoxColumnType
    [String]
    [Integer]
    [Decimal]
    [Date]
    MinTimeSpan
    [DateTime]
    [Boolean]
    Pourcent
    Text
    IntTimeSpan
End Enum

''' <summary>Same values as eTextBoxColumnType, into which the filter bars cast it.</summary>
Public Enum eFilterTextBoxColumnType
    [String]
    [Integer]
    [Decimal]
    [Date]
    MinTimeSpan
    [DateTime]
    [Boolean]
    Pourcent
    Text
    IntTimeSpan
End Enum

Public Enum eFilterTextBoxEngine
    DataSet
    SQLServer
    Oracle
End Enum

Public Enum eFilterTextBoxOperator
    StartsWith
    Equal
    StartsWithNumber_LikeString
End Enum

Public Enum eDataGridRowState
    Normal
    Current
    Selected
End Enum

Public Enum CategoryLayoutType
    TextBelow
    TextRight
End Enum

Public Enum VSDataGridViewBackGroundColorType
    Standard
    CellDefine
End Enum

Public Enum VSDataGridViewBackGroundColorReference
    Column
    Field
End Enum

Public Enum eDataGridViewTypeSelection
    Cell
    Row
    Column
End Enum
