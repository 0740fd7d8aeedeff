<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeConfig))
        Me.ongr_ConfigCube = New System.Windows.Forms.TabControl()
        Me.ong_Options = New System.Windows.Forms.TabPage()
        Me.grp_OptionsTop50 = New System.Windows.Forms.GroupBox()
        Me.chk_DecomposerAutres_1 = New System.Windows.Forms.CheckBox()
        Me.chk_DecomposerAutres_0 = New System.Windows.Forms.CheckBox()
        Me.chk_LimiterLignes_2 = New System.Windows.Forms.CheckBox()
        Me.lbl_Limite_NbLignes_2 = New System.Windows.Forms.Label()
        Me.txt_Limite_NbLignes_2 = New CalreVo.Controls.VSTextBox()
        Me.chk_LimiterLignes_1 = New System.Windows.Forms.CheckBox()
        Me.lbl_Limite_NbLignes_1 = New System.Windows.Forms.Label()
        Me.txt_Limite_NbLignes_1 = New CalreVo.Controls.VSTextBox()
        Me.chk_LimiterLignes_0 = New System.Windows.Forms.CheckBox()
        Me.lbl_Limite_NbLignes_0 = New System.Windows.Forms.Label()
        Me.txt_Limite_NbLignes_0 = New CalreVo.Controls.VSTextBox()
        Me.grp_OptionsConst = New System.Windows.Forms.GroupBox()
        Me.chk_Classement = New System.Windows.Forms.CheckBox()
        Me.chk_Graphique_IgnorerAutres = New System.Windows.Forms.CheckBox()
        Me.grp_OptionsGen = New System.Windows.Forms.GroupBox()
        Me.chk_CacherDevises = New System.Windows.Forms.CheckBox()
        Me.lbl_LargeurColonnes = New System.Windows.Forms.Label()
        Me.txt_LargeurColonnes = New CalreVo.Controls.VSTextBox()
        Me.trk_LargeurColonnes = New System.Windows.Forms.TrackBar()
        Me.cbo_ColumnAxisFontSize = New CalreVo.Controls.VSComboBox()
        Me.cbo_CellFontSize = New CalreVo.Controls.VSComboBox()
        Me.cbo_TitleFontSize = New CalreVo.Controls.VSComboBox()
        Me.chk_FontSize = New System.Windows.Forms.CheckBox()
        Me.chk_LargeurColonnes = New System.Windows.Forms.CheckBox()
        Me.chk_ColorisationBarres = New System.Windows.Forms.CheckBox()
        Me.chk_CacherUnites = New System.Windows.Forms.CheckBox()
        Me.grp_AxeTemporel = New System.Windows.Forms.GroupBox()
        Me.lbl_exercice_2 = New System.Windows.Forms.Label()
        Me.upd_Exercice_Mois = New System.Windows.Forms.NumericUpDown()
        Me.lbl_exercice_1 = New System.Windows.Forms.Label()
        Me.lbl_NumJours = New System.Windows.Forms.Label()
        Me.cbo_NumJours = New CalreVo.Controls.VSComboBox()
        Me.lbl_AxeTemporel = New System.Windows.Forms.Label()
        Me.cbo_AxeTemporel = New CalreVo.Controls.VSComboBox()
        Me.ong_Score = New System.Windows.Forms.TabPage()
        Me.grp_ScoreLegendes = New System.Windows.Forms.GroupBox()
        Me.txt_Score4 = New CalreVo.Controls.VSTextBox()
        Me.txt_Score3 = New CalreVo.Controls.VSTextBox()
        Me.txt_Score5 = New CalreVo.Controls.VSTextBox()
        Me.txt_Score2 = New CalreVo.Controls.VSTextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Lbl_PeriodeReference = New System.Windows.Forms.Label()
        Me.lbl_Score1 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lbl_Score3 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_Score2 = New System.Windows.Forms.Label()
        Me.lbl_Score4 = New System.Windows.Forms.Label()
        Me.lbl_Score5 = New System.Windows.Forms.Label()
        Me.pic_Score0 = New System.Windows.Forms.PictureBox()
        Me.pic_Score5 = New System.Windows.Forms.PictureBox()
        Me.pic_Score4 = New System.Windows.Forms.PictureBox()
        Me.pic_Score3 = New System.Windows.Forms.PictureBox()
        Me.pic_Score2 = New System.Windows.Forms.PictureBox()
        Me.pic_Score1 = New System.Windows.Forms.PictureBox()
        Me.VsLine1 = New CalreVo.Controls.VSLine()
        Me.VsLine2 = New CalreVo.Controls.VSLine()
        Me.VsLine3 = New CalreVo.Controls.VSLine()
        Me.VsLine4 = New CalreVo.Controls.VSLine()
        Me.VsLine5 = New CalreVo.Controls.VSLine()
        Me.grp_ScoreConfig = New System.Windows.Forms.GroupBox()
        Me.lbl_ScoreConfig = New System.Windows.Forms.Label()
        Me.rad_Score_CompPeriode = New System.Windows.Forms.RadioButton()
        Me.rad_Score_CompAnnee = New System.Windows.Forms.RadioButton()
        Me.ong_Externe = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.grp_Externe_Emplacement = New System.Windows.Forms.GroupBox()
        Me.txt_Externe_Defaut = New CalreVo.Controls.VSTextBox()
        Me.txt_Externe_Fichier = New CalreVo.Controls.VSTextBox()
        Me.btn_Externe_Ouvrir_Dossier_Sources = New System.Windows.Forms.Button()
        Me.rad_Externe_Defaut = New System.Windows.Forms.RadioButton()
        Me.rad_Externe_Fichier = New System.Windows.Forms.RadioButton()
        Me.btn_Externe_Ouvrir_Fichier_Source = New System.Windows.Forms.Button()
        Me.lbl_Externe_Dernier_import = New System.Windows.Forms.Label()
        Me.btn_Externe_Importer = New System.Windows.Forms.Button()
        Me.btn_Externe_Journal_Import = New System.Windows.Forms.Button()
        Me.btn_Externe_Journal_Verif = New System.Windows.Forms.Button()
        Me.btn_Externe_Verifier = New System.Windows.Forms.Button()
        Me.lbl_Externe = New System.Windows.Forms.Label()
        Me.lbl_Externe_Sans_Licence = New System.Windows.Forms.Label()
        Me.btn_Fermer = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btn_Appliquer = New System.Windows.Forms.Button()
        Me.ongr_ConfigCube.SuspendLayout()
        Me.ong_Options.SuspendLayout()
        Me.grp_OptionsTop50.SuspendLayout()
        Me.grp_OptionsConst.SuspendLayout()
        Me.grp_OptionsGen.SuspendLayout()
        CType(Me.trk_LargeurColonnes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_AxeTemporel.SuspendLayout()
        CType(Me.upd_Exercice_Mois, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ong_Score.SuspendLayout()
        Me.grp_ScoreLegendes.SuspendLayout()
        CType(Me.pic_Score0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Score5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Score4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Score3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Score2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Score1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_ScoreConfig.SuspendLayout()
        Me.ong_Externe.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_Externe_Emplacement.SuspendLayout()
        Me.SuspendLayout()
        '
        'ongr_ConfigCube
        '
        Me.ongr_ConfigCube.Controls.Add(Me.ong_Options)
        Me.ongr_ConfigCube.Controls.Add(Me.ong_Score)
        Me.ongr_ConfigCube.Controls.Add(Me.ong_Externe)
        Me.ongr_ConfigCube.Location = New System.Drawing.Point(8, 8)
        Me.ongr_ConfigCube.Name = "ongr_ConfigCube"
        Me.ongr_ConfigCube.SelectedIndex = 0
        Me.ongr_ConfigCube.Size = New System.Drawing.Size(731, 533)
        Me.ongr_ConfigCube.TabIndex = 0
        '
        'ong_Options
        '
        Me.ong_Options.Controls.Add(Me.grp_OptionsTop50)
        Me.ong_Options.Controls.Add(Me.grp_OptionsConst)
        Me.ong_Options.Controls.Add(Me.grp_OptionsGen)
        Me.ong_Options.Controls.Add(Me.grp_AxeTemporel)
        Me.ong_Options.Location = New System.Drawing.Point(4, 22)
        Me.ong_Options.Name = "ong_Options"
        Me.ong_Options.Size = New System.Drawing.Size(723, 507)
        Me.ong_Options.TabIndex = 2
        Me.ong_Options.Text = "Options"
        Me.ong_Options.UseVisualStyleBackColor = True
        '
        'grp_OptionsTop50
        '
        Me.grp_OptionsTop50.Controls.Add(Me.chk_DecomposerAutres_1)
        Me.grp_OptionsTop50.Controls.Add(Me.chk_DecomposerAutres_0)
        Me.grp_OptionsTop50.Controls.Add(Me.chk_LimiterLignes_2)
        Me.grp_OptionsTop50.Controls.Add(Me.lbl_Limite_NbLignes_2)
        Me.grp_OptionsTop50.Controls.Add(Me.txt_Limite_NbLignes_2)
        Me.grp_OptionsTop50.Controls.Add(Me.chk_LimiterLignes_1)
        Me.grp_OptionsTop50.Controls.Add(Me.lbl_Limite_NbLignes_1)
        Me.grp_OptionsTop50.Controls.Add(Me.txt_Limite_NbLignes_1)
        Me.grp_OptionsTop50.Controls.Add(Me.chk_LimiterLignes_0)
        Me.grp_OptionsTop50.Controls.Add(Me.lbl_Limite_NbLignes_0)
        Me.grp_OptionsTop50.Controls.Add(Me.txt_Limite_NbLignes_0)
        Me.grp_OptionsTop50.Location = New System.Drawing.Point(23, 155)
        Me.grp_OptionsTop50.Name = "grp_OptionsTop50"
        Me.grp_OptionsTop50.Size = New System.Drawing.Size(654, 155)
        Me.grp_OptionsTop50.TabIndex = 1
        Me.grp_OptionsTop50.TabStop = False
        Me.grp_OptionsTop50.Text = "xxxLimiter le nombre de lignes"
        '
        'chk_DecomposerAutres_1
        '
        Me.chk_DecomposerAutres_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_DecomposerAutres_1.Location = New System.Drawing.Point(51, 94)
        Me.chk_DecomposerAutres_1.Name = "chk_DecomposerAutres_1"
        Me.chk_DecomposerAutres_1.Size = New System.Drawing.Size(256, 24)
        Me.chk_DecomposerAutres_1.TabIndex = 7
        Me.chk_DecomposerAutres_1.Text = "xxxLimiter le nombre de lignes à :"
        Me.chk_DecomposerAutres_1.Visible = False
        '
        'chk_DecomposerAutres_0
        '
        Me.chk_DecomposerAutres_0.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_DecomposerAutres_0.Location = New System.Drawing.Point(51, 46)
        Me.chk_DecomposerAutres_0.Name = "chk_DecomposerAutres_0"
        Me.chk_DecomposerAutres_0.Size = New System.Drawing.Size(256, 24)
        Me.chk_DecomposerAutres_0.TabIndex = 3
        Me.chk_DecomposerAutres_0.Text = "xxxLimiter le nombre de lignes à :"
        Me.chk_DecomposerAutres_0.Visible = False
        '
        'chk_LimiterLignes_2
        '
        Me.chk_LimiterLignes_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_LimiterLignes_2.Location = New System.Drawing.Point(17, 118)
        Me.chk_LimiterLignes_2.Name = "chk_LimiterLignes_2"
        Me.chk_LimiterLignes_2.Size = New System.Drawing.Size(290, 24)
        Me.chk_LimiterLignes_2.TabIndex = 8
        Me.chk_LimiterLignes_2.Text = "xxxLimiter le nombre de lignes à :"
        '
        'lbl_Limite_NbLignes_2
        '
        Me.lbl_Limite_NbLignes_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Limite_NbLignes_2.Location = New System.Drawing.Point(369, 118)
        Me.lbl_Limite_NbLignes_2.Name = "lbl_Limite_NbLignes_2"
        Me.lbl_Limite_NbLignes_2.Size = New System.Drawing.Size(100, 16)
        Me.lbl_Limite_NbLignes_2.TabIndex = 10
        Me.lbl_Limite_NbLignes_2.Text = "xxxlignes maximum"
        Me.lbl_Limite_NbLignes_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Limite_NbLignes_2
        '
        Me.txt_Limite_NbLignes_2.Autoscaling = True
        Me.txt_Limite_NbLignes_2.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Limite_NbLignes_2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Limite_NbLignes_2.BoxText = "10"
        Me.txt_Limite_NbLignes_2.BoxWidth = 50
        Me.txt_Limite_NbLignes_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Limite_NbLignes_2.LabelText = "Pour la facture"
        Me.txt_Limite_NbLignes_2.LabelUnderLine = False
        Me.txt_Limite_NbLignes_2.Location = New System.Drawing.Point(313, 118)
        Me.txt_Limite_NbLignes_2.MaxLength = 10
        Me.txt_Limite_NbLignes_2.MaxValue = CType(1000, Long)
        Me.txt_Limite_NbLignes_2.MinValue = CType(1, Long)
        Me.txt_Limite_NbLignes_2.Name = "txt_Limite_NbLignes_2"
        Me.txt_Limite_NbLignes_2.Size = New System.Drawing.Size(50, 20)
        Me.txt_Limite_NbLignes_2.TabIndex = 9
        Me.txt_Limite_NbLignes_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Limite_NbLignes_2.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
        '
        'chk_LimiterLignes_1
        '
        Me.chk_LimiterLignes_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_LimiterLignes_1.Location = New System.Drawing.Point(17, 70)
        Me.chk_LimiterLignes_1.Name = "chk_LimiterLignes_1"
        Me.chk_LimiterLignes_1.Size = New System.Drawing.Size(290, 24)
        Me.chk_LimiterLignes_1.TabIndex = 4
        Me.chk_LimiterLignes_1.Text = "xxxLimiter le nombre de lignes à :"
        '
        'lbl_Limite_NbLignes_1
        '
        Me.lbl_Limite_NbLignes_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Limite_NbLignes_1.Location = New System.Drawing.Point(366, 71)
        Me.lbl_Limite_NbLignes_1.Name = "lbl_Limite_NbLignes_1"
        Me.lbl_Limite_NbLignes_1.Size = New System.Drawing.Size(100, 16)
        Me.lbl_Limite_NbLignes_1.TabIndex = 6
        Me.lbl_Limite_NbLignes_1.Text = "xxxlignes maximum"
        Me.lbl_Limite_NbLignes_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Limite_NbLignes_1
        '
        Me.txt_Limite_NbLignes_1.Autoscaling = True
        Me.txt_Limite_NbLignes_1.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Limite_NbLignes_1.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Limite_NbLignes_1.BoxText = "10"
        Me.txt_Limite_NbLignes_1.BoxWidth = 50
        Me.txt_Limite_NbLignes_1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Limite_NbLignes_1.LabelText = "Pour la facture"
        Me.txt_Limite_NbLignes_1.LabelUnderLine = False
        Me.txt_Limite_NbLignes_1.Location = New System.Drawing.Point(313, 70)
        Me.txt_Limite_NbLignes_1.MaxLength = 10
        Me.txt_Limite_NbLignes_1.MaxValue = CType(1000, Long)
        Me.txt_Limite_NbLignes_1.MinValue = CType(1, Long)
        Me.txt_Limite_NbLignes_1.Name = "txt_Limite_NbLignes_1"
        Me.txt_Limite_NbLignes_1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Limite_NbLignes_1.TabIndex = 5
        Me.txt_Limite_NbLignes_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Limite_NbLignes_1.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
        '
        'chk_LimiterLignes_0
        '
        Me.chk_LimiterLignes_0.Location = New System.Drawing.Point(17, 22)
        Me.chk_LimiterLignes_0.Name = "chk_LimiterLignes_0"
        Me.chk_LimiterLignes_0.Size = New System.Drawing.Size(290, 24)
        Me.chk_LimiterLignes_0.TabIndex = 0
        Me.chk_LimiterLignes_0.Text = "xxxLimiter le nombre de lignes à :"
        '
        'lbl_Limite_NbLignes_0
        '
        Me.lbl_Limite_NbLignes_0.Location = New System.Drawing.Point(366, 23)
        Me.lbl_Limite_NbLignes_0.Name = "lbl_Limite_NbLignes_0"
        Me.lbl_Limite_NbLignes_0.Size = New System.Drawing.Size(100, 16)
        Me.lbl_Limite_NbLignes_0.TabIndex = 2
        Me.lbl_Limite_NbLignes_0.Text = "xxxlignes maximum"
        Me.lbl_Limite_NbLignes_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Limite_NbLignes_0
        '
        Me.txt_Limite_NbLignes_0.Autoscaling = True
        Me.txt_Limite_NbLignes_0.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Limite_NbLignes_0.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Limite_NbLignes_0.BoxText = "10"
        Me.txt_Limite_NbLignes_0.BoxWidth = 50
        Me.txt_Limite_NbLignes_0.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Limite_NbLignes_0.LabelText = "Pour la facture"
        Me.txt_Limite_NbLignes_0.LabelUnderLine = False
        Me.txt_Limite_NbLignes_0.Location = New System.Drawing.Point(313, 22)
        Me.txt_Limite_NbLignes_0.MaxLength = 10
        Me.txt_Limite_NbLignes_0.MaxValue = CType(1000, Long)
        Me.txt_Limite_NbLignes_0.MinValue = CType(1, Long)
        Me.txt_Limite_NbLignes_0.Name = "txt_Limite_NbLignes_0"
        Me.txt_Limite_NbLignes_0.Size = New System.Drawing.Size(50, 20)
        Me.txt_Limite_NbLignes_0.TabIndex = 1
        Me.txt_Limite_NbLignes_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Limite_NbLignes_0.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYesHide
        '
        'grp_OptionsConst
        '
        Me.grp_OptionsConst.Controls.Add(Me.chk_Classement)
        Me.grp_OptionsConst.Controls.Add(Me.chk_Graphique_IgnorerAutres)
        Me.grp_OptionsConst.Location = New System.Drawing.Point(22, 316)
        Me.grp_OptionsConst.Name = "grp_OptionsConst"
        Me.grp_OptionsConst.Size = New System.Drawing.Size(655, 70)
        Me.grp_OptionsConst.TabIndex = 2
        Me.grp_OptionsConst.TabStop = False
        Me.grp_OptionsConst.Text = "xxx"
        '
        'chk_Classement
        '
        Me.chk_Classement.Location = New System.Drawing.Point(18, 19)
        Me.chk_Classement.Name = "chk_Classement"
        Me.chk_Classement.Size = New System.Drawing.Size(192, 24)
        Me.chk_Classement.TabIndex = 3
        Me.chk_Classement.Text = "xxxColonne 'Classement'"
        '
        'chk_Graphique_IgnorerAutres
        '
        Me.chk_Graphique_IgnorerAutres.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_Graphique_IgnorerAutres.Location = New System.Drawing.Point(18, 42)
        Me.chk_Graphique_IgnorerAutres.Name = "chk_Graphique_IgnorerAutres"
        Me.chk_Graphique_IgnorerAutres.Size = New System.Drawing.Size(274, 24)
        Me.chk_Graphique_IgnorerAutres.TabIndex = 4
        Me.chk_Graphique_IgnorerAutres.Text = "xxxIgnorer Autres"
        '
        'grp_OptionsGen
        '
        Me.grp_OptionsGen.Controls.Add(Me.chk_CacherDevises)
        Me.grp_OptionsGen.Controls.Add(Me.lbl_LargeurColonnes)
        Me.grp_OptionsGen.Controls.Add(Me.txt_LargeurColonnes)
        Me.grp_OptionsGen.Controls.Add(Me.trk_LargeurColonnes)
        Me.grp_OptionsGen.Controls.Add(Me.cbo_ColumnAxisFontSize)
        Me.grp_OptionsGen.Controls.Add(Me.cbo_CellFontSize)
        Me.grp_OptionsGen.Controls.Add(Me.cbo_TitleFontSize)
        Me.grp_OptionsGen.Controls.Add(Me.chk_FontSize)
        Me.grp_OptionsGen.Controls.Add(Me.chk_LargeurColonnes)
        Me.grp_OptionsGen.Controls.Add(Me.chk_ColorisationBarres)
        Me.grp_OptionsGen.Controls.Add(Me.chk_CacherUnites)
        Me.grp_OptionsGen.Location = New System.Drawing.Point(21, 13)
        Me.grp_OptionsGen.Name = "grp_OptionsGen"
        Me.grp_OptionsGen.Size = New System.Drawing.Size(656, 136)
        Me.grp_OptionsGen.TabIndex = 0
        Me.grp_OptionsGen.TabStop = False
        Me.grp_OptionsGen.Text = "xxx"
        '
        'chk_CacherDevises
        '
        Me.chk_CacherDevises.Location = New System.Drawing.Point(19, 86)
        Me.chk_CacherDevises.Name = "chk_CacherDevises"
        Me.chk_CacherDevises.Size = New System.Drawing.Size(274, 24)
        Me.chk_CacherDevises.TabIndex = 8
        Me.chk_CacherDevises.Text = "xxx Masquer les devises"
        '
        'lbl_LargeurColonnes
        '
        Me.lbl_LargeurColonnes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lbl_LargeurColonnes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_LargeurColonnes.Location = New System.Drawing.Point(432, 40)
        Me.lbl_LargeurColonnes.Name = "lbl_LargeurColonnes"
        Me.lbl_LargeurColonnes.Size = New System.Drawing.Size(53, 16)
        Me.lbl_LargeurColonnes.TabIndex = 3
        Me.lbl_LargeurColonnes.Text = "pixels"
        Me.lbl_LargeurColonnes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_LargeurColonnes
        '
        Me.txt_LargeurColonnes.Autoscaling = True
        Me.txt_LargeurColonnes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_LargeurColonnes.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_LargeurColonnes.BoxRoBackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_LargeurColonnes.BoxRoForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_LargeurColonnes.BoxText = "10"
        Me.txt_LargeurColonnes.BoxWidth = 50
        Me.txt_LargeurColonnes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txt_LargeurColonnes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_LargeurColonnes.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_LargeurColonnes.LabelText = "Pour la facture"
        Me.txt_LargeurColonnes.LabelUnderLine = False
        Me.txt_LargeurColonnes.Location = New System.Drawing.Point(390, 42)
        Me.txt_LargeurColonnes.MaxLength = 10
        Me.txt_LargeurColonnes.MaxValue = CType(300, Long)
        Me.txt_LargeurColonnes.MinValue = CType(30, Long)
        Me.txt_LargeurColonnes.Name = "txt_LargeurColonnes"
        Me.txt_LargeurColonnes.ReadOnly = True
        Me.txt_LargeurColonnes.Size = New System.Drawing.Size(39, 13)
        Me.txt_LargeurColonnes.TabIndex = 2
        Me.txt_LargeurColonnes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'trk_LargeurColonnes
        '
        Me.trk_LargeurColonnes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.trk_LargeurColonnes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.trk_LargeurColonnes.LargeChange = 10
        Me.trk_LargeurColonnes.Location = New System.Drawing.Point(315, 10)
        Me.trk_LargeurColonnes.Maximum = 150
        Me.trk_LargeurColonnes.Minimum = 50
        Me.trk_LargeurColonnes.Name = "trk_LargeurColonnes"
        Me.trk_LargeurColonnes.Size = New System.Drawing.Size(230, 45)
        Me.trk_LargeurColonnes.SmallChange = 10
        Me.trk_LargeurColonnes.TabIndex = 1
        Me.trk_LargeurColonnes.TickFrequency = 10
        Me.trk_LargeurColonnes.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.trk_LargeurColonnes.Value = 50
        '
        'cbo_ColumnAxisFontSize
        '
        Me.cbo_ColumnAxisFontSize.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_ColumnAxisFontSize.BoxWidth = 50
        Me.cbo_ColumnAxisFontSize.DropDownHeight = 106
        Me.cbo_ColumnAxisFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_ColumnAxisFontSize.DropDownWidth = 50
        Me.cbo_ColumnAxisFontSize.ImageList = Nothing
        Me.cbo_ColumnAxisFontSize.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_ColumnAxisFontSize.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_ColumnAxisFontSize.LabelText = "xxx"
        Me.cbo_ColumnAxisFontSize.LabelUnderLine = False
        Me.cbo_ColumnAxisFontSize.Location = New System.Drawing.Point(182, 61)
        Me.cbo_ColumnAxisFontSize.Name = "cbo_ColumnAxisFontSize"
        Me.cbo_ColumnAxisFontSize.SelectedKey = Nothing
        Me.cbo_ColumnAxisFontSize.Size = New System.Drawing.Size(183, 24)
        Me.cbo_ColumnAxisFontSize.TabIndex = 5
        '
        'cbo_CellFontSize
        '
        Me.cbo_CellFontSize.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_CellFontSize.BoxWidth = 50
        Me.cbo_CellFontSize.DropDownHeight = 106
        Me.cbo_CellFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_CellFontSize.DropDownWidth = 50
        Me.cbo_CellFontSize.ImageList = Nothing
        Me.cbo_CellFontSize.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_CellFontSize.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_CellFontSize.LabelText = "xxx"
        Me.cbo_CellFontSize.LabelUnderLine = False
        Me.cbo_CellFontSize.Location = New System.Drawing.Point(371, 61)
        Me.cbo_CellFontSize.Name = "cbo_CellFontSize"
        Me.cbo_CellFontSize.SelectedKey = Nothing
        Me.cbo_CellFontSize.Size = New System.Drawing.Size(127, 24)
        Me.cbo_CellFontSize.TabIndex = 6
        '
        'cbo_TitleFontSize
        '
        Me.cbo_TitleFontSize.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_TitleFontSize.BoxWidth = 50
        Me.cbo_TitleFontSize.DropDownHeight = 106
        Me.cbo_TitleFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_TitleFontSize.DropDownWidth = 50
        Me.cbo_TitleFontSize.ImageList = Nothing
        Me.cbo_TitleFontSize.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_TitleFontSize.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_TitleFontSize.LabelText = "xxx"
        Me.cbo_TitleFontSize.LabelUnderLine = False
        Me.cbo_TitleFontSize.Location = New System.Drawing.Point(508, 61)
        Me.cbo_TitleFontSize.Name = "cbo_TitleFontSize"
        Me.cbo_TitleFontSize.SelectedKey = Nothing
        Me.cbo_TitleFontSize.Size = New System.Drawing.Size(142, 24)
        Me.cbo_TitleFontSize.TabIndex = 7
        '
        'chk_FontSize
        '
        Me.chk_FontSize.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_FontSize.Location = New System.Drawing.Point(19, 62)
        Me.chk_FontSize.Name = "chk_FontSize"
        Me.chk_FontSize.Size = New System.Drawing.Size(178, 24)
        Me.chk_FontSize.TabIndex = 4
        Me.chk_FontSize.Text = "Taille police titres"
        '
        'chk_LargeurColonnes
        '
        Me.chk_LargeurColonnes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_LargeurColonnes.Location = New System.Drawing.Point(19, 19)
        Me.chk_LargeurColonnes.Name = "chk_LargeurColonnes"
        Me.chk_LargeurColonnes.Size = New System.Drawing.Size(241, 24)
        Me.chk_LargeurColonnes.TabIndex = 0
        Me.chk_LargeurColonnes.Text = "Largeur des colonnes"
        '
        'chk_ColorisationBarres
        '
        Me.chk_ColorisationBarres.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chk_ColorisationBarres.Location = New System.Drawing.Point(19, 109)
        Me.chk_ColorisationBarres.Name = "chk_ColorisationBarres"
        Me.chk_ColorisationBarres.Size = New System.Drawing.Size(599, 24)
        Me.chk_ColorisationBarres.TabIndex = 10
        Me.chk_ColorisationBarres.Text = "Colorisation barres"
        '
        'chk_CacherUnites
        '
        Me.chk_CacherUnites.Location = New System.Drawing.Point(315, 86)
        Me.chk_CacherUnites.Name = "chk_CacherUnites"
        Me.chk_CacherUnites.Size = New System.Drawing.Size(335, 24)
        Me.chk_CacherUnites.TabIndex = 9
        Me.chk_CacherUnites.Text = "xxx Masquer les unités"
        '
        'grp_AxeTemporel
        '
        Me.grp_AxeTemporel.Controls.Add(Me.lbl_exercice_2)
        Me.grp_AxeTemporel.Controls.Add(Me.upd_Exercice_Mois)
        Me.grp_AxeTemporel.Controls.Add(Me.lbl_exercice_1)
        Me.grp_AxeTemporel.Controls.Add(Me.lbl_NumJours)
        Me.grp_AxeTemporel.Controls.Add(Me.cbo_NumJours)
        Me.grp_AxeTemporel.Controls.Add(Me.lbl_AxeTemporel)
        Me.grp_AxeTemporel.Controls.Add(Me.cbo_AxeTemporel)
        Me.grp_AxeTemporel.Location = New System.Drawing.Point(21, 392)
        Me.grp_AxeTemporel.Name = "grp_AxeTemporel"
        Me.grp_AxeTemporel.Size = New System.Drawing.Size(656, 109)
        Me.grp_AxeTemporel.TabIndex = 3
        Me.grp_AxeTemporel.TabStop = False
        Me.grp_AxeTemporel.Text = "xxx"
        '
        'lbl_exercice_2
        '
        Me.lbl_exercice_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_exercice_2.Location = New System.Drawing.Point(250, 81)
        Me.lbl_exercice_2.Name = "lbl_exercice_2"
        Me.lbl_exercice_2.Size = New System.Drawing.Size(387, 19)
        Me.lbl_exercice_2.TabIndex = 6
        Me.lbl_exercice_2.Text = "xxx"
        '
        'upd_Exercice_Mois
        '
        Me.upd_Exercice_Mois.Location = New System.Drawing.Point(194, 80)
        Me.upd_Exercice_Mois.Maximum = New Decimal(New Integer() {11, 0, 0, 0})
        Me.upd_Exercice_Mois.Minimum = New Decimal(New Integer() {11, 0, 0, -2147483648})
        Me.upd_Exercice_Mois.Name = "upd_Exercice_Mois"
        Me.upd_Exercice_Mois.Size = New System.Drawing.Size(50, 20)
        Me.upd_Exercice_Mois.TabIndex = 5
        Me.upd_Exercice_Mois.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_exercice_1
        '
        Me.lbl_exercice_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_exercice_1.Location = New System.Drawing.Point(18, 81)
        Me.lbl_exercice_1.Name = "lbl_exercice_1"
        Me.lbl_exercice_1.Size = New System.Drawing.Size(170, 19)
        Me.lbl_exercice_1.TabIndex = 4
        Me.lbl_exercice_1.Text = "xxx"
        '
        'lbl_NumJours
        '
        Me.lbl_NumJours.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_NumJours.Location = New System.Drawing.Point(18, 52)
        Me.lbl_NumJours.Name = "lbl_NumJours"
        Me.lbl_NumJours.Size = New System.Drawing.Size(170, 19)
        Me.lbl_NumJours.TabIndex = 2
        Me.lbl_NumJours.Text = "xxx"
        '
        'cbo_NumJours
        '
        Me.cbo_NumJours.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_NumJours.BoxWidth = 200
        Me.cbo_NumJours.DropDownHeight = 106
        Me.cbo_NumJours.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_NumJours.DropDownWidth = 200
        Me.cbo_NumJours.ImageList = Nothing
        Me.cbo_NumJours.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_NumJours.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_NumJours.LabelUnderLine = False
        Me.cbo_NumJours.Location = New System.Drawing.Point(53, 49)
        Me.cbo_NumJours.Name = "cbo_NumJours"
        Me.cbo_NumJours.SelectedKey = Nothing
        Me.cbo_NumJours.Size = New System.Drawing.Size(341, 24)
        Me.cbo_NumJours.TabIndex = 3
        '
        'lbl_AxeTemporel
        '
        Me.lbl_AxeTemporel.Location = New System.Drawing.Point(17, 22)
        Me.lbl_AxeTemporel.Name = "lbl_AxeTemporel"
        Me.lbl_AxeTemporel.Size = New System.Drawing.Size(170, 19)
        Me.lbl_AxeTemporel.TabIndex = 0
        Me.lbl_AxeTemporel.Text = "xxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cbo_AxeTemporel
        '
        Me.cbo_AxeTemporel.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cbo_AxeTemporel.BoxWidth = 200
        Me.cbo_AxeTemporel.DropDownHeight = 106
        Me.cbo_AxeTemporel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_AxeTemporel.DropDownWidth = 200
        Me.cbo_AxeTemporel.ImageList = Nothing
        Me.cbo_AxeTemporel.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_AxeTemporel.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_AxeTemporel.LabelUnderLine = False
        Me.cbo_AxeTemporel.Location = New System.Drawing.Point(53, 19)
        Me.cbo_AxeTemporel.Name = "cbo_AxeTemporel"
        Me.cbo_AxeTemporel.SelectedKey = Nothing
        Me.cbo_AxeTemporel.Size = New System.Drawing.Size(341, 24)
        Me.cbo_AxeTemporel.TabIndex = 1
        '
        'ong_Score
        '
        Me.ong_Score.Controls.Add(Me.grp_ScoreLegendes)
        Me.ong_Score.Controls.Add(Me.grp_ScoreConfig)
        Me.ong_Score.Location = New System.Drawing.Point(4, 22)
        Me.ong_Score.Name = "ong_Score"
        Me.ong_Score.Size = New System.Drawing.Size(723, 507)
        Me.ong_Score.TabIndex = 3
        Me.ong_Score.Text = "Indicateurs de tendance"
        Me.ong_Score.UseVisualStyleBackColor = True
        '
        'grp_ScoreLegendes
        '
        Me.grp_ScoreLegendes.Controls.Add(Me.txt_Score4)
        Me.grp_ScoreLegendes.Controls.Add(Me.txt_Score3)
        Me.grp_ScoreLegendes.Controls.Add(Me.txt_Score5)
        Me.grp_ScoreLegendes.Controls.Add(Me.txt_Score2)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label19)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label17)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label18)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label16)
        Me.grp_ScoreLegendes.Controls.Add(Me.Lbl_PeriodeReference)
        Me.grp_ScoreLegendes.Controls.Add(Me.lbl_Score1)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label12)
        Me.grp_ScoreLegendes.Controls.Add(Me.lbl_Score3)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label9)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label6)
        Me.grp_ScoreLegendes.Controls.Add(Me.Label4)
        Me.grp_ScoreLegendes.Controls.Add(Me.lbl_Score2)
        Me.grp_ScoreLegendes.Controls.Add(Me.lbl_Score4)
        Me.grp_ScoreLegendes.Controls.Add(Me.lbl_Score5)
        Me.grp_ScoreLegendes.Controls.Add(Me.pic_Score0)
        Me.grp_ScoreLegendes.Controls.Add(Me.pic_Score5)
        Me.grp_ScoreLegendes.Controls.Add(Me.pic_Score4)
        Me.grp_ScoreLegendes.Controls.Add(Me.pic_Score3)
        Me.grp_ScoreLegendes.Controls.Add(Me.pic_Score2)
        Me.grp_ScoreLegendes.Controls.Add(Me.pic_Score1)
        Me.grp_ScoreLegendes.Controls.Add(Me.VsLine1)
        Me.grp_ScoreLegendes.Controls.Add(Me.VsLine2)
        Me.grp_ScoreLegendes.Controls.Add(Me.VsLine3)
        Me.grp_ScoreLegendes.Controls.Add(Me.VsLine4)
        Me.grp_ScoreLegendes.Controls.Add(Me.VsLine5)
        Me.grp_ScoreLegendes.Location = New System.Drawing.Point(17, 16)
        Me.grp_ScoreLegendes.Name = "grp_ScoreLegendes"
        Me.grp_ScoreLegendes.Size = New System.Drawing.Size(656, 215)
        Me.grp_ScoreLegendes.TabIndex = 0
        Me.grp_ScoreLegendes.TabStop = False
        Me.grp_ScoreLegendes.Text = "Légende des indicateurs graphiques de tendance"
        '
        'txt_Score4
        '
        Me.txt_Score4.Autoscaling = True
        Me.txt_Score4.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Score4.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Score4.BoxWidth = 39
        Me.txt_Score4.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Score4.LabelUnderLine = False
        Me.txt_Score4.Location = New System.Drawing.Point(246, 71)
        Me.txt_Score4.MaxLength = 100
        Me.txt_Score4.MaxValue = CType(99, Long)
        Me.txt_Score4.Name = "txt_Score4"
        Me.txt_Score4.Size = New System.Drawing.Size(40, 20)
        Me.txt_Score4.TabIndex = 1
        Me.txt_Score4.TabStop = False
        Me.txt_Score4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Score4.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Score3
        '
        Me.txt_Score3.Autoscaling = True
        Me.txt_Score3.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Score3.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Score3.BoxWidth = 39
        Me.txt_Score3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Score3.LabelUnderLine = False
        Me.txt_Score3.Location = New System.Drawing.Point(246, 101)
        Me.txt_Score3.MaxLength = 100
        Me.txt_Score3.MaxValue = CType(99, Long)
        Me.txt_Score3.Name = "txt_Score3"
        Me.txt_Score3.Size = New System.Drawing.Size(40, 20)
        Me.txt_Score3.TabIndex = 3
        Me.txt_Score3.TabStop = False
        Me.txt_Score3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Score3.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Score5
        '
        Me.txt_Score5.Autoscaling = True
        Me.txt_Score5.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Score5.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Score5.BoxWidth = 39
        Me.txt_Score5.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Score5.LabelUnderLine = False
        Me.txt_Score5.Location = New System.Drawing.Point(246, 41)
        Me.txt_Score5.MaxLength = 100
        Me.txt_Score5.MaxValue = CType(99, Long)
        Me.txt_Score5.Name = "txt_Score5"
        Me.txt_Score5.Size = New System.Drawing.Size(40, 20)
        Me.txt_Score5.TabIndex = 0
        Me.txt_Score5.TabStop = False
        Me.txt_Score5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Score5.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Score2
        '
        Me.txt_Score2.Autoscaling = True
        Me.txt_Score2.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Score2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Score2.BoxWidth = 39
        Me.txt_Score2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Score2.LabelUnderLine = False
        Me.txt_Score2.Location = New System.Drawing.Point(246, 130)
        Me.txt_Score2.MaxLength = 100
        Me.txt_Score2.MaxValue = CType(99, Long)
        Me.txt_Score2.Name = "txt_Score2"
        Me.txt_Score2.Size = New System.Drawing.Size(40, 20)
        Me.txt_Score2.TabIndex = 2
        Me.txt_Score2.TabStop = False
        Me.txt_Score2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Score2.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label19.Location = New System.Drawing.Point(228, 135)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(11, 13)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "-"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label17.Location = New System.Drawing.Point(227, 44)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 13)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "+"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label18.Location = New System.Drawing.Point(228, 104)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(11, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "-"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label16.Location = New System.Drawing.Point(227, 75)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 13)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "+"
        '
        'Lbl_PeriodeReference
        '
        Me.Lbl_PeriodeReference.AutoSize = True
        Me.Lbl_PeriodeReference.Location = New System.Drawing.Point(31, 184)
        Me.Lbl_PeriodeReference.Name = "Lbl_PeriodeReference"
        Me.Lbl_PeriodeReference.Size = New System.Drawing.Size(106, 13)
        Me.Lbl_PeriodeReference.TabIndex = 9
        Me.Lbl_PeriodeReference.Text = "Période de référence"
        '
        'lbl_Score1
        '
        Me.lbl_Score1.AutoSize = True
        Me.lbl_Score1.Location = New System.Drawing.Point(30, 152)
        Me.lbl_Score1.Name = "lbl_Score1"
        Me.lbl_Score1.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Score1.TabIndex = 8
        Me.lbl_Score1.Text = "Forte baisse"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label12.Location = New System.Drawing.Point(289, 135)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(16, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "%"
        '
        'lbl_Score3
        '
        Me.lbl_Score3.AutoSize = True
        Me.lbl_Score3.Location = New System.Drawing.Point(30, 90)
        Me.lbl_Score3.Name = "lbl_Score3"
        Me.lbl_Score3.Size = New System.Drawing.Size(41, 13)
        Me.lbl_Score3.TabIndex = 5
        Me.lbl_Score3.Text = "Stagne"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(289, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "%"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(289, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "%"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(289, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "%"
        '
        'lbl_Score2
        '
        Me.lbl_Score2.AutoSize = True
        Me.lbl_Score2.Location = New System.Drawing.Point(30, 122)
        Me.lbl_Score2.Name = "lbl_Score2"
        Me.lbl_Score2.Size = New System.Drawing.Size(73, 13)
        Me.lbl_Score2.TabIndex = 2
        Me.lbl_Score2.Text = "Légère baisse"
        '
        'lbl_Score4
        '
        Me.lbl_Score4.AutoSize = True
        Me.lbl_Score4.Location = New System.Drawing.Point(30, 59)
        Me.lbl_Score4.Name = "lbl_Score4"
        Me.lbl_Score4.Size = New System.Drawing.Size(77, 13)
        Me.lbl_Score4.TabIndex = 2
        Me.lbl_Score4.Text = "Légère hausse"
        '
        'lbl_Score5
        '
        Me.lbl_Score5.AutoSize = True
        Me.lbl_Score5.Location = New System.Drawing.Point(30, 29)
        Me.lbl_Score5.Name = "lbl_Score5"
        Me.lbl_Score5.Size = New System.Drawing.Size(68, 13)
        Me.lbl_Score5.TabIndex = 1
        Me.lbl_Score5.Text = "Forte hausse"
        '
        'pic_Score0
        '
        Me.pic_Score0.Location = New System.Drawing.Point(165, 181)
        Me.pic_Score0.Name = "pic_Score0"
        Me.pic_Score0.Size = New System.Drawing.Size(16, 16)
        Me.pic_Score0.TabIndex = 0
        Me.pic_Score0.TabStop = False
        '
        'pic_Score5
        '
        Me.pic_Score5.Location = New System.Drawing.Point(165, 30)
        Me.pic_Score5.Name = "pic_Score5"
        Me.pic_Score5.Size = New System.Drawing.Size(16, 16)
        Me.pic_Score5.TabIndex = 0
        Me.pic_Score5.TabStop = False
        '
        'pic_Score4
        '
        Me.pic_Score4.Location = New System.Drawing.Point(165, 60)
        Me.pic_Score4.Name = "pic_Score4"
        Me.pic_Score4.Size = New System.Drawing.Size(16, 16)
        Me.pic_Score4.TabIndex = 0
        Me.pic_Score4.TabStop = False
        '
        'pic_Score3
        '
        Me.pic_Score3.Location = New System.Drawing.Point(165, 90)
        Me.pic_Score3.Name = "pic_Score3"
        Me.pic_Score3.Size = New System.Drawing.Size(16, 16)
        Me.pic_Score3.TabIndex = 0
        Me.pic_Score3.TabStop = False
        '
        'pic_Score2
        '
        Me.pic_Score2.Location = New System.Drawing.Point(165, 120)
        Me.pic_Score2.Name = "pic_Score2"
        Me.pic_Score2.Size = New System.Drawing.Size(16, 16)
        Me.pic_Score2.TabIndex = 0
        Me.pic_Score2.TabStop = False
        '
        'pic_Score1
        '
        Me.pic_Score1.Location = New System.Drawing.Point(165, 150)
        Me.pic_Score1.Name = "pic_Score1"
        Me.pic_Score1.Size = New System.Drawing.Size(16, 16)
        Me.pic_Score1.TabIndex = 0
        Me.pic_Score1.TabStop = False
        '
        'VsLine1
        '
        Me.VsLine1.Location = New System.Drawing.Point(34, 39)
        Me.VsLine1.Name = "VsLine1"
        Me.VsLine1.Size = New System.Drawing.Size(185, 27)
        Me.VsLine1.TabIndex = 13
        Me.VsLine1.TabStop = False
        '
        'VsLine2
        '
        Me.VsLine2.Location = New System.Drawing.Point(32, 69)
        Me.VsLine2.Name = "VsLine2"
        Me.VsLine2.Size = New System.Drawing.Size(185, 27)
        Me.VsLine2.TabIndex = 14
        Me.VsLine2.TabStop = False
        '
        'VsLine3
        '
        Me.VsLine3.Location = New System.Drawing.Point(34, 99)
        Me.VsLine3.Name = "VsLine3"
        Me.VsLine3.Size = New System.Drawing.Size(185, 27)
        Me.VsLine3.TabIndex = 15
        Me.VsLine3.TabStop = False
        '
        'VsLine4
        '
        Me.VsLine4.Location = New System.Drawing.Point(34, 129)
        Me.VsLine4.Name = "VsLine4"
        Me.VsLine4.Size = New System.Drawing.Size(185, 27)
        Me.VsLine4.TabIndex = 16
        Me.VsLine4.TabStop = False
        '
        'VsLine5
        '
        Me.VsLine5.Location = New System.Drawing.Point(32, 159)
        Me.VsLine5.Name = "VsLine5"
        Me.VsLine5.Size = New System.Drawing.Size(185, 27)
        Me.VsLine5.TabIndex = 17
        Me.VsLine5.TabStop = False
        '
        'grp_ScoreConfig
        '
        Me.grp_ScoreConfig.Controls.Add(Me.lbl_ScoreConfig)
        Me.grp_ScoreConfig.Controls.Add(Me.rad_Score_CompPeriode)
        Me.grp_ScoreConfig.Controls.Add(Me.rad_Score_CompAnnee)
        Me.grp_ScoreConfig.Location = New System.Drawing.Point(17, 237)
        Me.grp_ScoreConfig.Name = "grp_ScoreConfig"
        Me.grp_ScoreConfig.Size = New System.Drawing.Size(656, 115)
        Me.grp_ScoreConfig.TabIndex = 1
        Me.grp_ScoreConfig.TabStop = False
        Me.grp_ScoreConfig.Text = "Configuration"
        '
        'lbl_ScoreConfig
        '
        Me.lbl_ScoreConfig.AutoSize = True
        Me.lbl_ScoreConfig.Location = New System.Drawing.Point(14, 21)
        Me.lbl_ScoreConfig.Name = "lbl_ScoreConfig"
        Me.lbl_ScoreConfig.Size = New System.Drawing.Size(484, 13)
        Me.lbl_ScoreConfig.TabIndex = 2
        Me.lbl_ScoreConfig.Text = "En cas de présence sur l'axe des colonnes des catégories 'Année' et 'Trimestre'  o" & _
            "u 'Année' et 'Mois' :"
        '
        'rad_Score_CompPeriode
        '
        Me.rad_Score_CompPeriode.Location = New System.Drawing.Point(33, 49)
        Me.rad_Score_CompPeriode.Name = "rad_Score_CompPeriode"
        Me.rad_Score_CompPeriode.Size = New System.Drawing.Size(457, 24)
        Me.rad_Score_CompPeriode.TabIndex = 0
        Me.rad_Score_CompPeriode.Text = "la tendance sera calculée en comparaison avec la période précédente"
        '
        'rad_Score_CompAnnee
        '
        Me.rad_Score_CompAnnee.Location = New System.Drawing.Point(33, 79)
        Me.rad_Score_CompAnnee.Name = "rad_Score_CompAnnee"
        Me.rad_Score_CompAnnee.Size = New System.Drawing.Size(491, 24)
        Me.rad_Score_CompAnnee.TabIndex = 1
        Me.rad_Score_CompAnnee.Text = "la tendance sera calculée en comparaison avec la même période de l'année précéden" & _
            "te"
        '
        'ong_Externe
        '
        Me.ong_Externe.Controls.Add(Me.PictureBox1)
        Me.ong_Externe.Controls.Add(Me.grp_Externe_Emplacement)
        Me.ong_Externe.Controls.Add(Me.lbl_Externe_Dernier_import)
        Me.ong_Externe.Controls.Add(Me.btn_Externe_Importer)
        Me.ong_Externe.Controls.Add(Me.btn_Externe_Journal_Import)
        Me.ong_Externe.Controls.Add(Me.btn_Externe_Journal_Verif)
        Me.ong_Externe.Controls.Add(Me.btn_Externe_Verifier)
        Me.ong_Externe.Controls.Add(Me.lbl_Externe)
        Me.ong_Externe.Controls.Add(Me.lbl_Externe_Sans_Licence)
        Me.ong_Externe.Location = New System.Drawing.Point(4, 22)
        Me.ong_Externe.Name = "ong_Externe"
        Me.ong_Externe.Size = New System.Drawing.Size(723, 507)
        Me.ong_Externe.TabIndex = 4
        Me.ong_Externe.Text = "Mesures externes"
        Me.ong_Externe.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(25, 104)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 14
        Me.PictureBox1.TabStop = False
        '
        'grp_Externe_Emplacement
        '
        Me.grp_Externe_Emplacement.Controls.Add(Me.txt_Externe_Defaut)
        Me.grp_Externe_Emplacement.Controls.Add(Me.txt_Externe_Fichier)
        Me.grp_Externe_Emplacement.Controls.Add(Me.btn_Externe_Ouvrir_Dossier_Sources)
        Me.grp_Externe_Emplacement.Controls.Add(Me.rad_Externe_Defaut)
        Me.grp_Externe_Emplacement.Controls.Add(Me.rad_Externe_Fichier)
        Me.grp_Externe_Emplacement.Controls.Add(Me.btn_Externe_Ouvrir_Fichier_Source)
        Me.grp_Externe_Emplacement.Location = New System.Drawing.Point(19, 110)
        Me.grp_Externe_Emplacement.Name = "grp_Externe_Emplacement"
        Me.grp_Externe_Emplacement.Size = New System.Drawing.Size(681, 136)
        Me.grp_Externe_Emplacement.TabIndex = 13
        Me.grp_Externe_Emplacement.TabStop = False
        Me.grp_Externe_Emplacement.Text = "        xxx"
        '
        'txt_Externe_Defaut
        '
        Me.txt_Externe_Defaut.Autoscaling = True
        Me.txt_Externe_Defaut.BoxLeft = 0
        Me.txt_Externe_Defaut.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Externe_Defaut.BoxWidth = 300
        Me.txt_Externe_Defaut.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Externe_Defaut.LabelUnderLine = False
        Me.txt_Externe_Defaut.Location = New System.Drawing.Point(362, 30)
        Me.txt_Externe_Defaut.MaxLength = 32767
        Me.txt_Externe_Defaut.MinValue = CType(-2147483648, Long)
        Me.txt_Externe_Defaut.Name = "txt_Externe_Defaut"
        Me.txt_Externe_Defaut.RbtnImage = CType(resources.GetObject("txt_Externe_Defaut.RbtnImage"), System.Drawing.Image)
        Me.txt_Externe_Defaut.RbtnVisible = True
        Me.txt_Externe_Defaut.Size = New System.Drawing.Size(315, 20)
        Me.txt_Externe_Defaut.TabIndex = 3
        '
        'txt_Externe_Fichier
        '
        Me.txt_Externe_Fichier.Autoscaling = True
        Me.txt_Externe_Fichier.BoxLeft = 0
        Me.txt_Externe_Fichier.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Externe_Fichier.BoxWidth = 577
        Me.txt_Externe_Fichier.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Externe_Fichier.LabelUnderLine = False
        Me.txt_Externe_Fichier.Location = New System.Drawing.Point(194, 66)
        Me.txt_Externe_Fichier.MaxLength = 32767
        Me.txt_Externe_Fichier.MinValue = CType(-2147483648, Long)
        Me.txt_Externe_Fichier.Name = "txt_Externe_Fichier"
        Me.txt_Externe_Fichier.RbtnImage = CType(resources.GetObject("txt_Externe_Fichier.RbtnImage"), System.Drawing.Image)
        Me.txt_Externe_Fichier.RbtnVisible = True
        Me.txt_Externe_Fichier.Size = New System.Drawing.Size(483, 20)
        Me.txt_Externe_Fichier.TabIndex = 5
        '
        'btn_Externe_Ouvrir_Dossier_Sources
        '
        Me.btn_Externe_Ouvrir_Dossier_Sources.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Externe_Ouvrir_Dossier_Sources.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Externe_Ouvrir_Dossier_Sources.Location = New System.Drawing.Point(421, 101)
        Me.btn_Externe_Ouvrir_Dossier_Sources.Name = "btn_Externe_Ouvrir_Dossier_Sources"
        Me.btn_Externe_Ouvrir_Dossier_Sources.Size = New System.Drawing.Size(118, 23)
        Me.btn_Externe_Ouvrir_Dossier_Sources.TabIndex = 6
        Me.btn_Externe_Ouvrir_Dossier_Sources.Text = "xxx"
        '
        'rad_Externe_Defaut
        '
        Me.rad_Externe_Defaut.AutoSize = True
        Me.rad_Externe_Defaut.Location = New System.Drawing.Point(14, 33)
        Me.rad_Externe_Defaut.Name = "rad_Externe_Defaut"
        Me.rad_Externe_Defaut.Size = New System.Drawing.Size(40, 17)
        Me.rad_Externe_Defaut.TabIndex = 3
        Me.rad_Externe_Defaut.TabStop = True
        Me.rad_Externe_Defaut.Text = "xxx"
        Me.rad_Externe_Defaut.UseVisualStyleBackColor = True
        '
        'rad_Externe_Fichier
        '
        Me.rad_Externe_Fichier.AutoSize = True
        Me.rad_Externe_Fichier.Location = New System.Drawing.Point(14, 69)
        Me.rad_Externe_Fichier.Name = "rad_Externe_Fichier"
        Me.rad_Externe_Fichier.Size = New System.Drawing.Size(40, 17)
        Me.rad_Externe_Fichier.TabIndex = 4
        Me.rad_Externe_Fichier.TabStop = True
        Me.rad_Externe_Fichier.Text = "xxx"
        Me.rad_Externe_Fichier.UseVisualStyleBackColor = True
        '
        'btn_Externe_Ouvrir_Fichier_Source
        '
        Me.btn_Externe_Ouvrir_Fichier_Source.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Externe_Ouvrir_Fichier_Source.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Externe_Ouvrir_Fichier_Source.Location = New System.Drawing.Point(559, 101)
        Me.btn_Externe_Ouvrir_Fichier_Source.Name = "btn_Externe_Ouvrir_Fichier_Source"
        Me.btn_Externe_Ouvrir_Fichier_Source.Size = New System.Drawing.Size(118, 23)
        Me.btn_Externe_Ouvrir_Fichier_Source.TabIndex = 7
        Me.btn_Externe_Ouvrir_Fichier_Source.Text = "xxx"
        '
        'lbl_Externe_Dernier_import
        '
        Me.lbl_Externe_Dernier_import.AutoSize = True
        Me.lbl_Externe_Dernier_import.Location = New System.Drawing.Point(222, 381)
        Me.lbl_Externe_Dernier_import.Name = "lbl_Externe_Dernier_import"
        Me.lbl_Externe_Dernier_import.Size = New System.Drawing.Size(22, 13)
        Me.lbl_Externe_Dernier_import.TabIndex = 12
        Me.lbl_Externe_Dernier_import.Text = "xxx"
        '
        'btn_Externe_Importer
        '
        Me.btn_Externe_Importer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Externe_Importer.Image = My.Resources.resImages.cercle_bleu_3
        Me.btn_Externe_Importer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Externe_Importer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Externe_Importer.Location = New System.Drawing.Point(214, 323)
        Me.btn_Externe_Importer.Name = "btn_Externe_Importer"
        Me.btn_Externe_Importer.Size = New System.Drawing.Size(248, 32)
        Me.btn_Externe_Importer.TabIndex = 10
        Me.btn_Externe_Importer.Text = "xxx"
        '
        'btn_Externe_Journal_Import
        '
        Me.btn_Externe_Journal_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Externe_Journal_Import.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Externe_Journal_Import.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Externe_Journal_Import.Location = New System.Drawing.Point(577, 328)
        Me.btn_Externe_Journal_Import.Name = "btn_Externe_Journal_Import"
        Me.btn_Externe_Journal_Import.Size = New System.Drawing.Size(118, 23)
        Me.btn_Externe_Journal_Import.TabIndex = 11
        Me.btn_Externe_Journal_Import.Text = "xxx"
        '
        'btn_Externe_Journal_Verif
        '
        Me.btn_Externe_Journal_Verif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Externe_Journal_Verif.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Externe_Journal_Verif.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Externe_Journal_Verif.Location = New System.Drawing.Point(577, 283)
        Me.btn_Externe_Journal_Verif.Name = "btn_Externe_Journal_Verif"
        Me.btn_Externe_Journal_Verif.Size = New System.Drawing.Size(118, 23)
        Me.btn_Externe_Journal_Verif.TabIndex = 9
        Me.btn_Externe_Journal_Verif.Text = "xxx"
        '
        'btn_Externe_Verifier
        '
        Me.btn_Externe_Verifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Externe_Verifier.Image = My.Resources.resImages.cercle_bleu_2
        Me.btn_Externe_Verifier.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Externe_Verifier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Externe_Verifier.Location = New System.Drawing.Point(213, 278)
        Me.btn_Externe_Verifier.Name = "btn_Externe_Verifier"
        Me.btn_Externe_Verifier.Size = New System.Drawing.Size(249, 32)
        Me.btn_Externe_Verifier.TabIndex = 8
        Me.btn_Externe_Verifier.Text = "xxx"
        '
        'lbl_Externe
        '
        Me.lbl_Externe.Location = New System.Drawing.Point(17, 26)
        Me.lbl_Externe.Name = "lbl_Externe"
        Me.lbl_Externe.Size = New System.Drawing.Size(685, 38)
        Me.lbl_Externe.TabIndex = 0
        Me.lbl_Externe.Text = "xxxxxxx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "yyyyyy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lbl_Externe_Sans_Licence
        '
        Me.lbl_Externe_Sans_Licence.AutoSize = True
        Me.lbl_Externe_Sans_Licence.ForeColor = System.Drawing.Color.Red
        Me.lbl_Externe_Sans_Licence.Location = New System.Drawing.Point(16, 74)
        Me.lbl_Externe_Sans_Licence.Name = "lbl_Externe_Sans_Licence"
        Me.lbl_Externe_Sans_Licence.Size = New System.Drawing.Size(52, 13)
        Me.lbl_Externe_Sans_Licence.TabIndex = 1
        Me.lbl_Externe_Sans_Licence.Text = "zzzzzzzzz"
        '
        'btn_Fermer
        '
        Me.btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Fermer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Fermer.Location = New System.Drawing.Point(521, 547)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.btn_Fermer.Size = New System.Drawing.Size(75, 23)
        Me.btn_Fermer.TabIndex = 1
        Me.btn_Fermer.Text = "Fermer"
        '
        'OpenFileDialog1
        '
        '
        'btn_Appliquer
        '
        Me.btn_Appliquer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Appliquer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Appliquer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Appliquer.Location = New System.Drawing.Point(617, 547)
        Me.btn_Appliquer.Name = "btn_Appliquer"
        Me.btn_Appliquer.Size = New System.Drawing.Size(115, 23)
        Me.btn_Appliquer.TabIndex = 2
        Me.btn_Appliquer.Text = "Fermer et Appliquer"
        '
        'frmCubeConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 576)
        Me.Controls.Add(Me.btn_Appliquer)
        Me.Controls.Add(Me.btn_Fermer)
        Me.Controls.Add(Me.ongr_ConfigCube)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCubeConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration du cube"
        Me.ongr_ConfigCube.ResumeLayout(False)
        Me.ong_Options.ResumeLayout(False)
        Me.grp_OptionsTop50.ResumeLayout(False)
        Me.grp_OptionsConst.ResumeLayout(False)
        Me.grp_OptionsGen.ResumeLayout(False)
        Me.grp_OptionsGen.PerformLayout()
        CType(Me.trk_LargeurColonnes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_AxeTemporel.ResumeLayout(False)
        CType(Me.upd_Exercice_Mois, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ong_Score.ResumeLayout(False)
        Me.grp_ScoreLegendes.ResumeLayout(False)
        Me.grp_ScoreLegendes.PerformLayout()
        CType(Me.pic_Score0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Score5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Score4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Score3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Score2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Score1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_ScoreConfig.ResumeLayout(False)
        Me.grp_ScoreConfig.PerformLayout()
        Me.ong_Externe.ResumeLayout(False)
        Me.ong_Externe.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_Externe_Emplacement.ResumeLayout(False)
        Me.grp_Externe_Emplacement.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ongr_ConfigCube As System.Windows.Forms.TabControl
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ong_Options As System.Windows.Forms.TabPage
    Friend WithEvents lbl_Limite_NbLignes_0 As System.Windows.Forms.Label
    Friend WithEvents txt_Limite_NbLignes_0 As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_LimiterLignes_0 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Classement As System.Windows.Forms.CheckBox
    Friend WithEvents ong_Score As System.Windows.Forms.TabPage
    Friend WithEvents grp_OptionsGen As System.Windows.Forms.GroupBox
    Friend WithEvents grp_AxeTemporel As System.Windows.Forms.GroupBox
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents grp_ScoreConfig As System.Windows.Forms.GroupBox
    Friend WithEvents rad_Score_CompPeriode As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Score_CompAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_ScoreConfig As System.Windows.Forms.Label
    Friend WithEvents grp_ScoreLegendes As System.Windows.Forms.GroupBox
    Friend WithEvents pic_Score0 As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Score5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Score4 As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Score3 As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Score2 As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Score1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_Score1 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbl_Score3 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Score2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Score4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Score5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_PeriodeReference As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txt_Score3 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Score5 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Score2 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Score4 As CalreVo.Controls.VSTextBox
    Friend WithEvents VsLine1 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine2 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine3 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine4 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine5 As CalreVo.Controls.VSLine
    Friend WithEvents lbl_AxeTemporel As System.Windows.Forms.Label
    Friend WithEvents cbo_AxeTemporel As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_CacherUnites As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_NumJours As System.Windows.Forms.Label
    Friend WithEvents cbo_NumJours As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_ColorisationBarres As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Graphique_IgnorerAutres As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_exercice_1 As System.Windows.Forms.Label
    Friend WithEvents upd_Exercice_Mois As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_exercice_2 As System.Windows.Forms.Label
    Friend WithEvents chk_FontSize As System.Windows.Forms.CheckBox
    Friend WithEvents txt_LargeurColonnes As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_LargeurColonnes As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_TitleFontSize As CalreVo.Controls.VSComboBox
    Friend WithEvents lbl_LargeurColonnes As System.Windows.Forms.Label
    Friend WithEvents grp_OptionsConst As System.Windows.Forms.GroupBox
    Friend WithEvents cbo_ColumnAxisFontSize As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_CellFontSize As CalreVo.Controls.VSComboBox
    Friend WithEvents trk_LargeurColonnes As System.Windows.Forms.TrackBar
    Friend WithEvents btn_Appliquer As System.Windows.Forms.Button
    Friend WithEvents grp_OptionsTop50 As System.Windows.Forms.GroupBox
    Friend WithEvents chk_DecomposerAutres_1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_DecomposerAutres_0 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_LimiterLignes_2 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Limite_NbLignes_2 As System.Windows.Forms.Label
    Friend WithEvents txt_Limite_NbLignes_2 As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_LimiterLignes_1 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Limite_NbLignes_1 As System.Windows.Forms.Label
    Friend WithEvents txt_Limite_NbLignes_1 As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_CacherDevises As System.Windows.Forms.CheckBox
    Friend WithEvents ong_Externe As System.Windows.Forms.TabPage
    Friend WithEvents lbl_Externe_Sans_Licence As System.Windows.Forms.Label
    Friend WithEvents lbl_Externe As System.Windows.Forms.Label
    Friend WithEvents btn_Externe_Importer As System.Windows.Forms.Button
    Friend WithEvents btn_Externe_Journal_Import As System.Windows.Forms.Button
    Friend WithEvents btn_Externe_Journal_Verif As System.Windows.Forms.Button
    Friend WithEvents btn_Externe_Verifier As System.Windows.Forms.Button
    Friend WithEvents txt_Externe_Fichier As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Externe_Dernier_import As System.Windows.Forms.Label
    Friend WithEvents btn_Externe_Ouvrir_Fichier_Source As System.Windows.Forms.Button
    Friend WithEvents txt_Externe_Defaut As CalreVo.Controls.VSTextBox
    Friend WithEvents rad_Externe_Defaut As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Externe_Fichier As System.Windows.Forms.RadioButton
    Friend WithEvents btn_Externe_Ouvrir_Dossier_Sources As System.Windows.Forms.Button
    Friend WithEvents grp_Externe_Emplacement As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
