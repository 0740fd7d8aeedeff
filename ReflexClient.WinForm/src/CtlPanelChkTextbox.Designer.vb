<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlPanelChkTextbox
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBox1 = New CalreVo.Controls.VSCheckBox()
        Me.TextBox1 = New CalreVo.Controls.VSTextBox()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.ImageList = Nothing
        Me.CheckBox1.LabelUnderLine = False
        Me.CheckBox1.Location = New System.Drawing.Point(3, 2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(16, 20)
        Me.CheckBox1.TabIndex = 1
        '
        'TextBox1
        '
        Me.TextBox1.Autoscaling = True
        Me.TextBox1.BoxWidth = 320
        Me.TextBox1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(30, 2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(525, 20)
        Me.TextBox1.TabIndex = 2
        '
        'CtlPanelChkTextbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Name = "CtlPanelChkTextbox"
        Me.Size = New System.Drawing.Size(577, 25)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CheckBox1 As CalreVo.Controls.VSCheckBox
    Friend WithEvents TextBox1 As CalreVo.Controls.VSTextBox

End Class
