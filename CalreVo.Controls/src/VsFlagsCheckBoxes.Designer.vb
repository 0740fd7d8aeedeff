<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VsFlagsCheckBoxes
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            f_Remove_Handlers()
            If Not mi Is Nothing Then
                mi.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private mi As System.ComponentModel.IContainer

End Class
