''' <summary>
''' Describes a drag over a grid: the grid, the row and column, the hit-test type there, and the
''' dragged data as text. Every value is fixed by the constructor and read-only afterwards.
''' </summary>
Public Class VSGridDragEventArgs
    Private m_Grid As VSDataGrid
    Private m_Row As Integer
    Private m_Column As Integer
    Private m_HitType As DataGrid.HitTestType
    Private m_Data As String
    Public Sub New(ByVal Grid As VSDataGrid, ByVal Row As Integer, ByVal Column As Integer, ByVal HitType As DataGrid.HitTestType, ByVal Data As String)
        m_Grid = Grid
        m_Row = Row
        m_Column = Column
        m_HitType = HitType
        m_Data = Data
    End Sub
    ''' <summary>
    ''' The data-only form records no position: Grid is Nothing, Row and Column are -1 and HitType
    ''' is None, so callers can tell it apart by those values.
    ''' </summary>
    Public Sub New(ByVal Data As String)
        m_Grid = Nothing
        m_Row = -1
        m_Column = -1
        m_HitType = DataGrid.HitTestType.None
        m_Data = Data
    End Sub
    Public ReadOnly Property Grid() As VSDataGrid
        Get
            Return m_Grid
        End Get
    End Property
    Public ReadOnly Property Row() As Integer
        Get
            Return m_Row
        End Get
    End Property
    Public ReadOnly Property Column() As Integer
        Get
            Return m_Column
        End Get
    End Property
    Public ReadOnly Property HitType() As DataGrid.HitTestType
        Get
            Return m_HitType
        End Get
    End Property
    Public ReadOnly Property Data() As String
        Get
            Return m_Data
        End Get
    End Property
End Class
