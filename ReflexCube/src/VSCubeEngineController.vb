' Keeps the running state of a row-by-row pass: the last code and text values read, index
' positions, a header counter with a cap, and two flags. Callers ask CanAddHeader before adding a
' header, and CanAddOtherRow answers once that cap is reached. The two ToString helpers turn
' Nothing or DBNull into an empty string.
Option Strict On
Option Explicit On
Option Infer Off

Public Class VSCubeEngineController

    Public Property Last_CodeValue As Object
    Public Property Last_TextValue As Object
    Public Property Last_Index As Integer
    Public Property calculs_rupture_faits As Boolean
    Public Property Index As Integer
    Public Property HeaderCount As Integer
    Public Property HeaderMax As Integer
    Public Property TopRows_atteint As Boolean

    Public Sub New()
        Last_CodeValue = Nothing
        Last_TextValue = Nothing
        Last_Index = -1
        calculs_rupture_faits = True
        Index = -1
        HeaderCount = 0
        ' The default cap of Integer.MaxValue means no practical limit on headers.
        HeaderMax = Integer.MaxValue
        TopRows_atteint = False
    End Sub


    Public Function CanAddHeader() As Boolean
        Return (HeaderCount + 1 <= HeaderMax)
    End Function


    Public Function CanAddOtherRow() As Boolean
        ' This is the reverse of CanAddHeader: with HeaderMax 3 and HeaderCount 2, a header may
        ' still be added; at 3, only other rows may be.
        Return (HeaderCount >= HeaderMax)
    End Function


    Public Function Last_CodeValue_ToString() As String

        Select Case True

            Case Last_CodeValue Is Nothing
                Return ""

            Case IsDBNull(Last_CodeValue)
                Return ""

            Case Else
                ' TrimEnd drops trailing spaces, so "AB  " becomes "AB".
                Return CStr(Last_CodeValue).TrimEnd

        End Select

    End Function


    Public Function Last_TextValue_ToString() As String

        Select Case True

            Case Last_TextValue Is Nothing
                Return ""

            Case IsDBNull(Last_TextValue)
                Return ""

            Case Else
                Return CStr(Last_TextValue).TrimEnd

        End Select

    End Function

End Class
