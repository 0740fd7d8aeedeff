''' <summary>
''' Une ligne de choix de frmCubeConsoSaisie : un bouton radio suivi de deux zones de saisie
''' (code et libellé de consolidation). Même principe que CtlPanelChkTextbox.
''' </summary>
Public Class CtlPanelRad2Textbox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Friend WithEvents fields let code in the same assembly reach the radio button and boxes
    ''' directly.
    ''' </summary>
    Friend WithEvents RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents VsTextBox1 As CalreVo.Controls.VSTextBox
    Friend WithEvents VsTextBox2 As CalreVo.Controls.VSTextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.RadioButton = New System.Windows.Forms.RadioButton()
        Me.VsTextBox1 = New CalreVo.Controls.VSTextBox()
        Me.VsTextBox2 = New CalreVo.Controls.VSTextBox()
        Me.SuspendLayout()
        Me.RadioButton.Location = New System.Drawing.Point(3, 2)
        Me.RadioButton.Name = "RadioButton"
        Me.RadioButton.Size = New System.Drawing.Size(16, 20)
        Me.RadioButton.TabIndex = 0
        Me.VsTextBox1.BoxWidth = 240
        Me.VsTextBox1.Location = New System.Drawing.Point(105, 2)
        Me.VsTextBox1.Name = "VsTextBox1"
        Me.VsTextBox1.Size = New System.Drawing.Size(245, 20)
        Me.VsTextBox1.TabIndex = 1
        Me.VsTextBox2.BoxWidth = 170
        Me.VsTextBox2.Location = New System.Drawing.Point(357, 2)
        Me.VsTextBox2.Name = "VsTextBox2"
        Me.VsTextBox2.Size = New System.Drawing.Size(175, 20)
        Me.VsTextBox2.TabIndex = 2
        Me.Controls.Add(Me.VsTextBox2)
        Me.Controls.Add(Me.VsTextBox1)
        Me.Controls.Add(Me.RadioButton)
        Me.Name = "CtlPanelRad2Textbox"
        Me.Size = New System.Drawing.Size(535, 25)
        Me.ResumeLayout(False)
    End Sub

End Class
