''' <summary>
''' Reports a moved column through ColumnIndex, NewIndex and Left, all read-only once constructed.
''' </summary>
Public Class VSGridColumnMovedEventArgs
    Private m_ColumnIndex As Integer
    Private m_NewIndex As Integer
    Private m_Left As Integer
    ''' <summary>
    ''' Stores the three arguments unchanged with no range check, so a negative or out-of-range
    ''' index reaches handlers exactly as given.
    ''' </summary>
    Public Sub New(ByVal p_ColumnIndex As Integer, ByVal p_NewIndex As Integer, ByVal p_Left As Integer)
        m_ColumnIndex = p_ColumnIndex
        m_NewIndex = p_NewIndex
        m_Left = p_Left
    End Sub
    ''' <summary>
    ''' Comes from the first constructor argument, kept apart from NewIndex, which comes from the
    ''' second.
    ''' </summary>
    Public ReadOnly Property ColumnIndex() As Integer
        Get
            Return m_ColumnIndex
        End Get
    End Property
    Public ReadOnly Property NewIndex() As Integer
        Get
            Return m_NewIndex
        End Get
    End Property
    ''' <summary>
    ''' Returns p_Left exactly as passed to the constructor.
    ''' </summary>
    Public ReadOnly Property Left() As Integer
        Get
            Return m_Left
        End Get
    End Property
End Class
