Partial Class VSImageComboBox
    Inherits System.Windows.Forms.ComboBox

#Region "Composants"
    Private components As System.ComponentModel.IContainer
#End Region

#Region "Méthodes d'initialisation et de destruction"
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
    End Sub
#End Region

End Class
