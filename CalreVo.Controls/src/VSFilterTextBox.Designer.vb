Partial Class VSFilterTextBox
    Inherits VSTextBox

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Supprimer
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Requise pour la gestion du concepteur de composants Windows Form - ne pas modifier
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
