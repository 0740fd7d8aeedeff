' Holds one calculation operand as two sets of three strings, the public wanted codes and the
' assembly-only translation codes, plus one extra translation string. The per-index setters trim
' their input, but the WantedCode setter replaces the whole array as given. Copy moves elements
' one by one, so a copy never shares arrays with its source, and Clone builds a fresh operand
' through Copy.
Option Strict On
Option Explicit On


Public Class VSCubeOperand

	Implements ICloneable
	
    Private wantedCodes() As String
    Private arrTradLibs() As String
    Private tradSigne As String

    Public Sub New()
        MyBase.New()

        ' Upper bound 2 gives three slots; the loop uses arrTradLibs' bound to clear both arrays,
        ' which matches because both are sized the same.
        ReDim wantedCodes(2)

        '--- Initialisation des tableaux de traduction et libelles
        Dim v_ubound As Int32
        Dim ind As Int32
        ReDim arrTradLibs(2)
        v_ubound = arrTradLibs.GetUpperBound(0)
        For ind = 0 To v_ubound
            wantedCodes(ind) = ""
            arrTradLibs(ind) = ""
        Next
        '--- Init de la traduction
        tradSigne = ""
    End Sub

    Public Property WantedCode() As String()
        Get
            WantedCode = wantedCodes
        End Get
        Set(ByVal Value As String())
            ' Stores the caller's array itself, untrimmed and unchecked; the indexed properties
            ' and Copy later read indices 0 to 2 from it.
            wantedCodes = Value
        End Set
    End Property

    Public Property WantedCode0() As String
        Get
            Return wantedCodes(0)
        End Get
        Set(ByVal Value As String)
            ' Trim is called on Value, so Nothing cannot be assigned through the indexed setters.
            wantedCodes(0) = Value.Trim()
        End Set
    End Property

    Public Property WantedCode1() As String
        Get
            Return wantedCodes(1)
        End Get
        Set(ByVal Value As String)
            wantedCodes(1) = Value.Trim()
        End Set
    End Property

    Public Property WantedCode2() As String
        Get
            Return wantedCodes(2)
        End Get
        Set(ByVal Value As String)
            wantedCodes(2) = Value.Trim()
        End Set
    End Property

    Friend ReadOnly Property OperandCodeArray() As String()
        Get
            Return arrTradLibs
        End Get
    End Property


    Friend Property OperandCode0() As String
        Get
            Return arrTradLibs(0)
        End Get
        Set(ByVal Value As String)
            arrTradLibs(0) = Value.Trim()
        End Set
    End Property

    Friend Property OperandCode1() As String
        Get
            Return arrTradLibs(1)
        End Get
        Set(ByVal Value As String)
            arrTradLibs(1) = Value.Trim()
        End Set
    End Property

    Friend Property OperandCode2() As String
        Get
            Return arrTradLibs(2)
        End Get
        Set(ByVal Value As String)
            arrTradLibs(2) = Value.Trim()
        End Set
    End Property


    Friend Property ExtraCode() As String
        Get
            Return tradSigne
        End Get
        Set(ByVal Value As String)
            tradSigne = Value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' make a copy of the giving VSCubeOperand
    ''' </summary>
    ''' <param name="p_Source"></param>
    ''' <remarks></remarks>
    Public Overloads Overridable Sub Copy(ByVal p_Source As VSCubeOperand)
        Dim v_ind As Integer

        ' Writes into this object's own arrays, as is and without trimming, so later changes to
        ' the source do not show here.
        For v_ind = 0 To 2
            '--- Copie des codes demandés
            wantedCodes(v_ind) = p_Source.WantedCode(v_ind)

            '--- Copie des codes de traduction
            arrTradLibs(v_ind) = p_Source.OperandCodeArray(v_ind)
        Next v_ind

        '--- Copie du signe de traduction
        tradSigne = p_Source.ExtraCode
    End Sub

    ''' <summary>
    ''' new item with params copied
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim v_Result As New VSCubeOperand
        v_Result.Copy(Me)
        Return v_Result
    End Function
End Class
