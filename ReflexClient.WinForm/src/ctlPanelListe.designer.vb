<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPanelListe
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
        Me.components = New System.ComponentModel.Container()
        Me.popr_ts_Liste = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_Nouveau = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_Modifier = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_Supprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_sep_Liste_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_ts_AjouterFavori = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_RetirerFavori = New System.Windows.Forms.ToolStripMenuItem()
        Me.gri_Liste = New CalreVo.Controls.VSDataGrid()
        Me.grs_Liste = New CalreVo.Controls.VSDataGridSumBar()
        Me.grf_Liste = New CalreVo.Controls.VSDataGridFilterBar()
        Me.popr_ts_Liste.SuspendLayout()
        CType(Me.gri_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'popr_ts_Liste
        '
        Me.popr_ts_Liste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_Nouveau, Me.pop_ts_Modifier, Me.pop_ts_Supprimer, Me.pop_ts_sep_Liste_1, Me.pop_ts_AjouterFavori, Me.pop_ts_RetirerFavori})
        Me.popr_ts_Liste.Name = "popr_ts_ListeSocietes"
        Me.popr_ts_Liste.Size = New System.Drawing.Size(202, 120)
        '
        'pop_ts_Nouveau
        '
        Me.pop_ts_Nouveau.MergeIndex = 0
        Me.pop_ts_Nouveau.Name = "pop_ts_Nouveau"
        Me.pop_ts_Nouveau.Size = New System.Drawing.Size(201, 22)
        Me.pop_ts_Nouveau.Text = "&Nouvelle Société..."
        '
        'pop_ts_Modifier
        '
        Me.pop_ts_Modifier.MergeIndex = 1
        Me.pop_ts_Modifier.Name = "pop_ts_Modifier"
        Me.pop_ts_Modifier.Size = New System.Drawing.Size(201, 22)
        Me.pop_ts_Modifier.Text = "&Modifier une société..."
        '
        'pop_ts_Supprimer
        '
        Me.pop_ts_Supprimer.MergeIndex = 2
        Me.pop_ts_Supprimer.Name = "pop_ts_Supprimer"
        Me.pop_ts_Supprimer.Size = New System.Drawing.Size(201, 22)
        Me.pop_ts_Supprimer.Text = "&Supprimer une société..."
        '
        'pop_ts_sep_Liste_1
        '
        Me.pop_ts_sep_Liste_1.MergeIndex = 3
        Me.pop_ts_sep_Liste_1.Name = "pop_ts_sep_Liste_1"
        Me.pop_ts_sep_Liste_1.Size = New System.Drawing.Size(198, 6)
        '
        'pop_ts_AjouterFavori
        '
        Me.pop_ts_AjouterFavori.MergeIndex = 4
        Me.pop_ts_AjouterFavori.Name = "pop_ts_AjouterFavori"
        Me.pop_ts_AjouterFavori.Size = New System.Drawing.Size(201, 22)
        Me.pop_ts_AjouterFavori.Text = "&Ajouter à mes favoris"
        '
        'pop_ts_RetirerFavori
        '
        Me.pop_ts_RetirerFavori.MergeIndex = 5
        Me.pop_ts_RetirerFavori.Name = "pop_ts_RetirerFavori"
        Me.pop_ts_RetirerFavori.Size = New System.Drawing.Size(201, 22)
        Me.pop_ts_RetirerFavori.Text = "&Retirer de mes favoris"
        '
        'gri_Liste
        '
        Me.gri_Liste.BackgroundColor = System.Drawing.Color.White
        Me.gri_Liste.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_Liste.CaptionVisible = False
        Me.gri_Liste.DataMember = ""
        Me.gri_Liste.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_Liste.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_Liste.ExportColumnHeaders = True
        Me.gri_Liste.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_Liste.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_Liste.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_Liste.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_Liste.Location = New System.Drawing.Point(0, 24)
        Me.gri_Liste.Name = "gri_Liste"
        Me.gri_Liste.PreferredColumnWidth = 50
        Me.gri_Liste.PreferredRowHeight = 15
        Me.gri_Liste.ReadOnly = True
        Me.gri_Liste.ShowColumnHeaderToolTip = True
        Me.gri_Liste.Size = New System.Drawing.Size(604, 457)
        Me.gri_Liste.TabIndex = 5
        '
        'grs_Liste
        '
        Me.grs_Liste.BackColor = System.Drawing.Color.LightSkyBlue
        Me.grs_Liste.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grs_Liste.Location = New System.Drawing.Point(0, 481)
        Me.grs_Liste.Name = "grs_Liste"
        Me.grs_Liste.Size = New System.Drawing.Size(604, 23)
        Me.grs_Liste.TabIndex = 4
        '
        'grf_Liste
        '
        Me.grf_Liste.BackColor = System.Drawing.Color.LightSkyBlue
        Me.grf_Liste.BtnBackColor = System.Drawing.Color.LightSkyBlue
        Me.grf_Liste.BtnVisible = False
        Me.grf_Liste.Dock = System.Windows.Forms.DockStyle.Top
        Me.grf_Liste.Location = New System.Drawing.Point(0, 0)
        Me.grf_Liste.Name = "grf_Liste"
        Me.grf_Liste.Size = New System.Drawing.Size(604, 24)
        Me.grf_Liste.TabIndex = 3
        '
        'ctlPanelListe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gri_Liste)
        Me.Controls.Add(Me.grs_Liste)
        Me.Controls.Add(Me.grf_Liste)
        Me.Name = "ctlPanelListe"
        Me.Size = New System.Drawing.Size(604, 504)
        Me.popr_ts_Liste.ResumeLayout(False)
        CType(Me.gri_Liste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents popr_ts_Liste As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_Nouveau As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_Modifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_Supprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_Liste_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_AjouterFavori As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_RetirerFavori As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents gri_Liste As CalreVo.Controls.VSDataGrid
    Public WithEvents grs_Liste As CalreVo.Controls.VSDataGridSumBar
    Public WithEvents grf_Liste As CalreVo.Controls.VSDataGridFilterBar
End Class
