<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlPanelColonneInfos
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
        Me.txt_Date1 = New CalreVo.Controls.VSTextBox()
        Me.txt_Date2 = New CalreVo.Controls.VSTextBox()
        Me.lbl_Titre = New System.Windows.Forms.Label()
        Me.txt_Date3 = New CalreVo.Controls.VSTextBox()
        Me.SuspendLayout()
        '
        'txt_Date1
        '
        Me.txt_Date1.Autoscaling = True
        Me.txt_Date1.BoxLeft = 0
        Me.txt_Date1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Date1.Location = New System.Drawing.Point(3, 30)
        Me.txt_Date1.MinValue = -2147483648
        Me.txt_Date1.Name = "txt_Date1"
        Me.txt_Date1.ReadOnly = True
        Me.txt_Date1.Size = New System.Drawing.Size(106, 20)
        Me.txt_Date1.TabIndex = 11
        Me.txt_Date1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Date2
        '
        Me.txt_Date2.Autoscaling = True
        Me.txt_Date2.BoxLeft = 0
        Me.txt_Date2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Date2.Location = New System.Drawing.Point(3, 56)
        Me.txt_Date2.MinValue = -2147483648
        Me.txt_Date2.Name = "txt_Date2"
        Me.txt_Date2.ReadOnly = True
        Me.txt_Date2.Size = New System.Drawing.Size(106, 20)
        Me.txt_Date2.TabIndex = 12
        Me.txt_Date2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Titre
        '
        Me.lbl_Titre.BackColor = System.Drawing.Color.LightBlue
        Me.lbl_Titre.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Titre.Location = New System.Drawing.Point(3, 6)
        Me.lbl_Titre.Name = "lbl_Titre"
        Me.lbl_Titre.Size = New System.Drawing.Size(100, 18)
        Me.lbl_Titre.TabIndex = 13
        Me.lbl_Titre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Date3
        '
        Me.txt_Date3.Autoscaling = True
        Me.txt_Date3.BoxLeft = 0
        Me.txt_Date3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Date3.Location = New System.Drawing.Point(3, 82)
        Me.txt_Date3.MaxLength = 32767
        Me.txt_Date3.MinValue = -2147483648
        Me.txt_Date3.Name = "txt_Date3"
        Me.txt_Date3.ReadOnly = True
        Me.txt_Date3.Size = New System.Drawing.Size(106, 20)
        Me.txt_Date3.TabIndex = 14
        Me.txt_Date3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CtlPanelColonneInfos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txt_Date3)
        Me.Controls.Add(Me.txt_Date1)
        Me.Controls.Add(Me.txt_Date2)
        Me.Controls.Add(Me.lbl_Titre)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "CtlPanelColonneInfos"
        Me.Size = New System.Drawing.Size(107, 106)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txt_Date1 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Date2 As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Titre As System.Windows.Forms.Label
    Friend WithEvents txt_Date3 As CalreVo.Controls.VSTextBox

End Class
