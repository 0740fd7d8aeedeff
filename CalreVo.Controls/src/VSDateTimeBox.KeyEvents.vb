' Declares the control's key and validation events, where Shadows hides the inherited UserControl
' events of the same names for handlers added through a VSDateTimeBox reference.
Imports System.ComponentModel

Partial Public Class VSDateTimeBox
    Inherits UserControl

#Region "Events"

    Public Shadows Event KeyPress As KeyPressEventHandler
    Public Shadows Event KeyDown As KeyEventHandler
    Public Shadows Event KeyUp As KeyEventHandler
    Public Shadows Event Validating As CancelEventHandler
    ''' <summary>
    ''' This is the only event not marked Shadows, because it adds a new name rather than hiding an
    ''' inherited event.
    ''' </summary>
    Public Event ValidatingValue As VSCancelEventHandler
    Public Shadows Event Validated As EventHandler

#End Region

End Class
