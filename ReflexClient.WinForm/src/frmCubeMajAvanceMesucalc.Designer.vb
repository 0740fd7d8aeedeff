<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeMajAvanceMesucalc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeMajAvanceMesucalc))
        Me.btn_Annuler = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.lbl_Colonnes = New System.Windows.Forms.Label()
        Me.cbo_Style = New CalreVo.Controls.VSComboBox()
        Me.txt_LongName = New CalreVo.Controls.VSTextBox()
        Me.cbo_Operation = New CalreVo.Controls.VSComboBox()
        Me.txt_OperA = New CalreVo.Controls.VSTextBox()
        Me.txt_OperB = New CalreVo.Controls.VSTextBox()
        Me.txt_Complement = New CalreVo.Controls.VSTextBox()
        Me.btn_OperA = New System.Windows.Forms.Button()
        Me.btn_OperB = New System.Windows.Forms.Button()
        Me.grp_Proprietes = New System.Windows.Forms.GroupBox()
        Me.lbl_Prefixe_Code = New System.Windows.Forms.Label()
        Me.txt_Code = New CalreVo.Controls.VSTextBox()
        Me.chk_Confidentiel = New System.Windows.Forms.CheckBox()
        Me.txt_GroupName = New CalreVo.Controls.VSTextBox()
        Me.txt_ShortName = New CalreVo.Controls.VSTextBox()
        Me.grp_Formule = New System.Windows.Forms.GroupBox()
        Me.lbl_OperB = New System.Windows.Forms.Label()
        Me.lbl_OperA = New System.Windows.Forms.Label()
        Me.grp_Nature = New System.Windows.Forms.GroupBox()
        Me.rad_Generique = New System.Windows.Forms.RadioButton()
        Me.rad_Typee = New System.Windows.Forms.RadioButton()
        Me.chk_Suprimer_Source = New CalreVo.Controls.VSCheckBox()
        Me.pan_ConfigMesure = New ReflexClient.WinForm.CtlPanelConfigMesure()
        Me.tvw_mesures_gen = New ReflexClient.WinForm.CtlTreeviewMesures()
        Me.tvw_mesures_typ = New ReflexClient.WinForm.CtlTreeviewMesures()
        Me.grp_Proprietes.SuspendLayout()
        Me.grp_Formule.SuspendLayout()
        Me.grp_Nature.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Annuler.Location = New System.Drawing.Point(931, 583)
        Me.btn_Annuler.Name = "btn_Annuler"
        Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
        Me.btn_Annuler.TabIndex = 10
        Me.btn_Annuler.Text = "Annuler"
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.BackColor = System.Drawing.SystemColors.Control
        Me.btn_OK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_OK.Location = New System.Drawing.Point(833, 583)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 9
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = False
        '
        'lbl_Colonnes
        '
        Me.lbl_Colonnes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Colonnes.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_Colonnes.Location = New System.Drawing.Point(591, 20)
        Me.lbl_Colonnes.Name = "lbl_Colonnes"
        Me.lbl_Colonnes.Size = New System.Drawing.Size(416, 13)
        Me.lbl_Colonnes.TabIndex = 5
        Me.lbl_Colonnes.Text = "Label1"
        Me.lbl_Colonnes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbo_Style
        '
        Me.cbo_Style.BoxWidth = 160
        Me.cbo_Style.DropDownHeight = 106
        Me.cbo_Style.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Style.DropDownWidth = 160
        Me.cbo_Style.ImageList = Nothing
        Me.cbo_Style.Item0ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbo_Style.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Style.LabelUnderLine = False
        Me.cbo_Style.Location = New System.Drawing.Point(128, 16)
        Me.cbo_Style.Name = "cbo_Style"
        Me.cbo_Style.Size = New System.Drawing.Size(172, 21)
        Me.cbo_Style.TabIndex = 1
        '
        'txt_LongName
        '
        Me.txt_LongName.Autoscaling = True
        Me.txt_LongName.BoxWidth = 392
        Me.txt_LongName.KeepRbtnSpace = False
        Me.txt_LongName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_LongName.LabelText = "xxx"
        Me.txt_LongName.Location = New System.Drawing.Point(10, 45)
        Me.txt_LongName.MaxLength = 256
        Me.txt_LongName.MinValue = -2147483648
        Me.txt_LongName.Name = "txt_LongName"
        Me.txt_LongName.Rbtn2Image = CType(resources.GetObject("txt_LongName.Rbtn2Image"), System.Drawing.Image)
        Me.txt_LongName.Rbtn2Visible = True
        Me.txt_LongName.Size = New System.Drawing.Size(541, 20)
        Me.txt_LongName.TabIndex = 2
        '
        'cbo_Operation
        '
        Me.cbo_Operation.BoxWidth = 300
        Me.cbo_Operation.DropDownHeight = 106
        Me.cbo_Operation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Operation.DropDownWidth = 300
        Me.cbo_Operation.ImageList = Nothing
        Me.cbo_Operation.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Operation.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Operation.LabelText = "Opération"
        Me.cbo_Operation.Location = New System.Drawing.Point(5, 62)
        Me.cbo_Operation.MaxDropDownItems = 10
        Me.cbo_Operation.Name = "cbo_Operation"
        Me.cbo_Operation.Size = New System.Drawing.Size(439, 21)
        Me.cbo_Operation.TabIndex = 1
        '
        'txt_OperA
        '
        Me.txt_OperA.AllowDrop = True
        Me.txt_OperA.Autoscaling = True
        Me.txt_OperA.BoxRoBackColor = System.Drawing.SystemColors.Window
        Me.txt_OperA.BoxWidth = 300
        Me.txt_OperA.KeepRbtnSpace = False
        Me.txt_OperA.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OperA.LabelText = "Opér A"
        Me.txt_OperA.Location = New System.Drawing.Point(6, 20)
        Me.txt_OperA.MaxLength = 256
        Me.txt_OperA.MinValue = -2147483648
        Me.txt_OperA.Name = "txt_OperA"
        Me.txt_OperA.RbtnImage = CType(resources.GetObject("txt_OperA.RbtnImage"), System.Drawing.Image)
        Me.txt_OperA.RbtnVisible = True
        Me.txt_OperA.Size = New System.Drawing.Size(457, 20)
        Me.txt_OperA.TabIndex = 0
        '
        'txt_OperB
        '
        Me.txt_OperB.AllowDrop = True
        Me.txt_OperB.Autoscaling = True
        Me.txt_OperB.BoxRoBackColor = System.Drawing.SystemColors.Window
        Me.txt_OperB.BoxWidth = 300
        Me.txt_OperB.KeepRbtnSpace = False
        Me.txt_OperB.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OperB.LabelText = "Opér B"
        Me.txt_OperB.Location = New System.Drawing.Point(6, 89)
        Me.txt_OperB.MaxLength = 256
        Me.txt_OperB.MinValue = -2147483648
        Me.txt_OperB.Name = "txt_OperB"
        Me.txt_OperB.RbtnImage = CType(resources.GetObject("txt_OperB.RbtnImage"), System.Drawing.Image)
        Me.txt_OperB.RbtnVisible = True
        Me.txt_OperB.Size = New System.Drawing.Size(457, 20)
        Me.txt_OperB.TabIndex = 2
        '
        'txt_Complement
        '
        Me.txt_Complement.Autoscaling = True
        Me.txt_Complement.BoxWidth = 300
        Me.txt_Complement.KeepRbtnSpace = False
        Me.txt_Complement.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Complement.LabelText = "Complément"
        Me.txt_Complement.Location = New System.Drawing.Point(5, 130)
        Me.txt_Complement.MaxLength = 256
        Me.txt_Complement.MinValue = -2147483648
        Me.txt_Complement.Name = "txt_Complement"
        Me.txt_Complement.Size = New System.Drawing.Size(439, 20)
        Me.txt_Complement.TabIndex = 3
        '
        'btn_OperA
        '
        Me.btn_OperA.Image = CType(resources.GetObject("btn_OperA.Image"), System.Drawing.Image)
        Me.btn_OperA.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_OperA.Location = New System.Drawing.Point(538, 267)
        Me.btn_OperA.Name = "btn_OperA"
        Me.btn_OperA.Size = New System.Drawing.Size(32, 20)
        Me.btn_OperA.TabIndex = 3
        '
        'btn_OperB
        '
        Me.btn_OperB.Image = CType(resources.GetObject("btn_OperB.Image"), System.Drawing.Image)
        Me.btn_OperB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_OperB.Location = New System.Drawing.Point(538, 336)
        Me.btn_OperB.Name = "btn_OperB"
        Me.btn_OperB.Size = New System.Drawing.Size(32, 20)
        Me.btn_OperB.TabIndex = 4
        '
        'grp_Proprietes
        '
        Me.grp_Proprietes.Controls.Add(Me.lbl_Prefixe_Code)
        Me.grp_Proprietes.Controls.Add(Me.txt_Code)
        Me.grp_Proprietes.Controls.Add(Me.chk_Confidentiel)
        Me.grp_Proprietes.Controls.Add(Me.txt_GroupName)
        Me.grp_Proprietes.Controls.Add(Me.txt_ShortName)
        Me.grp_Proprietes.Controls.Add(Me.txt_LongName)
        Me.grp_Proprietes.Location = New System.Drawing.Point(12, 12)
        Me.grp_Proprietes.Name = "grp_Proprietes"
        Me.grp_Proprietes.Size = New System.Drawing.Size(565, 157)
        Me.grp_Proprietes.TabIndex = 0
        Me.grp_Proprietes.TabStop = False
        Me.grp_Proprietes.Text = "GroupBox1"
        '
        'lbl_Prefixe_Code
        '
        Me.lbl_Prefixe_Code.AutoSize = True
        Me.lbl_Prefixe_Code.Location = New System.Drawing.Point(143, 22)
        Me.lbl_Prefixe_Code.Name = "lbl_Prefixe_Code"
        Me.lbl_Prefixe_Code.Size = New System.Drawing.Size(120, 13)
        Me.lbl_Prefixe_Code.TabIndex = 1
        Me.lbl_Prefixe_Code.Text = "mesure_calc_gen_spe_"
        '
        'txt_Code
        '
        Me.txt_Code.Autoscaling = True
        Me.txt_Code.BoxWidth = 60
        Me.txt_Code.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txt_Code.KeepRbtnSpace = False
        Me.txt_Code.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Code.LabelText = "xxx"
        Me.txt_Code.Location = New System.Drawing.Point(10, 19)
        Me.txt_Code.MaxLength = 25
        Me.txt_Code.MinValue = -2147483648
        Me.txt_Code.Name = "txt_Code"
        Me.txt_Code.ReadOnly = True
        Me.txt_Code.Size = New System.Drawing.Size(329, 20)
        Me.txt_Code.TabIndex = 0
        '
        'chk_Confidentiel
        '
        Me.chk_Confidentiel.AutoSize = True
        Me.chk_Confidentiel.BackColor = System.Drawing.Color.Transparent
        Me.chk_Confidentiel.Location = New System.Drawing.Point(21, 128)
        Me.chk_Confidentiel.Name = "chk_Confidentiel"
        Me.chk_Confidentiel.Size = New System.Drawing.Size(80, 17)
        Me.chk_Confidentiel.TabIndex = 5
        Me.chk_Confidentiel.Text = "confidentiel"
        Me.chk_Confidentiel.UseVisualStyleBackColor = False
        '
        'txt_GroupName
        '
        Me.txt_GroupName.Autoscaling = True
        Me.txt_GroupName.BoxWidth = 392
        Me.txt_GroupName.KeepRbtnSpace = False
        Me.txt_GroupName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_GroupName.LabelText = "xxx"
        Me.txt_GroupName.Location = New System.Drawing.Point(8, 97)
        Me.txt_GroupName.MaxLength = 256
        Me.txt_GroupName.MinValue = -2147483648
        Me.txt_GroupName.Name = "txt_GroupName"
        Me.txt_GroupName.RbtnImage = CType(resources.GetObject("txt_GroupName.RbtnImage"), System.Drawing.Image)
        Me.txt_GroupName.RbtnVisible = True
        Me.txt_GroupName.ReadOnly = True
        Me.txt_GroupName.Size = New System.Drawing.Size(543, 20)
        Me.txt_GroupName.TabIndex = 4
        '
        'txt_ShortName
        '
        Me.txt_ShortName.Autoscaling = True
        Me.txt_ShortName.BoxWidth = 392
        Me.txt_ShortName.KeepRbtnSpace = False
        Me.txt_ShortName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ShortName.LabelText = "xxx"
        Me.txt_ShortName.Location = New System.Drawing.Point(10, 71)
        Me.txt_ShortName.MaxLength = 256
        Me.txt_ShortName.MinValue = -2147483648
        Me.txt_ShortName.Name = "txt_ShortName"
        Me.txt_ShortName.Rbtn2Image = CType(resources.GetObject("txt_ShortName.Rbtn2Image"), System.Drawing.Image)
        Me.txt_ShortName.Rbtn2Visible = True
        Me.txt_ShortName.Size = New System.Drawing.Size(541, 20)
        Me.txt_ShortName.TabIndex = 3
        '
        'grp_Formule
        '
        Me.grp_Formule.Controls.Add(Me.lbl_OperB)
        Me.grp_Formule.Controls.Add(Me.lbl_OperA)
        Me.grp_Formule.Controls.Add(Me.txt_OperA)
        Me.grp_Formule.Controls.Add(Me.cbo_Operation)
        Me.grp_Formule.Controls.Add(Me.txt_OperB)
        Me.grp_Formule.Controls.Add(Me.txt_Complement)
        Me.grp_Formule.Location = New System.Drawing.Point(12, 247)
        Me.grp_Formule.Name = "grp_Formule"
        Me.grp_Formule.Size = New System.Drawing.Size(518, 161)
        Me.grp_Formule.TabIndex = 2
        Me.grp_Formule.TabStop = False
        Me.grp_Formule.Text = "GroupBox2"
        '
        'lbl_OperB
        '
        Me.lbl_OperB.AutoSize = True
        Me.lbl_OperB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lbl_OperB.ForeColor = System.Drawing.Color.Blue
        Me.lbl_OperB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_OperB.Location = New System.Drawing.Point(149, 112)
        Me.lbl_OperB.Name = "lbl_OperB"
        Me.lbl_OperB.Size = New System.Drawing.Size(52, 13)
        Me.lbl_OperB.TabIndex = 14
        Me.lbl_OperB.Text = "xxxxxxxxx"
        '
        'lbl_OperA
        '
        Me.lbl_OperA.AutoSize = True
        Me.lbl_OperA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lbl_OperA.ForeColor = System.Drawing.Color.Blue
        Me.lbl_OperA.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_OperA.Location = New System.Drawing.Point(149, 44)
        Me.lbl_OperA.Name = "lbl_OperA"
        Me.lbl_OperA.Size = New System.Drawing.Size(52, 13)
        Me.lbl_OperA.TabIndex = 13
        Me.lbl_OperA.Text = "xxxxxxxxx"
        '
        'grp_Nature
        '
        Me.grp_Nature.Controls.Add(Me.rad_Generique)
        Me.grp_Nature.Controls.Add(Me.rad_Typee)
        Me.grp_Nature.Controls.Add(Me.cbo_Style)
        Me.grp_Nature.Location = New System.Drawing.Point(13, 175)
        Me.grp_Nature.Name = "grp_Nature"
        Me.grp_Nature.Size = New System.Drawing.Size(564, 66)
        Me.grp_Nature.TabIndex = 1
        Me.grp_Nature.TabStop = False
        Me.grp_Nature.Text = "GroupBox1"
        '
        'rad_Generique
        '
        Me.rad_Generique.AutoSize = True
        Me.rad_Generique.Location = New System.Drawing.Point(21, 42)
        Me.rad_Generique.Name = "rad_Generique"
        Me.rad_Generique.Size = New System.Drawing.Size(74, 17)
        Me.rad_Generique.TabIndex = 4
        Me.rad_Generique.TabStop = True
        Me.rad_Generique.Text = "Générique"
        Me.rad_Generique.UseVisualStyleBackColor = True
        '
        'rad_Typee
        '
        Me.rad_Typee.AutoSize = True
        Me.rad_Typee.Location = New System.Drawing.Point(21, 20)
        Me.rad_Typee.Name = "rad_Typee"
        Me.rad_Typee.Size = New System.Drawing.Size(55, 17)
        Me.rad_Typee.TabIndex = 0
        Me.rad_Typee.TabStop = True
        Me.rad_Typee.Text = "Typée"
        Me.rad_Typee.UseVisualStyleBackColor = True
        '
        'chk_Suprimer_Source
        '
        Me.chk_Suprimer_Source.BackColor = System.Drawing.SystemColors.Control
        Me.chk_Suprimer_Source.ImageList = Nothing
        Me.chk_Suprimer_Source.LabelText = "xxx"
        Me.chk_Suprimer_Source.Location = New System.Drawing.Point(24, 587)
        Me.chk_Suprimer_Source.Name = "chk_Suprimer_Source"
        Me.chk_Suprimer_Source.RbtnButtonEnabled = False
        Me.chk_Suprimer_Source.Size = New System.Drawing.Size(393, 18)
        Me.chk_Suprimer_Source.TabIndex = 4
        '
        'pan_ConfigMesure
        '
        Me.pan_ConfigMesure.Location = New System.Drawing.Point(11, 414)
        Me.pan_ConfigMesure.Name = "pan_ConfigMesure"
        Me.pan_ConfigMesure.Size = New System.Drawing.Size(575, 162)
        Me.pan_ConfigMesure.TabIndex = 3
        '
        'tvw_mesures_gen
        '
        Me.tvw_mesures_gen.AllowDrop = True
        Me.tvw_mesures_gen.Color_Mesure_Calculee = System.Drawing.Color.White
        Me.tvw_mesures_gen.Color_Mesure_Simple = System.Drawing.Color.White
        Me.tvw_mesures_gen.dt_Groupe = Nothing
        Me.tvw_mesures_gen.dt_GroupeConfig = Nothing
        Me.tvw_mesures_gen.dt_MesureRef = Nothing
        Me.tvw_mesures_gen.ImageIndex = 0
        Me.tvw_mesures_gen.Location = New System.Drawing.Point(594, 47)
        Me.tvw_mesures_gen.Name = "tvw_mesures_gen"
        Me.tvw_mesures_gen.Node_mes_gen = Nothing
        Me.tvw_mesures_gen.Node_mes_typ = Nothing
        Me.tvw_mesures_gen.SelectedImageIndex = 0
        Me.tvw_mesures_gen.SelectedNodesList = CType(resources.GetObject("tvw_mesures_gen.SelectedNodesList"), System.Collections.Generic.List(Of System.Windows.Forms.TreeNode))
        Me.tvw_mesures_gen.Size = New System.Drawing.Size(412, 484)
        Me.tvw_mesures_gen.Sorted = True
        Me.tvw_mesures_gen.TabIndex = 11
        '
        'tvw_mesures_typ
        '
        Me.tvw_mesures_typ.AllowDrop = True
        Me.tvw_mesures_typ.Color_Mesure_Calculee = System.Drawing.Color.White
        Me.tvw_mesures_typ.Color_Mesure_Simple = System.Drawing.Color.White
        Me.tvw_mesures_typ.dt_Groupe = Nothing
        Me.tvw_mesures_typ.dt_GroupeConfig = Nothing
        Me.tvw_mesures_typ.dt_MesureRef = Nothing
        Me.tvw_mesures_typ.ImageIndex = 0
        Me.tvw_mesures_typ.Location = New System.Drawing.Point(594, 47)
        Me.tvw_mesures_typ.Name = "tvw_mesures_typ"
        Me.tvw_mesures_typ.Node_mes_gen = Nothing
        Me.tvw_mesures_typ.Node_mes_typ = Nothing
        Me.tvw_mesures_typ.SelectedImageIndex = 0
        Me.tvw_mesures_typ.SelectedNodesList = CType(resources.GetObject("tvw_mesures_typ.SelectedNodesList"), System.Collections.Generic.List(Of System.Windows.Forms.TreeNode))
        Me.tvw_mesures_typ.Size = New System.Drawing.Size(412, 525)
        Me.tvw_mesures_typ.Sorted = True
        Me.tvw_mesures_typ.TabIndex = 12
        '
        'frmCubeMajAvanceMesucalc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1018, 612)
        Me.Controls.Add(Me.tvw_mesures_typ)
        Me.Controls.Add(Me.tvw_mesures_gen)
        Me.Controls.Add(Me.pan_ConfigMesure)
        Me.Controls.Add(Me.chk_Suprimer_Source)
        Me.Controls.Add(Me.grp_Nature)
        Me.Controls.Add(Me.grp_Formule)
        Me.Controls.Add(Me.grp_Proprietes)
        Me.Controls.Add(Me.btn_OperB)
        Me.Controls.Add(Me.btn_OperA)
        Me.Controls.Add(Me.lbl_Colonnes)
        Me.Controls.Add(Me.btn_Annuler)
        Me.Controls.Add(Me.btn_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCubeMajAvanceMesucalc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.grp_Proprietes.ResumeLayout(False)
        Me.grp_Proprietes.PerformLayout()
        Me.grp_Formule.ResumeLayout(False)
        Me.grp_Formule.PerformLayout()
        Me.grp_Nature.ResumeLayout(False)
        Me.grp_Nature.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_Annuler As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents lbl_Colonnes As System.Windows.Forms.Label
    Friend WithEvents cbo_Style As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_LongName As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Operation As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_OperA As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_OperB As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Complement As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_OperA As System.Windows.Forms.Button
    Friend WithEvents btn_OperB As System.Windows.Forms.Button
    Friend WithEvents grp_Proprietes As System.Windows.Forms.GroupBox
    Friend WithEvents grp_Formule As System.Windows.Forms.GroupBox
    Friend WithEvents txt_ShortName As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_GroupName As CalreVo.Controls.VSTextBox
    Friend WithEvents grp_Nature As System.Windows.Forms.GroupBox
    Friend WithEvents rad_Generique As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Typee As System.Windows.Forms.RadioButton
    Friend WithEvents chk_Confidentiel As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Suprimer_Source As CalreVo.Controls.VSCheckBox
    Friend WithEvents lbl_Prefixe_Code As System.Windows.Forms.Label
    Friend WithEvents txt_Code As CalreVo.Controls.VSTextBox
    Friend WithEvents pan_ConfigMesure As CtlPanelConfigMesure
    Friend WithEvents tvw_mesures_gen As CtlTreeviewMesures
    Friend WithEvents tvw_mesures_typ As CtlTreeviewMesures
    Friend WithEvents lbl_OperB As System.Windows.Forms.Label
    Friend WithEvents lbl_OperA As System.Windows.Forms.Label
End Class
