<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialogOpportEtape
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
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.txt_etape_vente = New CalreVo.Controls.VSTextBox()
        Me.txt_Scenario_vente = New CalreVo.Controls.VSTextBox()
        Me.dat_date_deb_etape = New CalreVo.Controls.VSDateTimeBox()
        Me.txt_Montant = New CalreVo.Controls.VSTextBox()
        Me.dat_date_sign_prevue = New CalreVo.Controls.VSDateTimeBox()
        Me.trk_Probabilite = New System.Windows.Forms.TrackBar()
        Me.grp_proba = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_Probabilite = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Titre_Proba = New System.Windows.Forms.Label()
        Me.txt_Montant_Pondere = New CalreVo.Controls.VSTextBox()
        Me.dat_Date_echean_etape = New CalreVo.Controls.VSDateTimeBox()
        Me.btn_Annuler = New System.Windows.Forms.Button()
        Me.txt_Indicateur = New CalreVo.Controls.VSTextBox()
        Me.txt_Indicateur_Pondere = New CalreVo.Controls.VSTextBox()
        Me.txt_Indicateur_Calcule = New CalreVo.Controls.VSTextBox()
        Me.txt_Prix_Mille = New CalreVo.Controls.VSTextBox()
        Me.txt_Marge_Pondere = New CalreVo.Controls.VSTextBox()
        Me.txt_Marge = New CalreVo.Controls.VSTextBox()
        Me.txt_Indicateur_Marge = New CalreVo.Controls.VSTextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.pan_prix_mille = New System.Windows.Forms.Panel()
        Me.pan_indicateur = New System.Windows.Forms.Panel()
        Me.pan_montant = New System.Windows.Forms.Panel()
        Me.pan_indic_calcule = New System.Windows.Forms.Panel()
        Me.pan_marge = New System.Windows.Forms.Panel()
        Me.pan_indic_marge = New System.Windows.Forms.Panel()
        Me.pan_Bas = New System.Windows.Forms.Panel()
        Me.txt_Memo_etape = New CalreVo.Controls.VSNotePad()
        CType(Me.trk_Probabilite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_proba.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.pan_prix_mille.SuspendLayout()
        Me.pan_indicateur.SuspendLayout()
        Me.pan_montant.SuspendLayout()
        Me.pan_indic_calcule.SuspendLayout()
        Me.pan_marge.SuspendLayout()
        Me.pan_indic_marge.SuspendLayout()
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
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
        Me.btn_OK.Location = New System.Drawing.Point(490, 563)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 11
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = False
        '
        'txt_etape_vente
        '
        Me.txt_etape_vente.Autoscaling = True
        Me.txt_etape_vente.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_etape_vente.BoxWidth = 244
        Me.txt_etape_vente.CausesValidation = False
        Me.txt_etape_vente.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_etape_vente.LabelText = "Etape de vente"
        Me.txt_etape_vente.Location = New System.Drawing.Point(8, 34)
        Me.txt_etape_vente.MinValue = Integer.MinValue
        Me.txt_etape_vente.Name = "txt_etape_vente"
        Me.txt_etape_vente.ReadOnly = True
        Me.txt_etape_vente.Size = New System.Drawing.Size(394, 20)
        Me.txt_etape_vente.TabIndex = 1
        '
        'txt_Scenario_vente
        '
        Me.txt_Scenario_vente.Autoscaling = True
        Me.txt_Scenario_vente.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Scenario_vente.BoxWidth = 244
        Me.txt_Scenario_vente.CausesValidation = False
        Me.txt_Scenario_vente.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Scenario_vente.LabelText = "Scenario de vente"
        Me.txt_Scenario_vente.Location = New System.Drawing.Point(8, 8)
        Me.txt_Scenario_vente.MinValue = Integer.MinValue
        Me.txt_Scenario_vente.Name = "txt_Scenario_vente"
        Me.txt_Scenario_vente.ReadOnly = True
        Me.txt_Scenario_vente.Size = New System.Drawing.Size(394, 20)
        Me.txt_Scenario_vente.TabIndex = 0
        '
        'dat_date_deb_etape
        '
        Me.dat_date_deb_etape.BoxLeft = 150
        Me.dat_date_deb_etape.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_date_deb_etape.BoxTime = New Date(CType(0, Long))
        Me.dat_date_deb_etape.BoxWidth = 75
        Me.dat_date_deb_etape.Controle_Reference = Nothing
        Me.dat_date_deb_etape.Creneau = CType(30, Short)
        Me.dat_date_deb_etape.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_date_deb_etape.LabelText = "Date de début de l'étape"
        Me.dat_date_deb_etape.Location = New System.Drawing.Point(8, 60)
        Me.dat_date_deb_etape.Name = "dat_date_deb_etape"
        Me.dat_date_deb_etape.Size = New System.Drawing.Size(266, 20)
        Me.dat_date_deb_etape.TabIndex = 2
        Me.dat_date_deb_etape.TimeBtnVisible = True
        '
        'txt_Montant
        '
        Me.txt_Montant.Autoscaling = True
        Me.txt_Montant.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Montant.BoxLeft = 150
        Me.txt_Montant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Montant.BoxWidth = 120
        Me.txt_Montant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Montant.LabelText = "Montant"
        Me.txt_Montant.Location = New System.Drawing.Point(1, 1)
        Me.txt_Montant.MaxValue = 1000000000
        Me.txt_Montant.Name = "txt_Montant"
        Me.txt_Montant.Size = New System.Drawing.Size(306, 20)
        Me.txt_Montant.TabIndex = 0
        Me.txt_Montant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Montant.ThousandsVisible = True
        Me.txt_Montant.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'dat_date_sign_prevue
        '
        Me.dat_date_sign_prevue.BoxLeft = 150
        Me.dat_date_sign_prevue.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_date_sign_prevue.BoxTime = New Date(CType(0, Long))
        Me.dat_date_sign_prevue.BoxWidth = 75
        Me.dat_date_sign_prevue.Controle_Reference = Nothing
        Me.dat_date_sign_prevue.Creneau = CType(30, Short)
        Me.dat_date_sign_prevue.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_date_sign_prevue.LabelText = "Date de signature prévue"
        Me.dat_date_sign_prevue.Location = New System.Drawing.Point(292, 60)
        Me.dat_date_sign_prevue.Name = "dat_date_sign_prevue"
        Me.dat_date_sign_prevue.Size = New System.Drawing.Size(261, 20)
        Me.dat_date_sign_prevue.TabIndex = 4
        Me.dat_date_sign_prevue.TimeBtnVisible = True
        '
        'trk_Probabilite
        '
        Me.trk_Probabilite.BackColor = System.Drawing.SystemColors.Window
        Me.trk_Probabilite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.trk_Probabilite.LargeChange = 10
        Me.trk_Probabilite.Location = New System.Drawing.Point(24, 8)
        Me.trk_Probabilite.Maximum = 100
        Me.trk_Probabilite.Name = "trk_Probabilite"
        Me.trk_Probabilite.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trk_Probabilite.Size = New System.Drawing.Size(45, 240)
        Me.trk_Probabilite.SmallChange = 5
        Me.trk_Probabilite.TabIndex = 0
        Me.trk_Probabilite.TickFrequency = 10
        Me.trk_Probabilite.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'grp_proba
        '
        Me.grp_proba.BackColor = System.Drawing.Color.Transparent
        Me.grp_proba.Controls.Add(Me.Label3)
        Me.grp_proba.Controls.Add(Me.Label2)
        Me.grp_proba.Controls.Add(Me.lbl_Probabilite)
        Me.grp_proba.Controls.Add(Me.trk_Probabilite)
        Me.grp_proba.Controls.Add(Me.Label1)
        Me.grp_proba.Controls.Add(Me.lbl_Titre_Proba)
        Me.grp_proba.Location = New System.Drawing.Point(581, 34)
        Me.grp_proba.Name = "grp_proba"
        Me.grp_proba.Size = New System.Drawing.Size(72, 311)
        Me.grp_proba.TabIndex = 6
        Me.grp_proba.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 227)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "0"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "100"
        '
        'lbl_Probabilite
        '
        Me.lbl_Probabilite.BackColor = System.Drawing.Color.Black
        Me.lbl_Probabilite.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Probabilite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Probabilite.ForeColor = System.Drawing.Color.Yellow
        Me.lbl_Probabilite.Location = New System.Drawing.Point(8, 248)
        Me.lbl_Probabilite.Name = "lbl_Probabilite"
        Me.lbl_Probabilite.Size = New System.Drawing.Size(56, 17)
        Me.lbl_Probabilite.TabIndex = 4
        Me.lbl_Probabilite.Text = "50 %"
        Me.lbl_Probabilite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 122)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "50"
        '
        'lbl_Titre_Proba
        '
        Me.lbl_Titre_Proba.Location = New System.Drawing.Point(8, 272)
        Me.lbl_Titre_Proba.Name = "lbl_Titre_Proba"
        Me.lbl_Titre_Proba.Size = New System.Drawing.Size(59, 40)
        Me.lbl_Titre_Proba.TabIndex = 5
        Me.lbl_Titre_Proba.Text = "Estimation de réussite"
        Me.lbl_Titre_Proba.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txt_Montant_Pondere
        '
        Me.txt_Montant_Pondere.Autoscaling = True
        Me.txt_Montant_Pondere.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Montant_Pondere.BoxLeft = 150
        Me.txt_Montant_Pondere.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Montant_Pondere.BoxWidth = 120
        Me.txt_Montant_Pondere.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Montant_Pondere.LabelText = "Montant pondéré"
        Me.txt_Montant_Pondere.Location = New System.Drawing.Point(284, 1)
        Me.txt_Montant_Pondere.MaxValue = 1000000000
        Me.txt_Montant_Pondere.MinValue = Integer.MinValue
        Me.txt_Montant_Pondere.Name = "txt_Montant_Pondere"
        Me.txt_Montant_Pondere.ReadOnly = True
        Me.txt_Montant_Pondere.Size = New System.Drawing.Size(274, 20)
        Me.txt_Montant_Pondere.TabIndex = 1
        Me.txt_Montant_Pondere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Montant_Pondere.ThousandsVisible = True
        Me.txt_Montant_Pondere.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'dat_Date_echean_etape
        '
        Me.dat_Date_echean_etape.BoxLeft = 150
        Me.dat_Date_echean_etape.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_Date_echean_etape.BoxTime = New Date(CType(0, Long))
        Me.dat_Date_echean_etape.BoxWidth = 75
        Me.dat_Date_echean_etape.Controle_Reference = Nothing
        Me.dat_Date_echean_etape.Creneau = CType(30, Short)
        Me.dat_Date_echean_etape.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_Date_echean_etape.LabelText = "Date d'échéance de l'étape"
        Me.dat_Date_echean_etape.Location = New System.Drawing.Point(8, 86)
        Me.dat_Date_echean_etape.Name = "dat_Date_echean_etape"
        Me.dat_Date_echean_etape.Size = New System.Drawing.Size(266, 20)
        Me.dat_Date_echean_etape.TabIndex = 3
        Me.dat_Date_echean_etape.TimeBtnVisible = True
        '
        'btn_Annuler
        '
        Me.btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Annuler.Location = New System.Drawing.Point(578, 563)
        Me.btn_Annuler.Name = "btn_Annuler"
        Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
        Me.btn_Annuler.TabIndex = 12
        Me.btn_Annuler.Text = "Annuler"
        '
        'txt_Indicateur
        '
        Me.txt_Indicateur.Autoscaling = True
        Me.txt_Indicateur.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Decimal]
        Me.txt_Indicateur.BoxLeft = 150
        Me.txt_Indicateur.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Indicateur.BoxWidth = 120
        Me.txt_Indicateur.DecimalDigits = 3
        Me.txt_Indicateur.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Indicateur.LabelText = "[indicateur]"
        Me.txt_Indicateur.Location = New System.Drawing.Point(1, 1)
        Me.txt_Indicateur.MaxValue = 1000000
        Me.txt_Indicateur.Name = "txt_Indicateur"
        Me.txt_Indicateur.Size = New System.Drawing.Size(306, 20)
        Me.txt_Indicateur.TabIndex = 0
        Me.txt_Indicateur.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Indicateur.ThousandsVisible = True
        Me.txt_Indicateur.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Indicateur_Pondere
        '
        Me.txt_Indicateur_Pondere.Autoscaling = True
        Me.txt_Indicateur_Pondere.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Decimal]
        Me.txt_Indicateur_Pondere.BoxLeft = 150
        Me.txt_Indicateur_Pondere.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Indicateur_Pondere.BoxWidth = 120
        Me.txt_Indicateur_Pondere.DecimalDigits = 3
        Me.txt_Indicateur_Pondere.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Indicateur_Pondere.LabelText = "[indicateur pondere]"
        Me.txt_Indicateur_Pondere.Location = New System.Drawing.Point(284, 1)
        Me.txt_Indicateur_Pondere.MaxValue = 1000000000
        Me.txt_Indicateur_Pondere.MinValue = Integer.MinValue
        Me.txt_Indicateur_Pondere.Name = "txt_Indicateur_Pondere"
        Me.txt_Indicateur_Pondere.ReadOnly = True
        Me.txt_Indicateur_Pondere.Size = New System.Drawing.Size(281, 20)
        Me.txt_Indicateur_Pondere.TabIndex = 1
        Me.txt_Indicateur_Pondere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Indicateur_Pondere.ThousandsVisible = True
        Me.txt_Indicateur_Pondere.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Indicateur_Calcule
        '
        Me.txt_Indicateur_Calcule.Autoscaling = True
        Me.txt_Indicateur_Calcule.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Indicateur_Calcule.BoxLeft = 150
        Me.txt_Indicateur_Calcule.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Indicateur_Calcule.BoxWidth = 120
        Me.txt_Indicateur_Calcule.DecimalDigits = 3
        Me.txt_Indicateur_Calcule.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Indicateur_Calcule.LabelText = "[indicateur/montant]"
        Me.txt_Indicateur_Calcule.Location = New System.Drawing.Point(1, 1)
        Me.txt_Indicateur_Calcule.MaxValue = 1000000000
        Me.txt_Indicateur_Calcule.MinValue = Integer.MinValue
        Me.txt_Indicateur_Calcule.Name = "txt_Indicateur_Calcule"
        Me.txt_Indicateur_Calcule.ReadOnly = True
        Me.txt_Indicateur_Calcule.Size = New System.Drawing.Size(306, 20)
        Me.txt_Indicateur_Calcule.TabIndex = 0
        Me.txt_Indicateur_Calcule.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Indicateur_Calcule.ThousandsVisible = True
        Me.txt_Indicateur_Calcule.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Prix_Mille
        '
        Me.txt_Prix_Mille.Autoscaling = True
        Me.txt_Prix_Mille.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Prix_Mille.BoxLeft = 150
        Me.txt_Prix_Mille.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Prix_Mille.BoxWidth = 120
        Me.txt_Prix_Mille.DecimalDigits = 3
        Me.txt_Prix_Mille.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Prix_Mille.LabelText = "[prix mille]"
        Me.txt_Prix_Mille.Location = New System.Drawing.Point(1, 3)
        Me.txt_Prix_Mille.MaxValue = 1000000
        Me.txt_Prix_Mille.Name = "txt_Prix_Mille"
        Me.txt_Prix_Mille.Size = New System.Drawing.Size(287, 20)
        Me.txt_Prix_Mille.TabIndex = 0
        Me.txt_Prix_Mille.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Prix_Mille.ThousandsVisible = True
        Me.txt_Prix_Mille.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Marge_Pondere
        '
        Me.txt_Marge_Pondere.Autoscaling = True
        Me.txt_Marge_Pondere.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Marge_Pondere.BoxLeft = 150
        Me.txt_Marge_Pondere.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Marge_Pondere.BoxWidth = 120
        Me.txt_Marge_Pondere.DecimalDigits = 3
        Me.txt_Marge_Pondere.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Marge_Pondere.LabelText = "[marge pondere]"
        Me.txt_Marge_Pondere.Location = New System.Drawing.Point(284, 1)
        Me.txt_Marge_Pondere.MaxValue = 1000000000
        Me.txt_Marge_Pondere.MinValue = Integer.MinValue
        Me.txt_Marge_Pondere.Name = "txt_Marge_Pondere"
        Me.txt_Marge_Pondere.ReadOnly = True
        Me.txt_Marge_Pondere.Size = New System.Drawing.Size(281, 20)
        Me.txt_Marge_Pondere.TabIndex = 1
        Me.txt_Marge_Pondere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Marge_Pondere.ThousandsVisible = True
        Me.txt_Marge_Pondere.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Marge
        '
        Me.txt_Marge.Autoscaling = True
        Me.txt_Marge.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Marge.BoxLeft = 150
        Me.txt_Marge.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Marge.BoxWidth = 120
        Me.txt_Marge.DecimalDigits = 3
        Me.txt_Marge.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Marge.LabelText = "[marge]"
        Me.txt_Marge.Location = New System.Drawing.Point(1, 1)
        Me.txt_Marge.MaxValue = 1000000000
        Me.txt_Marge.Name = "txt_Marge"
        Me.txt_Marge.Size = New System.Drawing.Size(306, 20)
        Me.txt_Marge.TabIndex = 0
        Me.txt_Marge.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Marge.ThousandsVisible = True
        Me.txt_Marge.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'txt_Indicateur_Marge
        '
        Me.txt_Indicateur_Marge.Autoscaling = True
        Me.txt_Indicateur_Marge.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Indicateur_Marge.BoxLeft = 150
        Me.txt_Indicateur_Marge.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Indicateur_Marge.BoxWidth = 120
        Me.txt_Indicateur_Marge.DecimalDigits = 3
        Me.txt_Indicateur_Marge.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Indicateur_Marge.LabelText = "[indicateur/marge]"
        Me.txt_Indicateur_Marge.Location = New System.Drawing.Point(1, 1)
        Me.txt_Indicateur_Marge.MaxValue = 1000000000
        Me.txt_Indicateur_Marge.MinValue = Integer.MinValue
        Me.txt_Indicateur_Marge.Name = "txt_Indicateur_Marge"
        Me.txt_Indicateur_Marge.ReadOnly = True
        Me.txt_Indicateur_Marge.Size = New System.Drawing.Size(306, 20)
        Me.txt_Indicateur_Marge.TabIndex = 0
        Me.txt_Indicateur_Marge.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Indicateur_Marge.ThousandsVisible = True
        Me.txt_Indicateur_Marge.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_prix_mille)
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_indicateur)
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_montant)
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_indic_calcule)
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_marge)
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_indic_marge)
        Me.FlowLayoutPanel1.Controls.Add(Me.pan_Bas)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(7, 128)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(571, 420)
        Me.FlowLayoutPanel1.TabIndex = 5
        '
        'pan_prix_mille
        '
        Me.pan_prix_mille.Controls.Add(Me.txt_Prix_Mille)
        Me.FlowLayoutPanel1.SetFlowBreak(Me.pan_prix_mille, True)
        Me.pan_prix_mille.Location = New System.Drawing.Point(0, 0)
        Me.pan_prix_mille.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_prix_mille.Name = "pan_prix_mille"
        Me.pan_prix_mille.Size = New System.Drawing.Size(560, 26)
        Me.pan_prix_mille.TabIndex = 0
        '
        'pan_indicateur
        '
        Me.pan_indicateur.Controls.Add(Me.txt_Indicateur_Pondere)
        Me.pan_indicateur.Controls.Add(Me.txt_Indicateur)
        Me.pan_indicateur.Location = New System.Drawing.Point(0, 26)
        Me.pan_indicateur.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_indicateur.Name = "pan_indicateur"
        Me.pan_indicateur.Size = New System.Drawing.Size(560, 26)
        Me.pan_indicateur.TabIndex = 1
        '
        'pan_montant
        '
        Me.pan_montant.Controls.Add(Me.txt_Montant_Pondere)
        Me.pan_montant.Controls.Add(Me.txt_Montant)
        Me.pan_montant.Location = New System.Drawing.Point(0, 52)
        Me.pan_montant.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_montant.Name = "pan_montant"
        Me.pan_montant.Size = New System.Drawing.Size(560, 26)
        Me.pan_montant.TabIndex = 2
        '
        'pan_indic_calcule
        '
        Me.pan_indic_calcule.Controls.Add(Me.txt_Indicateur_Calcule)
        Me.pan_indic_calcule.Location = New System.Drawing.Point(0, 78)
        Me.pan_indic_calcule.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_indic_calcule.Name = "pan_indic_calcule"
        Me.pan_indic_calcule.Size = New System.Drawing.Size(560, 26)
        Me.pan_indic_calcule.TabIndex = 3
        '
        'pan_marge
        '
        Me.pan_marge.Controls.Add(Me.txt_Marge_Pondere)
        Me.pan_marge.Controls.Add(Me.txt_Marge)
        Me.pan_marge.Location = New System.Drawing.Point(0, 104)
        Me.pan_marge.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_marge.Name = "pan_marge"
        Me.pan_marge.Size = New System.Drawing.Size(560, 26)
        Me.pan_marge.TabIndex = 4
        '
        'pan_indic_marge
        '
        Me.pan_indic_marge.Controls.Add(Me.txt_Indicateur_Marge)
        Me.pan_indic_marge.Location = New System.Drawing.Point(0, 130)
        Me.pan_indic_marge.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_indic_marge.Name = "pan_indic_marge"
        Me.pan_indic_marge.Size = New System.Drawing.Size(560, 26)
        Me.pan_indic_marge.TabIndex = 5
        '
        'pan_Bas
        '
        Me.pan_Bas.Controls.Add(Me.txt_Memo_etape)
        Me.pan_Bas.Location = New System.Drawing.Point(0, 156)
        Me.pan_Bas.Margin = New System.Windows.Forms.Padding(0)
        Me.pan_Bas.Name = "pan_Bas"
        Me.pan_Bas.Size = New System.Drawing.Size(560, 254)
        Me.pan_Bas.TabIndex = 6
        '
        'txt_Memo_etape
        '
        Me.txt_Memo_etape.Autoscaling = True
        Me.txt_Memo_etape.BoxForeColor = System.Drawing.Color.Black
        Me.txt_Memo_etape.BoxLeft = 150
        Me.txt_Memo_etape.BoxRoBackColor = System.Drawing.Color.White
        Me.txt_Memo_etape.BoxWidth = 405
        Me.txt_Memo_etape.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Memo_etape.LabelText = "Commentaire"
        Me.txt_Memo_etape.Location = New System.Drawing.Point(0, 1)
        Me.txt_Memo_etape.Name = "txt_Memo_etape"
        Me.txt_Memo_etape.Padding = New System.Windows.Forms.Padding(10)
        Me.txt_Memo_etape.Size = New System.Drawing.Size(551, 250)
        Me.txt_Memo_etape.TabIndex = 1
        Me.txt_Memo_etape.TabStop = False
        '
        'frmDialogOpportEtape
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(669, 598)
        Me.Controls.Add(Me.dat_date_sign_prevue)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.grp_proba)
        Me.Controls.Add(Me.btn_Annuler)
        Me.Controls.Add(Me.dat_date_deb_etape)
        Me.Controls.Add(Me.txt_Scenario_vente)
        Me.Controls.Add(Me.txt_etape_vente)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.dat_Date_echean_etape)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogOpportEtape"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Etape de vente d'une opportunité"
        CType(Me.trk_Probabilite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_proba.ResumeLayout(False)
        Me.grp_proba.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.pan_prix_mille.ResumeLayout(False)
        Me.pan_indicateur.ResumeLayout(False)
        Me.pan_montant.ResumeLayout(False)
        Me.pan_indic_calcule.ResumeLayout(False)
        Me.pan_marge.ResumeLayout(False)
        Me.pan_indic_marge.ResumeLayout(False)
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents txt_etape_vente As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Scenario_vente As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_date_deb_etape As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents txt_Montant As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_date_sign_prevue As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents trk_Probabilite As System.Windows.Forms.TrackBar
    Friend WithEvents grp_proba As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Probabilite As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Proba As System.Windows.Forms.Label
    Friend WithEvents txt_Montant_Pondere As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_Date_echean_etape As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents btn_Annuler As System.Windows.Forms.Button
    Friend WithEvents txt_Indicateur As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Indicateur_Pondere As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Indicateur_Calcule As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Prix_Mille As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Marge_Pondere As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Marge As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Indicateur_Marge As CalreVo.Controls.VSTextBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pan_prix_mille As System.Windows.Forms.Panel
    Friend WithEvents pan_montant As System.Windows.Forms.Panel
    Friend WithEvents pan_marge As System.Windows.Forms.Panel
    Friend WithEvents pan_indicateur As System.Windows.Forms.Panel
    Friend WithEvents pan_indic_calcule As System.Windows.Forms.Panel
    Friend WithEvents pan_indic_marge As System.Windows.Forms.Panel
    Friend WithEvents pan_Bas As System.Windows.Forms.Panel
    Friend WithEvents txt_Memo_etape As CalreVo.Controls.VSNotePad
End Class
