<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlGrilleConfigMesures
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
        Me.gri_Mesure = New CalreVo.Controls.VSDataGrid()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Dupliquer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.btn_ts_Actualiser = New System.Windows.Forms.ToolStripButton()
        Me.pan_Haut = New System.Windows.Forms.Panel()
        Me.lbl_Filtre = New System.Windows.Forms.Label()
        Me.chk_Filtre_Standard = New System.Windows.Forms.CheckBox()
        Me.chk_Filtre_Specifique = New System.Windows.Forms.CheckBox()
        Me.grf_Liste = New CalreVo.Controls.VSDataGridFilterBar()
        CType(Me.gri_Mesure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts.SuspendLayout()
        Me.pan_Haut.SuspendLayout()
        Me.SuspendLayout()
        '
        'gri_Mesure
        '
        Me.gri_Mesure.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_Mesure.BackColor = System.Drawing.Color.White
        Me.gri_Mesure.BackgroundColor = System.Drawing.Color.White
        Me.gri_Mesure.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_Mesure.CaptionBackColor = System.Drawing.Color.Khaki
        Me.gri_Mesure.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_Mesure.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_Mesure.CaptionVisible = False
        Me.gri_Mesure.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_Mesure.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_Mesure.ExportColumnHeaders = True
        Me.gri_Mesure.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_Mesure.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_Mesure.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_Mesure.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_Mesure.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_Mesure.Location = New System.Drawing.Point(0, 82)
        Me.gri_Mesure.Name = "gri_Mesure"
        Me.gri_Mesure.PreferredColumnWidth = 50
        Me.gri_Mesure.PreferredRowHeight = 15
        Me.gri_Mesure.ReadOnly = True
        Me.gri_Mesure.RowHeaderWidth = 30
        Me.gri_Mesure.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_Mesure.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_Mesure.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_Mesure.SelectionForeColor = System.Drawing.Color.White
        Me.gri_Mesure.Size = New System.Drawing.Size(704, 314)
        Me.gri_Mesure.TabIndex = 9
        '
        'ts
        '
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Supprimer, Me.btn_ts_Dupliquer, Me.btn_ts_Modifier, Me.btn_ts_Nouveau, Me.lbl_ts_Titre, Me.btn_ts_Actualiser})
        Me.ts.Location = New System.Drawing.Point(0, 33)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(704, 25)
        Me.ts.TabIndex = 8
        '
        'btn_ts_Supprimer
        '
        Me.btn_ts_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Supprimer.Image = My.Resources.resImages.supprimer
        Me.btn_ts_Supprimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Supprimer.Name = "btn_ts_Supprimer"
        Me.btn_ts_Supprimer.Size = New System.Drawing.Size(23, 22)
        Me.btn_ts_Supprimer.Text = "Supprimer"
        '
        'btn_ts_Dupliquer
        '
        Me.btn_ts_Dupliquer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Dupliquer.Image = My.Resources.resImages.dupliquer
        Me.btn_ts_Dupliquer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Dupliquer.Name = "btn_ts_Dupliquer"
        Me.btn_ts_Dupliquer.Size = New System.Drawing.Size(79, 22)
        Me.btn_ts_Dupliquer.Text = "Dupliquer"
        '
        'btn_ts_Modifier
        '
        Me.btn_ts_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Modifier.Image = My.Resources.resImages.modifier
        Me.btn_ts_Modifier.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Modifier.Name = "btn_ts_Modifier"
        Me.btn_ts_Modifier.Size = New System.Drawing.Size(72, 22)
        Me.btn_ts_Modifier.Text = "Modifier"
        '
        'btn_ts_Nouveau
        '
        Me.btn_ts_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Nouveau.Image = My.Resources.resImages.creer
        Me.btn_ts_Nouveau.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Nouveau.Name = "btn_ts_Nouveau"
        Me.btn_ts_Nouveau.Size = New System.Drawing.Size(74, 22)
        Me.btn_ts_Nouveau.Text = "Nouvelle"
        '
        'lbl_ts_Titre
        '
        Me.lbl_ts_Titre.Name = "lbl_ts_Titre"
        Me.lbl_ts_Titre.Size = New System.Drawing.Size(22, 22)
        Me.lbl_ts_Titre.Text = "xxx"
        '
        'btn_ts_Actualiser
        '
        Me.btn_ts_Actualiser.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Actualiser.Image = My.Resources.resImages.synchroniser
        Me.btn_ts_Actualiser.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Actualiser.Name = "btn_ts_Actualiser"
        Me.btn_ts_Actualiser.Size = New System.Drawing.Size(123, 22)
        Me.btn_ts_Actualiser.Text = "Actualisation auto"
        '
        'pan_Haut
        '
        Me.pan_Haut.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pan_Haut.Controls.Add(Me.lbl_Filtre)
        Me.pan_Haut.Controls.Add(Me.chk_Filtre_Standard)
        Me.pan_Haut.Controls.Add(Me.chk_Filtre_Specifique)
        Me.pan_Haut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Haut.Location = New System.Drawing.Point(0, 0)
        Me.pan_Haut.Name = "pan_Haut"
        Me.pan_Haut.Size = New System.Drawing.Size(704, 33)
        Me.pan_Haut.TabIndex = 10
        '
        'lbl_Filtre
        '
        Me.lbl_Filtre.AutoSize = True
        Me.lbl_Filtre.Location = New System.Drawing.Point(91, 10)
        Me.lbl_Filtre.Name = "lbl_Filtre"
        Me.lbl_Filtre.Size = New System.Drawing.Size(32, 13)
        Me.lbl_Filtre.TabIndex = 0
        Me.lbl_Filtre.Text = "xxxxx"
        '
        'chk_Filtre_Standard
        '
        Me.chk_Filtre_Standard.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Filtre_Standard.Location = New System.Drawing.Point(432, 8)
        Me.chk_Filtre_Standard.Name = "chk_Filtre_Standard"
        Me.chk_Filtre_Standard.Size = New System.Drawing.Size(269, 18)
        Me.chk_Filtre_Standard.TabIndex = 4
        Me.chk_Filtre_Standard.Text = "Generique Standard"
        '
        'chk_Filtre_Specifique
        '
        Me.chk_Filtre_Specifique.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Filtre_Specifique.Location = New System.Drawing.Point(162, 9)
        Me.chk_Filtre_Specifique.Name = "chk_Filtre_Specifique"
        Me.chk_Filtre_Specifique.Size = New System.Drawing.Size(253, 17)
        Me.chk_Filtre_Specifique.TabIndex = 3
        Me.chk_Filtre_Specifique.Text = "Les mesures calculées génériques spécifiques"
        '
        'grf_Liste
        '
        Me.grf_Liste.BackColor = System.Drawing.SystemColors.Control
        Me.grf_Liste.BtnBackColor = System.Drawing.Color.LightSkyBlue
        Me.grf_Liste.BtnVisible = False
        Me.grf_Liste.Dock = System.Windows.Forms.DockStyle.Top
        Me.grf_Liste.Location = New System.Drawing.Point(0, 58)
        Me.grf_Liste.Name = "grf_Liste"
        Me.grf_Liste.Size = New System.Drawing.Size(704, 24)
        Me.grf_Liste.TabIndex = 11
        '
        'CtlGrilleConfigMesures
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gri_Mesure)
        Me.Controls.Add(Me.grf_Liste)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.pan_Haut)
        Me.Name = "CtlGrilleConfigMesures"
        Me.Size = New System.Drawing.Size(704, 396)
        CType(Me.gri_Mesure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.pan_Haut.ResumeLayout(False)
        Me.pan_Haut.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gri_Mesure As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Dupliquer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pan_Haut As System.Windows.Forms.Panel
    Friend WithEvents lbl_Filtre As System.Windows.Forms.Label
    Friend WithEvents chk_Filtre_Standard As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Filtre_Specifique As System.Windows.Forms.CheckBox
    Friend WithEvents btn_ts_Actualiser As System.Windows.Forms.ToolStripButton
    Friend WithEvents grf_Liste As CalreVo.Controls.VSDataGridFilterBar
End Class
