<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CtlPanelListeMesures
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlPanelListeMesures))
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.lbl_ts_Icone = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_ts_Aide = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_ts_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajouter = New System.Windows.Forms.Button()
        Me.pan_Droit = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.pan1 = New System.Windows.Forms.Panel()
        Me.pan_Titre1 = New System.Windows.Forms.Panel()
        Me.rad_Exercices = New System.Windows.Forms.RadioButton()
        Me.rad_Annees = New System.Windows.Forms.RadioButton()
        Me.lbl_Titre1 = New System.Windows.Forms.Label()
        Me.pan2 = New System.Windows.Forms.Panel()
        Me.pan_Titre2 = New System.Windows.Forms.Panel()
        Me.lbl_Titre2 = New System.Windows.Forms.Label()
        Me.ima_Ajouter_1 = New System.Windows.Forms.PictureBox()
        Me.ima_Ajouter_2 = New System.Windows.Forms.PictureBox()
        Me.ima_Ajouter_3 = New System.Windows.Forms.PictureBox()
        Me.ts.SuspendLayout()
        Me.pan_Droit.SuspendLayout()
        Me.pan1.SuspendLayout()
        Me.pan_Titre1.SuspendLayout()
        Me.pan2.SuspendLayout()
        Me.pan_Titre2.SuspendLayout()
        CType(Me.ima_Ajouter_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ima_Ajouter_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ima_Ajouter_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts
        '
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_ts_Icone, Me.lbl_ts_Aide, Me.lbl_ts_Titre})
        Me.ts.Location = New System.Drawing.Point(2, 2)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(779, 25)
        Me.ts.TabIndex = 55
        '
        'lbl_ts_Icone
        '
        Me.lbl_ts_Icone.Name = "lbl_ts_Icone"
        Me.lbl_ts_Icone.Size = New System.Drawing.Size(0, 22)
        '
        'lbl_ts_Aide
        '
        Me.lbl_ts_Aide.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lbl_ts_Aide.Image = My.Resources.resImages.Help_16
        Me.lbl_ts_Aide.Name = "lbl_ts_Aide"
        Me.lbl_ts_Aide.Size = New System.Drawing.Size(16, 22)
        '
        'lbl_ts_Titre
        '
        Me.lbl_ts_Titre.Name = "lbl_ts_Titre"
        Me.lbl_ts_Titre.Size = New System.Drawing.Size(0, 22)
        '
        'btn_Ajouter
        '
        Me.btn_Ajouter.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_Ajouter.Image = CType(resources.GetObject("btn_Ajouter.Image"), System.Drawing.Image)
        Me.btn_Ajouter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Ajouter.Location = New System.Drawing.Point(6, 185)
        Me.btn_Ajouter.Name = "btn_Ajouter"
        Me.btn_Ajouter.Size = New System.Drawing.Size(32, 24)
        Me.btn_Ajouter.TabIndex = 56
        '
        'pan_Droit
        '
        Me.pan_Droit.BackColor = System.Drawing.Color.Transparent
        Me.pan_Droit.Controls.Add(Me.ima_Ajouter_3)
        Me.pan_Droit.Controls.Add(Me.ima_Ajouter_2)
        Me.pan_Droit.Controls.Add(Me.ima_Ajouter_1)
        Me.pan_Droit.Controls.Add(Me.btn_Ajouter)
        Me.pan_Droit.Dock = System.Windows.Forms.DockStyle.Right
        Me.pan_Droit.Location = New System.Drawing.Point(739, 27)
        Me.pan_Droit.Name = "pan_Droit"
        Me.pan_Droit.Size = New System.Drawing.Size(42, 362)
        Me.pan_Droit.TabIndex = 58
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(246, 27)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 362)
        Me.Splitter1.TabIndex = 59
        Me.Splitter1.TabStop = False
        '
        'pan1
        '
        Me.pan1.Controls.Add(Me.pan_Titre1)
        Me.pan1.Dock = System.Windows.Forms.DockStyle.Left
        Me.pan1.Location = New System.Drawing.Point(2, 27)
        Me.pan1.Name = "pan1"
        Me.pan1.Size = New System.Drawing.Size(244, 362)
        Me.pan1.TabIndex = 60
        '
        'pan_Titre1
        '
        Me.pan_Titre1.Controls.Add(Me.rad_Exercices)
        Me.pan_Titre1.Controls.Add(Me.rad_Annees)
        Me.pan_Titre1.Controls.Add(Me.lbl_Titre1)
        Me.pan_Titre1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Titre1.Location = New System.Drawing.Point(0, 0)
        Me.pan_Titre1.Name = "pan_Titre1"
        Me.pan_Titre1.Size = New System.Drawing.Size(244, 25)
        Me.pan_Titre1.TabIndex = 58
        '
        'rad_Exercices
        '
        Me.rad_Exercices.AutoSize = True
        Me.rad_Exercices.Location = New System.Drawing.Point(141, 5)
        Me.rad_Exercices.Name = "rad_Exercices"
        Me.rad_Exercices.Size = New System.Drawing.Size(45, 17)
        Me.rad_Exercices.TabIndex = 2
        Me.rad_Exercices.TabStop = True
        Me.rad_Exercices.Text = "xxxx"
        Me.rad_Exercices.UseVisualStyleBackColor = True
        '
        'rad_Annees
        '
        Me.rad_Annees.AutoSize = True
        Me.rad_Annees.Location = New System.Drawing.Point(79, 5)
        Me.rad_Annees.Name = "rad_Annees"
        Me.rad_Annees.Size = New System.Drawing.Size(45, 17)
        Me.rad_Annees.TabIndex = 1
        Me.rad_Annees.TabStop = True
        Me.rad_Annees.Text = "xxxx"
        Me.rad_Annees.UseVisualStyleBackColor = True
        '
        'lbl_Titre1
        '
        Me.lbl_Titre1.AutoSize = True
        Me.lbl_Titre1.Location = New System.Drawing.Point(3, 7)
        Me.lbl_Titre1.Name = "lbl_Titre1"
        Me.lbl_Titre1.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Titre1.TabIndex = 0
        Me.lbl_Titre1.Text = "Label1"
        '
        'pan2
        '
        Me.pan2.Controls.Add(Me.pan_Titre2)
        Me.pan2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan2.Location = New System.Drawing.Point(246, 27)
        Me.pan2.Name = "pan2"
        Me.pan2.Size = New System.Drawing.Size(493, 362)
        Me.pan2.TabIndex = 61
        '
        'pan_Titre2
        '
        Me.pan_Titre2.Controls.Add(Me.lbl_Titre2)
        Me.pan_Titre2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Titre2.Location = New System.Drawing.Point(0, 0)
        Me.pan_Titre2.Name = "pan_Titre2"
        Me.pan_Titre2.Size = New System.Drawing.Size(493, 25)
        Me.pan_Titre2.TabIndex = 58
        '
        'lbl_Titre2
        '
        Me.lbl_Titre2.AutoSize = True
        Me.lbl_Titre2.Location = New System.Drawing.Point(6, 6)
        Me.lbl_Titre2.Name = "lbl_Titre2"
        Me.lbl_Titre2.Size = New System.Drawing.Size(39, 13)
        Me.lbl_Titre2.TabIndex = 2
        Me.lbl_Titre2.Text = "Label2"
        '
        'ima_Ajouter_1
        '
        Me.ima_Ajouter_1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ima_Ajouter_1.Location = New System.Drawing.Point(13, 118)
        Me.ima_Ajouter_1.Name = "ima_Ajouter_1"
        Me.ima_Ajouter_1.Size = New System.Drawing.Size(16, 16)
        Me.ima_Ajouter_1.TabIndex = 57
        Me.ima_Ajouter_1.TabStop = False
        '
        'ima_Ajouter_2
        '
        Me.ima_Ajouter_2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ima_Ajouter_2.Image = CType(resources.GetObject("ima_Ajouter_2.Image"), System.Drawing.Image)
        Me.ima_Ajouter_2.Location = New System.Drawing.Point(13, 140)
        Me.ima_Ajouter_2.Name = "ima_Ajouter_2"
        Me.ima_Ajouter_2.Size = New System.Drawing.Size(16, 16)
        Me.ima_Ajouter_2.TabIndex = 58
        Me.ima_Ajouter_2.TabStop = False
        '
        'ima_Ajouter_3
        '
        Me.ima_Ajouter_3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ima_Ajouter_3.Location = New System.Drawing.Point(13, 162)
        Me.ima_Ajouter_3.Name = "ima_Ajouter_3"
        Me.ima_Ajouter_3.Size = New System.Drawing.Size(16, 16)
        Me.ima_Ajouter_3.TabIndex = 59
        Me.ima_Ajouter_3.TabStop = False
        '
        'CtlPanelListeMesures
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pan2)
        Me.Controls.Add(Me.pan1)
        Me.Controls.Add(Me.pan_Droit)
        Me.Controls.Add(Me.ts)
        Me.Name = "CtlPanelListeMesures"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Size = New System.Drawing.Size(783, 391)
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.pan_Droit.ResumeLayout(False)
        Me.pan1.ResumeLayout(False)
        Me.pan_Titre1.ResumeLayout(False)
        Me.pan_Titre1.PerformLayout()
        Me.pan2.ResumeLayout(False)
        Me.pan_Titre2.ResumeLayout(False)
        Me.pan_Titre2.PerformLayout()
        CType(Me.ima_Ajouter_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ima_Ajouter_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ima_Ajouter_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents lbl_ts_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Ajouter As System.Windows.Forms.Button
    Friend WithEvents pan_Droit As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pan1 As System.Windows.Forms.Panel
    Friend WithEvents pan_Titre1 As System.Windows.Forms.Panel
    Friend WithEvents pan2 As System.Windows.Forms.Panel
    Friend WithEvents pan_Titre2 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Titre1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre2 As System.Windows.Forms.Label
    Friend WithEvents lbl_ts_Aide As System.Windows.Forms.ToolStripLabel
    Friend WithEvents rad_Exercices As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Annees As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_ts_Icone As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ima_Ajouter_3 As System.Windows.Forms.PictureBox
    Friend WithEvents ima_Ajouter_2 As System.Windows.Forms.PictureBox
    Friend WithEvents ima_Ajouter_1 As System.Windows.Forms.PictureBox
End Class
