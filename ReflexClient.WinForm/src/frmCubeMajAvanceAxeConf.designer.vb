<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeMajAvanceAxeConf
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeMajAvanceAxeConf))
		Me.grp_Proprietes = New System.Windows.Forms.GroupBox()
		Me.lbl_Prefixe_Code = New System.Windows.Forms.Label()
		Me.txt_Code = New CalreVo.Controls.VSTextBox()
		Me.chk_Confidentiel = New System.Windows.Forms.CheckBox()
		Me.txt_ShortName = New CalreVo.Controls.VSTextBox()
		Me.txt_LongName = New CalreVo.Controls.VSTextBox()
		Me.pan_Bas = New System.Windows.Forms.Panel()
		Me.btn_Annuler = New System.Windows.Forms.Button()
		Me.btn_OK = New System.Windows.Forms.Button()
		Me.gri_Req = New CalreVo.Controls.VSDataGrid()
		Me.ts_Requete = New System.Windows.Forms.ToolStrip()
		Me.btn_ts_Requete_Descendre = New System.Windows.Forms.ToolStripButton()
		Me.btn_ts_Requete_Monter = New System.Windows.Forms.ToolStripButton()
		Me.btn_ts_Sep_1 = New System.Windows.Forms.ToolStripSeparator()
		Me.btn_ts_Requete_Supprimer = New System.Windows.Forms.ToolStripButton()
		Me.btn_ts_Requete_Dupliquer = New System.Windows.Forms.ToolStripButton()
		Me.btn_ts_Requete_Modifier = New System.Windows.Forms.ToolStripButton()
		Me.btn_ts_Requete_Nouveau = New System.Windows.Forms.ToolStripButton()
		Me.lbl_ts_Requete_Titre = New System.Windows.Forms.ToolStripLabel()
		Me.pan_Requetes = New System.Windows.Forms.Panel()
		Me.grp_Proprietes.SuspendLayout()
		Me.pan_Bas.SuspendLayout()
		CType(Me.gri_Req, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ts_Requete.SuspendLayout()
		Me.pan_Requetes.SuspendLayout()
		Me.SuspendLayout()
		'
		'grp_Proprietes
		'
		Me.grp_Proprietes.Controls.Add(Me.lbl_Prefixe_Code)
		Me.grp_Proprietes.Controls.Add(Me.txt_Code)
		Me.grp_Proprietes.Controls.Add(Me.chk_Confidentiel)
		Me.grp_Proprietes.Controls.Add(Me.txt_ShortName)
		Me.grp_Proprietes.Controls.Add(Me.txt_LongName)
		Me.grp_Proprietes.Location = New System.Drawing.Point(12, 12)
		Me.grp_Proprietes.Name = "grp_Proprietes"
		Me.grp_Proprietes.Size = New System.Drawing.Size(569, 135)
		Me.grp_Proprietes.TabIndex = 0
		Me.grp_Proprietes.TabStop = False
		Me.grp_Proprietes.Text = "GroupBox1"
		'
		'lbl_Prefixe_Code
		'
		Me.lbl_Prefixe_Code.AutoSize = True
		Me.lbl_Prefixe_Code.Location = New System.Drawing.Point(150, 23)
		Me.lbl_Prefixe_Code.Name = "lbl_Prefixe_Code"
		Me.lbl_Prefixe_Code.Size = New System.Drawing.Size(57, 13)
		Me.lbl_Prefixe_Code.TabIndex = 1
		Me.lbl_Prefixe_Code.Text = "axe_conf_"
		'
		'txt_Code
		'
		Me.txt_Code.Autoscaling = True
		Me.txt_Code.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
		Me.txt_Code.BoxWidth = 80
		Me.txt_Code.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_Code.LabelText = "xxx"
		Me.txt_Code.Location = New System.Drawing.Point(10, 19)
		Me.txt_Code.MaxLength = 25
		Me.txt_Code.MaxValue = 10
		Me.txt_Code.MinValue = 1
		Me.txt_Code.Name = "txt_Code"
		Me.txt_Code.ReadOnly = True
		Me.txt_Code.Size = New System.Drawing.Size(286, 20)
		Me.txt_Code.TabIndex = 0
		Me.txt_Code.ThousandsVisible = True
		Me.txt_Code.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
		'
		'chk_Confidentiel
		'
		Me.chk_Confidentiel.AutoSize = True
		Me.chk_Confidentiel.BackColor = System.Drawing.Color.Transparent
		Me.chk_Confidentiel.Location = New System.Drawing.Point(10, 106)
		Me.chk_Confidentiel.Name = "chk_Confidentiel"
		Me.chk_Confidentiel.Size = New System.Drawing.Size(80, 17)
		Me.chk_Confidentiel.TabIndex = 4
		Me.chk_Confidentiel.Text = "confidentiel"
		Me.chk_Confidentiel.UseVisualStyleBackColor = False
		'
		'txt_ShortName
		'
		Me.txt_ShortName.Autoscaling = True
		Me.txt_ShortName.BoxWidth = 395
		Me.txt_ShortName.KeepRbtnSpace = False
		Me.txt_ShortName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_ShortName.LabelText = "xxx"
		Me.txt_ShortName.Location = New System.Drawing.Point(10, 71)
		Me.txt_ShortName.MaxLength = 256
		Me.txt_ShortName.MinValue = -2147483648
		Me.txt_ShortName.Name = "txt_ShortName"
		Me.txt_ShortName.Rbtn2Image = CType(resources.GetObject("txt_ShortName.Rbtn2Image"), System.Drawing.Image)
		Me.txt_ShortName.Rbtn2Visible = True
		Me.txt_ShortName.Size = New System.Drawing.Size(553, 20)
		Me.txt_ShortName.TabIndex = 3
		'
		'txt_LongName
		'
		Me.txt_LongName.Autoscaling = True
		Me.txt_LongName.BoxWidth = 395
		Me.txt_LongName.KeepRbtnSpace = False
		Me.txt_LongName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_LongName.LabelText = "xxx"
		Me.txt_LongName.Location = New System.Drawing.Point(10, 45)
		Me.txt_LongName.MaxLength = 256
		Me.txt_LongName.MinValue = -2147483648
		Me.txt_LongName.Name = "txt_LongName"
		Me.txt_LongName.Rbtn2Image = CType(resources.GetObject("txt_LongName.Rbtn2Image"), System.Drawing.Image)
		Me.txt_LongName.Rbtn2Visible = True
		Me.txt_LongName.Size = New System.Drawing.Size(553, 20)
		Me.txt_LongName.TabIndex = 2
		'
		'pan_Bas
		'
		Me.pan_Bas.Controls.Add(Me.btn_Annuler)
		Me.pan_Bas.Controls.Add(Me.btn_OK)
		Me.pan_Bas.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pan_Bas.Location = New System.Drawing.Point(0, 417)
		Me.pan_Bas.Name = "pan_Bas"
		Me.pan_Bas.Size = New System.Drawing.Size(593, 35)
		Me.pan_Bas.TabIndex = 3
		'
		'btn_Annuler
		'
		Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btn_Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn_Annuler.Location = New System.Drawing.Point(511, 6)
		Me.btn_Annuler.Name = "btn_Annuler"
		Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
		Me.btn_Annuler.TabIndex = 56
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
		Me.btn_OK.Location = New System.Drawing.Point(431, 6)
		Me.btn_OK.Name = "btn_OK"
		Me.btn_OK.Size = New System.Drawing.Size(75, 23)
		Me.btn_OK.TabIndex = 55
		Me.btn_OK.Text = "OK"
		Me.btn_OK.UseVisualStyleBackColor = False
		'
		'gri_Req
		'
		Me.gri_Req.AlternatingBackColor = System.Drawing.Color.Lavender
		Me.gri_Req.BackColor = System.Drawing.Color.White
		Me.gri_Req.BackgroundColor = System.Drawing.Color.White
		Me.gri_Req.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.gri_Req.CaptionBackColor = System.Drawing.Color.Khaki
		Me.gri_Req.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
		Me.gri_Req.CaptionForeColor = System.Drawing.SystemColors.WindowText
		Me.gri_Req.CaptionVisible = False
		Me.gri_Req.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gri_Req.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
		Me.gri_Req.ExportColumnHeaders = True
		Me.gri_Req.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
		Me.gri_Req.ExportStartStepMessage = "Ouverture du tableur"
		Me.gri_Req.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
		Me.gri_Req.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
		Me.gri_Req.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.gri_Req.Location = New System.Drawing.Point(0, 25)
		Me.gri_Req.Name = "gri_Req"
		Me.gri_Req.PreferredColumnWidth = 50
		Me.gri_Req.PreferredRowHeight = 15
		Me.gri_Req.ReadOnly = True
		Me.gri_Req.RowHeaderWidth = 30
		Me.gri_Req.RowSelectionBackColor = System.Drawing.Color.LightBlue
		Me.gri_Req.RowSelectionForeColor = System.Drawing.Color.Black
		Me.gri_Req.SelectionBackColor = System.Drawing.Color.SteelBlue
		Me.gri_Req.SelectionForeColor = System.Drawing.Color.White
		Me.gri_Req.Size = New System.Drawing.Size(569, 221)
		Me.gri_Req.TabIndex = 1
		'
		'ts_Requete
		'
		Me.ts_Requete.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ts_Requete.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Requete_Descendre, Me.btn_ts_Requete_Monter, Me.btn_ts_Sep_1, Me.btn_ts_Requete_Supprimer, Me.btn_ts_Requete_Dupliquer, Me.btn_ts_Requete_Modifier, Me.btn_ts_Requete_Nouveau, Me.lbl_ts_Requete_Titre})
		Me.ts_Requete.Location = New System.Drawing.Point(0, 0)
		Me.ts_Requete.Name = "ts_Requete"
		Me.ts_Requete.Size = New System.Drawing.Size(569, 25)
		Me.ts_Requete.TabIndex = 0
		'
		'btn_ts_Requete_Descendre
		'
		Me.btn_ts_Requete_Descendre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Requete_Descendre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btn_ts_Requete_Descendre.Image = My.Resources.resImages.flecheOrangeBas
		Me.btn_ts_Requete_Descendre.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btn_ts_Requete_Descendre.Name = "btn_ts_Requete_Descendre"
		Me.btn_ts_Requete_Descendre.Size = New System.Drawing.Size(23, 22)
		'
		'btn_ts_Requete_Monter
		'
		Me.btn_ts_Requete_Monter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Requete_Monter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btn_ts_Requete_Monter.Image = My.Resources.resImages.flecheOrangeHaut
		Me.btn_ts_Requete_Monter.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btn_ts_Requete_Monter.Name = "btn_ts_Requete_Monter"
		Me.btn_ts_Requete_Monter.Size = New System.Drawing.Size(23, 22)
		'
		'btn_ts_Sep_1
		'
		Me.btn_ts_Sep_1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Sep_1.Name = "btn_ts_Sep_1"
		Me.btn_ts_Sep_1.Size = New System.Drawing.Size(6, 25)
		'
		'btn_ts_Requete_Supprimer
		'
		Me.btn_ts_Requete_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Requete_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btn_ts_Requete_Supprimer.Image = My.Resources.resImages.supprimer
		Me.btn_ts_Requete_Supprimer.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btn_ts_Requete_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
		Me.btn_ts_Requete_Supprimer.Name = "btn_ts_Requete_Supprimer"
		Me.btn_ts_Requete_Supprimer.Size = New System.Drawing.Size(23, 22)
		Me.btn_ts_Requete_Supprimer.Text = "Supprimer"
		'
		'btn_ts_Requete_Dupliquer
		'
		Me.btn_ts_Requete_Dupliquer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Requete_Dupliquer.Image = My.Resources.resImages.dupliquer
		Me.btn_ts_Requete_Dupliquer.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btn_ts_Requete_Dupliquer.Name = "btn_ts_Requete_Dupliquer"
		Me.btn_ts_Requete_Dupliquer.Size = New System.Drawing.Size(79, 22)
		Me.btn_ts_Requete_Dupliquer.Text = "Dupliquer"
		'
		'btn_ts_Requete_Modifier
		'
		Me.btn_ts_Requete_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Requete_Modifier.Image = My.Resources.resImages.modifier
		Me.btn_ts_Requete_Modifier.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btn_ts_Requete_Modifier.Name = "btn_ts_Requete_Modifier"
		Me.btn_ts_Requete_Modifier.Size = New System.Drawing.Size(72, 22)
		Me.btn_ts_Requete_Modifier.Text = "Modifier"
		'
		'btn_ts_Requete_Nouveau
		'
		Me.btn_ts_Requete_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btn_ts_Requete_Nouveau.Image = My.Resources.resImages.creer
		Me.btn_ts_Requete_Nouveau.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btn_ts_Requete_Nouveau.Name = "btn_ts_Requete_Nouveau"
		Me.btn_ts_Requete_Nouveau.Size = New System.Drawing.Size(74, 22)
		Me.btn_ts_Requete_Nouveau.Text = "Nouvelle"
		'
		'lbl_ts_Requete_Titre
		'
		Me.lbl_ts_Requete_Titre.Name = "lbl_ts_Requete_Titre"
		Me.lbl_ts_Requete_Titre.Size = New System.Drawing.Size(22, 22)
		Me.lbl_ts_Requete_Titre.Text = "xxx"
		'
		'pan_Requetes
		'
		Me.pan_Requetes.Controls.Add(Me.gri_Req)
		Me.pan_Requetes.Controls.Add(Me.ts_Requete)
		Me.pan_Requetes.Location = New System.Drawing.Point(12, 162)
		Me.pan_Requetes.Name = "pan_Requetes"
		Me.pan_Requetes.Size = New System.Drawing.Size(569, 246)
		Me.pan_Requetes.TabIndex = 20
		'
		'frmCubeMajAvanceAxeConf
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(593, 452)
		Me.Controls.Add(Me.pan_Requetes)
		Me.Controls.Add(Me.grp_Proprietes)
		Me.Controls.Add(Me.pan_Bas)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCubeMajAvanceAxeConf"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.grp_Proprietes.ResumeLayout(False)
		Me.grp_Proprietes.PerformLayout()
		Me.pan_Bas.ResumeLayout(False)
		CType(Me.gri_Req, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ts_Requete.ResumeLayout(False)
		Me.ts_Requete.PerformLayout()
		Me.pan_Requetes.ResumeLayout(False)
		Me.pan_Requetes.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents pan_Bas As System.Windows.Forms.Panel
	Friend WithEvents gri_Req As CalreVo.Controls.VSDataGrid
	Friend WithEvents ts_Requete As System.Windows.Forms.ToolStrip
	Friend WithEvents btn_ts_Requete_Supprimer As System.Windows.Forms.ToolStripButton
	Friend WithEvents btn_ts_Requete_Modifier As System.Windows.Forms.ToolStripButton
	Friend WithEvents btn_ts_Requete_Nouveau As System.Windows.Forms.ToolStripButton
	Friend WithEvents lbl_ts_Requete_Titre As System.Windows.Forms.ToolStripLabel
	Friend WithEvents btn_ts_Requete_Dupliquer As System.Windows.Forms.ToolStripButton
	Friend WithEvents grp_Proprietes As System.Windows.Forms.GroupBox
	Friend WithEvents txt_ShortName As CalreVo.Controls.VSTextBox
	Friend WithEvents txt_LongName As CalreVo.Controls.VSTextBox
	Friend WithEvents pan_Requetes As System.Windows.Forms.Panel
	Friend WithEvents btn_Annuler As System.Windows.Forms.Button
	Friend WithEvents btn_OK As System.Windows.Forms.Button
	Friend WithEvents btn_ts_Sep_1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents btn_ts_Requete_Monter As System.Windows.Forms.ToolStripButton
	Friend WithEvents btn_ts_Requete_Descendre As System.Windows.Forms.ToolStripButton
	Friend WithEvents chk_Confidentiel As System.Windows.Forms.CheckBox
	Friend WithEvents lbl_Prefixe_Code As System.Windows.Forms.Label
	Friend WithEvents txt_Code As CalreVo.Controls.VSTextBox
End Class
