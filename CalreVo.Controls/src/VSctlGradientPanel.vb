' A panel that, while ShowGradientColor is on, fills its client area with a linear gradient from
' GradientColorStart to GradientColorEnd at the angle held in GradientAlpha, before the normal
' panel painting runs. Each property setter stores its value and requests a repaint, but the
' colour and angle setters do so only while the gradient is shown.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Public Class VSctlGradientPanel
    Inherits Panel
    Private _ShowGradientColor As Boolean = False
    Private _GradientColorStart As Color = Color.Transparent, _GradientColorEnd As Color = Color.Transparent

    Private _GradientAlpha As Single = 0

    <Category("Gradient"), DefaultValue(False)> _
   Public Property ShowGradientColor() As Boolean
        Get
            Return _ShowGradientColor
        End Get
        Set(ByVal Value As Boolean)
            _ShowGradientColor = Value
            ' This setter always invalidates, because turning the gradient off must also repaint
            ' to remove it.
            Me.Invalidate()
        End Set
    End Property

    <Category("Gradient"), DefaultValue("System.Drawing.Color.Transparent")> _
    Public Property GradientColorStart() As Color
        Get
            Return _GradientColorStart
        End Get
        Set(ByVal Value As Color)
            _GradientColorStart = Value
            If _ShowGradientColor Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Gradient"), DefaultValue("System.Drawing.Color.Transparent")> _
    Public Property GradientColorEnd() As Color
        Get
            Return _GradientColorEnd
        End Get
        Set(ByVal Value As Color)
            _GradientColorEnd = Value
            If _ShowGradientColor Then
                Me.Invalidate()
            End If
        End Set
    End Property


    <Category("Gradient"), DefaultValue(0)> _
   Public Property GradientAlpha() As Single
        Get
            Return _GradientAlpha
        End Get
        Set(ByVal Value As Single)
            _GradientAlpha = Value
            If _ShowGradientColor Then
                Me.Invalidate()
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        ' An empty client area is skipped because a LinearGradientBrush cannot be built from a
        ' zero-sized rectangle.
        If _ShowGradientColor AndAlso Me.ClientRectangle.Width > 0 AndAlso Me.ClientRectangle.Height > 0 Then
            Dim br As LinearGradientBrush
            ' GradientAlpha is passed as the gradient angle in degrees, measured clockwise from
            ' the horizontal axis.
            br = New LinearGradientBrush(Me.ClientRectangle, _GradientColorStart, _GradientColorEnd, _GradientAlpha)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
            br.Dispose()
        End If
        ' Base painting runs after the fill, so Paint event handlers draw over the gradient.
        MyBase.OnPaint(e)
    End Sub
End Class
