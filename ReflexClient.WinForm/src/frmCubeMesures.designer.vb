<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeMesures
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeMesures))
        Me.btn_Fermer = New System.Windows.Forms.Button()
        Me.ongr_Mesures = New System.Windows.Forms.TabControl()
        Me.ong_Mesures = New System.Windows.Forms.TabPage()
        Me.pan_gauche = New System.Windows.Forms.Panel()
        Me.pan_Milieu = New System.Windows.Forms.Panel()
        Me.btn_ToutRetirer = New System.Windows.Forms.Button()
        Me.btn_Retirer = New System.Windows.Forms.Button()
        Me.pan_droit = New System.Windows.Forms.Panel()
        Me.pan_Select = New System.Windows.Forms.Panel()
        Me.lvw_MesureSelect = New System.Windows.Forms.ListView()
        Me.iml_Treeview = New System.Windows.Forms.ImageList(Me.components)
        Me.pan_fleches_bleues = New System.Windows.Forms.Panel()
        Me.btn_Premier = New System.Windows.Forms.Button()
        Me.btn_Monter = New System.Windows.Forms.Button()
        Me.btn_Descendre = New System.Windows.Forms.Button()
        Me.btn_Dernier = New System.Windows.Forms.Button()
        Me.ts_Select = New System.Windows.Forms.ToolStrip()
        Me.lbl_ts_Aide_Select = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_ts_Titre_Select = New System.Windows.Forms.ToolStripLabel()
        Me.pan_Score = New System.Windows.Forms.Panel()
        Me.ts_Score = New System.Windows.Forms.ToolStrip()
        Me.lbl_ts_Aide_Score = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_ts_Titre_Score = New System.Windows.Forms.ToolStripLabel()
        Me.cbo_MesureScore = New CalreVo.Controls.VSComboBox()
        Me.pan_Defaut = New System.Windows.Forms.Panel()
        Me.cbo_MesureDefaut = New CalreVo.Controls.VSComboBox()
        Me.ts_Defaut = New System.Windows.Forms.ToolStrip()
        Me.lbl_ts_Aide_Defaut = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_ts_Titre_Defaut = New System.Windows.Forms.ToolStripLabel()
        Me.ong_Options = New System.Windows.Forms.TabPage()
        Me.grp_RefDates = New System.Windows.Forms.GroupBox()
        Me.lbl_AideDateRef = New System.Windows.Forms.Label()
        Me.pnl_DateRef = New System.Windows.Forms.Panel()
        Me.txt_DateRef_An = New CalreVo.Controls.VSTextBox()
        Me.lbl_DateRef_An = New System.Windows.Forms.Label()
        Me.lbl_DateRef_Mois = New System.Windows.Forms.Label()
        Me.txt_DateRef_Mois = New CalreVo.Controls.VSTextBox()
        Me.rad_DateRef_An = New System.Windows.Forms.RadioButton()
        Me.rad_DateRef_Mois = New System.Windows.Forms.RadioButton()
        Me.dat_DateRef_Forcee = New CalreVo.Controls.VSDateTimeBox()
        Me.rad_DateRef_Aujourdhui = New System.Windows.Forms.RadioButton()
        Me.lbl_DateRef = New System.Windows.Forms.Label()
        Me.rad_DateRef_Forcee = New System.Windows.Forms.RadioButton()
        Me.btn_Appliquer = New System.Windows.Forms.Button()
        Me.pan_bas = New System.Windows.Forms.Panel()
        Me.ongr_Mesures.SuspendLayout()
        Me.ong_Mesures.SuspendLayout()
        Me.pan_Milieu.SuspendLayout()
        Me.pan_droit.SuspendLayout()
        Me.pan_Select.SuspendLayout()
        Me.pan_fleches_bleues.SuspendLayout()
        Me.ts_Select.SuspendLayout()
        Me.pan_Score.SuspendLayout()
        Me.ts_Score.SuspendLayout()
        Me.pan_Defaut.SuspendLayout()
        Me.ts_Defaut.SuspendLayout()
        Me.ong_Options.SuspendLayout()
        Me.grp_RefDates.SuspendLayout()
        Me.pnl_DateRef.SuspendLayout()
        Me.pan_bas.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Fermer
        '
        Me.btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Fermer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Fermer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Fermer.Location = New System.Drawing.Point(959, 7)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.btn_Fermer.Size = New System.Drawing.Size(75, 23)
        Me.btn_Fermer.TabIndex = 1
        Me.btn_Fermer.Text = "Fermer"
        '
        'ongr_Mesures
        '
        Me.ongr_Mesures.Controls.Add(Me.ong_Mesures)
        Me.ongr_Mesures.Controls.Add(Me.ong_Options)
        Me.ongr_Mesures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ongr_Mesures.Location = New System.Drawing.Point(0, 0)
        Me.ongr_Mesures.Name = "ongr_Mesures"
        Me.ongr_Mesures.SelectedIndex = 0
        Me.ongr_Mesures.Size = New System.Drawing.Size(1184, 664)
        Me.ongr_Mesures.TabIndex = 2
        '
        'ong_Mesures
        '
        Me.ong_Mesures.Controls.Add(Me.pan_gauche)
        Me.ong_Mesures.Controls.Add(Me.pan_Milieu)
        Me.ong_Mesures.Controls.Add(Me.pan_droit)
        Me.ong_Mesures.Location = New System.Drawing.Point(4, 22)
        Me.ong_Mesures.Name = "ong_Mesures"
        Me.ong_Mesures.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Mesures.Size = New System.Drawing.Size(1176, 638)
        Me.ong_Mesures.TabIndex = 0
        Me.ong_Mesures.Text = "Mesures"
        Me.ong_Mesures.UseVisualStyleBackColor = True
        '
        'pan_gauche
        '
        Me.pan_gauche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_gauche.Location = New System.Drawing.Point(3, 3)
        Me.pan_gauche.Name = "pan_gauche"
        Me.pan_gauche.Size = New System.Drawing.Size(725, 632)
        Me.pan_gauche.TabIndex = 59
        '
        'pan_Milieu
        '
        Me.pan_Milieu.Controls.Add(Me.btn_ToutRetirer)
        Me.pan_Milieu.Controls.Add(Me.btn_Retirer)
        Me.pan_Milieu.Dock = System.Windows.Forms.DockStyle.Right
        Me.pan_Milieu.Location = New System.Drawing.Point(728, 3)
        Me.pan_Milieu.Name = "pan_Milieu"
        Me.pan_Milieu.Size = New System.Drawing.Size(40, 632)
        Me.pan_Milieu.TabIndex = 60
        '
        'btn_ToutRetirer
        '
        Me.btn_ToutRetirer.Image = CType(resources.GetObject("btn_ToutRetirer.Image"), System.Drawing.Image)
        Me.btn_ToutRetirer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_ToutRetirer.Location = New System.Drawing.Point(3, 137)
        Me.btn_ToutRetirer.Name = "btn_ToutRetirer"
        Me.btn_ToutRetirer.Size = New System.Drawing.Size(32, 24)
        Me.btn_ToutRetirer.TabIndex = 0
        '
        'btn_Retirer
        '
        Me.btn_Retirer.Image = CType(resources.GetObject("btn_Retirer.Image"), System.Drawing.Image)
        Me.btn_Retirer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Retirer.Location = New System.Drawing.Point(3, 180)
        Me.btn_Retirer.Name = "btn_Retirer"
        Me.btn_Retirer.Size = New System.Drawing.Size(32, 24)
        Me.btn_Retirer.TabIndex = 1
        '
        'pan_droit
        '
        Me.pan_droit.Controls.Add(Me.pan_Select)
        Me.pan_droit.Controls.Add(Me.pan_Score)
        Me.pan_droit.Controls.Add(Me.pan_Defaut)
        Me.pan_droit.Dock = System.Windows.Forms.DockStyle.Right
        Me.pan_droit.Location = New System.Drawing.Point(768, 3)
        Me.pan_droit.Name = "pan_droit"
        Me.pan_droit.Padding = New System.Windows.Forms.Padding(0, 5, 5, 5)
        Me.pan_droit.Size = New System.Drawing.Size(405, 632)
        Me.pan_droit.TabIndex = 58
        '
        'pan_Select
        '
        Me.pan_Select.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Select.Controls.Add(Me.lvw_MesureSelect)
        Me.pan_Select.Controls.Add(Me.pan_fleches_bleues)
        Me.pan_Select.Controls.Add(Me.ts_Select)
        Me.pan_Select.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan_Select.Location = New System.Drawing.Point(0, 80)
        Me.pan_Select.Name = "pan_Select"
        Me.pan_Select.Padding = New System.Windows.Forms.Padding(5)
        Me.pan_Select.Size = New System.Drawing.Size(400, 472)
        Me.pan_Select.TabIndex = 56
        '
        'lvw_MesureSelect
        '
        Me.lvw_MesureSelect.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lvw_MesureSelect.AllowDrop = True
        Me.lvw_MesureSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvw_MesureSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvw_MesureSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvw_MesureSelect.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvw_MesureSelect.HideSelection = False
        Me.lvw_MesureSelect.Location = New System.Drawing.Point(5, 30)
        Me.lvw_MesureSelect.Name = "lvw_MesureSelect"
        Me.lvw_MesureSelect.ShowGroups = False
        Me.lvw_MesureSelect.ShowItemToolTips = True
        Me.lvw_MesureSelect.Size = New System.Drawing.Size(349, 435)
        Me.lvw_MesureSelect.SmallImageList = Me.iml_Treeview
        Me.lvw_MesureSelect.TabIndex = 12
        Me.lvw_MesureSelect.UseCompatibleStateImageBehavior = False
        Me.lvw_MesureSelect.View = System.Windows.Forms.View.Details
        '
        'iml_Treeview
        '
        Me.iml_Treeview.ImageStream = CType(resources.GetObject("iml_Treeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_Treeview.TransparentColor = System.Drawing.Color.Transparent
        Me.iml_Treeview.Images.SetKeyName(0, "groupe_ferme_std.ico")
        Me.iml_Treeview.Images.SetKeyName(1, "groupe_ferme_spe.ico")
        Me.iml_Treeview.Images.SetKeyName(2, "groupe_ouvert_std.ico")
        Me.iml_Treeview.Images.SetKeyName(3, "groupe_ouvert_spe.ico")
        Me.iml_Treeview.Images.SetKeyName(4, "mesure_std.ico")
        Me.iml_Treeview.Images.SetKeyName(5, "mesure_spe.ico")
        Me.iml_Treeview.Images.SetKeyName(6, "calendrier_blanc_jours16.png")
        Me.iml_Treeview.Images.SetKeyName(7, "calendrier_jaune_jours16.png")
        '
        'pan_fleches_bleues
        '
        Me.pan_fleches_bleues.Controls.Add(Me.btn_Premier)
        Me.pan_fleches_bleues.Controls.Add(Me.btn_Monter)
        Me.pan_fleches_bleues.Controls.Add(Me.btn_Descendre)
        Me.pan_fleches_bleues.Controls.Add(Me.btn_Dernier)
        Me.pan_fleches_bleues.Dock = System.Windows.Forms.DockStyle.Right
        Me.pan_fleches_bleues.Location = New System.Drawing.Point(354, 30)
        Me.pan_fleches_bleues.Name = "pan_fleches_bleues"
        Me.pan_fleches_bleues.Size = New System.Drawing.Size(39, 435)
        Me.pan_fleches_bleues.TabIndex = 13
        '
        'btn_Premier
        '
        Me.btn_Premier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Premier.Image = My.Resources.resImages.flechePremier
        Me.btn_Premier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Premier.Location = New System.Drawing.Point(4, 94)
        Me.btn_Premier.Name = "btn_Premier"
        Me.btn_Premier.Size = New System.Drawing.Size(32, 24)
        Me.btn_Premier.TabIndex = 8
        '
        'btn_Monter
        '
        Me.btn_Monter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Monter.Image = CType(resources.GetObject("btn_Monter.Image"), System.Drawing.Image)
        Me.btn_Monter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Monter.Location = New System.Drawing.Point(4, 158)
        Me.btn_Monter.Name = "btn_Monter"
        Me.btn_Monter.Size = New System.Drawing.Size(32, 24)
        Me.btn_Monter.TabIndex = 9
        '
        'btn_Descendre
        '
        Me.btn_Descendre.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Descendre.Image = CType(resources.GetObject("btn_Descendre.Image"), System.Drawing.Image)
        Me.btn_Descendre.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Descendre.Location = New System.Drawing.Point(4, 188)
        Me.btn_Descendre.Name = "btn_Descendre"
        Me.btn_Descendre.Size = New System.Drawing.Size(32, 24)
        Me.btn_Descendre.TabIndex = 10
        '
        'btn_Dernier
        '
        Me.btn_Dernier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Dernier.Image = My.Resources.resImages.flecheDernier
        Me.btn_Dernier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Dernier.Location = New System.Drawing.Point(4, 244)
        Me.btn_Dernier.Name = "btn_Dernier"
        Me.btn_Dernier.Size = New System.Drawing.Size(32, 24)
        Me.btn_Dernier.TabIndex = 11
        '
        'ts_Select
        '
        Me.ts_Select.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Select.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_ts_Aide_Select, Me.lbl_ts_Titre_Select})
        Me.ts_Select.Location = New System.Drawing.Point(5, 5)
        Me.ts_Select.Name = "ts_Select"
        Me.ts_Select.Size = New System.Drawing.Size(388, 25)
        Me.ts_Select.TabIndex = 0
        '
        'lbl_ts_Aide_Select
        '
        Me.lbl_ts_Aide_Select.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lbl_ts_Aide_Select.Image = My.Resources.resImages.Help_16
        Me.lbl_ts_Aide_Select.Name = "lbl_ts_Aide_Select"
        Me.lbl_ts_Aide_Select.Size = New System.Drawing.Size(16, 22)
        '
        'lbl_ts_Titre_Select
        '
        Me.lbl_ts_Titre_Select.Name = "lbl_ts_Titre_Select"
        Me.lbl_ts_Titre_Select.Size = New System.Drawing.Size(22, 22)
        Me.lbl_ts_Titre_Select.Text = "xxx"
        '
        'pan_Score
        '
        Me.pan_Score.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Score.Controls.Add(Me.ts_Score)
        Me.pan_Score.Controls.Add(Me.cbo_MesureScore)
        Me.pan_Score.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_Score.Location = New System.Drawing.Point(0, 552)
        Me.pan_Score.Name = "pan_Score"
        Me.pan_Score.Padding = New System.Windows.Forms.Padding(5)
        Me.pan_Score.Size = New System.Drawing.Size(400, 75)
        Me.pan_Score.TabIndex = 57
        '
        'ts_Score
        '
        Me.ts_Score.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Score.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_ts_Aide_Score, Me.lbl_ts_Titre_Score})
        Me.ts_Score.Location = New System.Drawing.Point(5, 5)
        Me.ts_Score.Name = "ts_Score"
        Me.ts_Score.Size = New System.Drawing.Size(388, 25)
        Me.ts_Score.TabIndex = 0
        '
        'lbl_ts_Aide_Score
        '
        Me.lbl_ts_Aide_Score.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lbl_ts_Aide_Score.Image = My.Resources.resImages.Help_16
        Me.lbl_ts_Aide_Score.Name = "lbl_ts_Aide_Score"
        Me.lbl_ts_Aide_Score.Size = New System.Drawing.Size(16, 22)
        '
        'lbl_ts_Titre_Score
        '
        Me.lbl_ts_Titre_Score.Name = "lbl_ts_Titre_Score"
        Me.lbl_ts_Titre_Score.Size = New System.Drawing.Size(22, 22)
        Me.lbl_ts_Titre_Score.Text = "xxx"
        '
        'cbo_MesureScore
        '
        Me.cbo_MesureScore.BoxWidth = 335
        Me.cbo_MesureScore.DropDownHeight = 106
        Me.cbo_MesureScore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_MesureScore.DropDownWidth = 340
        Me.cbo_MesureScore.ImageList = Nothing
        Me.cbo_MesureScore.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_MesureScore.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_MesureScore.LabelUnderLine = False
        Me.cbo_MesureScore.Location = New System.Drawing.Point(17, 39)
        Me.cbo_MesureScore.Name = "cbo_MesureScore"
        Me.cbo_MesureScore.Size = New System.Drawing.Size(335, 24)
        Me.cbo_MesureScore.TabIndex = 13
        '
        'pan_Defaut
        '
        Me.pan_Defaut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Defaut.Controls.Add(Me.cbo_MesureDefaut)
        Me.pan_Defaut.Controls.Add(Me.ts_Defaut)
        Me.pan_Defaut.Dock = System.Windows.Forms.DockStyle.Top
        Me.pan_Defaut.Location = New System.Drawing.Point(0, 5)
        Me.pan_Defaut.Name = "pan_Defaut"
        Me.pan_Defaut.Padding = New System.Windows.Forms.Padding(5)
        Me.pan_Defaut.Size = New System.Drawing.Size(400, 75)
        Me.pan_Defaut.TabIndex = 55
        '
        'cbo_MesureDefaut
        '
        Me.cbo_MesureDefaut.AllowDrop = True
        Me.cbo_MesureDefaut.BoxWidth = 335
        Me.cbo_MesureDefaut.DropDownHeight = 106
        Me.cbo_MesureDefaut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_MesureDefaut.DropDownWidth = 340
        Me.cbo_MesureDefaut.ImageList = Nothing
        Me.cbo_MesureDefaut.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_MesureDefaut.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_MesureDefaut.LabelUnderLine = False
        Me.cbo_MesureDefaut.Location = New System.Drawing.Point(16, 28)
        Me.cbo_MesureDefaut.Name = "cbo_MesureDefaut"
        Me.cbo_MesureDefaut.Size = New System.Drawing.Size(335, 24)
        Me.cbo_MesureDefaut.TabIndex = 48
        '
        'ts_Defaut
        '
        Me.ts_Defaut.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Defaut.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_ts_Aide_Defaut, Me.lbl_ts_Titre_Defaut})
        Me.ts_Defaut.Location = New System.Drawing.Point(5, 5)
        Me.ts_Defaut.Name = "ts_Defaut"
        Me.ts_Defaut.Size = New System.Drawing.Size(388, 25)
        Me.ts_Defaut.TabIndex = 0
        '
        'lbl_ts_Aide_Defaut
        '
        Me.lbl_ts_Aide_Defaut.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lbl_ts_Aide_Defaut.Image = My.Resources.resImages.Help_16
        Me.lbl_ts_Aide_Defaut.Name = "lbl_ts_Aide_Defaut"
        Me.lbl_ts_Aide_Defaut.Size = New System.Drawing.Size(16, 22)
        '
        'lbl_ts_Titre_Defaut
        '
        Me.lbl_ts_Titre_Defaut.Name = "lbl_ts_Titre_Defaut"
        Me.lbl_ts_Titre_Defaut.Size = New System.Drawing.Size(22, 22)
        Me.lbl_ts_Titre_Defaut.Text = "xxx"
        '
        'ong_Options
        '
        Me.ong_Options.Controls.Add(Me.grp_RefDates)
        Me.ong_Options.Location = New System.Drawing.Point(4, 22)
        Me.ong_Options.Name = "ong_Options"
        Me.ong_Options.Padding = New System.Windows.Forms.Padding(3)
        Me.ong_Options.Size = New System.Drawing.Size(1186, 648)
        Me.ong_Options.TabIndex = 1
        Me.ong_Options.Text = "Options"
        Me.ong_Options.UseVisualStyleBackColor = True
        '
        'grp_RefDates
        '
        Me.grp_RefDates.BackColor = System.Drawing.Color.Transparent
        Me.grp_RefDates.Controls.Add(Me.lbl_AideDateRef)
        Me.grp_RefDates.Controls.Add(Me.pnl_DateRef)
        Me.grp_RefDates.Location = New System.Drawing.Point(20, 17)
        Me.grp_RefDates.Name = "grp_RefDates"
        Me.grp_RefDates.Size = New System.Drawing.Size(446, 198)
        Me.grp_RefDates.TabIndex = 22
        Me.grp_RefDates.TabStop = False
        Me.grp_RefDates.Text = "Réference temporelle"
        '
        'lbl_AideDateRef
        '
        Me.lbl_AideDateRef.AutoSize = True
        Me.lbl_AideDateRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lbl_AideDateRef.ForeColor = System.Drawing.Color.Blue
        Me.lbl_AideDateRef.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_AideDateRef.Location = New System.Drawing.Point(9, 26)
        Me.lbl_AideDateRef.Name = "lbl_AideDateRef"
        Me.lbl_AideDateRef.Size = New System.Drawing.Size(52, 13)
        Me.lbl_AideDateRef.TabIndex = 3
        Me.lbl_AideDateRef.Text = "xxxxxxxxx"
        '
        'pnl_DateRef
        '
        Me.pnl_DateRef.BackColor = System.Drawing.Color.Transparent
        Me.pnl_DateRef.Controls.Add(Me.txt_DateRef_An)
        Me.pnl_DateRef.Controls.Add(Me.lbl_DateRef_An)
        Me.pnl_DateRef.Controls.Add(Me.lbl_DateRef_Mois)
        Me.pnl_DateRef.Controls.Add(Me.txt_DateRef_Mois)
        Me.pnl_DateRef.Controls.Add(Me.rad_DateRef_An)
        Me.pnl_DateRef.Controls.Add(Me.rad_DateRef_Mois)
        Me.pnl_DateRef.Controls.Add(Me.dat_DateRef_Forcee)
        Me.pnl_DateRef.Controls.Add(Me.rad_DateRef_Aujourdhui)
        Me.pnl_DateRef.Controls.Add(Me.lbl_DateRef)
        Me.pnl_DateRef.Controls.Add(Me.rad_DateRef_Forcee)
        Me.pnl_DateRef.Location = New System.Drawing.Point(6, 83)
        Me.pnl_DateRef.Name = "pnl_DateRef"
        Me.pnl_DateRef.Size = New System.Drawing.Size(423, 109)
        Me.pnl_DateRef.TabIndex = 2
        '
        'txt_DateRef_An
        '
        Me.txt_DateRef_An.Autoscaling = True
        Me.txt_DateRef_An.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_DateRef_An.BoxText = "10"
        Me.txt_DateRef_An.BoxWidth = 50
        Me.txt_DateRef_An.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DateRef_An.LabelText = "Pour la facture"
        Me.txt_DateRef_An.LabelUnderLine = False
        Me.txt_DateRef_An.Location = New System.Drawing.Point(265, 59)
        Me.txt_DateRef_An.MaxLength = 10
        Me.txt_DateRef_An.MaxValue = 99
        Me.txt_DateRef_An.MinValue = -99
        Me.txt_DateRef_An.Name = "txt_DateRef_An"
        Me.txt_DateRef_An.Size = New System.Drawing.Size(50, 20)
        Me.txt_DateRef_An.TabIndex = 6
        Me.txt_DateRef_An.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_DateRef_An.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'lbl_DateRef_An
        '
        Me.lbl_DateRef_An.Location = New System.Drawing.Point(321, 59)
        Me.lbl_DateRef_An.Name = "lbl_DateRef_An"
        Me.lbl_DateRef_An.Size = New System.Drawing.Size(80, 16)
        Me.lbl_DateRef_An.TabIndex = 7
        Me.lbl_DateRef_An.Text = "xxx"
        Me.lbl_DateRef_An.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_DateRef_Mois
        '
        Me.lbl_DateRef_Mois.Location = New System.Drawing.Point(321, 34)
        Me.lbl_DateRef_Mois.Name = "lbl_DateRef_Mois"
        Me.lbl_DateRef_Mois.Size = New System.Drawing.Size(80, 16)
        Me.lbl_DateRef_Mois.TabIndex = 4
        Me.lbl_DateRef_Mois.Text = "xxx"
        Me.lbl_DateRef_Mois.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_DateRef_Mois
        '
        Me.txt_DateRef_Mois.Autoscaling = True
        Me.txt_DateRef_Mois.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_DateRef_Mois.BoxText = "10"
        Me.txt_DateRef_Mois.BoxWidth = 50
        Me.txt_DateRef_Mois.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DateRef_Mois.LabelText = "Pour la facture"
        Me.txt_DateRef_Mois.LabelUnderLine = False
        Me.txt_DateRef_Mois.Location = New System.Drawing.Point(265, 33)
        Me.txt_DateRef_Mois.MaxLength = 10
        Me.txt_DateRef_Mois.MaxValue = 99
        Me.txt_DateRef_Mois.MinValue = -99
        Me.txt_DateRef_Mois.Name = "txt_DateRef_Mois"
        Me.txt_DateRef_Mois.Size = New System.Drawing.Size(50, 20)
        Me.txt_DateRef_Mois.TabIndex = 3
        Me.txt_DateRef_Mois.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_DateRef_Mois.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'rad_DateRef_An
        '
        Me.rad_DateRef_An.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rad_DateRef_An.Location = New System.Drawing.Point(151, 56)
        Me.rad_DateRef_An.Name = "rad_DateRef_An"
        Me.rad_DateRef_An.Size = New System.Drawing.Size(121, 24)
        Me.rad_DateRef_An.TabIndex = 5
        Me.rad_DateRef_An.Text = "aujourd'hui moins"
        '
        'rad_DateRef_Mois
        '
        Me.rad_DateRef_Mois.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rad_DateRef_Mois.Location = New System.Drawing.Point(151, 30)
        Me.rad_DateRef_Mois.Name = "rad_DateRef_Mois"
        Me.rad_DateRef_Mois.Size = New System.Drawing.Size(121, 24)
        Me.rad_DateRef_Mois.TabIndex = 2
        Me.rad_DateRef_Mois.Text = "aujourd'hui moins"
        '
        'dat_DateRef_Forcee
        '
        Me.dat_DateRef_Forcee.BoxLeft = 0
        Me.dat_DateRef_Forcee.Creneau = CType(30, Short)
        Me.dat_DateRef_Forcee.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_DateRef_Forcee.LabelText = "xxx"
        Me.dat_DateRef_Forcee.Location = New System.Drawing.Point(265, 85)
        Me.dat_DateRef_Forcee.Name = "dat_DateRef_Forcee"
        Me.dat_DateRef_Forcee.Size = New System.Drawing.Size(120, 20)
        Me.dat_DateRef_Forcee.TabIndex = 9
        Me.dat_DateRef_Forcee.TimeBtnVisible = True
        '
        'rad_DateRef_Aujourdhui
        '
        Me.rad_DateRef_Aujourdhui.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rad_DateRef_Aujourdhui.Location = New System.Drawing.Point(151, 6)
        Me.rad_DateRef_Aujourdhui.Name = "rad_DateRef_Aujourdhui"
        Me.rad_DateRef_Aujourdhui.Size = New System.Drawing.Size(136, 24)
        Me.rad_DateRef_Aujourdhui.TabIndex = 1
        Me.rad_DateRef_Aujourdhui.Text = "aujourd'hui"
        '
        'lbl_DateRef
        '
        Me.lbl_DateRef.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_DateRef.Location = New System.Drawing.Point(7, 10)
        Me.lbl_DateRef.Name = "lbl_DateRef"
        Me.lbl_DateRef.Size = New System.Drawing.Size(214, 19)
        Me.lbl_DateRef.TabIndex = 0
        Me.lbl_DateRef.Text = "La date de référence est :"
        '
        'rad_DateRef_Forcee
        '
        Me.rad_DateRef_Forcee.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rad_DateRef_Forcee.Location = New System.Drawing.Point(151, 83)
        Me.rad_DateRef_Forcee.Name = "rad_DateRef_Forcee"
        Me.rad_DateRef_Forcee.Size = New System.Drawing.Size(108, 24)
        Me.rad_DateRef_Forcee.TabIndex = 8
        Me.rad_DateRef_Forcee.Text = "ce jour :"
        '
        'btn_Appliquer
        '
        Me.btn_Appliquer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Appliquer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Appliquer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Appliquer.Location = New System.Drawing.Point(1054, 7)
        Me.btn_Appliquer.Name = "btn_Appliquer"
        Me.btn_Appliquer.Size = New System.Drawing.Size(115, 23)
        Me.btn_Appliquer.TabIndex = 3
        Me.btn_Appliquer.Text = "Fermer et Appliquer"
        '
        'pan_bas
        '
        Me.pan_bas.Controls.Add(Me.btn_Fermer)
        Me.pan_bas.Controls.Add(Me.btn_Appliquer)
        Me.pan_bas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pan_bas.Location = New System.Drawing.Point(0, 664)
        Me.pan_bas.Name = "pan_bas"
        Me.pan_bas.Size = New System.Drawing.Size(1184, 38)
        Me.pan_bas.TabIndex = 4
        '
        'frmCubeMesures
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 702)
        Me.Controls.Add(Me.ongr_Mesures)
        Me.Controls.Add(Me.pan_bas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCubeMesures"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCubeMesures"
        Me.ongr_Mesures.ResumeLayout(False)
        Me.ong_Mesures.ResumeLayout(False)
        Me.pan_Milieu.ResumeLayout(False)
        Me.pan_droit.ResumeLayout(False)
        Me.pan_Select.ResumeLayout(False)
        Me.pan_Select.PerformLayout()
        Me.pan_fleches_bleues.ResumeLayout(False)
        Me.ts_Select.ResumeLayout(False)
        Me.ts_Select.PerformLayout()
        Me.pan_Score.ResumeLayout(False)
        Me.pan_Score.PerformLayout()
        Me.ts_Score.ResumeLayout(False)
        Me.ts_Score.PerformLayout()
        Me.pan_Defaut.ResumeLayout(False)
        Me.pan_Defaut.PerformLayout()
        Me.ts_Defaut.ResumeLayout(False)
        Me.ts_Defaut.PerformLayout()
        Me.ong_Options.ResumeLayout(False)
        Me.grp_RefDates.ResumeLayout(False)
        Me.grp_RefDates.PerformLayout()
        Me.pnl_DateRef.ResumeLayout(False)
        Me.pan_bas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents ongr_Mesures As System.Windows.Forms.TabControl
    Friend WithEvents ong_Options As System.Windows.Forms.TabPage
    Friend WithEvents iml_Treeview As System.Windows.Forms.ImageList
    Friend WithEvents btn_Appliquer As System.Windows.Forms.Button
    Friend WithEvents ong_Mesures As System.Windows.Forms.TabPage
    Friend WithEvents pan_Score As System.Windows.Forms.Panel
    Friend WithEvents ts_Score As System.Windows.Forms.ToolStrip
    Friend WithEvents lbl_ts_Titre_Score As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbo_MesureScore As CalreVo.Controls.VSComboBox
    Friend WithEvents pan_Select As System.Windows.Forms.Panel
    Friend WithEvents ts_Select As System.Windows.Forms.ToolStrip
    Friend WithEvents lbl_ts_Titre_Select As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Premier As System.Windows.Forms.Button
    Friend WithEvents btn_Monter As System.Windows.Forms.Button
    Friend WithEvents btn_Descendre As System.Windows.Forms.Button
    Friend WithEvents btn_Dernier As System.Windows.Forms.Button
    Friend WithEvents pan_Defaut As System.Windows.Forms.Panel
    Friend WithEvents cbo_MesureDefaut As CalreVo.Controls.VSComboBox
    Friend WithEvents ts_Defaut As System.Windows.Forms.ToolStrip
    Friend WithEvents lbl_ts_Titre_Defaut As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_ToutRetirer As System.Windows.Forms.Button
    Friend WithEvents btn_Retirer As System.Windows.Forms.Button
    Friend WithEvents lvw_MesureSelect As System.Windows.Forms.ListView
    Friend WithEvents lbl_ts_Aide_Defaut As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lbl_ts_Aide_Score As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lbl_ts_Aide_Select As System.Windows.Forms.ToolStripLabel
    Friend WithEvents grp_RefDates As System.Windows.Forms.GroupBox
    Friend WithEvents pnl_DateRef As System.Windows.Forms.Panel
    Friend WithEvents dat_DateRef_Forcee As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents rad_DateRef_Aujourdhui As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_DateRef As System.Windows.Forms.Label
    Friend WithEvents rad_DateRef_Forcee As System.Windows.Forms.RadioButton
    Friend WithEvents rad_DateRef_An As System.Windows.Forms.RadioButton
    Friend WithEvents rad_DateRef_Mois As System.Windows.Forms.RadioButton
    Friend WithEvents txt_DateRef_An As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_DateRef_An As System.Windows.Forms.Label
    Friend WithEvents lbl_DateRef_Mois As System.Windows.Forms.Label
    Friend WithEvents txt_DateRef_Mois As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_AideDateRef As System.Windows.Forms.Label
    Friend WithEvents pan_droit As System.Windows.Forms.Panel
    Friend WithEvents pan_gauche As System.Windows.Forms.Panel
    Friend WithEvents pan_Milieu As System.Windows.Forms.Panel
    Friend WithEvents pan_fleches_bleues As System.Windows.Forms.Panel
    Friend WithEvents pan_bas As System.Windows.Forms.Panel
End Class
