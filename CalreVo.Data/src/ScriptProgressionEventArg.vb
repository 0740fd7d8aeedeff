''' <summary>
''' Event arguments carrying one integer progress value, which the constructor sets once and
''' Progression then only reads back.
''' </summary>
Public Class ScriptProgressionEventArg
    Inherits System.EventArgs
    Dim m_Progress As Integer
    Sub New(ByVal p_IntProgress As Integer)
        m_Progress = p_IntProgress
    End Sub
    Public ReadOnly Property Progression
        Get
            Return m_Progress
        End Get
    End Property
End Class
