<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeMajRestrictions
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeMajRestrictions))
        Me.btn_Annuler = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.box_RestrictionConstruction = New System.Windows.Forms.GroupBox()
        Me.pan_RestrictionConstruction = New System.Windows.Forms.Panel()
        Me.btn_AfficherRequete = New System.Windows.Forms.Button()
        Me.btn_TesterSyntaxe = New System.Windows.Forms.Button()
        Me.txt_ComplementSelect = New CalreVo.Controls.VSTextBox()
        Me.txt_AnneeMini = New CalreVo.Controls.VSTextBox()
        Me.lbl_Message_Onglet_Cube = New System.Windows.Forms.Label()
        Me.box_RestrictionVisualisation = New System.Windows.Forms.GroupBox()
        Me.chk_CacherColonnesNonRenseignees = New System.Windows.Forms.CheckBox()
        Me.txt_RestrictionCodes = New CalreVo.Controls.VSTextBox()
        Me.box_RestrictionExterne = New System.Windows.Forms.GroupBox()
        Me.pan_RestrictionExterne = New System.Windows.Forms.Panel()
        Me.btn_TesterSyntaxeExterne = New System.Windows.Forms.Button()
        Me.txt_SelectExterne = New CalreVo.Controls.VSTextBox()
        Me.box_RestrictionConstruction.SuspendLayout()
        Me.pan_RestrictionConstruction.SuspendLayout()
        Me.box_RestrictionVisualisation.SuspendLayout()
        Me.box_RestrictionExterne.SuspendLayout()
        Me.pan_RestrictionExterne.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Annuler.Location = New System.Drawing.Point(564, 434)
        Me.btn_Annuler.Name = "btn_Annuler"
        Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
        Me.btn_Annuler.TabIndex = 9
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
        Me.btn_OK.Location = New System.Drawing.Point(484, 434)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 8
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = False
        '
        'box_RestrictionConstruction
        '
        Me.box_RestrictionConstruction.Controls.Add(Me.pan_RestrictionConstruction)
        Me.box_RestrictionConstruction.Controls.Add(Me.lbl_Message_Onglet_Cube)
        Me.box_RestrictionConstruction.Location = New System.Drawing.Point(12, 12)
        Me.box_RestrictionConstruction.Name = "box_RestrictionConstruction"
        Me.box_RestrictionConstruction.Size = New System.Drawing.Size(627, 168)
        Me.box_RestrictionConstruction.TabIndex = 0
        Me.box_RestrictionConstruction.TabStop = False
        Me.box_RestrictionConstruction.Text = "[Restrictions de construction]"
        '
        'pan_RestrictionConstruction
        '
        Me.pan_RestrictionConstruction.Controls.Add(Me.btn_AfficherRequete)
        Me.pan_RestrictionConstruction.Controls.Add(Me.btn_TesterSyntaxe)
        Me.pan_RestrictionConstruction.Controls.Add(Me.txt_ComplementSelect)
        Me.pan_RestrictionConstruction.Controls.Add(Me.txt_AnneeMini)
        Me.pan_RestrictionConstruction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_RestrictionConstruction.Location = New System.Drawing.Point(3, 16)
        Me.pan_RestrictionConstruction.Name = "pan_RestrictionConstruction"
        Me.pan_RestrictionConstruction.Size = New System.Drawing.Size(621, 149)
        Me.pan_RestrictionConstruction.TabIndex = 0
        '
        'btn_AfficherRequete
        '
        Me.btn_AfficherRequete.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btn_AfficherRequete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_AfficherRequete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_AfficherRequete.Location = New System.Drawing.Point(11, 81)
        Me.btn_AfficherRequete.Name = "btn_AfficherRequete"
        Me.btn_AfficherRequete.Size = New System.Drawing.Size(110, 23)
        Me.btn_AfficherRequete.TabIndex = 2
        Me.btn_AfficherRequete.Text = "[Voir la requête]"
        Me.btn_AfficherRequete.UseVisualStyleBackColor = True
        '
        'btn_TesterSyntaxe
        '
        Me.btn_TesterSyntaxe.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btn_TesterSyntaxe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_TesterSyntaxe.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_TesterSyntaxe.Location = New System.Drawing.Point(11, 114)
        Me.btn_TesterSyntaxe.Name = "btn_TesterSyntaxe"
        Me.btn_TesterSyntaxe.Size = New System.Drawing.Size(110, 23)
        Me.btn_TesterSyntaxe.TabIndex = 3
        Me.btn_TesterSyntaxe.Text = "[Tester la syntaxe]"
        Me.btn_TesterSyntaxe.UseVisualStyleBackColor = True
        '
        'txt_ComplementSelect
        '
        Me.txt_ComplementSelect.Autoscaling = True
        Me.txt_ComplementSelect.BoxWidth = 440
        Me.txt_ComplementSelect.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ComplementSelect.LabelText = "[Complément de sélection]"
        Me.txt_ComplementSelect.Location = New System.Drawing.Point(4, 41)
        Me.txt_ComplementSelect.MaxLength = 32767
        Me.txt_ComplementSelect.MaxValue = 2079
        Me.txt_ComplementSelect.MinValue = 1980
        Me.txt_ComplementSelect.Multiline = True
        Me.txt_ComplementSelect.Name = "txt_ComplementSelect"
        Me.txt_ComplementSelect.Size = New System.Drawing.Size(584, 103)
        Me.txt_ComplementSelect.TabIndex = 1
        '
        'txt_AnneeMini
        '
        Me.txt_AnneeMini.Autoscaling = True
        Me.txt_AnneeMini.BoxDataType = CType(1, CalreVo.Controls.eTextBoxDataType)
        Me.txt_AnneeMini.BoxWidth = 60
        Me.txt_AnneeMini.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_AnneeMini.LabelText = "[Année de début]"
        Me.txt_AnneeMini.Location = New System.Drawing.Point(4, 13)
        Me.txt_AnneeMini.MaxLength = 32767
        Me.txt_AnneeMini.MaxValue = 2079
        Me.txt_AnneeMini.MinValue = 1980
        Me.txt_AnneeMini.Name = "txt_AnneeMini"
        Me.txt_AnneeMini.Size = New System.Drawing.Size(204, 20)
        Me.txt_AnneeMini.TabIndex = 0
        '
        'lbl_Message_Onglet_Cube
        '
        Me.lbl_Message_Onglet_Cube.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lbl_Message_Onglet_Cube.ForeColor = System.Drawing.Color.Blue
        Me.lbl_Message_Onglet_Cube.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Message_Onglet_Cube.Location = New System.Drawing.Point(83, 29)
        Me.lbl_Message_Onglet_Cube.Name = "lbl_Message_Onglet_Cube"
        Me.lbl_Message_Onglet_Cube.Size = New System.Drawing.Size(464, 124)
        Me.lbl_Message_Onglet_Cube.TabIndex = 35
        Me.lbl_Message_Onglet_Cube.Text = "XXXXXXXXXX"
        Me.lbl_Message_Onglet_Cube.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'box_RestrictionVisualisation
        '
        Me.box_RestrictionVisualisation.Controls.Add(Me.chk_CacherColonnesNonRenseignees)
        Me.box_RestrictionVisualisation.Controls.Add(Me.txt_RestrictionCodes)
        Me.box_RestrictionVisualisation.Location = New System.Drawing.Point(12, 340)
        Me.box_RestrictionVisualisation.Name = "box_RestrictionVisualisation"
        Me.box_RestrictionVisualisation.Size = New System.Drawing.Size(627, 84)
        Me.box_RestrictionVisualisation.TabIndex = 2
        Me.box_RestrictionVisualisation.TabStop = False
        Me.box_RestrictionVisualisation.Text = "[Restrictions de visualisation]"
        '
        'chk_CacherColonnesNonRenseignees
        '
        Me.chk_CacherColonnesNonRenseignees.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_CacherColonnesNonRenseignees.Location = New System.Drawing.Point(11, 56)
        Me.chk_CacherColonnesNonRenseignees.Name = "chk_CacherColonnesNonRenseignees"
        Me.chk_CacherColonnesNonRenseignees.Size = New System.Drawing.Size(581, 24)
        Me.chk_CacherColonnesNonRenseignees.TabIndex = 1
        Me.chk_CacherColonnesNonRenseignees.Text = "[Cacher les axes de données non renseignés par l'ERP]"
        '
        'txt_RestrictionCodes
        '
        Me.txt_RestrictionCodes.Autoscaling = True
        Me.txt_RestrictionCodes.BoxWidth = 440
        Me.txt_RestrictionCodes.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_RestrictionCodes.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RestrictionCodes.LabelText = "[Liste codes commerciaux]"
        Me.txt_RestrictionCodes.Location = New System.Drawing.Point(8, 26)
        Me.txt_RestrictionCodes.MaxLength = 32767
        Me.txt_RestrictionCodes.MinValue = -2147483648
        Me.txt_RestrictionCodes.Name = "txt_RestrictionCodes"
        Me.txt_RestrictionCodes.RbtnImage = CType(resources.GetObject("txt_RestrictionCodes.RbtnImage"), System.Drawing.Image)
        Me.txt_RestrictionCodes.RbtnVisible = True
        Me.txt_RestrictionCodes.Size = New System.Drawing.Size(604, 20)
        Me.txt_RestrictionCodes.TabIndex = 0
        '
        'box_RestrictionExterne
        '
        Me.box_RestrictionExterne.Controls.Add(Me.pan_RestrictionExterne)
        Me.box_RestrictionExterne.Location = New System.Drawing.Point(12, 187)
        Me.box_RestrictionExterne.Name = "box_RestrictionExterne"
        Me.box_RestrictionExterne.Size = New System.Drawing.Size(627, 145)
        Me.box_RestrictionExterne.TabIndex = 1
        Me.box_RestrictionExterne.TabStop = False
        Me.box_RestrictionExterne.Text = "[Restrictions de construction]"
        '
        'pan_RestrictionExterne
        '
        Me.pan_RestrictionExterne.Controls.Add(Me.btn_TesterSyntaxeExterne)
        Me.pan_RestrictionExterne.Controls.Add(Me.txt_SelectExterne)
        Me.pan_RestrictionExterne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_RestrictionExterne.Location = New System.Drawing.Point(3, 16)
        Me.pan_RestrictionExterne.Name = "pan_RestrictionExterne"
        Me.pan_RestrictionExterne.Size = New System.Drawing.Size(621, 126)
        Me.pan_RestrictionExterne.TabIndex = 0
        '
        'btn_TesterSyntaxeExterne
        '
        Me.btn_TesterSyntaxeExterne.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btn_TesterSyntaxeExterne.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_TesterSyntaxeExterne.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_TesterSyntaxeExterne.Location = New System.Drawing.Point(14, 89)
        Me.btn_TesterSyntaxeExterne.Name = "btn_TesterSyntaxeExterne"
        Me.btn_TesterSyntaxeExterne.Size = New System.Drawing.Size(110, 23)
        Me.btn_TesterSyntaxeExterne.TabIndex = 2
        Me.btn_TesterSyntaxeExterne.Text = "[Tester la syntaxe]"
        Me.btn_TesterSyntaxeExterne.UseVisualStyleBackColor = True
        '
        'txt_SelectExterne
        '
        Me.txt_SelectExterne.Autoscaling = True
        Me.txt_SelectExterne.BoxWidth = 440
        Me.txt_SelectExterne.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SelectExterne.LabelText = "[Complément de sélection]"
        Me.txt_SelectExterne.Location = New System.Drawing.Point(7, 15)
        Me.txt_SelectExterne.MaxValue = 2079
        Me.txt_SelectExterne.MinValue = 1980
        Me.txt_SelectExterne.Multiline = True
        Me.txt_SelectExterne.Name = "txt_SelectExterne"
        Me.txt_SelectExterne.Size = New System.Drawing.Size(584, 103)
        Me.txt_SelectExterne.TabIndex = 0
        '
        'frmCubeMajRestrictions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 469)
        Me.Controls.Add(Me.box_RestrictionExterne)
        Me.Controls.Add(Me.box_RestrictionConstruction)
        Me.Controls.Add(Me.box_RestrictionVisualisation)
        Me.Controls.Add(Me.btn_Annuler)
        Me.Controls.Add(Me.btn_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCubeMajRestrictions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCubeMajRestrictions"
        Me.box_RestrictionConstruction.ResumeLayout(False)
        Me.pan_RestrictionConstruction.ResumeLayout(False)
        Me.box_RestrictionVisualisation.ResumeLayout(False)
        Me.box_RestrictionExterne.ResumeLayout(False)
        Me.pan_RestrictionExterne.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_Annuler As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents box_RestrictionConstruction As System.Windows.Forms.GroupBox
    Friend WithEvents btn_AfficherRequete As System.Windows.Forms.Button
    Friend WithEvents btn_TesterSyntaxe As System.Windows.Forms.Button
    Friend WithEvents txt_ComplementSelect As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_AnneeMini As CalreVo.Controls.VSTextBox
    Friend WithEvents box_RestrictionVisualisation As System.Windows.Forms.GroupBox
    Friend WithEvents chk_CacherColonnesNonRenseignees As System.Windows.Forms.CheckBox
    Friend WithEvents txt_RestrictionCodes As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Message_Onglet_Cube As System.Windows.Forms.Label
    Friend WithEvents pan_RestrictionConstruction As System.Windows.Forms.Panel
    Friend WithEvents box_RestrictionExterne As System.Windows.Forms.GroupBox
    Friend WithEvents pan_RestrictionExterne As System.Windows.Forms.Panel
    Friend WithEvents btn_TesterSyntaxeExterne As System.Windows.Forms.Button
    Friend WithEvents txt_SelectExterne As CalreVo.Controls.VSTextBox
End Class
