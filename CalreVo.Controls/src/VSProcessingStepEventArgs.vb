''' <summary>
''' Carries one processing step's StepPourcent value and StepText to event handlers, both fixed at
''' construction, plus a Cancel flag that starts False.
''' </summary>
Public Class VSProcessingStepEventArgs
    Inherits System.EventArgs

    Private m_StepText As String
    Private m_StepPourcent As Integer
    Private m_Cancel As Boolean

    ''' <summary>
    ''' StepPourcent is stored as given, with no range check.
    ''' </summary>
    Public Sub New(ByVal StepPourcent As Integer, ByVal StepText As String)
        Me.m_StepPourcent = StepPourcent
        Me.m_StepText = StepText
        Me.m_Cancel = False
    End Sub

    ReadOnly Property StepText() As String
        Get
            Return m_StepText
        End Get
    End Property

    ReadOnly Property StepPourcent() As Integer
        Get
            Return m_StepPourcent
        End Get
    End Property

    ''' <summary>
    ''' This is the only member a handler can change after construction.
    ''' </summary>
    Property Cancel() As Boolean
        Get
            Return m_Cancel
        End Get
        Set(ByVal value As Boolean)
            m_Cancel = value
        End Set
    End Property
End Class
