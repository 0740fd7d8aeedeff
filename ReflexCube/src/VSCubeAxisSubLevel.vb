' Holds a height and a line count for one axis sub-level, both zero at construction, next to an
' index fixed for the object's lifetime. Reset, reachable only inside the assembly, zeroes both
' counters again and leaves the index as it is.
Option Strict On
Option Explicit On

Public Class VSCubeAxisSubLevel
    Private ReadOnly m_index As Integer
	Private m_iHeight As Integer
	Private m_nbLines As Integer
	
    Public Sub New(ByVal p_Index As Integer)
        MyBase.New()
        m_index = p_Index
        m_iHeight = 0
        m_nbLines = 0
    End Sub

    Public Property Height() As Integer
        Get
            Return m_iHeight
        End Get
        Set(ByVal Value As Integer)
            m_iHeight = Value
        End Set
    End Property

    Public Property NbLines() As Integer
        Get
            Return m_nbLines
        End Get
        Set(ByVal Value As Integer)
            m_nbLines = Value
        End Set
    End Property

    Friend Sub Reset()
        m_iHeight = 0
        m_nbLines = 0
    End Sub

End Class
