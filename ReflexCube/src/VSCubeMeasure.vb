' Describes one cube measure: cube and measure names stored as the Code and Text of an owned
' VSCubeKey, plus a long name, style, score, calculation, visibility and cell width. The style,
' score and calc objects are created in the constructor and later replaced by reference, so a
' caller shares any instance it assigns. GetDebugInfos and ToString render the key for inspection
' and display.
Option Strict On
Option Explicit On 


Public Class VSCubeMeasure
    ''' <summary>
    ''' Never replaced after creation, and Key returns this same instance, so edits made through Key
    ''' also change CubeName and MeasureName.
    ''' </summary>
    Private m_CubeKey As New VSCubeKey
    Private m_LongName As String
    Private m_Style As VSCubeStyle
    Private m_Score As VSCubeScore
    Private m_Calc As VSCubeCalc
    Private m_IsCalc As Boolean
    Private m_Visible As Boolean
    Private m_CellWidth As Integer

    Public Sub New()
        MyBase.New()
        m_LongName = ""
        m_Style = New VSCubeStyle
        m_Score = New VSCubeScore
        m_Calc = New VSCubeCalc
        m_IsCalc = False
        m_Visible = True
        ' Visible starts True, IsCalc False and CellWidth -1 rather than 0.
        m_CellWidth = -1
    End Sub

    Public Property CubeName() As String
        Get
            Return m_CubeKey.Code
        End Get
        Set(ByVal Value As String)
            m_CubeKey.Code = Value
        End Set
    End Property
    Public Property MeasureName() As String
        Get
            Return m_CubeKey.Text
        End Get
        Set(ByVal Value As String)
            m_CubeKey.Text = Value
        End Set
    End Property
    Public ReadOnly Property CondensedMeasureName() As String
        Get
            Return m_CubeKey.CondensedText
        End Get
    End Property
    Public ReadOnly Property Key() As VSCubeKey
        Get
            Return m_CubeKey
        End Get
    End Property
    Public Property LongName() As String
        Get
            Return m_LongName
        End Get
        Set(ByVal Value As String)
            m_LongName = Value
        End Set
    End Property
    Public Property Style() As VSCubeStyle
        Get
            Style = m_Style
        End Get
        Set(ByVal Value As VSCubeStyle)
            m_Style = Value
        End Set
    End Property
    Public Property Score() As VSCubeScore
        Get
            Score = m_Score
        End Get
        Set(ByVal Value As VSCubeScore)
            m_Score = Value
        End Set
    End Property
    Public Property CellWidth() As Integer
        Get
            Return m_CellWidth
        End Get
        Set(ByVal Value As Integer)
            m_CellWidth = Value
        End Set
    End Property
    Public Property Calc() As VSCubeCalc
        Get
            Calc = m_Calc
        End Get
        Set(ByVal Value As VSCubeCalc)
            m_Calc = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Visible = m_Visible
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
        End Set
    End Property
    Public Property IsCalc() As Boolean
        Get
            IsCalc = m_IsCalc
        End Get
        Set(ByVal Value As Boolean)
            m_IsCalc = Value
        End Set
    End Property

    Public Function GetDebugInfos() As String
        With Me
            GetDebugInfos = ""
            ' Starts with a blank line, then a 30-dash rule. Every tag line ends with a newline
            ' except Visible, so the formula, when present, follows on that same line.
            GetDebugInfos = GetDebugInfos & vbNewLine & StrDup(30, "-") & vbNewLine
            GetDebugInfos = GetDebugInfos & "<Measure>" & .m_CubeKey.Code & vbNewLine
            GetDebugInfos = GetDebugInfos & "<TextMeasure>" & .m_CubeKey.Text & vbNewLine
            GetDebugInfos = GetDebugInfos & "<Visible>" & CStr(.m_Visible)
            If .m_IsCalc Then
                ' Added only for calculated measures: the operator and the three wanted codes of
                ' operands A and B are joined with no separator between them.
                GetDebugInfos = GetDebugInfos & "<Formula>" & .m_Calc.Operat & _
                                                "" & .m_Calc.OperandA.WantedCode0 & _
                                                "" & .m_Calc.OperandA.WantedCode1 & _
                                                "" & .m_Calc.OperandA.WantedCode2 & _
                                                "" & .m_Calc.OperandB.WantedCode0 & _
                                                "" & .m_Calc.OperandB.WantedCode1 & _
                                                "" & .m_Calc.OperandB.WantedCode2
            End If
        End With
    End Function

    Public Overrides Function ToString() As String
        ' Lists and displays show the condensed text, not MeasureName.
        Return m_CubeKey.CondensedText
    End Function
End Class
