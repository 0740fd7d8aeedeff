Partial Class VSLine
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            Try
                m_Pen.Dispose()
            Catch ex As Exception

            End Try
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents CaptionLabel As System.Windows.Forms.Label

    'Notez que la procédure suivante est requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CaptionLabel.AutoSize = True
        Me.CaptionLabel.Name = "LBL_Name"
        Me.CaptionLabel.Size = New System.Drawing.Size(33, 13)
        Me.CaptionLabel.TabIndex = 0
        Me.CaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSLine
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CaptionLabel})
        Me.Name = "VSLine"
        Me.ResumeLayout(False)

    End Sub

End Class
