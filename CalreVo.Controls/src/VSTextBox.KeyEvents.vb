' Declares the keyboard and validation events that the text box control offers to code that uses
' it.
Imports System.ComponentModel
Imports System.Windows.Forms
Partial Public Class VSTextBox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Sharing names with inherited UserControl events, these declarations hide the base events.
    ''' </summary>
    Event KeyPress As KeyPressEventHandler
    Event KeyDown As KeyEventHandler
    Event KeyUp As KeyEventHandler
    Event Validating As CancelEventHandler
    Event ValidatingValue As VSCancelEventHandler
    Event Validated As EventHandler

End Class
