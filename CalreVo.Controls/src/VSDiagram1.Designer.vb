Partial Class VSDiagram1
    Inherits System.Windows.Forms.UserControl

    ' Le contrôle remplace la méthode Dispose de UserControl pour nettoyer les codes 
    ' propres au concepteur de la liste des composants. 
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' REQUIS PAR LE CONCEPTEUR WINDOWS FORMS
    Private components As System.ComponentModel.IContainer

    'Vous pouvez modifier la procédure suivante à l'aide du Concepteur Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
