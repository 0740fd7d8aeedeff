''' <summary>
''' Carries the data for a click on a diagram link: the link that was clicked, the mouse button used
''' and the point of the click. All three are set once by the constructor and exposed read-only. X
''' and Y give the coordinates of that point directly.
''' </summary>
Public Class VSDiagramLinkClicEventArgs
    Inherits EventArgs

    Private _Link As VSDiagramLink
    Private _MouseButton As MouseButtons
    Private _Location As Point

    Public Sub New(Link As VSDiagramLink, MouseButton As MouseButtons, Location As Point)
        _Link = Link
        _MouseButton = MouseButton
        _Location = Location
    End Sub

    Public ReadOnly Property Link() As VSDiagramLink
        Get
            Return _Link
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
