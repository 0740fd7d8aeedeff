''' <summary>
''' Event data that reports a grid cell position as four plain integers: a row, a column, and two
''' further values X and Y. All four are set together by the constructor and can each be overwritten
''' later through their read/write properties, so a handler may change them before the raiser reads
''' them back.
''' </summary>
Public Class VSCellPositionEventArgs
    Inherits System.EventArgs
    Private m_Row As Integer
    Private m_Column As Integer
    Private m_X As Integer
    Private m_Y As Integer
    ''' <summary>
    ''' The arguments are stored exactly as given; nothing is range-checked, so negative or
    ''' out-of-grid values pass through unchanged.
    ''' </summary>
    Public Sub New(ByVal Row As Integer, ByVal Column As Integer, ByVal X As Integer, ByVal Y As Integer)
        MyBase.New()
        m_Row = Row
        m_Column = Column
        m_X = X
        m_Y = Y
    End Sub
    Public Property Row() As Integer
        Get
            Return m_Row
        End Get
        Set(ByVal Value As Integer)
            m_Row = Value
        End Set
    End Property
    Public Property Column() As Integer
        Get
            Return m_Column
        End Get
        Set(ByVal Value As Integer)
            m_Column = Value
        End Set
    End Property
    Public Property X() As Integer
        Get
            Return m_X
        End Get
        Set(ByVal Value As Integer)
            m_X = Value
        End Set
    End Property
    Public Property Y() As Integer
        Get
            Return m_Y
        End Get
        Set(ByVal Value As Integer)
            m_Y = Value
        End Set
    End Property
End Class
