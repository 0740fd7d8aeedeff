<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCubeMajAvance
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeMajAvance))
        Me.btn_Fermer = New System.Windows.Forms.Button()
        Me.btn_MAJ_Axe = New System.Windows.Forms.Button()
        Me.ongr_principal = New System.Windows.Forms.TabControl()
        Me.ong_MesuERP = New System.Windows.Forms.TabPage()
        Me.ong_MesuTyp = New System.Windows.Forms.TabPage()
        Me.ong_MesuExt = New System.Windows.Forms.TabPage()
        Me.ong_MesuGen = New System.Windows.Forms.TabPage()
        Me.ong_MesuCalcTyp = New System.Windows.Forms.TabPage()
        Me.ong_MesuCalcGen = New System.Windows.Forms.TabPage()
        Me.ong_Mesures = New System.Windows.Forms.TabPage()
        Me.btn_MAJ_Mesure = New System.Windows.Forms.Button()
        Me.txt_Mesure4 = New CalreVo.Controls.VSTextBox()
        Me.txt_Mesure3 = New CalreVo.Controls.VSTextBox()
        Me.txt_Mesure2 = New CalreVo.Controls.VSTextBox()
        Me.txt_Mesure1 = New CalreVo.Controls.VSTextBox()
        Me.txt_Mesure0 = New CalreVo.Controls.VSFilterTextBox()
        Me.ong_Axes = New System.Windows.Forms.TabPage()
        Me.pan_AxeConf = New System.Windows.Forms.Panel()
        Me.gri_AxeConf = New CalreVo.Controls.VSDataGrid()
        Me.grf_AxeConf = New CalreVo.Controls.VSDataGridFilterBar()
        Me.ts_AxeConf = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_AxeConf_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_AxeConf_Dupliquer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_AxeConf_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_AxeConf_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_AxeConf_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_AxeConf_Haut = New System.Windows.Forms.Panel()
        Me.iml_TextBox = New System.Windows.Forms.ImageList(Me.components)
        Me.VsFilterTextBox1 = New CalreVo.Controls.VSFilterTextBox()
        Me.btn_AgencerGroupes = New System.Windows.Forms.Button()
        Me.lbl_Msg_Warning = New System.Windows.Forms.Label()
        Me.ongr_principal.SuspendLayout()
        Me.ong_Mesures.SuspendLayout()
        Me.ong_Axes.SuspendLayout()
        Me.pan_AxeConf.SuspendLayout()
        CType(Me.gri_AxeConf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_AxeConf.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Fermer
        '
        Me.btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Fermer.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Fermer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Fermer.Location = New System.Drawing.Point(916, 453)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.btn_Fermer.Size = New System.Drawing.Size(75, 23)
        Me.btn_Fermer.TabIndex = 23
        Me.btn_Fermer.Text = "Fermer"
        '
        'btn_MAJ_Axe
        '
        Me.btn_MAJ_Axe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_MAJ_Axe.BackColor = System.Drawing.SystemColors.Control
        Me.btn_MAJ_Axe.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_MAJ_Axe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_MAJ_Axe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_MAJ_Axe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_MAJ_Axe.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_MAJ_Axe.Location = New System.Drawing.Point(679, 355)
        Me.btn_MAJ_Axe.Name = "btn_MAJ_Axe"
        Me.btn_MAJ_Axe.Size = New System.Drawing.Size(144, 23)
        Me.btn_MAJ_Axe.TabIndex = 22
        Me.btn_MAJ_Axe.Text = "xxx"
        Me.btn_MAJ_Axe.UseVisualStyleBackColor = False
        '
        'ongr_principal
        '
        Me.ongr_principal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ongr_principal.Controls.Add(Me.ong_MesuERP)
        Me.ongr_principal.Controls.Add(Me.ong_MesuTyp)
        Me.ongr_principal.Controls.Add(Me.ong_MesuExt)
        Me.ongr_principal.Controls.Add(Me.ong_MesuGen)
        Me.ongr_principal.Controls.Add(Me.ong_MesuCalcTyp)
        Me.ongr_principal.Controls.Add(Me.ong_MesuCalcGen)
        Me.ongr_principal.Controls.Add(Me.ong_Mesures)
        Me.ongr_principal.Controls.Add(Me.ong_Axes)
        Me.ongr_principal.Location = New System.Drawing.Point(13, 14)
        Me.ongr_principal.Multiline = True
        Me.ongr_principal.Name = "ongr_principal"
        Me.ongr_principal.SelectedIndex = 0
        Me.ongr_principal.Size = New System.Drawing.Size(978, 424)
        Me.ongr_principal.TabIndex = 24
        '
        'ong_MesuERP
        '
        Me.ong_MesuERP.Location = New System.Drawing.Point(4, 22)
        Me.ong_MesuERP.Name = "ong_MesuERP"
        Me.ong_MesuERP.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_MesuERP.Size = New System.Drawing.Size(970, 398)
        Me.ong_MesuERP.TabIndex = 3
        Me.ong_MesuERP.Text = "Mesures ERP"
        Me.ong_MesuERP.UseVisualStyleBackColor = True
        '
        'ong_MesuTyp
        '
        Me.ong_MesuTyp.Location = New System.Drawing.Point(4, 22)
        Me.ong_MesuTyp.Name = "ong_MesuTyp"
        Me.ong_MesuTyp.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_MesuTyp.Size = New System.Drawing.Size(970, 398)
        Me.ong_MesuTyp.TabIndex = 4
        Me.ong_MesuTyp.Text = "Mesures Typees"
        Me.ong_MesuTyp.UseVisualStyleBackColor = True
        '
        'ong_MesuExt
        '
        Me.ong_MesuExt.Location = New System.Drawing.Point(4, 22)
        Me.ong_MesuExt.Name = "ong_MesuExt"
        Me.ong_MesuExt.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_MesuExt.Size = New System.Drawing.Size(970, 398)
        Me.ong_MesuExt.TabIndex = 7
        Me.ong_MesuExt.Text = "Mesures Externes"
        Me.ong_MesuExt.UseVisualStyleBackColor = True
        '
        'ong_MesuGen
        '
        Me.ong_MesuGen.Location = New System.Drawing.Point(4, 22)
        Me.ong_MesuGen.Name = "ong_MesuGen"
        Me.ong_MesuGen.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_MesuGen.Size = New System.Drawing.Size(970, 398)
        Me.ong_MesuGen.TabIndex = 5
        Me.ong_MesuGen.Text = "Mesures Generiques"
        Me.ong_MesuGen.UseVisualStyleBackColor = True
        '
        'ong_MesuCalcTyp
        '
        Me.ong_MesuCalcTyp.Location = New System.Drawing.Point(4, 22)
        Me.ong_MesuCalcTyp.Name = "ong_MesuCalcTyp"
        Me.ong_MesuCalcTyp.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_MesuCalcTyp.Size = New System.Drawing.Size(970, 398)
        Me.ong_MesuCalcTyp.TabIndex = 2
        Me.ong_MesuCalcTyp.Text = "Mesures calculées Typées"
        Me.ong_MesuCalcTyp.UseVisualStyleBackColor = True
        '
        'ong_MesuCalcGen
        '
        Me.ong_MesuCalcGen.Location = New System.Drawing.Point(4, 22)
        Me.ong_MesuCalcGen.Name = "ong_MesuCalcGen"
        Me.ong_MesuCalcGen.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_MesuCalcGen.Size = New System.Drawing.Size(970, 398)
        Me.ong_MesuCalcGen.TabIndex = 6
        Me.ong_MesuCalcGen.Text = "Mesures calculées Generiques"
        Me.ong_MesuCalcGen.UseVisualStyleBackColor = True
        '
        'ong_Mesures
        '
        Me.ong_Mesures.Controls.Add(Me.btn_MAJ_Mesure)
        Me.ong_Mesures.Controls.Add(Me.txt_Mesure4)
        Me.ong_Mesures.Controls.Add(Me.txt_Mesure3)
        Me.ong_Mesures.Controls.Add(Me.txt_Mesure2)
        Me.ong_Mesures.Controls.Add(Me.txt_Mesure1)
        Me.ong_Mesures.Controls.Add(Me.txt_Mesure0)
        Me.ong_Mesures.Location = New System.Drawing.Point(4, 22)
        Me.ong_Mesures.Name = "ong_Mesures"
        Me.ong_Mesures.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Mesures.Size = New System.Drawing.Size(970, 398)
        Me.ong_Mesures.TabIndex = 1
        Me.ong_Mesures.Text = "Mesures"
        Me.ong_Mesures.UseVisualStyleBackColor = True
        '
        'btn_MAJ_Mesure
        '
        Me.btn_MAJ_Mesure.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_MAJ_Mesure.BackColor = System.Drawing.SystemColors.Control
        Me.btn_MAJ_Mesure.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_MAJ_Mesure.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_MAJ_Mesure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_MAJ_Mesure.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_MAJ_Mesure.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_MAJ_Mesure.Location = New System.Drawing.Point(679, 355)
        Me.btn_MAJ_Mesure.Name = "btn_MAJ_Mesure"
        Me.btn_MAJ_Mesure.Size = New System.Drawing.Size(144, 23)
        Me.btn_MAJ_Mesure.TabIndex = 39
        Me.btn_MAJ_Mesure.Text = "xxx"
        Me.btn_MAJ_Mesure.UseVisualStyleBackColor = False
        '
        'txt_Mesure4
        '
        Me.txt_Mesure4.Autoscaling = True
        Me.txt_Mesure4.BoxRoBackColor = System.Drawing.SystemColors.Control
        Me.txt_Mesure4.BoxWidth = 354
        Me.txt_Mesure4.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mesure4.LabelText = "5"
        Me.txt_Mesure4.Location = New System.Drawing.Point(168, 191)
        Me.txt_Mesure4.MaxLength = 256
        Me.txt_Mesure4.MinValue = -2147483648
        Me.txt_Mesure4.Name = "txt_Mesure4"
        Me.txt_Mesure4.RbtnImage = CType(resources.GetObject("txt_Mesure4.RbtnImage"), System.Drawing.Image)
        Me.txt_Mesure4.RbtnVisible = True
        Me.txt_Mesure4.ReadOnly = True
        Me.txt_Mesure4.Size = New System.Drawing.Size(404, 20)
        Me.txt_Mesure4.TabIndex = 38
        '
        'txt_Mesure3
        '
        Me.txt_Mesure3.Autoscaling = True
        Me.txt_Mesure3.BoxRoBackColor = System.Drawing.SystemColors.Control
        Me.txt_Mesure3.BoxWidth = 354
        Me.txt_Mesure3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mesure3.LabelText = "4"
        Me.txt_Mesure3.Location = New System.Drawing.Point(168, 155)
        Me.txt_Mesure3.MaxLength = 256
        Me.txt_Mesure3.MinValue = -2147483648
        Me.txt_Mesure3.Name = "txt_Mesure3"
        Me.txt_Mesure3.RbtnImage = CType(resources.GetObject("txt_Mesure3.RbtnImage"), System.Drawing.Image)
        Me.txt_Mesure3.RbtnVisible = True
        Me.txt_Mesure3.ReadOnly = True
        Me.txt_Mesure3.Size = New System.Drawing.Size(404, 20)
        Me.txt_Mesure3.TabIndex = 37
        '
        'txt_Mesure2
        '
        Me.txt_Mesure2.Autoscaling = True
        Me.txt_Mesure2.BoxRoBackColor = System.Drawing.SystemColors.Control
        Me.txt_Mesure2.BoxWidth = 354
        Me.txt_Mesure2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mesure2.LabelText = "3"
        Me.txt_Mesure2.Location = New System.Drawing.Point(168, 119)
        Me.txt_Mesure2.MaxLength = 256
        Me.txt_Mesure2.MinValue = -2147483648
        Me.txt_Mesure2.Name = "txt_Mesure2"
        Me.txt_Mesure2.RbtnImage = CType(resources.GetObject("txt_Mesure2.RbtnImage"), System.Drawing.Image)
        Me.txt_Mesure2.RbtnVisible = True
        Me.txt_Mesure2.ReadOnly = True
        Me.txt_Mesure2.Size = New System.Drawing.Size(404, 20)
        Me.txt_Mesure2.TabIndex = 36
        '
        'txt_Mesure1
        '
        Me.txt_Mesure1.Autoscaling = True
        Me.txt_Mesure1.BoxRoBackColor = System.Drawing.SystemColors.Control
        Me.txt_Mesure1.BoxWidth = 354
        Me.txt_Mesure1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mesure1.LabelText = "2"
        Me.txt_Mesure1.Location = New System.Drawing.Point(168, 82)
        Me.txt_Mesure1.MaxLength = 256
        Me.txt_Mesure1.MinValue = -2147483648
        Me.txt_Mesure1.Name = "txt_Mesure1"
        Me.txt_Mesure1.RbtnImage = CType(resources.GetObject("txt_Mesure1.RbtnImage"), System.Drawing.Image)
        Me.txt_Mesure1.RbtnVisible = True
        Me.txt_Mesure1.ReadOnly = True
        Me.txt_Mesure1.Size = New System.Drawing.Size(404, 20)
        Me.txt_Mesure1.TabIndex = 35
        '
        'txt_Mesure0
        '
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).Autoscaling = True
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).BoxRoBackColor = System.Drawing.SystemColors.Control
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).BoxWidth = 354
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).LabelText = "1"
        Me.txt_Mesure0.Location = New System.Drawing.Point(168, 47)
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).MaxLength = 256
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).MinValue = -2147483648
        Me.txt_Mesure0.Name = "txt_Mesure0"
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).RbtnImage = CType(resources.GetObject("txt_Mesure0.RbtnImage"), System.Drawing.Image)
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).RbtnVisible = True
        CType(Me.txt_Mesure0, CalreVo.Controls.VSTextBox).ReadOnly = True
        Me.txt_Mesure0.Size = New System.Drawing.Size(404, 20)
        Me.txt_Mesure0.TabIndex = 34
        '
        'ong_Axes
        '
        Me.ong_Axes.Controls.Add(Me.btn_MAJ_Axe)
        Me.ong_Axes.Controls.Add(Me.pan_AxeConf)
        Me.ong_Axes.Location = New System.Drawing.Point(4, 22)
        Me.ong_Axes.Name = "ong_Axes"
        Me.ong_Axes.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Axes.Size = New System.Drawing.Size(970, 398)
        Me.ong_Axes.TabIndex = 0
        Me.ong_Axes.Text = "Axes"
        Me.ong_Axes.UseVisualStyleBackColor = True
        '
        'pan_AxeConf
        '
        Me.pan_AxeConf.Controls.Add(Me.gri_AxeConf)
        Me.pan_AxeConf.Controls.Add(Me.grf_AxeConf)
        Me.pan_AxeConf.Controls.Add(Me.ts_AxeConf)
        Me.pan_AxeConf.Controls.Add(Me.pan_AxeConf_Haut)
        Me.pan_AxeConf.Location = New System.Drawing.Point(3, 0)
        Me.pan_AxeConf.Name = "pan_AxeConf"
        Me.pan_AxeConf.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pan_AxeConf.Size = New System.Drawing.Size(964, 339)
        Me.pan_AxeConf.TabIndex = 23
        '
        'gri_AxeConf
        '
        Me.gri_AxeConf.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_AxeConf.BackColor = System.Drawing.Color.White
        Me.gri_AxeConf.BackgroundColor = System.Drawing.Color.White
        Me.gri_AxeConf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_AxeConf.CaptionBackColor = System.Drawing.Color.Khaki
        Me.gri_AxeConf.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_AxeConf.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_AxeConf.CaptionVisible = False
        Me.gri_AxeConf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_AxeConf.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_AxeConf.ExportColumnHeaders = True
        Me.gri_AxeConf.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_AxeConf.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_AxeConf.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_AxeConf.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_AxeConf.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_AxeConf.Location = New System.Drawing.Point(0, 85)
        Me.gri_AxeConf.Name = "gri_AxeConf"
        Me.gri_AxeConf.PreferredColumnWidth = 50
        Me.gri_AxeConf.PreferredRowHeight = 15
        Me.gri_AxeConf.ReadOnly = True
        Me.gri_AxeConf.RowHeaderWidth = 30
        Me.gri_AxeConf.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_AxeConf.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_AxeConf.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_AxeConf.SelectionForeColor = System.Drawing.Color.White
        Me.gri_AxeConf.Size = New System.Drawing.Size(964, 254)
        Me.gri_AxeConf.TabIndex = 13
        '
        'grf_AxeConf
        '
        Me.grf_AxeConf.BackColor = System.Drawing.SystemColors.Control
        Me.grf_AxeConf.BtnBackColor = System.Drawing.Color.LightSkyBlue
        Me.grf_AxeConf.BtnVisible = False
        Me.grf_AxeConf.Dock = System.Windows.Forms.DockStyle.Top
        Me.grf_AxeConf.Location = New System.Drawing.Point(0, 61)
        Me.grf_AxeConf.Name = "grf_AxeConf"
        Me.grf_AxeConf.Size = New System.Drawing.Size(964, 24)
        Me.grf_AxeConf.TabIndex = 15
        '
        'ts_AxeConf
        '
        Me.ts_AxeConf.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_AxeConf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_AxeConf_Supprimer, Me.btn_ts_AxeConf_Dupliquer, Me.btn_ts_AxeConf_Modifier, Me.btn_ts_AxeConf_Nouveau, Me.lbl_ts_AxeConf_Titre})
        Me.ts_AxeConf.Location = New System.Drawing.Point(0, 36)
        Me.ts_AxeConf.Name = "ts_AxeConf"
        Me.ts_AxeConf.Size = New System.Drawing.Size(964, 25)
        Me.ts_AxeConf.TabIndex = 12
        '
        'btn_ts_AxeConf_Supprimer
        '
        Me.btn_ts_AxeConf_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_AxeConf_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_AxeConf_Supprimer.Image = My.Resources.resImages.supprimer
        Me.btn_ts_AxeConf_Supprimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_AxeConf_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_AxeConf_Supprimer.Name = "btn_ts_AxeConf_Supprimer"
        Me.btn_ts_AxeConf_Supprimer.Size = New System.Drawing.Size(23, 22)
        Me.btn_ts_AxeConf_Supprimer.Text = "Supprimer"
        '
        'btn_ts_AxeConf_Dupliquer
        '
        Me.btn_ts_AxeConf_Dupliquer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_AxeConf_Dupliquer.Image = My.Resources.resImages.dupliquer
        Me.btn_ts_AxeConf_Dupliquer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_AxeConf_Dupliquer.Name = "btn_ts_AxeConf_Dupliquer"
        Me.btn_ts_AxeConf_Dupliquer.Size = New System.Drawing.Size(79, 22)
        Me.btn_ts_AxeConf_Dupliquer.Text = "Dupliquer"
        '
        'btn_ts_AxeConf_Modifier
        '
        Me.btn_ts_AxeConf_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_AxeConf_Modifier.Image = My.Resources.resImages.modifier
        Me.btn_ts_AxeConf_Modifier.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_AxeConf_Modifier.Name = "btn_ts_AxeConf_Modifier"
        Me.btn_ts_AxeConf_Modifier.Size = New System.Drawing.Size(72, 22)
        Me.btn_ts_AxeConf_Modifier.Text = "Modifier"
        '
        'btn_ts_AxeConf_Nouveau
        '
        Me.btn_ts_AxeConf_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_AxeConf_Nouveau.Image = My.Resources.resImages.creer
        Me.btn_ts_AxeConf_Nouveau.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_AxeConf_Nouveau.Name = "btn_ts_AxeConf_Nouveau"
        Me.btn_ts_AxeConf_Nouveau.Size = New System.Drawing.Size(74, 22)
        Me.btn_ts_AxeConf_Nouveau.Text = "Nouvelle"
        '
        'lbl_ts_AxeConf_Titre
        '
        Me.lbl_ts_AxeConf_Titre.Name = "lbl_ts_AxeConf_Titre"
        Me.lbl_ts_AxeConf_Titre.Size = New System.Drawing.Size(22, 22)
        Me.lbl_ts_AxeConf_Titre.Text = "xxx"
        '
        'pan_AxeConf_Haut
        '
        Me.pan_AxeConf_Haut.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pan_AxeConf_Haut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_AxeConf_Haut.Location = New System.Drawing.Point(0, 3)
        Me.pan_AxeConf_Haut.Name = "pan_AxeConf_Haut"
        Me.pan_AxeConf_Haut.Size = New System.Drawing.Size(964, 33)
        Me.pan_AxeConf_Haut.TabIndex = 14
        '
        'iml_TextBox
        '
        Me.iml_TextBox.ImageStream = CType(resources.GetObject("iml_TextBox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_TextBox.TransparentColor = System.Drawing.Color.Transparent
        Me.iml_TextBox.Images.SetKeyName(0, "fiche_new16.ico")
        Me.iml_TextBox.Images.SetKeyName(1, "fiche_edit16.ico")
        Me.iml_TextBox.Images.SetKeyName(2, "fiche_supp16.ico")
        '
        'VsFilterTextBox1
        '
        CType(Me.VsFilterTextBox1, CalreVo.Controls.VSTextBox).Autoscaling = True
        CType(Me.VsFilterTextBox1, CalreVo.Controls.VSTextBox).LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VsFilterTextBox1.Location = New System.Drawing.Point(100, 100)
        CType(Me.VsFilterTextBox1, CalreVo.Controls.VSTextBox).MaxLength = 32767
        Me.VsFilterTextBox1.Name = "VsFilterTextBox1"
        Me.VsFilterTextBox1.Size = New System.Drawing.Size(300, 40)
        Me.VsFilterTextBox1.TabIndex = 0
        '
        'btn_AgencerGroupes
        '
        Me.btn_AgencerGroupes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_AgencerGroupes.BackColor = System.Drawing.SystemColors.Control
        Me.btn_AgencerGroupes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_AgencerGroupes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_AgencerGroupes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_AgencerGroupes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_AgencerGroupes.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_AgencerGroupes.Location = New System.Drawing.Point(106, 453)
        Me.btn_AgencerGroupes.Name = "btn_AgencerGroupes"
        Me.btn_AgencerGroupes.Size = New System.Drawing.Size(241, 23)
        Me.btn_AgencerGroupes.TabIndex = 25
        Me.btn_AgencerGroupes.Text = "xxx"
        Me.btn_AgencerGroupes.UseVisualStyleBackColor = False
        '
        'lbl_Msg_Warning
        '
        Me.lbl_Msg_Warning.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_Msg_Warning.AutoSize = True
        Me.lbl_Msg_Warning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Msg_Warning.ForeColor = System.Drawing.Color.Red
        Me.lbl_Msg_Warning.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Msg_Warning.Location = New System.Drawing.Point(391, 442)
        Me.lbl_Msg_Warning.Name = "lbl_Msg_Warning"
        Me.lbl_Msg_Warning.Size = New System.Drawing.Size(37, 39)
        Me.lbl_Msg_Warning.TabIndex = 34
        Me.lbl_Msg_Warning.Text = "xxxxxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "xxxxxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "xxxxxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'frmCubeMajAvance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 488)
        Me.Controls.Add(Me.lbl_Msg_Warning)
        Me.Controls.Add(Me.btn_AgencerGroupes)
        Me.Controls.Add(Me.ongr_principal)
        Me.Controls.Add(Me.btn_Fermer)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmCubeMajAvance"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCubeMajAvance"
        Me.ongr_principal.ResumeLayout(False)
        Me.ong_Mesures.ResumeLayout(False)
        Me.ong_Axes.ResumeLayout(False)
        Me.pan_AxeConf.ResumeLayout(False)
        Me.pan_AxeConf.PerformLayout()
        CType(Me.gri_AxeConf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_AxeConf.ResumeLayout(False)
        Me.ts_AxeConf.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_Fermer As Button
    Friend WithEvents btn_MAJ_Axe As Button
    Friend WithEvents ongr_principal As TabControl
    Friend WithEvents ong_Axes As TabPage
    Friend WithEvents ong_Mesures As TabPage
    Friend WithEvents VsFilterTextBox1 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Mesure4 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Mesure3 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Mesure2 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Mesure1 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Mesure0 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents iml_TextBox As ImageList
    Friend WithEvents ong_MesuCalcTyp As TabPage
    Friend WithEvents ong_MesuERP As TabPage
    Friend WithEvents btn_MAJ_Mesure As Button
    Friend WithEvents btn_AgencerGroupes As Button
    Friend WithEvents ong_MesuTyp As TabPage
    Friend WithEvents ong_MesuCalcGen As TabPage
    Friend WithEvents ong_MesuGen As TabPage
    Friend WithEvents ong_MesuExt As TabPage
    Friend WithEvents pan_AxeConf As Panel
    Friend WithEvents gri_AxeConf As CalreVo.Controls.VSDataGrid
    Friend WithEvents grf_AxeConf As CalreVo.Controls.VSDataGridFilterBar
    Friend WithEvents ts_AxeConf As ToolStrip
    Friend WithEvents btn_ts_AxeConf_Supprimer As ToolStripButton
    Friend WithEvents btn_ts_AxeConf_Dupliquer As ToolStripButton
    Friend WithEvents btn_ts_AxeConf_Modifier As ToolStripButton
    Friend WithEvents btn_ts_AxeConf_Nouveau As ToolStripButton
    Friend WithEvents lbl_ts_AxeConf_Titre As ToolStripLabel
    Friend WithEvents pan_AxeConf_Haut As Panel
    Friend WithEvents lbl_Msg_Warning As Label
End Class
