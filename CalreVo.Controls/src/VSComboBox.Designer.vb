Partial Class VSComboBox
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "
    Friend WithEvents ImageComboBox As VSImageComboBox
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            Try
                If Not (ColorManager Is Nothing) Then
                    ColorManager.Dispose()
                End If
            Catch
            End Try
            If Not bind Is Nothing Then
                Try
                    RemoveHandler bind.Format, AddressOf Bind_Format
                Catch
                End Try
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ImageComboBox = New CalreVo.Controls.VSImageComboBox
        Me.SuspendLayout()
        'ImageComboBox
        Me.ImageComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ImageComboBox.FormattingEnabled = True
        Me.ImageComboBox.ImageList = Nothing
        Me.ImageComboBox.Item0ForeColor = System.Drawing.Color.Blue
        Me.ImageComboBox.Item0Text = ""
        Me.ImageComboBox.Location = New System.Drawing.Point(145, 3)
        Me.ImageComboBox.Name = "ImageComboBox"
        Me.ImageComboBox.Size = New System.Drawing.Size(121, 21)
        Me.ImageComboBox.TabIndex = 1
        'VSComboBox
        Me.Controls.Add(Me.ImageComboBox)
        Me.Name = "VSComboBox"
        Me.Size = New System.Drawing.Size(300, 32)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
