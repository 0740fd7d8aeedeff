<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeConsoTable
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeConsoTable))
        Me.pan_bloc_bas = New System.Windows.Forms.Panel
        Me.btn_Supprimer_toutes_tables = New System.Windows.Forms.Button
        Me.btn_Supprimer_table = New System.Windows.Forms.Button
        Me.btn_Fermer = New System.Windows.Forms.Button
        Me.pan_bloc_droit = New System.Windows.Forms.Panel
        Me.pan_bloc_conso = New System.Windows.Forms.Panel
        Me.btn_RAZ = New System.Windows.Forms.Button
        Me.btn_Consolider = New System.Windows.Forms.Button
        Me.pan_DropZone = New System.Windows.Forms.Panel
        Me.lbl_DropZone = New System.Windows.Forms.Label
        Me.gri_ListeConso = New CalreVo.Controls.VSDataGrid
        Me.pan_bloc_haut = New System.Windows.Forms.Panel
        Me.cbo_Filtre = New CalreVo.Controls.VSComboBox
        Me.chk_Filtre_NonConsolide = New System.Windows.Forms.CheckBox
        Me.cbo_Table = New CalreVo.Controls.VSComboBox
        Me.pan_bloc_codes = New System.Windows.Forms.Panel
        Me.gri_ListeCodes = New CalreVo.Controls.VSDataGrid
        Me.popr_ts_ListeCodes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_Source_Valider = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_Source_Modifier = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_Source_Supprimer = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_sep_Source_1 = New System.Windows.Forms.ToolStripSeparator
        Me.pop_ts_Source_Ajouter = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.lbl_StatusBar = New System.Windows.Forms.ToolStripStatusLabel
        Me.lbl_nb_lignes = New System.Windows.Forms.ToolStripStatusLabel
        Me.grf_ListeCodes = New CalreVo.Controls.VSDataGridFilterBar
        Me.ts_Source = New System.Windows.Forms.ToolStrip
        Me.btn_ts_Source_Ajouter = New System.Windows.Forms.ToolStripButton
        Me.sep_ts_Source_1 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Source_Supprimer = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Source_Modifier = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Source_Valider = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Source_Next = New System.Windows.Forms.ToolStripButton
        Me.sep_ts_Source_3 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Source_Export = New System.Windows.Forms.ToolStripSplitButton
        Me.sep_ts_Source_2 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Source_Trier_Code = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Source_Trier_Lib = New System.Windows.Forms.ToolStripButton
        Me.lbl_ts_Source_Titre = New System.Windows.Forms.ToolStripLabel
        Me.pan_bloc_temoin = New System.Windows.Forms.Panel
        Me.gri_ListeTemoin = New CalreVo.Controls.VSDataGrid
        Me.pan_titre_temoin = New System.Windows.Forms.Panel
        Me.lbl_Temoin = New System.Windows.Forms.Label
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.pop_ts_Source_Etendre = New System.Windows.Forms.ToolStripMenuItem
        Me.pan_bloc_bas.SuspendLayout()
        Me.pan_bloc_droit.SuspendLayout()
        Me.pan_bloc_conso.SuspendLayout()
        Me.pan_DropZone.SuspendLayout()
        CType(Me.gri_ListeConso, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_bloc_haut.SuspendLayout()
        Me.pan_bloc_codes.SuspendLayout()
        CType(Me.gri_ListeCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeCodes.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.ts_Source.SuspendLayout()
        Me.pan_bloc_temoin.SuspendLayout()
        CType(Me.gri_ListeTemoin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_titre_temoin.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pan_bloc_bas
        '
        Me.pan_bloc_bas.Controls.Add(Me.btn_Supprimer_toutes_tables)
        Me.pan_bloc_bas.Controls.Add(Me.btn_Supprimer_table)
        Me.pan_bloc_bas.Controls.Add(Me.btn_Fermer)
        Me.pan_bloc_bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_bloc_bas.Location = New System.Drawing.Point(5, 584)
        Me.pan_bloc_bas.Name = "pan_bloc_bas"
        Me.pan_bloc_bas.Size = New System.Drawing.Size(851, 35)
        Me.pan_bloc_bas.TabIndex = 4
        '
        'btn_Supprimer_toutes_tables
        '
        Me.btn_Supprimer_toutes_tables.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Supprimer_toutes_tables.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Supprimer_toutes_tables.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Supprimer_toutes_tables.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Supprimer_toutes_tables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Supprimer_toutes_tables.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_Supprimer_toutes_tables.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Supprimer_toutes_tables.Location = New System.Drawing.Point(168, 6)
        Me.btn_Supprimer_toutes_tables.Name = "btn_Supprimer_toutes_tables"
        Me.btn_Supprimer_toutes_tables.Size = New System.Drawing.Size(157, 23)
        Me.btn_Supprimer_toutes_tables.TabIndex = 1
        Me.btn_Supprimer_toutes_tables.Text = "Supprimer toutes les tables"
        Me.btn_Supprimer_toutes_tables.UseVisualStyleBackColor = False
        '
        'btn_Supprimer_table
        '
        Me.btn_Supprimer_table.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Supprimer_table.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Supprimer_table.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Supprimer_table.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Supprimer_table.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Supprimer_table.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_Supprimer_table.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Supprimer_table.Location = New System.Drawing.Point(6, 6)
        Me.btn_Supprimer_table.Name = "btn_Supprimer_table"
        Me.btn_Supprimer_table.Size = New System.Drawing.Size(156, 23)
        Me.btn_Supprimer_table.TabIndex = 0
        Me.btn_Supprimer_table.Text = "Supprimer cette table"
        Me.btn_Supprimer_table.UseVisualStyleBackColor = False
        '
        'btn_Fermer
        '
        Me.btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Fermer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Fermer.Location = New System.Drawing.Point(769, 6)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.btn_Fermer.Size = New System.Drawing.Size(75, 23)
        Me.btn_Fermer.TabIndex = 2
        Me.btn_Fermer.Text = "Fermer"
        '
        'pan_bloc_droit
        '
        Me.pan_bloc_droit.Controls.Add(Me.pan_bloc_conso)
        Me.pan_bloc_droit.Dock = System.Windows.Forms.DockStyle.Right
        Me.pan_bloc_droit.Location = New System.Drawing.Point(605, 0)
        Me.pan_bloc_droit.Name = "pan_bloc_droit"
        Me.pan_bloc_droit.Size = New System.Drawing.Size(251, 584)
        Me.pan_bloc_droit.TabIndex = 5
        '
        'pan_bloc_conso
        '
        Me.pan_bloc_conso.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pan_bloc_conso.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_bloc_conso.Controls.Add(Me.btn_RAZ)
        Me.pan_bloc_conso.Controls.Add(Me.btn_Consolider)
        Me.pan_bloc_conso.Controls.Add(Me.pan_DropZone)
        Me.pan_bloc_conso.Controls.Add(Me.gri_ListeConso)
        Me.pan_bloc_conso.Location = New System.Drawing.Point(6, 90)
        Me.pan_bloc_conso.Name = "pan_bloc_conso"
        Me.pan_bloc_conso.Size = New System.Drawing.Size(238, 436)
        Me.pan_bloc_conso.TabIndex = 6
        '
        'btn_RAZ
        '
        Me.btn_RAZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_RAZ.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_RAZ.Location = New System.Drawing.Point(133, 404)
        Me.btn_RAZ.Name = "btn_RAZ"
        Me.btn_RAZ.Size = New System.Drawing.Size(75, 23)
        Me.btn_RAZ.TabIndex = 58
        Me.btn_RAZ.Text = "Annuler"
        '
        'btn_Consolider
        '
        Me.btn_Consolider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Consolider.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Consolider.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Consolider.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Consolider.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Consolider.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_Consolider.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Consolider.Location = New System.Drawing.Point(35, 404)
        Me.btn_Consolider.Name = "btn_Consolider"
        Me.btn_Consolider.Size = New System.Drawing.Size(76, 23)
        Me.btn_Consolider.TabIndex = 57
        Me.btn_Consolider.Text = "Consolider"
        Me.btn_Consolider.UseVisualStyleBackColor = False
        '
        'pan_DropZone
        '
        Me.pan_DropZone.AllowDrop = True
        Me.pan_DropZone.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pan_DropZone.Controls.Add(Me.lbl_DropZone)
        Me.pan_DropZone.Location = New System.Drawing.Point(3, 4)
        Me.pan_DropZone.Name = "pan_DropZone"
        Me.pan_DropZone.Size = New System.Drawing.Size(229, 46)
        Me.pan_DropZone.TabIndex = 5
        '
        'lbl_DropZone
        '
        Me.lbl_DropZone.Location = New System.Drawing.Point(3, 1)
        Me.lbl_DropZone.Name = "lbl_DropZone"
        Me.lbl_DropZone.Size = New System.Drawing.Size(223, 39)
        Me.lbl_DropZone.TabIndex = 0
        Me.lbl_DropZone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gri_ListeConso
        '
        Me.gri_ListeConso.AllowDrop = True
        Me.gri_ListeConso.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeConso.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gri_ListeConso.BackColor = System.Drawing.Color.White
        Me.gri_ListeConso.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeConso.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeConso.CaptionBackColor = System.Drawing.Color.Khaki
        Me.gri_ListeConso.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_ListeConso.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeConso.CaptionVisible = False
        Me.gri_ListeConso.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeConso.ExportColumnHeaders = True
        Me.gri_ListeConso.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeConso.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeConso.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeConso.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeConso.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeConso.Location = New System.Drawing.Point(3, 56)
        Me.gri_ListeConso.Name = "gri_ListeConso"
        Me.gri_ListeConso.PreferredColumnWidth = 50
        Me.gri_ListeConso.PreferredRowHeight = 15
        Me.gri_ListeConso.ReadOnly = True
        Me.gri_ListeConso.RowHeaderWidth = 30
        Me.gri_ListeConso.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeConso.RowSelectionEnabled = False
        Me.gri_ListeConso.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeConso.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeConso.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeConso.Size = New System.Drawing.Size(229, 338)
        Me.gri_ListeConso.TabIndex = 4
        '
        'pan_bloc_haut
        '
        Me.pan_bloc_haut.Controls.Add(Me.cbo_Filtre)
        Me.pan_bloc_haut.Controls.Add(Me.chk_Filtre_NonConsolide)
        Me.pan_bloc_haut.Controls.Add(Me.cbo_Table)
        Me.pan_bloc_haut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_bloc_haut.Location = New System.Drawing.Point(5, 0)
        Me.pan_bloc_haut.Name = "pan_bloc_haut"
        Me.pan_bloc_haut.Size = New System.Drawing.Size(600, 90)
        Me.pan_bloc_haut.TabIndex = 0
        '
        'cbo_Filtre
        '
        Me.cbo_Filtre.BoxWidth = 275
        Me.cbo_Filtre.DropDownHeight = 106
        Me.cbo_Filtre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Filtre.DropDownWidth = 284
        Me.cbo_Filtre.ImageList = Nothing
        Me.cbo_Filtre.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Filtre.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Filtre.LabelUnderLine = False
        Me.cbo_Filtre.LbtnButtonEnabled = False
        Me.cbo_Filtre.Location = New System.Drawing.Point(68, 39)
        Me.cbo_Filtre.Name = "cbo_Filtre"
        Me.cbo_Filtre.RbtnButtonEnabled = False
        Me.cbo_Filtre.SelectedKey = Nothing
        Me.cbo_Filtre.Size = New System.Drawing.Size(446, 21)
        Me.cbo_Filtre.TabIndex = 1
        '
        'chk_Filtre_NonConsolide
        '
        Me.chk_Filtre_NonConsolide.AutoSize = True
        Me.chk_Filtre_NonConsolide.Location = New System.Drawing.Point(68, 66)
        Me.chk_Filtre_NonConsolide.Name = "chk_Filtre_NonConsolide"
        Me.chk_Filtre_NonConsolide.Size = New System.Drawing.Size(81, 17)
        Me.chk_Filtre_NonConsolide.TabIndex = 2
        Me.chk_Filtre_NonConsolide.Text = "CheckBox1"
        Me.chk_Filtre_NonConsolide.UseVisualStyleBackColor = True
        '
        'cbo_Table
        '
        Me.cbo_Table.BoxWidth = 275
        Me.cbo_Table.DropDownHeight = 106
        Me.cbo_Table.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Table.DropDownWidth = 200
        Me.cbo_Table.ImageList = Nothing
        Me.cbo_Table.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Table.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Table.LabelText = "xxxxxx"
        Me.cbo_Table.LabelUnderLine = False
        Me.cbo_Table.LbtnButtonEnabled = False
        Me.cbo_Table.LineColor = System.Drawing.Color.Blue
        Me.cbo_Table.Location = New System.Drawing.Point(68, 12)
        Me.cbo_Table.MaxDropDownItems = 20
        Me.cbo_Table.Name = "cbo_Table"
        Me.cbo_Table.RbtnButtonEnabled = False
        Me.cbo_Table.SelectedKey = Nothing
        Me.cbo_Table.Size = New System.Drawing.Size(446, 21)
        Me.cbo_Table.TabIndex = 0
        '
        'pan_bloc_codes
        '
        Me.pan_bloc_codes.Controls.Add(Me.gri_ListeCodes)
        Me.pan_bloc_codes.Controls.Add(Me.StatusBar)
        Me.pan_bloc_codes.Controls.Add(Me.grf_ListeCodes)
        Me.pan_bloc_codes.Controls.Add(Me.ts_Source)
        Me.pan_bloc_codes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_bloc_codes.Location = New System.Drawing.Point(0, 0)
        Me.pan_bloc_codes.Name = "pan_bloc_codes"
        Me.pan_bloc_codes.Padding = New System.Windows.Forms.Padding(5)
        Me.pan_bloc_codes.Size = New System.Drawing.Size(598, 391)
        Me.pan_bloc_codes.TabIndex = 7
        '
        'gri_ListeCodes
        '
        Me.gri_ListeCodes.AllowDrop = True
        Me.gri_ListeCodes.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeCodes.BackColor = System.Drawing.Color.White
        Me.gri_ListeCodes.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeCodes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeCodes.CaptionBackColor = System.Drawing.Color.Khaki
        Me.gri_ListeCodes.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_ListeCodes.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeCodes.CaptionVisible = False
        Me.gri_ListeCodes.ContextMenuStrip = Me.popr_ts_ListeCodes
        Me.gri_ListeCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_ListeCodes.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeCodes.ExportColumnHeaders = True
        Me.gri_ListeCodes.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeCodes.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeCodes.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeCodes.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeCodes.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeCodes.Location = New System.Drawing.Point(5, 57)
        Me.gri_ListeCodes.Name = "gri_ListeCodes"
        Me.gri_ListeCodes.PreferredColumnWidth = 50
        Me.gri_ListeCodes.PreferredRowHeight = 15
        Me.gri_ListeCodes.ReadOnly = True
        Me.gri_ListeCodes.RowHeaderWidth = 30
        Me.gri_ListeCodes.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeCodes.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeCodes.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeCodes.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeCodes.Size = New System.Drawing.Size(588, 307)
        Me.gri_ListeCodes.TabIndex = 3
        '
        'popr_ts_ListeCodes
        '
        Me.popr_ts_ListeCodes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_Source_Etendre, Me.pop_ts_Source_Valider, Me.pop_ts_Source_Modifier, Me.pop_ts_Source_Supprimer, Me.pop_ts_sep_Source_1, Me.pop_ts_Source_Ajouter})
        Me.popr_ts_ListeCodes.Name = "popr_ts_ListeContact"
        Me.popr_ts_ListeCodes.Size = New System.Drawing.Size(153, 142)
        '
        'pop_ts_Source_Valider
        '
        Me.pop_ts_Source_Valider.Image = My.Resources.resImages.document_valider
        Me.pop_ts_Source_Valider.Name = "pop_ts_Source_Valider"
        Me.pop_ts_Source_Valider.Size = New System.Drawing.Size(152, 22)
        Me.pop_ts_Source_Valider.Text = "Valider"
        '
        'pop_ts_Source_Modifier
        '
        Me.pop_ts_Source_Modifier.Image = My.Resources.resImages.modifier
        Me.pop_ts_Source_Modifier.Name = "pop_ts_Source_Modifier"
        Me.pop_ts_Source_Modifier.Size = New System.Drawing.Size(152, 22)
        Me.pop_ts_Source_Modifier.Text = "&Modifier "
        '
        'pop_ts_Source_Supprimer
        '
        Me.pop_ts_Source_Supprimer.Image = My.Resources.resImages.supprimer
        Me.pop_ts_Source_Supprimer.Name = "pop_ts_Source_Supprimer"
        Me.pop_ts_Source_Supprimer.Size = New System.Drawing.Size(152, 22)
        Me.pop_ts_Source_Supprimer.Text = "&Supprimer"
        '
        'pop_ts_sep_Source_1
        '
        Me.pop_ts_sep_Source_1.Name = "pop_ts_sep_Source_1"
        Me.pop_ts_sep_Source_1.Size = New System.Drawing.Size(149, 6)
        '
        'pop_ts_Source_Ajouter
        '
        Me.pop_ts_Source_Ajouter.Image = My.Resources.resImages.flecheDroite
        Me.pop_ts_Source_Ajouter.Name = "pop_ts_Source_Ajouter"
        Me.pop_ts_Source_Ajouter.Size = New System.Drawing.Size(152, 22)
        Me.pop_ts_Source_Ajouter.Text = "ajouter"
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_StatusBar, Me.lbl_nb_lignes})
        Me.StatusBar.Location = New System.Drawing.Point(5, 364)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(588, 22)
        Me.StatusBar.SizingGrip = False
        Me.StatusBar.TabIndex = 32
        '
        'lbl_StatusBar
        '
        Me.lbl_StatusBar.Name = "lbl_StatusBar"
        Me.lbl_StatusBar.Size = New System.Drawing.Size(0, 17)
        '
        'lbl_nb_lignes
        '
        Me.lbl_nb_lignes.Name = "lbl_nb_lignes"
        Me.lbl_nb_lignes.Size = New System.Drawing.Size(121, 17)
        Me.lbl_nb_lignes.Text = "ToolStripStatusLabel1"
        '
        'grf_ListeCodes
        '
        Me.grf_ListeCodes.BackColor = System.Drawing.SystemColors.Control
        Me.grf_ListeCodes.BtnVisible = False
        Me.grf_ListeCodes.Dock = System.Windows.Forms.DockStyle.Top
        Me.grf_ListeCodes.Location = New System.Drawing.Point(5, 30)
        Me.grf_ListeCodes.Name = "grf_ListeCodes"
        Me.grf_ListeCodes.Size = New System.Drawing.Size(588, 27)
        Me.grf_ListeCodes.TabIndex = 31
        '
        'ts_Source
        '
        Me.ts_Source.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Source.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Source_Ajouter, Me.sep_ts_Source_1, Me.btn_ts_Source_Supprimer, Me.btn_ts_Source_Modifier, Me.btn_ts_Source_Valider, Me.btn_ts_Source_Next, Me.sep_ts_Source_3, Me.btn_ts_Source_Export, Me.sep_ts_Source_2, Me.btn_ts_Source_Trier_Code, Me.btn_ts_Source_Trier_Lib, Me.lbl_ts_Source_Titre})
        Me.ts_Source.Location = New System.Drawing.Point(5, 5)
        Me.ts_Source.Name = "ts_Source"
        Me.ts_Source.Size = New System.Drawing.Size(588, 25)
        Me.ts_Source.TabIndex = 2
        '
        'btn_ts_Source_Ajouter
        '
        Me.btn_ts_Source_Ajouter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Ajouter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Source_Ajouter.Image = My.Resources.resImages.flecheDroite
        Me.btn_ts_Source_Ajouter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Ajouter.Name = "btn_ts_Source_Ajouter"
        Me.btn_ts_Source_Ajouter.Size = New System.Drawing.Size(23, 22)
        '
        'sep_ts_Source_1
        '
        Me.sep_ts_Source_1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.sep_ts_Source_1.Name = "sep_ts_Source_1"
        Me.sep_ts_Source_1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_ts_Source_Supprimer
        '
        Me.btn_ts_Source_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Source_Supprimer.Image = My.Resources.resImages.supprimer
        Me.btn_ts_Source_Supprimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Source_Supprimer.Name = "btn_ts_Source_Supprimer"
        Me.btn_ts_Source_Supprimer.Size = New System.Drawing.Size(23, 22)
        Me.btn_ts_Source_Supprimer.Text = "Supprimer"
        '
        'btn_ts_Source_Modifier
        '
        Me.btn_ts_Source_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Modifier.Image = My.Resources.resImages.modifier
        Me.btn_ts_Source_Modifier.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Modifier.Name = "btn_ts_Source_Modifier"
        Me.btn_ts_Source_Modifier.Size = New System.Drawing.Size(72, 22)
        Me.btn_ts_Source_Modifier.Text = "Modifier"
        '
        'btn_ts_Source_Valider
        '
        Me.btn_ts_Source_Valider.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Valider.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Source_Valider.Image = My.Resources.resImages.document_valider
        Me.btn_ts_Source_Valider.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Valider.Name = "btn_ts_Source_Valider"
        Me.btn_ts_Source_Valider.Size = New System.Drawing.Size(23, 22)
        '
        'btn_ts_Source_Next
        '
        Me.btn_ts_Source_Next.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Next.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Source_Next.Image = My.Resources.resImages.flecheSuiv
        Me.btn_ts_Source_Next.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Next.Name = "btn_ts_Source_Next"
        Me.btn_ts_Source_Next.Size = New System.Drawing.Size(23, 22)
        '
        'sep_ts_Source_3
        '
        Me.sep_ts_Source_3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.sep_ts_Source_3.Name = "sep_ts_Source_3"
        Me.sep_ts_Source_3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_ts_Source_Export
        '
        Me.btn_ts_Source_Export.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Export.Image = CType(resources.GetObject("btn_ts_Source_Export.Image"), System.Drawing.Image)
        Me.btn_ts_Source_Export.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Export.Name = "btn_ts_Source_Export"
        Me.btn_ts_Source_Export.Size = New System.Drawing.Size(54, 22)
        Me.btn_ts_Source_Export.Text = "xxx"
        '
        'sep_ts_Source_2
        '
        Me.sep_ts_Source_2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.sep_ts_Source_2.Name = "sep_ts_Source_2"
        Me.sep_ts_Source_2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_ts_Source_Trier_Code
        '
        Me.btn_ts_Source_Trier_Code.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Trier_Code.Image = My.Resources.resImages.trier
        Me.btn_ts_Source_Trier_Code.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Trier_Code.Name = "btn_ts_Source_Trier_Code"
        Me.btn_ts_Source_Trier_Code.Size = New System.Drawing.Size(127, 22)
        Me.btn_ts_Source_Trier_Code.Text = "Par code consolidé"
        '
        'btn_ts_Source_Trier_Lib
        '
        Me.btn_ts_Source_Trier_Lib.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Source_Trier_Lib.Image = My.Resources.resImages.trier
        Me.btn_ts_Source_Trier_Lib.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ts_Source_Trier_Lib.Name = "btn_ts_Source_Trier_Lib"
        Me.btn_ts_Source_Trier_Lib.Size = New System.Drawing.Size(78, 22)
        Me.btn_ts_Source_Trier_Lib.Text = "Par libellé"
        '
        'lbl_ts_Source_Titre
        '
        Me.lbl_ts_Source_Titre.Name = "lbl_ts_Source_Titre"
        Me.lbl_ts_Source_Titre.Size = New System.Drawing.Size(22, 22)
        Me.lbl_ts_Source_Titre.Text = "xxx"
        '
        'pan_bloc_temoin
        '
        Me.pan_bloc_temoin.Controls.Add(Me.gri_ListeTemoin)
        Me.pan_bloc_temoin.Controls.Add(Me.pan_titre_temoin)
        Me.pan_bloc_temoin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_bloc_temoin.Location = New System.Drawing.Point(0, 0)
        Me.pan_bloc_temoin.Name = "pan_bloc_temoin"
        Me.pan_bloc_temoin.Padding = New System.Windows.Forms.Padding(5)
        Me.pan_bloc_temoin.Size = New System.Drawing.Size(598, 95)
        Me.pan_bloc_temoin.TabIndex = 8
        '
        'gri_ListeTemoin
        '
        Me.gri_ListeTemoin.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeTemoin.BackColor = System.Drawing.Color.White
        Me.gri_ListeTemoin.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeTemoin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeTemoin.CaptionBackColor = System.Drawing.Color.Khaki
        Me.gri_ListeTemoin.CaptionFont = New System.Drawing.Font("Verdana", 11.25!)
        Me.gri_ListeTemoin.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeTemoin.CaptionVisible = False
        Me.gri_ListeTemoin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gri_ListeTemoin.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeTemoin.ExportColumnHeaders = True
        Me.gri_ListeTemoin.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeTemoin.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeTemoin.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeTemoin.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeTemoin.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeTemoin.Location = New System.Drawing.Point(5, 36)
        Me.gri_ListeTemoin.Name = "gri_ListeTemoin"
        Me.gri_ListeTemoin.PreferredColumnWidth = 50
        Me.gri_ListeTemoin.PreferredRowHeight = 15
        Me.gri_ListeTemoin.ReadOnly = True
        Me.gri_ListeTemoin.RowHeaderWidth = 30
        Me.gri_ListeTemoin.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeTemoin.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeTemoin.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeTemoin.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeTemoin.Size = New System.Drawing.Size(588, 54)
        Me.gri_ListeTemoin.TabIndex = 4
        '
        'pan_titre_temoin
        '
        Me.pan_titre_temoin.Controls.Add(Me.lbl_Temoin)
        Me.pan_titre_temoin.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_titre_temoin.Location = New System.Drawing.Point(5, 5)
        Me.pan_titre_temoin.Name = "pan_titre_temoin"
        Me.pan_titre_temoin.Size = New System.Drawing.Size(588, 31)
        Me.pan_titre_temoin.TabIndex = 0
        '
        'lbl_Temoin
        '
        Me.lbl_Temoin.AutoSize = True
        Me.lbl_Temoin.Location = New System.Drawing.Point(6, 9)
        Me.lbl_Temoin.Name = "lbl_Temoin"
        Me.lbl_Temoin.Size = New System.Drawing.Size(22, 13)
        Me.lbl_Temoin.TabIndex = 0
        Me.lbl_Temoin.Text = "xxx"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 90)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pan_bloc_codes)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pan_bloc_temoin)
        Me.SplitContainer1.Size = New System.Drawing.Size(600, 494)
        Me.SplitContainer1.SplitterDistance = 393
        Me.SplitContainer1.TabIndex = 9
        '
        'pop_ts_Source_Etendre
        '
        Me.pop_ts_Source_Etendre.Image = My.Resources.resImages.document_valider
        Me.pop_ts_Source_Etendre.Name = "pop_ts_Source_Etendre"
        Me.pop_ts_Source_Etendre.Size = New System.Drawing.Size(152, 22)
        Me.pop_ts_Source_Etendre.Text = "Etendre"
        '
        'frmCubeConsoTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(856, 619)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.pan_bloc_haut)
        Me.Controls.Add(Me.pan_bloc_droit)
        Me.Controls.Add(Me.pan_bloc_bas)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmCubeConsoTable"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCubeConsoTable"
        Me.pan_bloc_bas.ResumeLayout(False)
        Me.pan_bloc_droit.ResumeLayout(False)
        Me.pan_bloc_conso.ResumeLayout(False)
        Me.pan_DropZone.ResumeLayout(False)
        CType(Me.gri_ListeConso, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_bloc_haut.ResumeLayout(False)
        Me.pan_bloc_haut.PerformLayout()
        Me.pan_bloc_codes.ResumeLayout(False)
        Me.pan_bloc_codes.PerformLayout()
        CType(Me.gri_ListeCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeCodes.ResumeLayout(False)
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.ts_Source.ResumeLayout(False)
        Me.ts_Source.PerformLayout()
        Me.pan_bloc_temoin.ResumeLayout(False)
        CType(Me.gri_ListeTemoin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_titre_temoin.ResumeLayout(False)
        Me.pan_titre_temoin.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pan_bloc_bas As System.Windows.Forms.Panel
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents pan_bloc_droit As System.Windows.Forms.Panel
    Friend WithEvents pan_bloc_haut As System.Windows.Forms.Panel
    Friend WithEvents pan_bloc_codes As System.Windows.Forms.Panel
    Friend WithEvents pan_bloc_temoin As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeCodes As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Source As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Source_Ajouter As System.Windows.Forms.ToolStripButton
    Friend WithEvents sep_ts_Source_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Source_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Source_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Source_Trier_Code As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Source_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents gri_ListeTemoin As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_titre_temoin As System.Windows.Forms.Panel
    Friend WithEvents cbo_Table As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_Filtre_NonConsolide As System.Windows.Forms.CheckBox
    Friend WithEvents btn_ts_Source_Trier_Lib As System.Windows.Forms.ToolStripButton
    Friend WithEvents grf_ListeCodes As CalreVo.Controls.VSDataGridFilterBar
    Friend WithEvents gri_ListeConso As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_DropZone As System.Windows.Forms.Panel
    Friend WithEvents lbl_DropZone As System.Windows.Forms.Label
    Friend WithEvents pan_bloc_conso As System.Windows.Forms.Panel
    Friend WithEvents lbl_Temoin As System.Windows.Forms.Label
    Friend WithEvents btn_RAZ As System.Windows.Forms.Button
    Friend WithEvents btn_Consolider As System.Windows.Forms.Button
    Friend WithEvents cbo_Filtre As CalreVo.Controls.VSComboBox
    Friend WithEvents popr_ts_ListeCodes As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_Source_Modifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_Source_Supprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_Source_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_Source_Ajouter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents lbl_StatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_nb_lignes As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btn_Supprimer_toutes_tables As System.Windows.Forms.Button
    Friend WithEvents btn_Supprimer_table As System.Windows.Forms.Button
    Friend WithEvents pop_ts_Source_Valider As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ts_Source_Valider As System.Windows.Forms.ToolStripButton
    Friend WithEvents sep_ts_Source_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Source_Next As System.Windows.Forms.ToolStripButton
    Friend WithEvents sep_ts_Source_3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Source_Export As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents pop_ts_Source_Etendre As System.Windows.Forms.ToolStripMenuItem
End Class
