<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlPanelConfigMesure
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
        Me.grp_Cube = New System.Windows.Forms.GroupBox()
        Me.upd_Cube_DecimalDigits = New System.Windows.Forms.NumericUpDown()
        Me.chk_CubeEnabled = New System.Windows.Forms.CheckBox()
        Me.rad_NoColor = New System.Windows.Forms.RadioButton()
        Me.lbl_Cube_DecimalDigits = New System.Windows.Forms.Label()
        Me.rad_ColorNormal = New System.Windows.Forms.RadioButton()
        Me.rad_ColorInverted = New System.Windows.Forms.RadioButton()
        Me.grp_Liste = New System.Windows.Forms.GroupBox()
        Me.lbl_List_DecimalDigits = New System.Windows.Forms.Label()
        Me.upd_List_DecimalDigits = New System.Windows.Forms.NumericUpDown()
        Me.txt_List_Width = New CalreVo.Controls.VSTextBox()
        Me.chk_List_SumVisible = New System.Windows.Forms.CheckBox()
        Me.chk_Listes = New System.Windows.Forms.CheckBox()
        Me.grp_Cube.SuspendLayout()
        CType(Me.upd_Cube_DecimalDigits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_Liste.SuspendLayout()
        CType(Me.upd_List_DecimalDigits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grp_Cube
        '
        Me.grp_Cube.Controls.Add(Me.upd_Cube_DecimalDigits)
        Me.grp_Cube.Controls.Add(Me.chk_CubeEnabled)
        Me.grp_Cube.Controls.Add(Me.rad_NoColor)
        Me.grp_Cube.Controls.Add(Me.lbl_Cube_DecimalDigits)
        Me.grp_Cube.Controls.Add(Me.rad_ColorNormal)
        Me.grp_Cube.Controls.Add(Me.rad_ColorInverted)
        Me.grp_Cube.Location = New System.Drawing.Point(3, 3)
        Me.grp_Cube.Name = "grp_Cube"
        Me.grp_Cube.Size = New System.Drawing.Size(299, 157)
        Me.grp_Cube.TabIndex = 5
        Me.grp_Cube.TabStop = False
        Me.grp_Cube.Text = "GroupBox1"
        '
        'upd_Cube_DecimalDigits
        '
        Me.upd_Cube_DecimalDigits.Location = New System.Drawing.Point(192, 41)
        Me.upd_Cube_DecimalDigits.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.upd_Cube_DecimalDigits.Name = "upd_Cube_DecimalDigits"
        Me.upd_Cube_DecimalDigits.Size = New System.Drawing.Size(36, 20)
        Me.upd_Cube_DecimalDigits.TabIndex = 2
        Me.upd_Cube_DecimalDigits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.upd_Cube_DecimalDigits.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chk_CubeEnabled
        '
        Me.chk_CubeEnabled.AutoSize = True
        Me.chk_CubeEnabled.BackColor = System.Drawing.Color.Transparent
        Me.chk_CubeEnabled.Location = New System.Drawing.Point(10, 19)
        Me.chk_CubeEnabled.Name = "chk_CubeEnabled"
        Me.chk_CubeEnabled.Size = New System.Drawing.Size(55, 17)
        Me.chk_CubeEnabled.TabIndex = 0
        Me.chk_CubeEnabled.Text = "CUBE"
        Me.chk_CubeEnabled.UseVisualStyleBackColor = False
        '
        'rad_NoColor
        '
        Me.rad_NoColor.Location = New System.Drawing.Point(21, 61)
        Me.rad_NoColor.Name = "rad_NoColor"
        Me.rad_NoColor.Size = New System.Drawing.Size(268, 30)
        Me.rad_NoColor.TabIndex = 3
        Me.rad_NoColor.TabStop = True
        Me.rad_NoColor.Text = "xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "xxxxxxxxxxxxxxxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rad_NoColor.UseVisualStyleBackColor = True
        '
        'lbl_Cube_DecimalDigits
        '
        Me.lbl_Cube_DecimalDigits.Location = New System.Drawing.Point(18, 40)
        Me.lbl_Cube_DecimalDigits.Name = "lbl_Cube_DecimalDigits"
        Me.lbl_Cube_DecimalDigits.Size = New System.Drawing.Size(145, 17)
        Me.lbl_Cube_DecimalDigits.TabIndex = 1
        Me.lbl_Cube_DecimalDigits.Text = "decimal places"
        Me.lbl_Cube_DecimalDigits.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'rad_ColorNormal
        '
        Me.rad_ColorNormal.Location = New System.Drawing.Point(21, 91)
        Me.rad_ColorNormal.Name = "rad_ColorNormal"
        Me.rad_ColorNormal.Size = New System.Drawing.Size(268, 30)
        Me.rad_ColorNormal.TabIndex = 4
        Me.rad_ColorNormal.TabStop = True
        Me.rad_ColorNormal.Text = "xxx"
        Me.rad_ColorNormal.UseVisualStyleBackColor = True
        '
        'rad_ColorInverted
        '
        Me.rad_ColorInverted.Location = New System.Drawing.Point(21, 121)
        Me.rad_ColorInverted.Name = "rad_ColorInverted"
        Me.rad_ColorInverted.Size = New System.Drawing.Size(268, 30)
        Me.rad_ColorInverted.TabIndex = 5
        Me.rad_ColorInverted.TabStop = True
        Me.rad_ColorInverted.Text = "xxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "yyy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rad_ColorInverted.UseVisualStyleBackColor = True
        '
        'grp_Liste
        '
        Me.grp_Liste.Controls.Add(Me.lbl_List_DecimalDigits)
        Me.grp_Liste.Controls.Add(Me.upd_List_DecimalDigits)
        Me.grp_Liste.Controls.Add(Me.txt_List_Width)
        Me.grp_Liste.Controls.Add(Me.chk_List_SumVisible)
        Me.grp_Liste.Controls.Add(Me.chk_Listes)
        Me.grp_Liste.Location = New System.Drawing.Point(308, 3)
        Me.grp_Liste.Name = "grp_Liste"
        Me.grp_Liste.Size = New System.Drawing.Size(261, 157)
        Me.grp_Liste.TabIndex = 6
        Me.grp_Liste.TabStop = False
        Me.grp_Liste.Text = "GroupBox2"
        '
        'lbl_List_DecimalDigits
        '
        Me.lbl_List_DecimalDigits.AutoSize = True
        Me.lbl_List_DecimalDigits.Location = New System.Drawing.Point(39, 43)
        Me.lbl_List_DecimalDigits.Name = "lbl_List_DecimalDigits"
        Me.lbl_List_DecimalDigits.Size = New System.Drawing.Size(39, 13)
        Me.lbl_List_DecimalDigits.TabIndex = 1
        Me.lbl_List_DecimalDigits.Text = "Label1"
        '
        'upd_List_DecimalDigits
        '
        Me.upd_List_DecimalDigits.Location = New System.Drawing.Point(196, 41)
        Me.upd_List_DecimalDigits.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.upd_List_DecimalDigits.Name = "upd_List_DecimalDigits"
        Me.upd_List_DecimalDigits.Size = New System.Drawing.Size(37, 20)
        Me.upd_List_DecimalDigits.TabIndex = 2
        Me.upd_List_DecimalDigits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_List_Width
        '
        Me.txt_List_Width.Autoscaling = True
        Me.txt_List_Width.BoxDataType = CalreVo.Controls.eTextBoxDataType.[String]
        Me.txt_List_Width.BoxWidth = 60
        Me.txt_List_Width.KeepRbtnSpace = False
        Me.txt_List_Width.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_List_Width.LabelText = "xxx"
        Me.txt_List_Width.LabelUnderLine = False
        Me.txt_List_Width.Location = New System.Drawing.Point(42, 96)
        Me.txt_List_Width.MaxLength = 256
        Me.txt_List_Width.MaxValue = 1000
        Me.txt_List_Width.MinValue = 1
        Me.txt_List_Width.Name = "txt_List_Width"
        Me.txt_List_Width.Size = New System.Drawing.Size(191, 20)
        Me.txt_List_Width.TabIndex = 4
        Me.txt_List_Width.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chk_List_SumVisible
        '
        Me.chk_List_SumVisible.AutoSize = True
        Me.chk_List_SumVisible.Location = New System.Drawing.Point(42, 69)
        Me.chk_List_SumVisible.Name = "chk_List_SumVisible"
        Me.chk_List_SumVisible.Size = New System.Drawing.Size(191, 17)
        Me.chk_List_SumVisible.TabIndex = 3
        Me.chk_List_SumVisible.Text = "Affichage du total en bas de la liste"
        Me.chk_List_SumVisible.UseVisualStyleBackColor = True
        '
        'chk_Listes
        '
        Me.chk_Listes.AutoSize = True
        Me.chk_Listes.BackColor = System.Drawing.Color.Transparent
        Me.chk_Listes.Location = New System.Drawing.Point(10, 19)
        Me.chk_Listes.Name = "chk_Listes"
        Me.chk_Listes.Size = New System.Drawing.Size(122, 17)
        Me.chk_Listes.TabIndex = 0
        Me.chk_Listes.Text = "Listes paramètrables"
        Me.chk_Listes.UseVisualStyleBackColor = False
        '
        'CtlPanelConfigMesure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grp_Cube)
        Me.Controls.Add(Me.grp_Liste)
        Me.Name = "CtlPanelConfigMesure"
        Me.Size = New System.Drawing.Size(575, 166)
        Me.grp_Cube.ResumeLayout(False)
        Me.grp_Cube.PerformLayout()
        CType(Me.upd_Cube_DecimalDigits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_Liste.ResumeLayout(False)
        Me.grp_Liste.PerformLayout()
        CType(Me.upd_List_DecimalDigits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grp_Cube As GroupBox
    Friend WithEvents upd_Cube_DecimalDigits As NumericUpDown
    Friend WithEvents chk_CubeEnabled As CheckBox
    Friend WithEvents rad_NoColor As RadioButton
    Friend WithEvents lbl_Cube_DecimalDigits As Label
    Friend WithEvents rad_ColorNormal As RadioButton
    Friend WithEvents rad_ColorInverted As RadioButton
    Friend WithEvents grp_Liste As GroupBox
    Friend WithEvents lbl_List_DecimalDigits As Label
    Friend WithEvents upd_List_DecimalDigits As NumericUpDown
    Friend WithEvents txt_List_Width As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_List_SumVisible As CheckBox
    Friend WithEvents chk_Listes As CheckBox
End Class
