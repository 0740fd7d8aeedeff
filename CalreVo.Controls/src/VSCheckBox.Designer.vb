Partial Class VSCheckBox
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            Try
                If Not colorManager Is Nothing Then colorManager.Dispose()
            Catch
            End Try
            If Not (LabelBindingBehavior Is Nothing) Then
                Try
                    RemoveHandler LabelBindingBehavior.Format, New System.Windows.Forms.ConvertEventHandler(AddressOf Me.CustomFormatFunction)
                    RemoveHandler LabelBindingBehavior.Parse, New System.Windows.Forms.ConvertEventHandler(AddressOf Me.CustomParseFunction)
                Catch
                End Try
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents CheckBoxControl As System.Windows.Forms.CheckBox

End Class
