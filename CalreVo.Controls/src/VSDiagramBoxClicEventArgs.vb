''' <summary>
''' Carries the data for a click on a diagram box: the box that was clicked, the mouse button used
''' and the point of the click. All three are fixed by the constructor and exposed read-only. X and
''' Y are shortcuts to the coordinates of that point.
''' </summary>
Public Class VSDiagramBoxClicEventArgs
    Inherits EventArgs

    Private _Box As VSDiagramBox
    Private _MouseButton As MouseButtons
    Private _Location As Point

    Public Sub New(Box As VSDiagramBox, MouseButton As MouseButtons, Location As Point)
        _Box = Box
        _MouseButton = MouseButton
        _Location = Location
    End Sub

    Public ReadOnly Property Box() As VSDiagramBox
        Get
            Return _Box
        End Get
    End Property

    Public ReadOnly Property MouseButton() As MouseButtons
        Get
            Return _MouseButton
        End Get
    End Property

    Public ReadOnly Property Location() As Point
        Get
            Return _Location
        End Get
    End Property

    Public ReadOnly Property X() As Integer
        Get
            Return _Location.X
        End Get
    End Property

    Public ReadOnly Property Y() As Integer
        Get
            Return _Location.Y
        End Get
    End Property
End Class
