<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlPanelCategorieCube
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lbl_LongName = New System.Windows.Forms.Label()
        Me.chk_Highlight = New System.Windows.Forms.CheckBox()
        Me.chk_Sum = New System.Windows.Forms.CheckBox()
        Me.chk_Score = New System.Windows.Forms.CheckBox()
        Me.btn_RAZ = New System.Windows.Forms.PictureBox()
        Me.lbl_SortName = New System.Windows.Forms.Label()
        Me.cbo_SortOrder = New CalreVo.Controls.VSComboBox()
        Me.cbo_SortName = New CalreVo.Controls.VSComboBox()
        Me.btn_Configurer = New System.Windows.Forms.Button()
        CType(Me.btn_RAZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_LongName
        '
        Me.lbl_LongName.AutoEllipsis = True
        Me.lbl_LongName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_LongName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_LongName.Location = New System.Drawing.Point(3, 7)
        Me.lbl_LongName.Name = "lbl_LongName"
        Me.lbl_LongName.Size = New System.Drawing.Size(307, 14)
        Me.lbl_LongName.TabIndex = 0
        Me.lbl_LongName.Text = "xxx"
        '
        'chk_Highlight
        '
        Me.chk_Highlight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Highlight.Location = New System.Drawing.Point(229, 48)
        Me.chk_Highlight.Name = "chk_Highlight"
        Me.chk_Highlight.Size = New System.Drawing.Size(92, 21)
        Me.chk_Highlight.TabIndex = 5
        Me.chk_Highlight.Text = "Colorisation"
        '
        'chk_Sum
        '
        Me.chk_Sum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Sum.Location = New System.Drawing.Point(6, 46)
        Me.chk_Sum.Name = "chk_Sum"
        Me.chk_Sum.Size = New System.Drawing.Size(80, 24)
        Me.chk_Sum.TabIndex = 3
        Me.chk_Sum.Text = "Sous-total"
        '
        'chk_Score
        '
        Me.chk_Score.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Score.Location = New System.Drawing.Point(136, 46)
        Me.chk_Score.Name = "chk_Score"
        Me.chk_Score.Size = New System.Drawing.Size(87, 24)
        Me.chk_Score.TabIndex = 4
        Me.chk_Score.Text = "Tendances"
        '
        'btn_RAZ
        '
        Me.btn_RAZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_RAZ.Image = My.Resources.resImages.supprimer16cercle
        Me.btn_RAZ.ImageLocation = ""
        Me.btn_RAZ.Location = New System.Drawing.Point(317, 3)
        Me.btn_RAZ.Name = "btn_RAZ"
        Me.btn_RAZ.Padding = New System.Windows.Forms.Padding(2)
        Me.btn_RAZ.Size = New System.Drawing.Size(20, 20)
        Me.btn_RAZ.TabIndex = 6
        Me.btn_RAZ.TabStop = False
        '
        'lbl_SortName
        '
        Me.lbl_SortName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_SortName.Location = New System.Drawing.Point(3, 26)
        Me.lbl_SortName.Name = "lbl_SortName"
        Me.lbl_SortName.Size = New System.Drawing.Size(245, 16)
        Me.lbl_SortName.TabIndex = 1
        Me.lbl_SortName.Text = "Tri par libellé"
        '
        'cbo_SortOrder
        '
        Me.cbo_SortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbo_SortOrder.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_SortOrder.BoxWidth = 56
        Me.cbo_SortOrder.DropDownHeight = 106
        Me.cbo_SortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_SortOrder.DropDownWidth = 10
        Me.cbo_SortOrder.ImageList = Nothing
        Me.cbo_SortOrder.Item0ForeColor = System.Drawing.Color.White
        Me.cbo_SortOrder.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_SortOrder.Location = New System.Drawing.Point(254, 24)
        Me.cbo_SortOrder.Name = "cbo_SortOrder"
        Me.cbo_SortOrder.SelectedKey = Nothing
        Me.cbo_SortOrder.Size = New System.Drawing.Size(56, 24)
        Me.cbo_SortOrder.TabIndex = 2
        '
        'cbo_SortName
        '
        Me.cbo_SortName.BoxLeft = 47
        Me.cbo_SortName.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_SortName.BoxWidth = 198
        Me.cbo_SortName.DropDownAutoSize = True
        Me.cbo_SortName.DropDownHeight = 106
        Me.cbo_SortName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_SortName.DropDownWidth = 200
        Me.cbo_SortName.ImageList = Nothing
        Me.cbo_SortName.Item0ForeColor = System.Drawing.Color.White
        Me.cbo_SortName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_SortName.LabelText = "Tri par"
        Me.cbo_SortName.Location = New System.Drawing.Point(3, 24)
        Me.cbo_SortName.Name = "cbo_SortName"
        Me.cbo_SortName.SelectedKey = Nothing
        Me.cbo_SortName.Size = New System.Drawing.Size(245, 24)
        Me.cbo_SortName.TabIndex = 1
        '
        'btn_Configurer
        '
        Me.btn_Configurer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Configurer.Location = New System.Drawing.Point(240, 2)
        Me.btn_Configurer.Name = "btn_Configurer"
        Me.btn_Configurer.Size = New System.Drawing.Size(71, 21)
        Me.btn_Configurer.TabIndex = 0
        Me.btn_Configurer.Text = "Configurer"
        Me.btn_Configurer.UseVisualStyleBackColor = True
        '
        'CtlPanelCategorieCube
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.cbo_SortOrder)
        Me.Controls.Add(Me.btn_Configurer)
        Me.Controls.Add(Me.btn_RAZ)
        Me.Controls.Add(Me.cbo_SortName)
        Me.Controls.Add(Me.lbl_SortName)
        Me.Controls.Add(Me.chk_Highlight)
        Me.Controls.Add(Me.chk_Score)
        Me.Controls.Add(Me.chk_Sum)
        Me.Controls.Add(Me.lbl_LongName)
        Me.Name = "CtlPanelCategorieCube"
        Me.Size = New System.Drawing.Size(340, 70)
        CType(Me.btn_RAZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_RAZ As PictureBox
    Friend WithEvents lbl_SortName As Label
    Friend WithEvents btn_Configurer As Button
    Public WithEvents cbo_SortName As CalreVo.Controls.VSComboBox
    Public WithEvents cbo_SortOrder As CalreVo.Controls.VSComboBox
    Public WithEvents lbl_LongName As Label
    Public WithEvents chk_Highlight As CheckBox
    Public WithEvents chk_Sum As CheckBox
    Public WithEvents chk_Score As CheckBox
End Class
