' Converts between the control's stored text and typed numeric values, and scales the control
' width. The private SetValue picks the integer or double path by the control's data type and
' falls back to zero when the value will not convert. Those paths clamp nonzero values to the
' minimum and maximum, turn zero into empty text when the zero setting asks for it, and format the
' result. The getters parse that stored text back and yield zero for empty or unparsable text.
Option Strict On

Imports System.Globalization


Partial Public Class VSTextBox
    Inherits System.Windows.Forms.UserControl


#Region "Variable declaration"

#End Region


#Region "Set New Width"

    Public Sub SetNewWidth(ByVal p_Width As Integer)

        ' Refresh the scale first so the factor is current. For example, a width of 100 at a
        ' factor of 1.5 becomes 150.
        UpdateAutoScale()
        Me.Width = CInt(p_Width * _scaleFactor)

    End Sub

#End Region


#Region "Value setter/getter"

    'set value
    Private Sub SetValue(ByVal Value As Object)

        Select Case _dataType
            Case eTextBoxDataType.Integer
                'try to set value
                Try
                    Me.SetValue(CInt(Value))
                Catch
                    Me.SetValue(0)
                End Try
            Case eTextBoxDataType.Decimal
                'try to set value
                Try
                    Me.SetValue(CDbl(Value))
                Catch
                    Me.SetValue(0.0)
                End Try
            ' Any other data type stores the value's text as is.
            Case Else
                Me.BoxText = Value.ToString()
        End Select
    End Sub
    Public Sub SetValue(Value As Integer)
        Dim newValue As String

        ' Zero skips the clamp, so with a minimum of 5, SetValue(0) gives "0" or empty text, not
        ' "5".
        If Value = 0 Then
            If _zeroBehavior = eTextBoxZero.ZeroEmptyYes Then
                newValue = ""
            Else
                newValue = LongToText(0)
            End If
        Else
            If (Value < _minValue) Then
                Value = _minValue
            ElseIf (Value > _maxValue) Then
                Value = _maxValue
            End If

            newValue = LongToText(Value)
        End If

        ' Assign only when the text really differs, so the BoxText setter runs only on a change.
        If _BoxText <> newValue Then
            Me.BoxText = newValue
        End If

    End Sub
    Public Sub SetValue(Value As Decimal)
        Me.SetValue(CDbl(Value))
    End Sub
    Public Sub SetValue(Value As Double)
        Dim newValue As String

        If Value = 0 Then
            If _zeroBehavior = eTextBoxZero.ZeroEmptyYes Then
                newValue = ""
            Else
                newValue = DoubleToText(0.0)
            End If
        Else
            ' The Double is compared with the same limits as the Integer path.
            If Value < _minValue Then
                Value = _minValue
            ElseIf Value > _maxValue Then
                Value = _maxValue
            End If

            newValue = DoubleToText(Value)
        End If

        If _BoxText <> newValue Then
            Me.BoxText = newValue
        End If

    End Sub

    'get value
    Private Function GetTypedValue() As Object

        Select Case _dataType
            Case eTextBoxDataType.Integer
                Return Me.GetIntegerValue()
            Case eTextBoxDataType.Decimal
                Return Me.GetDecimalValue()
            Case Else
                Return _BoxText
        End Select
    End Function
    Public Function GetIntegerValue() As Integer
        Dim tmpValue As Integer

        ' In Visual Basic an empty string equals Nothing, so empty text also falls to 0.
        Select Case _BoxText
            Case Nothing
            Case Else
                Try
                    ' Only a sign and group separators from the current culture are allowed:
                    ' "-1,234" gives -1234, while "12.5" throws and gives 0.
                    tmpValue = Integer.Parse(_BoxText, NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands)
                Catch
                    tmpValue = 0
                End Try
        End Select

        Return tmpValue
    End Function
    Public Function GetDecimalValue() As Decimal
        Dim tmpValue3 As Double = GetDoubleValue()
        Dim tmpValue2 As Decimal

        Select Case tmpValue3
            ' Values above Decimal.MaxValue are capped so CDec does not overflow.
            Case Is > CDbl(Decimal.MaxValue)
                tmpValue2 = Decimal.MaxValue
            Case Else
                tmpValue2 = CDec(tmpValue3)
        End Select

        Return tmpValue2
    End Function
    Public Function GetDoubleValue() As Double
        Return TextToDouble(_BoxText)
    End Function

#End Region


#Region "Events"

    Public Event LeftButtonClick As EventHandler
    Public Event RightButtonClick As EventHandler
    Public Event RightButton2Click As EventHandler

#End Region


End Class
