Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailSociete))
        Me.cbo_secteur_geo.LbtnImage = CType(resources.GetObject("cbo_secteur_geo.LbtnImage"), System.Drawing.Image)
        Me.cbo_secteur_geo.Name = "cbo_secteur_geo"
        Me.cbo_secteur_geo.RbtnButtonEnabled = False
        Me.cbo_secteur_geo.SelectedKey = Nothing
        Me.txt_Contact_Principal.Autoscaling = True
        Me.txt_Contact_Principal.BackColor = System.Drawing.Color.Transparent
        Me.txt_Contact_Principal.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Contact_Principal.BoxWidth = 160
        Me.txt_Contact_Principal.CausesValidation = False
        Me.txt_Contact_Principal.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Contact_Principal, "txt_Contact_Principal")
        Me.txt_Contact_Principal.LbtnImage = CType(resources.GetObject("txt_Contact_Principal.LbtnImage"), System.Drawing.Image)
        Me.txt_Contact_Principal.LbtnVisible = True
        Me.txt_Contact_Principal.MinValue = -2147483648
        Me.txt_Contact_Principal.Name = "txt_Contact_Principal"
        Me.txt_Contact_Principal.ReadOnly = True
        Me.cbo_Pays.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Pays.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Pays, "cbo_Pays")
        Me.cbo_Pays.DropDownHeight = 106
        Me.cbo_Pays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Pays.DropDownWidth = 160
        Me.cbo_Pays.ImageList = Nothing
        Me.cbo_Pays.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Pays.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Pays.LbtnButtonEnabled = False
        Me.cbo_Pays.Name = "cbo_Pays"
        Me.cbo_Pays.RbtnButtonEnabled = False
        Me.cbo_Pays.SelectedKey = Nothing
        Me.txt_Adresse_3.Autoscaling = True
        Me.txt_Adresse_3.BackColor = System.Drawing.Color.Transparent
        Me.txt_Adresse_3.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Adresse_3.BoxWidth = 160
        Me.txt_Adresse_3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Adresse_3, "txt_Adresse_3")
        Me.txt_Adresse_3.MinValue = -2147483648
        Me.txt_Adresse_3.Name = "txt_Adresse_3"
        Me.txt_Adresse_1.Autoscaling = True
        Me.txt_Adresse_1.BackColor = System.Drawing.Color.Transparent
        Me.txt_Adresse_1.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Adresse_1.BoxWidth = 160
        Me.txt_Adresse_1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Adresse_1, "txt_Adresse_1")
        Me.txt_Adresse_1.LabelUnderLine = False
        Me.txt_Adresse_1.MinValue = -2147483648
        Me.txt_Adresse_1.Name = "txt_Adresse_1"
        Me.txt_Adresse_2.Autoscaling = True
        Me.txt_Adresse_2.BackColor = System.Drawing.Color.Transparent
        Me.txt_Adresse_2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Adresse_2.BoxWidth = 160
        Me.txt_Adresse_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Adresse_2.LabelUnderLine = False
        resources.ApplyResources(Me.txt_Adresse_2, "txt_Adresse_2")
        Me.txt_Adresse_2.MinValue = -2147483648
        Me.txt_Adresse_2.Name = "txt_Adresse_2"
        Me.txt_Ville.Autoscaling = True
        Me.txt_Ville.BackColor = System.Drawing.Color.Transparent
        Me.txt_Ville.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Ville.BoxWidth = 108
        Me.txt_Ville.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Ville.LabelUnderLine = False
        resources.ApplyResources(Me.txt_Ville, "txt_Ville")
        Me.txt_Ville.MinValue = -2147483648
        Me.txt_Ville.Name = "txt_Ville"
        Me.txt_Code_postal.Autoscaling = True
        Me.txt_Code_postal.BackColor = System.Drawing.Color.Transparent
        Me.txt_Code_postal.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Code_postal.BoxWidth = 44
        Me.txt_Code_postal.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Code_postal, "txt_Code_postal")
        Me.txt_Code_postal.MinValue = -2147483648
        Me.txt_Code_postal.Name = "txt_Code_postal"
        Me.cbo_Potentiel.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Potentiel.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Potentiel, "cbo_Potentiel")
        Me.cbo_Potentiel.DropDownHeight = 106
        Me.cbo_Potentiel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Potentiel.DropDownWidth = 160
        Me.cbo_Potentiel.ImageList = Nothing
        Me.cbo_Potentiel.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Potentiel.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Potentiel.LbtnButtonEnabled = False
        Me.cbo_Potentiel.Name = "cbo_Potentiel"
        Me.cbo_Potentiel.RbtnButtonEnabled = False
        Me.cbo_Potentiel.SelectedKey = Nothing
        Me.cbo_Ambiance.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Ambiance.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Ambiance, "cbo_Ambiance")
        Me.cbo_Ambiance.DropDownHeight = 106
        Me.cbo_Ambiance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Ambiance.DropDownWidth = 160
        Me.cbo_Ambiance.ImageList = Nothing
        Me.cbo_Ambiance.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Ambiance.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Ambiance.LbtnButtonEnabled = False
        Me.cbo_Ambiance.Name = "cbo_Ambiance"
        Me.cbo_Ambiance.RbtnButtonEnabled = False
        Me.cbo_Ambiance.SelectedKey = Nothing
        Me.cbo_Categorie.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Categorie.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Categorie, "cbo_Categorie")
        Me.cbo_Categorie.DropDownHeight = 106
        Me.cbo_Categorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Categorie.DropDownWidth = 160
        Me.cbo_Categorie.ImageList = Nothing
        Me.cbo_Categorie.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Categorie.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Categorie.LbtnButtonEnabled = False
        Me.cbo_Categorie.Name = "cbo_Categorie"
        Me.cbo_Categorie.RbtnButtonEnabled = False
        Me.cbo_Categorie.SelectedKey = Nothing
        Me.txt_Memo_Sect_activite.Autoscaling = True
        Me.txt_Memo_Sect_activite.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo_Sect_activite.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Memo_Sect_activite.BoxWidth = 160
        Me.txt_Memo_Sect_activite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Memo_Sect_activite, "txt_Memo_Sect_activite")
        Me.txt_Memo_Sect_activite.MinValue = -2147483648
        Me.txt_Memo_Sect_activite.Multiline = True
        Me.txt_Memo_Sect_activite.Name = "txt_Memo_Sect_activite"
        Me.cbo_Sect_activite.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Sect_activite.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Sect_activite, "cbo_Sect_activite")
        Me.cbo_Sect_activite.DropDownHeight = 106
        Me.cbo_Sect_activite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Sect_activite.DropDownWidth = 160
        Me.cbo_Sect_activite.ImageList = Nothing
        Me.cbo_Sect_activite.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Sect_activite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Sect_activite.LbtnButtonEnabled = False
        Me.cbo_Sect_activite.Name = "cbo_Sect_activite"
        Me.cbo_Sect_activite.RbtnButtonEnabled = False
        Me.cbo_Sect_activite.SelectedKey = Nothing
        Me.txt_Teleph_princip.Autoscaling = True
        Me.txt_Teleph_princip.BackColor = System.Drawing.Color.Transparent
        Me.txt_Teleph_princip.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Teleph_princip.BoxWidth = 140
        Me.txt_Teleph_princip.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Teleph_princip, "txt_Teleph_princip")
        Me.txt_Teleph_princip.MaxLength = 25
        Me.txt_Teleph_princip.MinValue = -2147483648
        Me.txt_Teleph_princip.Name = "txt_Teleph_princip"
        Me.txt_Teleph_princip.RbtnEnabled = False
        Me.txt_Teleph_princip.RbtnImage = CType(resources.GetObject("txt_Teleph_princip.RbtnImage"), System.Drawing.Image)
        Me.txt_Teleph_princip.RbtnVisible = True
        Me.txt_Teleph_second.Autoscaling = True
        Me.txt_Teleph_second.BackColor = System.Drawing.Color.Transparent
        Me.txt_Teleph_second.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Teleph_second.BoxWidth = 140
        Me.txt_Teleph_second.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Teleph_second, "txt_Teleph_second")
        Me.txt_Teleph_second.MaxLength = 25
        Me.txt_Teleph_second.MinValue = -2147483648
        Me.txt_Teleph_second.Name = "txt_Teleph_second"
        Me.txt_Teleph_second.RbtnEnabled = False
        Me.txt_Teleph_second.RbtnImage = CType(resources.GetObject("txt_Teleph_second.RbtnImage"), System.Drawing.Image)
        Me.txt_Teleph_second.RbtnVisible = True
        Me.txt_site_web.Autoscaling = True
        Me.txt_site_web.BackColor = System.Drawing.Color.Transparent
        Me.txt_site_web.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_site_web.BoxWidth = 160
        Me.txt_site_web.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_site_web, "txt_site_web")
        Me.txt_site_web.LbtnImage = CType(resources.GetObject("txt_site_web.LbtnImage"), System.Drawing.Image)
        Me.txt_site_web.LbtnVisible = True
        Me.txt_site_web.MinValue = -2147483648
        Me.txt_site_web.Name = "txt_site_web"
        Me.txt_FAx.Autoscaling = True
        Me.txt_FAx.BackColor = System.Drawing.Color.Transparent
        Me.txt_FAx.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FAx.BoxWidth = 140
        Me.txt_FAx.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FAx, "txt_FAx")
        Me.txt_FAx.MaxLength = 25
        Me.txt_FAx.MinValue = -2147483648
        Me.txt_FAx.Name = "txt_FAx"
        Me.txt_FAx.RbtnEnabled = False
        Me.txt_FAx.RbtnImage = CType(resources.GetObject("txt_FAx.RbtnImage"), System.Drawing.Image)
        Me.txt_FAx.RbtnVisible = True
        Me.txt_email.Autoscaling = True
        Me.txt_email.BackColor = System.Drawing.Color.Transparent
        Me.txt_email.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_email.BoxWidth = 160
        Me.txt_email.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_email, "txt_email")
        Me.txt_email.LbtnImage = CType(resources.GetObject("txt_email.LbtnImage"), System.Drawing.Image)
        Me.txt_email.LbtnVisible = True
        Me.txt_email.MinValue = -2147483648
        Me.txt_email.Name = "txt_email"
        Me.txt_Societe.Autoscaling = True
        Me.txt_Societe.BackColor = System.Drawing.Color.Transparent
        Me.txt_Societe.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Societe.BoxWidth = 453
        Me.txt_Societe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Societe, "txt_Societe")
        Me.txt_Societe.MinValue = -2147483648
        Me.txt_Societe.Name = "txt_Societe"
        Me.txt_Region.Autoscaling = True
        Me.txt_Region.BackColor = System.Drawing.Color.Transparent
        Me.txt_Region.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Region.BoxWidth = 160
        Me.txt_Region.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Region, "txt_Region")
        Me.txt_Region.LbtnImage = CType(resources.GetObject("txt_Region.LbtnImage"), System.Drawing.Image)
        Me.txt_Region.LbtnVisible = True
        Me.txt_Region.MinValue = -2147483648
        Me.txt_Region.Name = "txt_Region"
        Me.txt_Region.ReadOnly = True
        Me.txt_Etat_Province.Autoscaling = True
        Me.txt_Etat_Province.BackColor = System.Drawing.Color.Transparent
        Me.txt_Etat_Province.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Etat_Province.BoxWidth = 160
        Me.txt_Etat_Province.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Etat_Province, "txt_Etat_Province")
        Me.txt_Etat_Province.MinValue = -2147483648
        Me.txt_Etat_Province.Name = "txt_Etat_Province"
        Me.lin_General_1.BackColor = System.Drawing.Color.Transparent
        Me.lin_General_1.Epaisseur = 3
        Me.lin_General_1.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lin_General_1, "lin_General_1")
        Me.lin_General_1.Name = "lin_General_1"
        Me.lin_General_1.Style = CalreVo.Controls.VSLine.VSLine_STYLE.Color3D
        Me.lin_General_1.TabStop = False
        Me.ong_Detail.BackColor = System.Drawing.Color.Transparent
        Me.ong_Detail.Controls.Add(Me.cbo_Echeance)
        Me.ong_Detail.Controls.Add(Me.cbo_Mode_Reglement)
        Me.ong_Detail.Controls.Add(Me.txt_Montant_Encours)
        Me.ong_Detail.Controls.Add(Me.txt_Plafond_Autorise)
        Me.ong_Detail.Controls.Add(Me.txt_Effectif)
        Me.ong_Detail.Controls.Add(Me.cbo_Commercial)
        Me.ong_Detail.Controls.Add(Me.VsLine2)
        Me.ong_Detail.Controls.Add(Me.txt_Cod_fin_siret)
        Me.ong_Detail.Controls.Add(Me.dat_date_creation)
        Me.ong_Detail.Controls.Add(Me.txt_Cod_Naf)
        Me.ong_Detail.Controls.Add(Me.VsLine1)
        Me.ong_Detail.Controls.Add(Me.txt_Memo_Origin_contact)
        Me.ong_Detail.Controls.Add(Me.cbo_origine)
        Me.ong_Detail.Controls.Add(Me.cbo_Suivi_affaire)
        Me.ong_Detail.Controls.Add(Me.txt_Memo_Financier)
        Me.ong_Detail.Controls.Add(Me.cbo_Score)
        Me.ong_Detail.Controls.Add(Me.txt_Annee_score)
        Me.ong_Detail.Controls.Add(Me.txt_Annee_dern_res)
        Me.ong_Detail.Controls.Add(Me.txt_dern_res)
        Me.ong_Detail.Controls.Add(Me.txt_Annee_dern_CA)
        Me.ong_Detail.Controls.Add(Me.txt_Dern_CA_connu)
        Me.ong_Detail.Controls.Add(Me.txt_Cod_siren)
        Me.ong_Detail.Controls.Add(Me.cbo_Forme_juridique)
        Me.ong_Detail.Controls.Add(Me.cbo_Commercial_2)
        Me.ong_Detail.Controls.Add(Me.cbo_Commercial_3)
        Me.ong_Detail.Controls.Add(Me.txt_Lib_Naf)
        resources.ApplyResources(Me.ong_Detail, "ong_Detail")
        Me.ong_Detail.Name = "ong_Detail"
        Me.ong_Detail.UseVisualStyleBackColor = True
        Me.cbo_Echeance.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Echeance.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Echeance, "cbo_Echeance")
        Me.cbo_Echeance.DropDownHeight = 106
        Me.cbo_Echeance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Echeance.DropDownWidth = 121
        Me.cbo_Echeance.ImageList = Nothing
        Me.cbo_Echeance.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Echeance.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Echeance.LbtnButtonEnabled = False
        Me.cbo_Echeance.Name = "cbo_Echeance"
        Me.cbo_Echeance.RbtnButtonEnabled = False
        Me.cbo_Echeance.SelectedKey = Nothing
        Me.cbo_Mode_Reglement.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Mode_Reglement.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Mode_Reglement, "cbo_Mode_Reglement")
        Me.cbo_Mode_Reglement.DropDownHeight = 106
        Me.cbo_Mode_Reglement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Mode_Reglement.DropDownWidth = 121
        Me.cbo_Mode_Reglement.ImageList = Nothing
        Me.cbo_Mode_Reglement.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Mode_Reglement.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Mode_Reglement.LbtnButtonEnabled = False
        Me.cbo_Mode_Reglement.Name = "cbo_Mode_Reglement"
        Me.cbo_Mode_Reglement.RbtnButtonEnabled = False
        Me.cbo_Mode_Reglement.SelectedKey = Nothing
        Me.txt_Montant_Encours.Autoscaling = True
        Me.txt_Montant_Encours.BackColor = System.Drawing.Color.Transparent
        Me.txt_Montant_Encours.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Montant_Encours.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Montant_Encours.BoxWidth = 160
        Me.txt_Montant_Encours.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Montant_Encours, "txt_Montant_Encours")
        Me.txt_Montant_Encours.MaxValue = 1000000000
        Me.txt_Montant_Encours.MinValue = -1000000
        Me.txt_Montant_Encours.Name = "txt_Montant_Encours"
        Me.txt_Montant_Encours.ReadOnly = True
        Me.txt_Montant_Encours.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Montant_Encours.ThousandsVisible = True
        Me.txt_Montant_Encours.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        Me.txt_Plafond_Autorise.Autoscaling = True
        Me.txt_Plafond_Autorise.BackColor = System.Drawing.Color.Transparent
        Me.txt_Plafond_Autorise.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Plafond_Autorise.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Plafond_Autorise.BoxWidth = 160
        Me.txt_Plafond_Autorise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Plafond_Autorise, "txt_Plafond_Autorise")
        Me.txt_Plafond_Autorise.MaxValue = 1000000000
        Me.txt_Plafond_Autorise.MinValue = -1000000
        Me.txt_Plafond_Autorise.Name = "txt_Plafond_Autorise"
        Me.txt_Plafond_Autorise.ReadOnly = True
        Me.txt_Plafond_Autorise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Plafond_Autorise.ThousandsVisible = True
        Me.txt_Plafond_Autorise.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        Me.txt_Effectif.Autoscaling = True
        Me.txt_Effectif.BackColor = System.Drawing.Color.Transparent
        Me.txt_Effectif.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Effectif.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Effectif.BoxWidth = 159
        Me.txt_Effectif.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Effectif, "txt_Effectif")
        Me.txt_Effectif.MaxLength = 6
        Me.txt_Effectif.MaxValue = 100000
        Me.txt_Effectif.Name = "txt_Effectif"
        Me.txt_Effectif.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Effectif.ThousandsVisible = True
        Me.cbo_Commercial.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Commercial.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Commercial, "cbo_Commercial")
        Me.cbo_Commercial.DropDownHeight = 106
        Me.cbo_Commercial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Commercial.DropDownWidth = 121
        Me.cbo_Commercial.ImageList = Nothing
        Me.cbo_Commercial.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Commercial.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Commercial.LbtnButtonEnabled = False
        Me.cbo_Commercial.Name = "cbo_Commercial"
        Me.cbo_Commercial.RbtnButtonEnabled = False
        Me.cbo_Commercial.SelectedKey = Nothing
        Me.VsLine2.BackColor = System.Drawing.Color.Transparent
        Me.VsLine2.Epaisseur = 3
        Me.VsLine2.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.VsLine2, "VsLine2")
        Me.VsLine2.Name = "VsLine2"
        Me.VsLine2.Style = CalreVo.Controls.VSLine.VSLine_STYLE.Color3D
        Me.VsLine2.TabStop = False
        Me.txt_Cod_fin_siret.Autoscaling = True
        Me.txt_Cod_fin_siret.BackColor = System.Drawing.Color.Transparent
        Me.txt_Cod_fin_siret.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Cod_fin_siret.BoxWidth = 36
        Me.txt_Cod_fin_siret.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Cod_fin_siret, "txt_Cod_fin_siret")
        Me.txt_Cod_fin_siret.MaxLength = 5
        Me.txt_Cod_fin_siret.MinValue = -2147483648
        Me.txt_Cod_fin_siret.Name = "txt_Cod_fin_siret"
        Me.dat_date_creation.BackColor = System.Drawing.Color.Transparent
        Me.dat_date_creation.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_date_creation.BoxTime = New Date(CType(0, Long))
        resources.ApplyResources(Me.dat_date_creation, "dat_date_creation")
        Me.dat_date_creation.Controle_Reference = Nothing
        Me.dat_date_creation.Creneau = CType(30, Short)
        Me.dat_date_creation.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_date_creation.Name = "dat_date_creation"
        Me.dat_date_creation.ReadOnly = True
        Me.dat_date_creation.TimeBtnVisible = True
        Me.txt_Cod_Naf.Autoscaling = True
        Me.txt_Cod_Naf.BackColor = System.Drawing.Color.Transparent
        Me.txt_Cod_Naf.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Cod_Naf.BoxWidth = 40
        Me.txt_Cod_Naf.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cod_Naf.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Cod_Naf, "txt_Cod_Naf")
        Me.txt_Cod_Naf.MaxLength = 6
        Me.txt_Cod_Naf.MinValue = -2147483648
        Me.txt_Cod_Naf.Name = "txt_Cod_Naf"
        Me.VsLine1.BackColor = System.Drawing.Color.Transparent
        Me.VsLine1.Epaisseur = 3
        Me.VsLine1.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.VsLine1, "VsLine1")
        Me.VsLine1.Name = "VsLine1"
        Me.VsLine1.Style = CalreVo.Controls.VSLine.VSLine_STYLE.Color3D
        Me.VsLine1.TabStop = False
        Me.txt_Memo_Origin_contact.Autoscaling = True
        Me.txt_Memo_Origin_contact.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo_Origin_contact.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Memo_Origin_contact.BoxWidth = 160
        Me.txt_Memo_Origin_contact.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Memo_Origin_contact, "txt_Memo_Origin_contact")
        Me.txt_Memo_Origin_contact.MinValue = -2147483648
        Me.txt_Memo_Origin_contact.Multiline = True
        Me.txt_Memo_Origin_contact.Name = "txt_Memo_Origin_contact"
        Me.cbo_origine.BackColor = System.Drawing.Color.Transparent
        Me.cbo_origine.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_origine, "cbo_origine")
        Me.cbo_origine.DropDownHeight = 106
        Me.cbo_origine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_origine.DropDownWidth = 121
        Me.cbo_origine.ImageList = Nothing
        Me.cbo_origine.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_origine.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_origine.LbtnButtonEnabled = False
        Me.cbo_origine.Name = "cbo_origine"
        Me.cbo_origine.RbtnButtonEnabled = False
        Me.cbo_origine.SelectedKey = Nothing
        Me.cbo_Suivi_affaire.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Suivi_affaire.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Suivi_affaire, "cbo_Suivi_affaire")
        Me.cbo_Suivi_affaire.DropDownHeight = 106
        Me.cbo_Suivi_affaire.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Suivi_affaire.DropDownWidth = 121
        Me.cbo_Suivi_affaire.ImageList = Nothing
        Me.cbo_Suivi_affaire.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Suivi_affaire.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Suivi_affaire.LbtnButtonEnabled = False
        Me.cbo_Suivi_affaire.Name = "cbo_Suivi_affaire"
        Me.cbo_Suivi_affaire.RbtnButtonEnabled = False
        Me.cbo_Suivi_affaire.SelectedKey = Nothing
        Me.txt_Memo_Financier.Autoscaling = True
        Me.txt_Memo_Financier.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo_Financier.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Memo_Financier.BoxWidth = 472
        Me.txt_Memo_Financier.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Memo_Financier, "txt_Memo_Financier")
        Me.txt_Memo_Financier.MinValue = -2147483648
        Me.txt_Memo_Financier.Multiline = True
        Me.txt_Memo_Financier.Name = "txt_Memo_Financier"
        Me.cbo_Score.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Score.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Score, "cbo_Score")
        Me.cbo_Score.DropDownHeight = 106
        Me.cbo_Score.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Score.DropDownWidth = 121
        Me.cbo_Score.ImageList = Nothing
        Me.cbo_Score.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Score.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Score.LbtnButtonEnabled = False
        Me.cbo_Score.Name = "cbo_Score"
        Me.cbo_Score.RbtnButtonEnabled = False
        Me.cbo_Score.SelectedKey = Nothing
        Me.txt_Annee_score.Autoscaling = True
        Me.txt_Annee_score.BackColor = System.Drawing.Color.Transparent
        Me.txt_Annee_score.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Annee_score.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Annee_score.BoxWidth = 50
        Me.txt_Annee_score.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Annee_score, "txt_Annee_score")
        Me.txt_Annee_score.MaxLength = 4
        Me.txt_Annee_score.MaxValue = 2999
        Me.txt_Annee_score.MinValue = 1900
        Me.txt_Annee_score.Name = "txt_Annee_score"
        Me.txt_Annee_score.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txt_Annee_dern_res.Autoscaling = True
        Me.txt_Annee_dern_res.BackColor = System.Drawing.Color.Transparent
        Me.txt_Annee_dern_res.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Annee_dern_res.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Annee_dern_res.BoxWidth = 50
        Me.txt_Annee_dern_res.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Annee_dern_res, "txt_Annee_dern_res")
        Me.txt_Annee_dern_res.MaxLength = 4
        Me.txt_Annee_dern_res.MaxValue = 2999
        Me.txt_Annee_dern_res.MinValue = 1900
        Me.txt_Annee_dern_res.Name = "txt_Annee_dern_res"
        Me.txt_Annee_dern_res.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txt_dern_res.Autoscaling = True
        Me.txt_dern_res.BackColor = System.Drawing.Color.Transparent
        Me.txt_dern_res.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_dern_res.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_dern_res.BoxWidth = 160
        Me.txt_dern_res.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_dern_res, "txt_dern_res")
        Me.txt_dern_res.MaxValue = 1000000000
        Me.txt_dern_res.MinValue = -1000000
        Me.txt_dern_res.Name = "txt_dern_res"
        Me.txt_dern_res.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_dern_res.ThousandsVisible = True
        Me.txt_Annee_dern_CA.Autoscaling = True
        Me.txt_Annee_dern_CA.BackColor = System.Drawing.Color.Transparent
        Me.txt_Annee_dern_CA.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Annee_dern_CA.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Annee_dern_CA.BoxWidth = 50
        Me.txt_Annee_dern_CA.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Annee_dern_CA, "txt_Annee_dern_CA")
        Me.txt_Annee_dern_CA.MaxLength = 4
        Me.txt_Annee_dern_CA.MaxValue = 2999
        Me.txt_Annee_dern_CA.MinValue = 1900
        Me.txt_Annee_dern_CA.Name = "txt_Annee_dern_CA"
        Me.txt_Annee_dern_CA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txt_Dern_CA_connu.Autoscaling = True
        Me.txt_Dern_CA_connu.BackColor = System.Drawing.Color.Transparent
        Me.txt_Dern_CA_connu.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Dern_CA_connu.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Dern_CA_connu.BoxWidth = 160
        Me.txt_Dern_CA_connu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Dern_CA_connu, "txt_Dern_CA_connu")
        Me.txt_Dern_CA_connu.MaxValue = 1000000000
        Me.txt_Dern_CA_connu.MinValue = -1000000
        Me.txt_Dern_CA_connu.Name = "txt_Dern_CA_connu"
        Me.txt_Dern_CA_connu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Dern_CA_connu.ThousandsVisible = True
        Me.txt_Cod_siren.Autoscaling = True
        Me.txt_Cod_siren.BackColor = System.Drawing.Color.Transparent
        Me.txt_Cod_siren.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Cod_siren.BoxWidth = 60
        Me.txt_Cod_siren.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Cod_siren, "txt_Cod_siren")
        Me.txt_Cod_siren.MaxLength = 9
        Me.txt_Cod_siren.MinValue = -2147483648
        Me.txt_Cod_siren.Name = "txt_Cod_siren"
        Me.cbo_Forme_juridique.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Forme_juridique.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Forme_juridique, "cbo_Forme_juridique")
        Me.cbo_Forme_juridique.DropDownHeight = 106
        Me.cbo_Forme_juridique.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Forme_juridique.DropDownWidth = 121
        Me.cbo_Forme_juridique.ImageList = Nothing
        Me.cbo_Forme_juridique.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Forme_juridique.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Forme_juridique.LbtnButtonEnabled = False
        Me.cbo_Forme_juridique.Name = "cbo_Forme_juridique"
        Me.cbo_Forme_juridique.RbtnButtonEnabled = False
        Me.cbo_Forme_juridique.SelectedKey = Nothing
        Me.cbo_Commercial_2.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Commercial_2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Commercial_2, "cbo_Commercial_2")
        Me.cbo_Commercial_2.DropDownHeight = 106
        Me.cbo_Commercial_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Commercial_2.DropDownWidth = 121
        Me.cbo_Commercial_2.ImageList = Nothing
        Me.cbo_Commercial_2.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Commercial_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Commercial_2.LbtnButtonEnabled = False
        Me.cbo_Commercial_2.Name = "cbo_Commercial_2"
        Me.cbo_Commercial_2.RbtnButtonEnabled = False
        Me.cbo_Commercial_2.SelectedKey = Nothing
        Me.cbo_Commercial_3.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Commercial_3.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Commercial_3, "cbo_Commercial_3")
        Me.cbo_Commercial_3.DropDownHeight = 106
        Me.cbo_Commercial_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Commercial_3.DropDownWidth = 121
        Me.cbo_Commercial_3.ImageList = Nothing
        Me.cbo_Commercial_3.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Commercial_3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Commercial_3.LbtnButtonEnabled = False
        Me.cbo_Commercial_3.Name = "cbo_Commercial_3"
        Me.cbo_Commercial_3.RbtnButtonEnabled = False
        Me.cbo_Commercial_3.SelectedKey = Nothing
        Me.txt_Lib_Naf.Autoscaling = True
        Me.txt_Lib_Naf.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Naf.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Naf.BoxWidth = 140
        Me.txt_Lib_Naf.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Naf.LabelUnderLine = False
        resources.ApplyResources(Me.txt_Lib_Naf, "txt_Lib_Naf")
        Me.txt_Lib_Naf.MinValue = -2147483648
        Me.txt_Lib_Naf.Name = "txt_Lib_Naf"
        Me.txt_Lib_Naf.RbtnImage = CType(resources.GetObject("txt_Lib_Naf.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Naf.RbtnVisible = True
        Me.txt_Lib_Naf.ReadOnly = True
        Me.ong_ListePartenaires.BackColor = System.Drawing.Color.Transparent
        Me.ong_ListePartenaires.Controls.Add(Me.gri_ListePart)
        Me.ong_ListePartenaires.Controls.Add(Me.ts_Partenaire)
        resources.ApplyResources(Me.ong_ListePartenaires, "ong_ListePartenaires")
        Me.ong_ListePartenaires.Name = "ong_ListePartenaires"
        Me.ong_ListePartenaires.UseVisualStyleBackColor = True
        Me.gri_ListePart.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListePart.BackColor = System.Drawing.Color.White
        Me.gri_ListePart.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListePart.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListePart.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(Me.gri_ListePart, "gri_ListePart")
        Me.gri_ListePart.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListePart.CaptionVisible = False
        Me.gri_ListePart.ContextMenuStrip = Me.popr_ts_ListePartenaire
        Me.gri_ListePart.DataMember = ""
        Me.gri_ListePart.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListePart.ExportColumnHeaders = True
        Me.gri_ListePart.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListePart.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListePart.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListePart.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListePart.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListePart.Name = "gri_ListePart"
        Me.gri_ListePart.PreferredColumnWidth = 50
        Me.gri_ListePart.PreferredRowHeight = 15
        Me.gri_ListePart.ReadOnly = True
        Me.gri_ListePart.RowHeaderWidth = 30
        Me.gri_ListePart.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListePart.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListePart.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListePart.SelectionForeColor = System.Drawing.Color.White
        Me.popr_ts_ListePartenaire.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popr_ts_ListePartenaire.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_ModifierPartenaire})
        Me.popr_ts_ListePartenaire.Name = "popr_ts_ListePartenaire"
        resources.ApplyResources(Me.popr_ts_ListePartenaire, "popr_ts_ListePartenaire")
        Me.pop_ts_ModifierPartenaire.Name = "pop_ts_ModifierPartenaire"
        resources.ApplyResources(Me.pop_ts_ModifierPartenaire, "pop_ts_ModifierPartenaire")
        Me.ts_Partenaire.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Partenaire.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ts_Partenaire.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Partenaire_Modifier, Me.lbl_ts_Partenaire_Titre})
        resources.ApplyResources(Me.ts_Partenaire, "ts_Partenaire")
        Me.ts_Partenaire.Name = "ts_Partenaire"
        Me.btn_ts_Partenaire_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Partenaire_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Partenaire_Modifier, "btn_ts_Partenaire_Modifier")
        Me.btn_ts_Partenaire_Modifier.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Partenaire_Modifier.Name = "btn_ts_Partenaire_Modifier"
        Me.lbl_ts_Partenaire_Titre.Name = "lbl_ts_Partenaire_Titre"
        resources.ApplyResources(Me.lbl_ts_Partenaire_Titre, "lbl_ts_Partenaire_Titre")
        Me.ong_ListeConcurrents.BackColor = System.Drawing.Color.Transparent
        Me.ong_ListeConcurrents.Controls.Add(Me.gri_ListeConc)
        Me.ong_ListeConcurrents.Controls.Add(Me.ts_Concurrent)
        resources.ApplyResources(Me.ong_ListeConcurrents, "ong_ListeConcurrents")
        Me.ong_ListeConcurrents.Name = "ong_ListeConcurrents"
        Me.ong_ListeConcurrents.UseVisualStyleBackColor = True
        Me.gri_ListeConc.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeConc.BackColor = System.Drawing.Color.White
        Me.gri_ListeConc.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeConc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeConc.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(Me.gri_ListeConc, "gri_ListeConc")
        Me.gri_ListeConc.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeConc.CaptionVisible = False
        Me.gri_ListeConc.ContextMenuStrip = Me.popr_ts_ListeConcurrent
        Me.gri_ListeConc.DataMember = ""
        Me.gri_ListeConc.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeConc.ExportColumnHeaders = True
        Me.gri_ListeConc.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeConc.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeConc.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeConc.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeConc.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeConc.Name = "gri_ListeConc"
        Me.gri_ListeConc.PreferredColumnWidth = 50
        Me.gri_ListeConc.PreferredRowHeight = 15
        Me.gri_ListeConc.ReadOnly = True
        Me.gri_ListeConc.RowHeaderWidth = 30
        Me.gri_ListeConc.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeConc.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeConc.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeConc.SelectionForeColor = System.Drawing.Color.White
        Me.popr_ts_ListeConcurrent.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popr_ts_ListeConcurrent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_ModifierConcurrent})
        Me.popr_ts_ListeConcurrent.Name = "popr_ts_ListeConcurrent"
        resources.ApplyResources(Me.popr_ts_ListeConcurrent, "popr_ts_ListeConcurrent")
        Me.pop_ts_ModifierConcurrent.Name = "pop_ts_ModifierConcurrent"
        resources.ApplyResources(Me.pop_ts_ModifierConcurrent, "pop_ts_ModifierConcurrent")
        Me.ts_Concurrent.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Concurrent.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ts_Concurrent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Concurrent_Modifier, Me.lbl_ts_Concurrent_Titre})
        resources.ApplyResources(Me.ts_Concurrent, "ts_Concurrent")
        Me.ts_Concurrent.Name = "ts_Concurrent"
        Me.btn_ts_Concurrent_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Concurrent_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Concurrent_Modifier, "btn_ts_Concurrent_Modifier")
        Me.btn_ts_Concurrent_Modifier.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Concurrent_Modifier.Name = "btn_ts_Concurrent_Modifier"
        Me.lbl_ts_Concurrent_Titre.Name = "lbl_ts_Concurrent_Titre"
        resources.ApplyResources(Me.lbl_ts_Concurrent_Titre, "lbl_ts_Concurrent_Titre")
        Me.ong_Notes.BackColor = System.Drawing.Color.Transparent
        Me.ong_Notes.Controls.Add(Me.pan_ListeMemo_Bas)
        Me.ong_Notes.Controls.Add(Me.Split_Memo)
        Me.ong_Notes.Controls.Add(Me.pan_ListeMemo_Haut)
        resources.ApplyResources(Me.ong_Notes, "ong_Notes")
        Me.ong_Notes.Name = "ong_Notes"
        Me.ong_Notes.UseVisualStyleBackColor = True
        Me.pan_ListeMemo_Bas.BackColor = System.Drawing.Color.Transparent
        Me.pan_ListeMemo_Bas.Controls.Add(Me.txt_VisuMemo)
        Me.pan_ListeMemo_Bas.Controls.Add(Me.lvw_PJ)
        resources.ApplyResources(Me.pan_ListeMemo_Bas, "pan_ListeMemo_Bas")
        Me.pan_ListeMemo_Bas.Name = "pan_ListeMemo_Bas"
        Me.txt_VisuMemo.AllowDrop = True
        Me.txt_VisuMemo.BackColor = System.Drawing.SystemColors.Control
        Me.txt_VisuMemo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_VisuMemo.ContextMenuStrip = Me.popr_ts_ListeMemo
        resources.ApplyResources(Me.txt_VisuMemo, "txt_VisuMemo")
        Me.txt_VisuMemo.Name = "txt_VisuMemo"
        Me.txt_VisuMemo.ReadOnly = True
        Me.popr_ts_ListeMemo.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popr_ts_ListeMemo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_nouveauMemo, Me.pop_ts_ModifierMemo, Me.pop_ts_SupprimerMemo})
        Me.popr_ts_ListeMemo.Name = "popr_ts_ListeMemo"
        resources.ApplyResources(Me.popr_ts_ListeMemo, "popr_ts_ListeMemo")
        Me.pop_ts_nouveauMemo.Name = "pop_ts_nouveauMemo"
        resources.ApplyResources(Me.pop_ts_nouveauMemo, "pop_ts_nouveauMemo")
        Me.pop_ts_ModifierMemo.Name = "pop_ts_ModifierMemo"
        resources.ApplyResources(Me.pop_ts_ModifierMemo, "pop_ts_ModifierMemo")
        Me.pop_ts_SupprimerMemo.Name = "pop_ts_SupprimerMemo"
        resources.ApplyResources(Me.pop_ts_SupprimerMemo, "pop_ts_SupprimerMemo")
        resources.ApplyResources(Me.lvw_PJ, "lvw_PJ")
        Me.lvw_PJ.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvw_PJ.HideSelection = False
        Me.lvw_PJ.MultiSelect = False
        Me.lvw_PJ.Name = "lvw_PJ"
        Me.lvw_PJ.ShowGroups = False
        Me.lvw_PJ.UseCompatibleStateImageBehavior = False
        resources.ApplyResources(Me.Split_Memo, "Split_Memo")
        Me.Split_Memo.Name = "Split_Memo"
        Me.Split_Memo.TabStop = False
        Me.pan_ListeMemo_Haut.BackColor = System.Drawing.Color.Transparent
        Me.pan_ListeMemo_Haut.Controls.Add(Me.gri_ListeMemo)
        Me.pan_ListeMemo_Haut.Controls.Add(Me.pan_ListeMemo_Entete)
        Me.pan_ListeMemo_Haut.Controls.Add(Me.ts_Notes)
        resources.ApplyResources(Me.pan_ListeMemo_Haut, "pan_ListeMemo_Haut")
        Me.pan_ListeMemo_Haut.Name = "pan_ListeMemo_Haut"
        Me.gri_ListeMemo.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeMemo.BackColor = System.Drawing.Color.White
        Me.gri_ListeMemo.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeMemo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeMemo.CaptionBackColor = System.Drawing.SystemColors.Control
    End Sub
End Class
