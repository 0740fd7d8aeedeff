Partial Class frmDetailContact
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailContact))
        Me.bar_Statut = New System.Windows.Forms.StatusBar
        Me.bar_statut_PanelUser = New System.Windows.Forms.StatusBarPanel
        Me.bar_statut_PanelListe = New System.Windows.Forms.StatusBarPanel
        Me.bar_Statut_PanelMsg = New System.Windows.Forms.StatusBarPanel
        Me.ongr_Contact = New System.Windows.Forms.TabControl
        Me.ong_General = New System.Windows.Forms.TabPage
        Me.txt_Memo_Titre = New CalreVo.Controls.VSTextBox
        Me.txt_Lib_Etablis = New CalreVo.Controls.VSTextBox
        Me.chk_Principal_Etablis = New CalreVo.Controls.VSCheckBox
        Me.txt_Lib_Societe = New CalreVo.Controls.VSTextBox
        Me.chk_Principal = New CalreVo.Controls.VSCheckBox
        Me.chk_Signataire = New CalreVo.Controls.VSCheckBox
        Me.chk_Decideur = New CalreVo.Controls.VSCheckBox
        Me.lin_Contact_3 = New CalreVo.Controls.VSLine
        Me.dat_date_naissance = New CalreVo.Controls.VSDateTimeBox
        Me.lin_Contact_2 = New CalreVo.Controls.VSLine
        Me.lin_Contact_1 = New CalreVo.Controls.VSLine
        Me.txt_email_perso = New CalreVo.Controls.VSEmailTextBox
        Me.txt_Portable_perso = New CalreVo.Controls.VSPhoneTextBox
        Me.txt_Telephone_perso = New CalreVo.Controls.VSPhoneTextBox
        Me.cbo_Nationalite = New CalreVo.Controls.VSComboBox
        Me.txt_Prenom_assistant = New CalreVo.Controls.VSTextBox
        Me.txt_Nom_assistant = New CalreVo.Controls.VSTextBox
        Me.txt_Pager = New CalreVo.Controls.VSPhoneTextBox
        Me.txt_Portable_pro = New CalreVo.Controls.VSPhoneTextBox
        Me.cbo_Service = New CalreVo.Controls.VSComboBox
        Me.cbo_Titre = New CalreVo.Controls.VSComboBox
        Me.cbo_Civilite = New CalreVo.Controls.VSComboBox
        Me.txt_Prenom = New CalreVo.Controls.VSTextBox
        Me.txt_Telephone_1 = New CalreVo.Controls.VSPhoneTextBox
        Me.txt_Telephone_2 = New CalreVo.Controls.VSPhoneTextBox
        Me.txt_Fax = New CalreVo.Controls.VSPhoneTextBox
        Me.txt_email_pro = New CalreVo.Controls.VSEmailTextBox
        Me.txt_Nom = New CalreVo.Controls.VSTextBox
        Me.ong_Notes = New System.Windows.Forms.TabPage
        Me.pan_ListeMemo_Bas = New System.Windows.Forms.Panel
        Me.txt_VisuMemo = New CalreVo.Controls.VSRichTextBox
        Me.popr_ts_ListeMemo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_nouveauMemo = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_ModifierMemo = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_SupprimerMemo = New System.Windows.Forms.ToolStripMenuItem
        Me.lvw_PJ = New System.Windows.Forms.ListView
        Me.Split_Memo = New System.Windows.Forms.Splitter
        Me.pan_ListeMemo_Haut = New System.Windows.Forms.Panel
        Me.gri_ListeMemo = New CalreVo.Controls.VSDataGrid
        Me.pan_ListeMemo_Entete = New System.Windows.Forms.Panel
        Me.cbo_UserCreationMemo = New CalreVo.Controls.VSComboBox
        Me.cbo_CategorieMemo = New CalreVo.Controls.VSComboBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btn_ts_Memo_Supprimer = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Memo_Modifier = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Memo_Nouveau = New System.Windows.Forms.ToolStripButton
        Me.ong_ListeOpportunites = New System.Windows.Forms.TabPage
        Me.gri_ListeOpport = New CalreVo.Controls.VSDataGrid
        Me.popr_ts_ListeOpport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauOpport = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_ModifierOpport = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_SupprimerOpport = New System.Windows.Forms.ToolStripMenuItem
        Me.ts_Opport = New System.Windows.Forms.ToolStrip
        Me.btn_ts_Opport_Supprimer = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Opport_Modifier = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Opport_Nouveau = New System.Windows.Forms.ToolStripButton
        Me.lbl_ts_Opport_Titre = New System.Windows.Forms.ToolStripLabel
        Me.pan_ListeOpport_1 = New System.Windows.Forms.Panel
        Me.cbo_VoirOpport = New CalreVo.Controls.VSComboBox
        Me.chk_FiltreOpport_Societe = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chk_FiltreOpport_Conc = New System.Windows.Forms.CheckBox
        Me.chk_FiltreOpport_Part = New System.Windows.Forms.CheckBox
        Me.chk_FiltreOpport_Cloture = New System.Windows.Forms.CheckBox
        Me.ong_ListeRdv = New System.Windows.Forms.TabPage
        Me.gri_ListeRdv = New CalreVo.Controls.VSDataGrid
        Me.ts_Rdv = New System.Windows.Forms.ToolStrip
        Me.btn_ts_Rdv_Supprimer = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Rdv_Modifier = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Rdv_Nouveau = New System.Windows.Forms.ToolStripButton
        Me.lbl_ts_Rdv_Titre = New System.Windows.Forms.ToolStripLabel
        Me.pan_Rdv = New System.Windows.Forms.Panel
        Me.cbo_RdvFamRdv = New CalreVo.Controls.VSComboBox
        Me.chk_FiltreRdv_Passe = New System.Windows.Forms.CheckBox
        Me.chk_FiltreRdv_Mes = New System.Windows.Forms.CheckBox
        Me.cbo_RdvOrganisateur = New CalreVo.Controls.VSComboBox
        Me.mnur_Principal = New System.Windows.Forms.MenuStrip
        Me.mnut_Fichier = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Enregistrer_Fermer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Enregistrer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Enregistrer_Nouveau = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_Fichier_1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Supprimer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Reactiver = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_Fichier_2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Configurer_Impression = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Apercu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Imprimer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_Fichier_3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Quitter = New System.Windows.Forms.ToolStripMenuItem
        Me.mnut_Edition = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Couper = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Copier = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Coller = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_Edition_1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_SelectionnerTout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnut_Affichage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_AllerA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_AllerGeneral = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_AllerOpportunites = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_Affichage_1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_Precedent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Element_Precedent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Element_Premier = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Suivant = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Element_Suivant = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_Element_Dernier = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_sep_Affichage_2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnu_BarreOutlook = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_BarreOutils = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_BarreStatut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnut_Opportunites = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_NouveauOpport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_ModifierOpportunite = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_SupprimerOpportunite = New System.Windows.Forms.ToolStripMenuItem
        Me.mnut_Rdv = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_NouveauRdv = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_ModifierRdv = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_SupprimerRdv = New System.Windows.Forms.ToolStripMenuItem
        Me.mnut_Memo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_NouveauMemo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_ModifierMemo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_SupprimerMemo = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.ts_Outils = New System.Windows.Forms.ToolStrip
        Me.btn_ts_Outils_Enregistrer_Fermer = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Enregistrer = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Enregistrer_Nouveau = New System.Windows.Forms.ToolStripButton
        Me.ts_Outils_Sep2 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Outils_Supprimer = New System.Windows.Forms.ToolStripButton
        Me.ts_Outils_Sep3 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Outils_Apercu = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Imprimer = New System.Windows.Forms.ToolStripButton
        Me.ts_Outils_Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Outils_Couper = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Copier = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Coller = New System.Windows.Forms.ToolStripButton
        Me.ts_Outils_Sep5 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Outils_LivreBord_Precedent = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_LivreBord_Suivant = New System.Windows.Forms.ToolStripButton
        Me.ts_Outils_Sep6 = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Outils_Element_Premier = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Element_Precedent = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Element_Suivant = New System.Windows.Forms.ToolStripButton
        Me.btn_ts_Outils_Element_Dernier = New System.Windows.Forms.ToolStripButton
        Me.ts_Outils_Sep_Action = New System.Windows.Forms.ToolStripSeparator
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide = New System.Windows.Forms.ToolStripButton
        Me.lbl_ts_Annule = New System.Windows.Forms.ToolStripLabel
        Me.Pan_bar_Outlook = New System.Windows.Forms.Panel
        Me.ts_bar_Outlook = New CalreVo.Controls.VSTabControl
        Me.ts_cat_Donnees = New System.Windows.Forms.TabPage
        Me.ts_Donnees = New System.Windows.Forms.ToolStrip
        Me.ts_btn_General = New System.Windows.Forms.ToolStripButton
        Me.ts_btn_ListeOpportunites = New System.Windows.Forms.ToolStripButton
        Me.ts_btn_ListeRdv = New System.Windows.Forms.ToolStripButton
        Me.popr_ts_ListeRdv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauRdv = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_ModifierRdv = New System.Windows.Forms.ToolStripMenuItem
        Me.pop_ts_SupprimerRdv = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.bar_statut_PanelUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_statut_PanelListe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_Statut_PanelMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ongr_Contact.SuspendLayout()
        Me.ong_General.SuspendLayout()
        Me.ong_Notes.SuspendLayout()
        Me.pan_ListeMemo_Bas.SuspendLayout()
        Me.popr_ts_ListeMemo.SuspendLayout()
        Me.pan_ListeMemo_Haut.SuspendLayout()
        CType(Me.gri_ListeMemo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_ListeMemo_Entete.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ong_ListeOpportunites.SuspendLayout()
        CType(Me.gri_ListeOpport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeOpport.SuspendLayout()
        Me.ts_Opport.SuspendLayout()
        Me.pan_ListeOpport_1.SuspendLayout()
        Me.ong_ListeRdv.SuspendLayout()
        CType(Me.gri_ListeRdv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Rdv.SuspendLayout()
        Me.pan_Rdv.SuspendLayout()
        Me.mnur_Principal.SuspendLayout()
        Me.ts_Outils.SuspendLayout()
        Me.Pan_bar_Outlook.SuspendLayout()
        Me.ts_bar_Outlook.SuspendLayout()
        Me.ts_cat_Donnees.SuspendLayout()
        Me.ts_Donnees.SuspendLayout()
        Me.popr_ts_ListeRdv.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Statut
        '
        resources.ApplyResources(Me.bar_Statut, "bar_Statut")
        Me.bar_Statut.Name = "bar_Statut"
        Me.bar_Statut.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.bar_statut_PanelUser, Me.bar_statut_PanelListe, Me.bar_Statut_PanelMsg})
        Me.bar_Statut.ShowPanels = True
        Me.bar_Statut.SizingGrip = False
        '
        'bar_statut_PanelUser
        '
        resources.ApplyResources(Me.bar_statut_PanelUser, "bar_statut_PanelUser")
        '
        'bar_statut_PanelListe
        '
        resources.ApplyResources(Me.bar_statut_PanelListe, "bar_statut_PanelListe")
        '
        'bar_Statut_PanelMsg
        '
        Me.bar_Statut_PanelMsg.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        resources.ApplyResources(Me.bar_Statut_PanelMsg, "bar_Statut_PanelMsg")
        '
        'ongr_Contact
        '
        Me.ongr_Contact.Controls.Add(Me.ong_General)
        Me.ongr_Contact.Controls.Add(Me.ong_Notes)
        Me.ongr_Contact.Controls.Add(Me.ong_ListeOpportunites)
        Me.ongr_Contact.Controls.Add(Me.ong_ListeRdv)
        resources.ApplyResources(Me.ongr_Contact, "ongr_Contact")
        Me.ongr_Contact.Name = "ongr_Contact"
        Me.ongr_Contact.SelectedIndex = 0
        '
        'ong_General
        '
        Me.ong_General.BackColor = System.Drawing.SystemColors.Window
        Me.ong_General.Controls.Add(Me.txt_Memo_Titre)
        Me.ong_General.Controls.Add(Me.txt_Lib_Etablis)
        Me.ong_General.Controls.Add(Me.chk_Principal_Etablis)
        Me.ong_General.Controls.Add(Me.txt_Lib_Societe)
        Me.ong_General.Controls.Add(Me.chk_Principal)
        Me.ong_General.Controls.Add(Me.chk_Signataire)
        Me.ong_General.Controls.Add(Me.chk_Decideur)
        Me.ong_General.Controls.Add(Me.lin_Contact_3)
        Me.ong_General.Controls.Add(Me.dat_date_naissance)
        Me.ong_General.Controls.Add(Me.lin_Contact_2)
        Me.ong_General.Controls.Add(Me.lin_Contact_1)
        Me.ong_General.Controls.Add(Me.txt_email_perso)
        Me.ong_General.Controls.Add(Me.txt_Portable_perso)
        Me.ong_General.Controls.Add(Me.txt_Telephone_perso)
        Me.ong_General.Controls.Add(Me.cbo_Nationalite)
        Me.ong_General.Controls.Add(Me.txt_Prenom_assistant)
        Me.ong_General.Controls.Add(Me.txt_Nom_assistant)
        Me.ong_General.Controls.Add(Me.txt_Pager)
        Me.ong_General.Controls.Add(Me.txt_Portable_pro)
        Me.ong_General.Controls.Add(Me.cbo_Service)
        Me.ong_General.Controls.Add(Me.cbo_Titre)
        Me.ong_General.Controls.Add(Me.cbo_Civilite)
        Me.ong_General.Controls.Add(Me.txt_Prenom)
        Me.ong_General.Controls.Add(Me.txt_Telephone_1)
        Me.ong_General.Controls.Add(Me.txt_Telephone_2)
        Me.ong_General.Controls.Add(Me.txt_Fax)
        Me.ong_General.Controls.Add(Me.txt_email_pro)
        Me.ong_General.Controls.Add(Me.txt_Nom)
        resources.ApplyResources(Me.ong_General, "ong_General")
        Me.ong_General.Name = "ong_General"
        '
        'txt_Memo_Titre
        '
        Me.txt_Memo_Titre.Autoscaling = True
        Me.txt_Memo_Titre.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo_Titre.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Memo_Titre.BoxWidth = 160
        Me.txt_Memo_Titre.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Memo_Titre, "txt_Memo_Titre")
        Me.txt_Memo_Titre.MaxLength = 32767
        Me.txt_Memo_Titre.MinValue = -2147483648
        Me.txt_Memo_Titre.Multiline = True
        Me.txt_Memo_Titre.Name = "txt_Memo_Titre"
        '
        'txt_Lib_Etablis
        '
        Me.txt_Lib_Etablis.Autoscaling = True
        Me.txt_Lib_Etablis.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Etablis.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Etablis.BoxWidth = 140
        resources.ApplyResources(Me.txt_Lib_Etablis, "txt_Lib_Etablis")
        Me.txt_Lib_Etablis.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Etablis.LbtnImage = CType(resources.GetObject("txt_Lib_Etablis.LbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Etablis.LbtnVisible = True
        Me.txt_Lib_Etablis.MaxLength = 32767
        Me.txt_Lib_Etablis.MinValue = -2147483648
        Me.txt_Lib_Etablis.Name = "txt_Lib_Etablis"
        Me.txt_Lib_Etablis.RbtnImage = CType(resources.GetObject("txt_Lib_Etablis.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Etablis.RbtnVisible = True
        Me.txt_Lib_Etablis.ReadOnly = True
        '
        'chk_Principal_Etablis
        '
        Me.chk_Principal_Etablis.BackColor = System.Drawing.Color.Transparent
        Me.chk_Principal_Etablis.ImageList = Nothing
        resources.ApplyResources(Me.chk_Principal_Etablis, "chk_Principal_Etablis")
        Me.chk_Principal_Etablis.Name = "chk_Principal_Etablis"
        Me.chk_Principal_Etablis.RbtnButtonEnabled = False
        '
        'txt_Lib_Societe
        '
        Me.txt_Lib_Societe.Autoscaling = True
        Me.txt_Lib_Societe.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Societe.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Societe.BoxWidth = 140
        resources.ApplyResources(Me.txt_Lib_Societe, "txt_Lib_Societe")
        Me.txt_Lib_Societe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Societe.LbtnImage = CType(resources.GetObject("txt_Lib_Societe.LbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Societe.LbtnVisible = True
        Me.txt_Lib_Societe.MaxLength = 32767
        Me.txt_Lib_Societe.MinValue = -2147483648
        Me.txt_Lib_Societe.Name = "txt_Lib_Societe"
        Me.txt_Lib_Societe.RbtnImage = CType(resources.GetObject("txt_Lib_Societe.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Societe.RbtnVisible = True
        Me.txt_Lib_Societe.ReadOnly = True
        '
        'chk_Principal
        '
        Me.chk_Principal.BackColor = System.Drawing.Color.Transparent
        Me.chk_Principal.ImageList = Nothing
        resources.ApplyResources(Me.chk_Principal, "chk_Principal")
        Me.chk_Principal.Name = "chk_Principal"
        Me.chk_Principal.RbtnButtonEnabled = False
        '
        'chk_Signataire
        '
        Me.chk_Signataire.BackColor = System.Drawing.Color.Transparent
        Me.chk_Signataire.ImageList = Nothing
        resources.ApplyResources(Me.chk_Signataire, "chk_Signataire")
        Me.chk_Signataire.Name = "chk_Signataire"
        Me.chk_Signataire.RbtnButtonEnabled = False
        '
        'chk_Decideur
        '
        Me.chk_Decideur.BackColor = System.Drawing.Color.Transparent
        Me.chk_Decideur.ImageList = Nothing
        resources.ApplyResources(Me.chk_Decideur, "chk_Decideur")
        Me.chk_Decideur.Name = "chk_Decideur"
        Me.chk_Decideur.RbtnButtonEnabled = False
        '
        'lin_Contact_3
        '
        Me.lin_Contact_3.BackColor = System.Drawing.Color.Transparent
        Me.lin_Contact_3.Epaisseur = 3
        Me.lin_Contact_3.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lin_Contact_3, "lin_Contact_3")
        Me.lin_Contact_3.Name = "lin_Contact_3"
        Me.lin_Contact_3.Style = CType(0, CalreVo.Controls.VSLine.VSLine_STYLE)
        Me.lin_Contact_3.TabStop = False
        '
        'dat_date_naissance
        '
        Me.dat_date_naissance.BackColor = System.Drawing.Color.Transparent
        Me.dat_date_naissance.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_date_naissance.BoxTime = New Date(CType(0, Long))
        resources.ApplyResources(Me.dat_date_naissance, "dat_date_naissance")
        Me.dat_date_naissance.Controle_Reference = Nothing
        Me.dat_date_naissance.Creneau = CType(30, Short)
        Me.dat_date_naissance.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_date_naissance.Name = "dat_date_naissance"
        Me.dat_date_naissance.TimeBtnVisible = True
        '
        'lin_Contact_2
        '
        Me.lin_Contact_2.BackColor = System.Drawing.Color.Transparent
        Me.lin_Contact_2.Epaisseur = 3
        Me.lin_Contact_2.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lin_Contact_2, "lin_Contact_2")
        Me.lin_Contact_2.Name = "lin_Contact_2"
        Me.lin_Contact_2.Style = CType(0, CalreVo.Controls.VSLine.VSLine_STYLE)
        Me.lin_Contact_2.TabStop = False
        '
        'lin_Contact_1
        '
        Me.lin_Contact_1.BackColor = System.Drawing.Color.Transparent
        Me.lin_Contact_1.Epaisseur = 3
        Me.lin_Contact_1.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lin_Contact_1, "lin_Contact_1")
        Me.lin_Contact_1.Name = "lin_Contact_1"
        Me.lin_Contact_1.Style = CType(0, CalreVo.Controls.VSLine.VSLine_STYLE)
        Me.lin_Contact_1.TabStop = False
        '
        'txt_email_perso
        '
        Me.txt_email_perso.Autoscaling = True
        Me.txt_email_perso.BackColor = System.Drawing.Color.Transparent
        Me.txt_email_perso.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_email_perso.BoxWidth = 160
        Me.txt_email_perso.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_email_perso, "txt_email_perso")
        Me.txt_email_perso.LbtnImage = CType(resources.GetObject("txt_email_perso.LbtnImage"), System.Drawing.Image)
        Me.txt_email_perso.LbtnVisible = True
        Me.txt_email_perso.MaxLength = 32767
        Me.txt_email_perso.MinValue = -2147483648
        Me.txt_email_perso.Name = "txt_email_perso"
        '
        'txt_Portable_perso
        '
        Me.txt_Portable_perso.Autoscaling = True
        Me.txt_Portable_perso.BackColor = System.Drawing.Color.Transparent
        Me.txt_Portable_perso.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Portable_perso.BoxWidth = 140
        Me.txt_Portable_perso.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Portable_perso, "txt_Portable_perso")
        Me.txt_Portable_perso.MaxLength = 25
        Me.txt_Portable_perso.MinValue = -2147483648
        Me.txt_Portable_perso.Name = "txt_Portable_perso"
        Me.txt_Portable_perso.RbtnEnabled = False
        Me.txt_Portable_perso.RbtnImage = CType(resources.GetObject("txt_Portable_perso.RbtnImage"), System.Drawing.Image)
        Me.txt_Portable_perso.RbtnVisible = True
        '
        'txt_Telephone_perso
        '
        Me.txt_Telephone_perso.Autoscaling = True
        Me.txt_Telephone_perso.BackColor = System.Drawing.Color.Transparent
        Me.txt_Telephone_perso.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Telephone_perso.BoxWidth = 140
        Me.txt_Telephone_perso.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Telephone_perso, "txt_Telephone_perso")
        Me.txt_Telephone_perso.MaxLength = 25
        Me.txt_Telephone_perso.MinValue = -2147483648
        Me.txt_Telephone_perso.Name = "txt_Telephone_perso"
        Me.txt_Telephone_perso.RbtnEnabled = False
        Me.txt_Telephone_perso.RbtnImage = CType(resources.GetObject("txt_Telephone_perso.RbtnImage"), System.Drawing.Image)
        Me.txt_Telephone_perso.RbtnVisible = True
        '
        'cbo_Nationalite
        '
        Me.cbo_Nationalite.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Nationalite.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Nationalite, "cbo_Nationalite")
        Me.cbo_Nationalite.DropDownHeight = 106
        Me.cbo_Nationalite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Nationalite.DropDownWidth = 160
        Me.cbo_Nationalite.ImageList = Nothing
        Me.cbo_Nationalite.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Nationalite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Nationalite.LbtnButtonEnabled = False
        Me.cbo_Nationalite.Name = "cbo_Nationalite"
        Me.cbo_Nationalite.RbtnButtonEnabled = False
        Me.cbo_Nationalite.SelectedKey = Nothing
        '
        'txt_Prenom_assistant
        '
        Me.txt_Prenom_assistant.Autoscaling = True
        Me.txt_Prenom_assistant.BackColor = System.Drawing.Color.Transparent
        Me.txt_Prenom_assistant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Prenom_assistant.BoxWidth = 160
        Me.txt_Prenom_assistant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Prenom_assistant, "txt_Prenom_assistant")
        Me.txt_Prenom_assistant.MaxLength = 32767
        Me.txt_Prenom_assistant.MinValue = -2147483648
        Me.txt_Prenom_assistant.Name = "txt_Prenom_assistant"
        '
        'txt_Nom_assistant
        '
        Me.txt_Nom_assistant.Autoscaling = True
        Me.txt_Nom_assistant.BackColor = System.Drawing.Color.Transparent
        Me.txt_Nom_assistant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Nom_assistant.BoxWidth = 160
        Me.txt_Nom_assistant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Nom_assistant, "txt_Nom_assistant")
        Me.txt_Nom_assistant.MaxLength = 32767
        Me.txt_Nom_assistant.MinValue = -2147483648
        Me.txt_Nom_assistant.Name = "txt_Nom_assistant"
        '
        'txt_Pager
        '
        Me.txt_Pager.Autoscaling = True
        Me.txt_Pager.BackColor = System.Drawing.Color.Transparent
        Me.txt_Pager.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Pager.BoxWidth = 140
        Me.txt_Pager.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Pager, "txt_Pager")
        Me.txt_Pager.MaxLength = 25
        Me.txt_Pager.MinValue = -2147483648
        Me.txt_Pager.Name = "txt_Pager"
        Me.txt_Pager.RbtnEnabled = False
        Me.txt_Pager.RbtnImage = CType(resources.GetObject("txt_Pager.RbtnImage"), System.Drawing.Image)
        Me.txt_Pager.RbtnVisible = True
        '
        'txt_Portable_pro
        '
        Me.txt_Portable_pro.Autoscaling = True
        Me.txt_Portable_pro.BackColor = System.Drawing.Color.Transparent
        Me.txt_Portable_pro.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Portable_pro.BoxWidth = 140
        Me.txt_Portable_pro.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Portable_pro, "txt_Portable_pro")
        Me.txt_Portable_pro.MaxLength = 25
        Me.txt_Portable_pro.MinValue = -2147483648
        Me.txt_Portable_pro.Name = "txt_Portable_pro"
        Me.txt_Portable_pro.RbtnEnabled = False
        Me.txt_Portable_pro.RbtnImage = CType(resources.GetObject("txt_Portable_pro.RbtnImage"), System.Drawing.Image)
        Me.txt_Portable_pro.RbtnVisible = True
        '
        'cbo_Service
        '
        Me.cbo_Service.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Service.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Service, "cbo_Service")
        Me.cbo_Service.DropDownHeight = 106
        Me.cbo_Service.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Service.DropDownWidth = 160
        Me.cbo_Service.ImageList = Nothing
        Me.cbo_Service.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Service.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Service.LbtnButtonEnabled = False
        Me.cbo_Service.Name = "cbo_Service"
        Me.cbo_Service.RbtnButtonEnabled = False
        Me.cbo_Service.SelectedKey = Nothing
        '
        'cbo_Titre
        '
        Me.cbo_Titre.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Titre.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Titre, "cbo_Titre")
        Me.cbo_Titre.DropDownHeight = 106
        Me.cbo_Titre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Titre.DropDownWidth = 160
        Me.cbo_Titre.ImageList = Nothing
        Me.cbo_Titre.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Titre.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Titre.LbtnButtonEnabled = False
        Me.cbo_Titre.Name = "cbo_Titre"
        Me.cbo_Titre.RbtnButtonEnabled = False
        Me.cbo_Titre.SelectedKey = Nothing
        '
        'cbo_Civilite
        '
        Me.cbo_Civilite.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Civilite.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Civilite, "cbo_Civilite")
        Me.cbo_Civilite.DropDownHeight = 106
        Me.cbo_Civilite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Civilite.DropDownWidth = 160
        Me.cbo_Civilite.ImageList = Nothing
        Me.cbo_Civilite.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Civilite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Civilite.LbtnButtonEnabled = False
        Me.cbo_Civilite.Name = "cbo_Civilite"
        Me.cbo_Civilite.RbtnButtonEnabled = False
        Me.cbo_Civilite.SelectedKey = Nothing
        '
        'txt_Prenom
        '
        Me.txt_Prenom.Autoscaling = True
        Me.txt_Prenom.BackColor = System.Drawing.Color.Transparent
        Me.txt_Prenom.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Prenom.BoxWidth = 160
        Me.txt_Prenom.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Prenom, "txt_Prenom")
        Me.txt_Prenom.MaxLength = 32767
        Me.txt_Prenom.MinValue = -2147483648
        Me.txt_Prenom.Name = "txt_Prenom"
        '
        'txt_Telephone_1
        '
        Me.txt_Telephone_1.Autoscaling = True
        Me.txt_Telephone_1.BackColor = System.Drawing.Color.Transparent
        Me.txt_Telephone_1.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Telephone_1.BoxWidth = 140
        Me.txt_Telephone_1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Telephone_1, "txt_Telephone_1")
        Me.txt_Telephone_1.MaxLength = 25
        Me.txt_Telephone_1.MinValue = -2147483648
        Me.txt_Telephone_1.Name = "txt_Telephone_1"
        Me.txt_Telephone_1.RbtnEnabled = False
        Me.txt_Telephone_1.RbtnImage = CType(resources.GetObject("txt_Telephone_1.RbtnImage"), System.Drawing.Image)
        Me.txt_Telephone_1.RbtnVisible = True
        '
        'txt_Telephone_2
        '
        Me.txt_Telephone_2.Autoscaling = True
        Me.txt_Telephone_2.BackColor = System.Drawing.Color.Transparent
        Me.txt_Telephone_2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Telephone_2.BoxWidth = 140
        Me.txt_Telephone_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Telephone_2, "txt_Telephone_2")
        Me.txt_Telephone_2.MaxLength = 25
        Me.txt_Telephone_2.MinValue = -2147483648
        Me.txt_Telephone_2.Name = "txt_Telephone_2"
        Me.txt_Telephone_2.RbtnEnabled = False
        Me.txt_Telephone_2.RbtnImage = CType(resources.GetObject("txt_Telephone_2.RbtnImage"), System.Drawing.Image)
        Me.txt_Telephone_2.RbtnVisible = True
        '
        'txt_Fax
        '
        Me.txt_Fax.Autoscaling = True
        Me.txt_Fax.BackColor = System.Drawing.Color.Transparent
        Me.txt_Fax.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Fax.BoxWidth = 140
        Me.txt_Fax.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Fax, "txt_Fax")
        Me.txt_Fax.MaxLength = 25
        Me.txt_Fax.MinValue = -2147483648
        Me.txt_Fax.Name = "txt_Fax"
        Me.txt_Fax.RbtnEnabled = False
        Me.txt_Fax.RbtnImage = CType(resources.GetObject("txt_Fax.RbtnImage"), System.Drawing.Image)
        Me.txt_Fax.RbtnVisible = True
        '
        'txt_email_pro
        '
        Me.txt_email_pro.Autoscaling = True
        Me.txt_email_pro.BackColor = System.Drawing.Color.Transparent
        Me.txt_email_pro.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_email_pro.BoxWidth = 160
        Me.txt_email_pro.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_email_pro, "txt_email_pro")
        Me.txt_email_pro.LbtnImage = CType(resources.GetObject("txt_email_pro.LbtnImage"), System.Drawing.Image)
        Me.txt_email_pro.LbtnVisible = True
        Me.txt_email_pro.MaxLength = 32767
        Me.txt_email_pro.MinValue = -2147483648
        Me.txt_email_pro.Name = "txt_email_pro"
        '
        'txt_Nom
        '
        Me.txt_Nom.Autoscaling = True
        Me.txt_Nom.BackColor = System.Drawing.Color.Transparent
        Me.txt_Nom.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Nom.BoxWidth = 160
        Me.txt_Nom.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Nom, "txt_Nom")
        Me.txt_Nom.MaxLength = 32767
        Me.txt_Nom.MinValue = -2147483648
        Me.txt_Nom.Name = "txt_Nom"
        '
        'ong_Notes
        '
        Me.ong_Notes.BackColor = System.Drawing.SystemColors.Window
        Me.ong_Notes.Controls.Add(Me.pan_ListeMemo_Bas)
        Me.ong_Notes.Controls.Add(Me.Split_Memo)
        Me.ong_Notes.Controls.Add(Me.pan_ListeMemo_Haut)
        resources.ApplyResources(Me.ong_Notes, "ong_Notes")
        Me.ong_Notes.Name = "ong_Notes"
        '
        'pan_ListeMemo_Bas
        '
        Me.pan_ListeMemo_Bas.BackColor = System.Drawing.Color.Transparent
        Me.pan_ListeMemo_Bas.Controls.Add(Me.txt_VisuMemo)
        Me.pan_ListeMemo_Bas.Controls.Add(Me.lvw_PJ)
        resources.ApplyResources(Me.pan_ListeMemo_Bas, "pan_ListeMemo_Bas")
        Me.pan_ListeMemo_Bas.Name = "pan_ListeMemo_Bas"
        '
        'txt_VisuMemo
        '
        Me.txt_VisuMemo.AllowDrop = True
        Me.txt_VisuMemo.BackColor = System.Drawing.SystemColors.Control
        Me.txt_VisuMemo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_VisuMemo.ContextMenuStrip = Me.popr_ts_ListeMemo
        resources.ApplyResources(Me.txt_VisuMemo, "txt_VisuMemo")
        Me.txt_VisuMemo.Name = "txt_VisuMemo"
        Me.txt_VisuMemo.ReadOnly = True
        '
        'popr_ts_ListeMemo
        '
        Me.popr_ts_ListeMemo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_nouveauMemo, Me.pop_ts_ModifierMemo, Me.pop_ts_SupprimerMemo})
        Me.popr_ts_ListeMemo.Name = "popr_ts_ListeMemo"
        resources.ApplyResources(Me.popr_ts_ListeMemo, "popr_ts_ListeMemo")
        '
        'pop_ts_nouveauMemo
        '
        Me.pop_ts_nouveauMemo.MergeIndex = 0
        Me.pop_ts_nouveauMemo.Name = "pop_ts_nouveauMemo"
        resources.ApplyResources(Me.pop_ts_nouveauMemo, "pop_ts_nouveauMemo")
        '
        'pop_ts_ModifierMemo
        '
        Me.pop_ts_ModifierMemo.MergeIndex = 1
        Me.pop_ts_ModifierMemo.Name = "pop_ts_ModifierMemo"
        resources.ApplyResources(Me.pop_ts_ModifierMemo, "pop_ts_ModifierMemo")
        '
        'pop_ts_SupprimerMemo
        '
        Me.pop_ts_SupprimerMemo.MergeIndex = 2
        Me.pop_ts_SupprimerMemo.Name = "pop_ts_SupprimerMemo"
        resources.ApplyResources(Me.pop_ts_SupprimerMemo, "pop_ts_SupprimerMemo")
        '
        'lvw_PJ
        '
        resources.ApplyResources(Me.lvw_PJ, "lvw_PJ")
        Me.lvw_PJ.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvw_PJ.HideSelection = False
        Me.lvw_PJ.MultiSelect = False
        Me.lvw_PJ.Name = "lvw_PJ"
        Me.lvw_PJ.ShowGroups = False
        Me.lvw_PJ.UseCompatibleStateImageBehavior = False
        '
        'Split_Memo
        '
        resources.ApplyResources(Me.Split_Memo, "Split_Memo")
        Me.Split_Memo.Name = "Split_Memo"
        Me.Split_Memo.TabStop = False
        '
        'pan_ListeMemo_Haut
        '
        Me.pan_ListeMemo_Haut.BackColor = System.Drawing.Color.Transparent
        Me.pan_ListeMemo_Haut.Controls.Add(Me.gri_ListeMemo)
        Me.pan_ListeMemo_Haut.Controls.Add(Me.pan_ListeMemo_Entete)
        Me.pan_ListeMemo_Haut.Controls.Add(Me.ToolStrip1)
        resources.ApplyResources(Me.pan_ListeMemo_Haut, "pan_ListeMemo_Haut")
        Me.pan_ListeMemo_Haut.Name = "pan_ListeMemo_Haut"
        '
        'gri_ListeMemo
        '
        Me.gri_ListeMemo.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeMemo.BackColor = System.Drawing.Color.White
        Me.gri_ListeMemo.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeMemo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeMemo.CaptionBackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.gri_ListeMemo, "gri_ListeMemo")
        Me.gri_ListeMemo.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeMemo.CaptionVisible = False
        Me.gri_ListeMemo.ContextMenuStrip = Me.popr_ts_ListeMemo
        Me.gri_ListeMemo.DataMember = ""
        Me.gri_ListeMemo.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeMemo.ExportColumnHeaders = True
        Me.gri_ListeMemo.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeMemo.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeMemo.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeMemo.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeMemo.Name = "gri_ListeMemo"
        Me.gri_ListeMemo.PreferredColumnWidth = 50
        Me.gri_ListeMemo.PreferredRowHeight = 15
        Me.gri_ListeMemo.ReadOnly = True
        Me.gri_ListeMemo.RowHeaderWidth = 30
        Me.gri_ListeMemo.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeMemo.RowSelectionEnabled = False
        Me.gri_ListeMemo.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeMemo.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeMemo.SelectionForeColor = System.Drawing.Color.White
        '
        'pan_ListeMemo_Entete
        '
        Me.pan_ListeMemo_Entete.Controls.Add(Me.cbo_UserCreationMemo)
        Me.pan_ListeMemo_Entete.Controls.Add(Me.cbo_CategorieMemo)
        resources.ApplyResources(Me.pan_ListeMemo_Entete, "pan_ListeMemo_Entete")
        Me.pan_ListeMemo_Entete.Name = "pan_ListeMemo_Entete"
        '
        'cbo_UserCreationMemo
        '
        Me.cbo_UserCreationMemo.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_UserCreationMemo, "cbo_UserCreationMemo")
        Me.cbo_UserCreationMemo.DropDownHeight = 106
        Me.cbo_UserCreationMemo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_UserCreationMemo.DropDownWidth = 160
        Me.cbo_UserCreationMemo.ImageList = Nothing
        Me.cbo_UserCreationMemo.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_UserCreationMemo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_UserCreationMemo.LabelUnderLine = False
        Me.cbo_UserCreationMemo.LbtnButtonEnabled = False
        Me.cbo_UserCreationMemo.Name = "cbo_UserCreationMemo"
        Me.cbo_UserCreationMemo.RbtnButtonEnabled = False
        Me.cbo_UserCreationMemo.SelectedKey = Nothing
        '
        'cbo_CategorieMemo
        '
        Me.cbo_CategorieMemo.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_CategorieMemo, "cbo_CategorieMemo")
        Me.cbo_CategorieMemo.DropDownHeight = 106
        Me.cbo_CategorieMemo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_CategorieMemo.DropDownWidth = 160
        Me.cbo_CategorieMemo.ImageList = Nothing
        Me.cbo_CategorieMemo.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_CategorieMemo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_CategorieMemo.LabelUnderLine = False
        Me.cbo_CategorieMemo.LbtnButtonEnabled = False
        Me.cbo_CategorieMemo.Name = "cbo_CategorieMemo"
        Me.cbo_CategorieMemo.RbtnButtonEnabled = False
        Me.cbo_CategorieMemo.SelectedKey = Nothing
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Memo_Supprimer, Me.btn_ts_Memo_Modifier, Me.btn_ts_Memo_Nouveau})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btn_ts_Memo_Supprimer
        '
        Me.btn_ts_Memo_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Memo_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Memo_Supprimer.Image = My.Resources.resImages.supprimer
        Me.btn_ts_Memo_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Memo_Supprimer.Name = "btn_ts_Memo_Supprimer"
        resources.ApplyResources(Me.btn_ts_Memo_Supprimer, "btn_ts_Memo_Supprimer")
        '
        'btn_ts_Memo_Modifier
        '
        Me.btn_ts_Memo_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Memo_Modifier.Image = My.Resources.resImages.modifier
        Me.btn_ts_Memo_Modifier.Name = "btn_ts_Memo_Modifier"
        resources.ApplyResources(Me.btn_ts_Memo_Modifier, "btn_ts_Memo_Modifier")
        '
        'btn_ts_Memo_Nouveau
        '
        Me.btn_ts_Memo_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Memo_Nouveau.Image = My.Resources.resImages.creer
        Me.btn_ts_Memo_Nouveau.Name = "btn_ts_Memo_Nouveau"
        resources.ApplyResources(Me.btn_ts_Memo_Nouveau, "btn_ts_Memo_Nouveau")
        '
        'ong_ListeOpportunites
        '
        Me.ong_ListeOpportunites.BackColor = System.Drawing.SystemColors.Window
        Me.ong_ListeOpportunites.Controls.Add(Me.gri_ListeOpport)
        Me.ong_ListeOpportunites.Controls.Add(Me.ts_Opport)
        Me.ong_ListeOpportunites.Controls.Add(Me.pan_ListeOpport_1)
        resources.ApplyResources(Me.ong_ListeOpportunites, "ong_ListeOpportunites")
        Me.ong_ListeOpportunites.Name = "ong_ListeOpportunites"
        '
        'gri_ListeOpport
        '
        Me.gri_ListeOpport.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeOpport.BackColor = System.Drawing.Color.White
        Me.gri_ListeOpport.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeOpport.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeOpport.CaptionBackColor = System.Drawing.Color.LightGreen
        resources.ApplyResources(Me.gri_ListeOpport, "gri_ListeOpport")
        Me.gri_ListeOpport.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeOpport.CaptionVisible = False
        Me.gri_ListeOpport.ContextMenuStrip = Me.popr_ts_ListeOpport
        Me.gri_ListeOpport.DataMember = ""
        Me.gri_ListeOpport.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeOpport.ExportColumnHeaders = True
        Me.gri_ListeOpport.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeOpport.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeOpport.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeOpport.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeOpport.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeOpport.Name = "gri_ListeOpport"
        Me.gri_ListeOpport.PreferredColumnWidth = 50
        Me.gri_ListeOpport.PreferredRowHeight = 15
        Me.gri_ListeOpport.ReadOnly = True
        Me.gri_ListeOpport.RowHeaderWidth = 30
        Me.gri_ListeOpport.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeOpport.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeOpport.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeOpport.SelectionForeColor = System.Drawing.Color.White
        '
        'popr_ts_ListeOpport
        '
        Me.popr_ts_ListeOpport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauOpport, Me.pop_ts_ModifierOpport, Me.pop_ts_SupprimerOpport})
        Me.popr_ts_ListeOpport.Name = "popr_ts_ListeOpport"
        resources.ApplyResources(Me.popr_ts_ListeOpport, "popr_ts_ListeOpport")
        '
        'pop_ts_NouveauOpport
        '
        Me.pop_ts_NouveauOpport.MergeIndex = 0
        Me.pop_ts_NouveauOpport.Name = "pop_ts_NouveauOpport"
        resources.ApplyResources(Me.pop_ts_NouveauOpport, "pop_ts_NouveauOpport")
        '
        'pop_ts_ModifierOpport
        '
        Me.pop_ts_ModifierOpport.MergeIndex = 1
        Me.pop_ts_ModifierOpport.Name = "pop_ts_ModifierOpport"
        resources.ApplyResources(Me.pop_ts_ModifierOpport, "pop_ts_ModifierOpport")
        '
        'pop_ts_SupprimerOpport
        '
        Me.pop_ts_SupprimerOpport.MergeIndex = 2
        Me.pop_ts_SupprimerOpport.Name = "pop_ts_SupprimerOpport"
        resources.ApplyResources(Me.pop_ts_SupprimerOpport, "pop_ts_SupprimerOpport")
        '
        'ts_Opport
        '
        Me.ts_Opport.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Opport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Opport_Supprimer, Me.btn_ts_Opport_Modifier, Me.btn_ts_Opport_Nouveau, Me.lbl_ts_Opport_Titre})
        resources.ApplyResources(Me.ts_Opport, "ts_Opport")
        Me.ts_Opport.Name = "ts_Opport"
        '
        'btn_ts_Opport_Supprimer
        '
        Me.btn_ts_Opport_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Opport_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Opport_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Opport_Supprimer, "btn_ts_Opport_Supprimer")
        Me.btn_ts_Opport_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Opport_Supprimer.Name = "btn_ts_Opport_Supprimer"
        '
        'btn_ts_Opport_Modifier
        '
        Me.btn_ts_Opport_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Opport_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Opport_Modifier, "btn_ts_Opport_Modifier")
        Me.btn_ts_Opport_Modifier.Name = "btn_ts_Opport_Modifier"
        '
        'btn_ts_Opport_Nouveau
        '
        Me.btn_ts_Opport_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Opport_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Opport_Nouveau, "btn_ts_Opport_Nouveau")
        Me.btn_ts_Opport_Nouveau.Name = "btn_ts_Opport_Nouveau"
        '
        'lbl_ts_Opport_Titre
        '
        Me.lbl_ts_Opport_Titre.Name = "lbl_ts_Opport_Titre"
        resources.ApplyResources(Me.lbl_ts_Opport_Titre, "lbl_ts_Opport_Titre")
        '
        'pan_ListeOpport_1
        '
        Me.pan_ListeOpport_1.BackColor = System.Drawing.Color.Transparent
        Me.pan_ListeOpport_1.Controls.Add(Me.cbo_VoirOpport)
        Me.pan_ListeOpport_1.Controls.Add(Me.chk_FiltreOpport_Societe)
        Me.pan_ListeOpport_1.Controls.Add(Me.Label1)
        Me.pan_ListeOpport_1.Controls.Add(Me.chk_FiltreOpport_Conc)
        Me.pan_ListeOpport_1.Controls.Add(Me.chk_FiltreOpport_Part)
        Me.pan_ListeOpport_1.Controls.Add(Me.chk_FiltreOpport_Cloture)
        resources.ApplyResources(Me.pan_ListeOpport_1, "pan_ListeOpport_1")
        Me.pan_ListeOpport_1.Name = "pan_ListeOpport_1"
        '
        'cbo_VoirOpport
        '
        Me.cbo_VoirOpport.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_VoirOpport, "cbo_VoirOpport")
        Me.cbo_VoirOpport.DropDownHeight = 106
        Me.cbo_VoirOpport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_VoirOpport.DropDownWidth = 300
        Me.cbo_VoirOpport.ImageList = Nothing
        Me.cbo_VoirOpport.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_VoirOpport.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_VoirOpport.LbtnButtonEnabled = False
        Me.cbo_VoirOpport.Name = "cbo_VoirOpport"
        Me.cbo_VoirOpport.RbtnButtonEnabled = False
        Me.cbo_VoirOpport.SelectedKey = Nothing
        '
        'chk_FiltreOpport_Societe
        '
        resources.ApplyResources(Me.chk_FiltreOpport_Societe, "chk_FiltreOpport_Societe")
        Me.chk_FiltreOpport_Societe.Name = "chk_FiltreOpport_Societe"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'chk_FiltreOpport_Conc
        '
        resources.ApplyResources(Me.chk_FiltreOpport_Conc, "chk_FiltreOpport_Conc")
        Me.chk_FiltreOpport_Conc.Name = "chk_FiltreOpport_Conc"
        '
        'chk_FiltreOpport_Part
        '
        resources.ApplyResources(Me.chk_FiltreOpport_Part, "chk_FiltreOpport_Part")
        Me.chk_FiltreOpport_Part.Name = "chk_FiltreOpport_Part"
        '
        'chk_FiltreOpport_Cloture
        '
        resources.ApplyResources(Me.chk_FiltreOpport_Cloture, "chk_FiltreOpport_Cloture")
        Me.chk_FiltreOpport_Cloture.Name = "chk_FiltreOpport_Cloture"
        '
        'ong_ListeRdv
        '
        Me.ong_ListeRdv.BackColor = System.Drawing.SystemColors.Window
        Me.ong_ListeRdv.Controls.Add(Me.gri_ListeRdv)
        Me.ong_ListeRdv.Controls.Add(Me.ts_Rdv)
        Me.ong_ListeRdv.Controls.Add(Me.pan_Rdv)
        resources.ApplyResources(Me.ong_ListeRdv, "ong_ListeRdv")
        Me.ong_ListeRdv.Name = "ong_ListeRdv"
        '
        'gri_ListeRdv
        '
        Me.gri_ListeRdv.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeRdv.BackColor = System.Drawing.Color.White
        Me.gri_ListeRdv.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeRdv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeRdv.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(Me.gri_ListeRdv, "gri_ListeRdv")
        Me.gri_ListeRdv.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeRdv.CaptionVisible = False
        Me.gri_ListeRdv.DataMember = ""
        Me.gri_ListeRdv.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeRdv.ExportColumnHeaders = True
        Me.gri_ListeRdv.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeRdv.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeRdv.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeRdv.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeRdv.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeRdv.Name = "gri_ListeRdv"
        Me.gri_ListeRdv.PreferredColumnWidth = 50
        Me.gri_ListeRdv.PreferredRowHeight = 15
        Me.gri_ListeRdv.ReadOnly = True
        Me.gri_ListeRdv.RowHeaderWidth = 30
        Me.gri_ListeRdv.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeRdv.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeRdv.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeRdv.SelectionForeColor = System.Drawing.Color.White
        '
        'ts_Rdv
        '
        Me.ts_Rdv.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Rdv.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ts_Rdv.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Rdv_Supprimer, Me.btn_ts_Rdv_Modifier, Me.btn_ts_Rdv_Nouveau, Me.lbl_ts_Rdv_Titre})
        resources.ApplyResources(Me.ts_Rdv, "ts_Rdv")
        Me.ts_Rdv.Name = "ts_Rdv"
        '
        'btn_ts_Rdv_Supprimer
        '
        Me.btn_ts_Rdv_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Rdv_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Rdv_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Rdv_Supprimer, "btn_ts_Rdv_Supprimer")
        Me.btn_ts_Rdv_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Rdv_Supprimer.Name = "btn_ts_Rdv_Supprimer"
        '
        'btn_ts_Rdv_Modifier
        '
        Me.btn_ts_Rdv_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Rdv_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Rdv_Modifier, "btn_ts_Rdv_Modifier")
        Me.btn_ts_Rdv_Modifier.Name = "btn_ts_Rdv_Modifier"
        '
        'btn_ts_Rdv_Nouveau
        '
        Me.btn_ts_Rdv_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Rdv_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Rdv_Nouveau, "btn_ts_Rdv_Nouveau")
        Me.btn_ts_Rdv_Nouveau.Name = "btn_ts_Rdv_Nouveau"
        '
        'lbl_ts_Rdv_Titre
        '
        Me.lbl_ts_Rdv_Titre.Name = "lbl_ts_Rdv_Titre"
        resources.ApplyResources(Me.lbl_ts_Rdv_Titre, "lbl_ts_Rdv_Titre")
        '
        'pan_Rdv
        '
        Me.pan_Rdv.BackColor = System.Drawing.Color.Transparent
        Me.pan_Rdv.Controls.Add(Me.cbo_RdvFamRdv)
        Me.pan_Rdv.Controls.Add(Me.chk_FiltreRdv_Passe)
        Me.pan_Rdv.Controls.Add(Me.chk_FiltreRdv_Mes)
        Me.pan_Rdv.Controls.Add(Me.cbo_RdvOrganisateur)
        resources.ApplyResources(Me.pan_Rdv, "pan_Rdv")
        Me.pan_Rdv.Name = "pan_Rdv"
        '
        'cbo_RdvFamRdv
        '
        Me.cbo_RdvFamRdv.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_RdvFamRdv, "cbo_RdvFamRdv")
        Me.cbo_RdvFamRdv.DropDownHeight = 106
        Me.cbo_RdvFamRdv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_RdvFamRdv.DropDownWidth = 121
        Me.cbo_RdvFamRdv.ImageList = Nothing
        Me.cbo_RdvFamRdv.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_RdvFamRdv.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_RdvFamRdv.LbtnButtonEnabled = False
        Me.cbo_RdvFamRdv.Name = "cbo_RdvFamRdv"
        Me.cbo_RdvFamRdv.RbtnButtonEnabled = False
        Me.cbo_RdvFamRdv.SelectedKey = Nothing
        '
        'chk_FiltreRdv_Passe
        '
        resources.ApplyResources(Me.chk_FiltreRdv_Passe, "chk_FiltreRdv_Passe")
        Me.chk_FiltreRdv_Passe.Name = "chk_FiltreRdv_Passe"
        '
        'chk_FiltreRdv_Mes
        '
        resources.ApplyResources(Me.chk_FiltreRdv_Mes, "chk_FiltreRdv_Mes")
        Me.chk_FiltreRdv_Mes.Name = "chk_FiltreRdv_Mes"
        '
        'cbo_RdvOrganisateur
        '
        Me.cbo_RdvOrganisateur.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_RdvOrganisateur, "cbo_RdvOrganisateur")
        Me.cbo_RdvOrganisateur.DropDownHeight = 106
        Me.cbo_RdvOrganisateur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_RdvOrganisateur.DropDownWidth = 121
        Me.cbo_RdvOrganisateur.ImageList = Nothing
        Me.cbo_RdvOrganisateur.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_RdvOrganisateur.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_RdvOrganisateur.LbtnButtonEnabled = False
        Me.cbo_RdvOrganisateur.Name = "cbo_RdvOrganisateur"
        Me.cbo_RdvOrganisateur.RbtnButtonEnabled = False
        Me.cbo_RdvOrganisateur.SelectedKey = Nothing
        '
        'mnur_Principal
        '
        Me.mnur_Principal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnut_Fichier, Me.mnut_Edition, Me.mnut_Affichage, Me.mnut_Opportunites, Me.mnut_Rdv, Me.mnut_Memo})
        resources.ApplyResources(Me.mnur_Principal, "mnur_Principal")
        Me.mnur_Principal.Name = "mnur_Principal"
        '
        'mnut_Fichier
        '
        Me.mnut_Fichier.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Enregistrer_Fermer, Me.mnu_Enregistrer, Me.mnu_Enregistrer_Nouveau, Me.mnu_sep_Fichier_1, Me.mnu_Supprimer, Me.mnu_Reactiver, Me.mnu_sep_Fichier_2, Me.mnu_Configurer_Impression, Me.mnu_Apercu, Me.mnu_Imprimer, Me.mnu_sep_Fichier_3, Me.mnu_Quitter})
        Me.mnut_Fichier.MergeIndex = 0
        Me.mnut_Fichier.Name = "mnut_Fichier"
        resources.ApplyResources(Me.mnut_Fichier, "mnut_Fichier")
        '
        'mnu_Enregistrer_Fermer
        '
        Me.mnu_Enregistrer_Fermer.MergeIndex = 0
        Me.mnu_Enregistrer_Fermer.Name = "mnu_Enregistrer_Fermer"
        resources.ApplyResources(Me.mnu_Enregistrer_Fermer, "mnu_Enregistrer_Fermer")
        '
        'mnu_Enregistrer
        '
        Me.mnu_Enregistrer.MergeIndex = 1
        Me.mnu_Enregistrer.Name = "mnu_Enregistrer"
        resources.ApplyResources(Me.mnu_Enregistrer, "mnu_Enregistrer")
        '
        'mnu_Enregistrer_Nouveau
        '
        Me.mnu_Enregistrer_Nouveau.MergeIndex = 2
        Me.mnu_Enregistrer_Nouveau.Name = "mnu_Enregistrer_Nouveau"
        resources.ApplyResources(Me.mnu_Enregistrer_Nouveau, "mnu_Enregistrer_Nouveau")
        '
        'mnu_sep_Fichier_1
        '
        Me.mnu_sep_Fichier_1.MergeIndex = 3
        Me.mnu_sep_Fichier_1.Name = "mnu_sep_Fichier_1"
        resources.ApplyResources(Me.mnu_sep_Fichier_1, "mnu_sep_Fichier_1")
        '
        'mnu_Supprimer
        '
        Me.mnu_Supprimer.MergeIndex = 4
        Me.mnu_Supprimer.Name = "mnu_Supprimer"
        resources.ApplyResources(Me.mnu_Supprimer, "mnu_Supprimer")
        '
        'mnu_Reactiver
        '
        Me.mnu_Reactiver.MergeIndex = 5
        Me.mnu_Reactiver.Name = "mnu_Reactiver"
        resources.ApplyResources(Me.mnu_Reactiver, "mnu_Reactiver")
        '
        'mnu_sep_Fichier_2
        '
        Me.mnu_sep_Fichier_2.MergeIndex = 6
        Me.mnu_sep_Fichier_2.Name = "mnu_sep_Fichier_2"
        resources.ApplyResources(Me.mnu_sep_Fichier_2, "mnu_sep_Fichier_2")
        '
        'mnu_Configurer_Impression
        '
        Me.mnu_Configurer_Impression.MergeIndex = 7
        Me.mnu_Configurer_Impression.Name = "mnu_Configurer_Impression"
        resources.ApplyResources(Me.mnu_Configurer_Impression, "mnu_Configurer_Impression")
        '
        'mnu_Apercu
        '
        Me.mnu_Apercu.MergeIndex = 8
        Me.mnu_Apercu.Name = "mnu_Apercu"
        resources.ApplyResources(Me.mnu_Apercu, "mnu_Apercu")
        '
        'mnu_Imprimer
        '
        Me.mnu_Imprimer.MergeIndex = 9
        Me.mnu_Imprimer.Name = "mnu_Imprimer"
        resources.ApplyResources(Me.mnu_Imprimer, "mnu_Imprimer")
        '
        'mnu_sep_Fichier_3
        '
        Me.mnu_sep_Fichier_3.MergeIndex = 10
        Me.mnu_sep_Fichier_3.Name = "mnu_sep_Fichier_3"
        resources.ApplyResources(Me.mnu_sep_Fichier_3, "mnu_sep_Fichier_3")
        '
        'mnu_Quitter
        '
        Me.mnu_Quitter.MergeIndex = 11
        Me.mnu_Quitter.Name = "mnu_Quitter"
        resources.ApplyResources(Me.mnu_Quitter, "mnu_Quitter")
        '
        'mnut_Edition
        '
        Me.mnut_Edition.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Couper, Me.mnu_Copier, Me.mnu_Coller, Me.mnu_sep_Edition_1, Me.mnu_SelectionnerTout})
        Me.mnut_Edition.MergeIndex = 1
        Me.mnut_Edition.Name = "mnut_Edition"
        resources.ApplyResources(Me.mnut_Edition, "mnut_Edition")
        '
        'mnu_Couper
        '
        Me.mnu_Couper.MergeIndex = 0
        Me.mnu_Couper.Name = "mnu_Couper"
        resources.ApplyResources(Me.mnu_Couper, "mnu_Couper")
        '
        'mnu_Copier
        '
        Me.mnu_Copier.MergeIndex = 1
        Me.mnu_Copier.Name = "mnu_Copier"
        resources.ApplyResources(Me.mnu_Copier, "mnu_Copier")
        '
        'mnu_Coller
        '
        Me.mnu_Coller.MergeIndex = 2
        Me.mnu_Coller.Name = "mnu_Coller"
        resources.ApplyResources(Me.mnu_Coller, "mnu_Coller")
        '
        'mnu_sep_Edition_1
        '
        Me.mnu_sep_Edition_1.MergeIndex = 3
        Me.mnu_sep_Edition_1.Name = "mnu_sep_Edition_1"
        resources.ApplyResources(Me.mnu_sep_Edition_1, "mnu_sep_Edition_1")
        '
        'mnu_SelectionnerTout
        '
        Me.mnu_SelectionnerTout.MergeIndex = 4
        Me.mnu_SelectionnerTout.Name = "mnu_SelectionnerTout"
        resources.ApplyResources(Me.mnu_SelectionnerTout, "mnu_SelectionnerTout")
        '
        'mnut_Affichage
        '
        Me.mnut_Affichage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerA, Me.mnu_sep_Affichage_1, Me.mnu_Precedent, Me.mnu_Suivant, Me.mnu_sep_Affichage_2, Me.mnu_BarreOutlook, Me.mnu_BarreOutils, Me.mnu_BarreStatut})
        Me.mnut_Affichage.MergeIndex = 2
        Me.mnut_Affichage.Name = "mnut_Affichage"
        resources.ApplyResources(Me.mnut_Affichage, "mnut_Affichage")
        '
        'mnu_AllerA
        '
        Me.mnu_AllerA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerGeneral, Me.mnu_AllerOpportunites})
        Me.mnu_AllerA.MergeIndex = 0
        Me.mnu_AllerA.Name = "mnu_AllerA"
        resources.ApplyResources(Me.mnu_AllerA, "mnu_AllerA")
        '
        'mnu_AllerGeneral
        '
        Me.mnu_AllerGeneral.MergeIndex = 0
        Me.mnu_AllerGeneral.Name = "mnu_AllerGeneral"
        resources.ApplyResources(Me.mnu_AllerGeneral, "mnu_AllerGeneral")
        '
        'mnu_AllerOpportunites
        '
        Me.mnu_AllerOpportunites.MergeIndex = 1
        Me.mnu_AllerOpportunites.Name = "mnu_AllerOpportunites"
        resources.ApplyResources(Me.mnu_AllerOpportunites, "mnu_AllerOpportunites")
        '
        'mnu_sep_Affichage_1
        '
        Me.mnu_sep_Affichage_1.MergeIndex = 1
        Me.mnu_sep_Affichage_1.Name = "mnu_sep_Affichage_1"
        resources.ApplyResources(Me.mnu_sep_Affichage_1, "mnu_sep_Affichage_1")
        '
        'mnu_Precedent
        '
        Me.mnu_Precedent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Element_Precedent, Me.mnu_Element_Premier})
        Me.mnu_Precedent.MergeIndex = 2
        Me.mnu_Precedent.Name = "mnu_Precedent"
        resources.ApplyResources(Me.mnu_Precedent, "mnu_Precedent")
        '
        'mnu_Element_Precedent
        '
        Me.mnu_Element_Precedent.MergeIndex = 0
        Me.mnu_Element_Precedent.Name = "mnu_Element_Precedent"
        resources.ApplyResources(Me.mnu_Element_Precedent, "mnu_Element_Precedent")
        '
        'mnu_Element_Premier
        '
        Me.mnu_Element_Premier.MergeIndex = 1
        Me.mnu_Element_Premier.Name = "mnu_Element_Premier"
        resources.ApplyResources(Me.mnu_Element_Premier, "mnu_Element_Premier")
        '
        'mnu_Suivant
        '
        Me.mnu_Suivant.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Element_Suivant, Me.mnu_Element_Dernier})
        Me.mnu_Suivant.MergeIndex = 3
        Me.mnu_Suivant.Name = "mnu_Suivant"
        resources.ApplyResources(Me.mnu_Suivant, "mnu_Suivant")
        '
        'mnu_Element_Suivant
        '
        Me.mnu_Element_Suivant.MergeIndex = 0
        Me.mnu_Element_Suivant.Name = "mnu_Element_Suivant"
        resources.ApplyResources(Me.mnu_Element_Suivant, "mnu_Element_Suivant")
        '
        'mnu_Element_Dernier
        '
        Me.mnu_Element_Dernier.MergeIndex = 1
        Me.mnu_Element_Dernier.Name = "mnu_Element_Dernier"
        resources.ApplyResources(Me.mnu_Element_Dernier, "mnu_Element_Dernier")
        '
        'mnu_sep_Affichage_2
        '
        Me.mnu_sep_Affichage_2.MergeIndex = 4
        Me.mnu_sep_Affichage_2.Name = "mnu_sep_Affichage_2"
        resources.ApplyResources(Me.mnu_sep_Affichage_2, "mnu_sep_Affichage_2")
        '
        'mnu_BarreOutlook
        '
        Me.mnu_BarreOutlook.MergeIndex = 5
        Me.mnu_BarreOutlook.Name = "mnu_BarreOutlook"
        resources.ApplyResources(Me.mnu_BarreOutlook, "mnu_BarreOutlook")
        '
        'mnu_BarreOutils
        '
        Me.mnu_BarreOutils.MergeIndex = 6
        Me.mnu_BarreOutils.Name = "mnu_BarreOutils"
        resources.ApplyResources(Me.mnu_BarreOutils, "mnu_BarreOutils")
        '
        'mnu_BarreStatut
        '
        Me.mnu_BarreStatut.MergeIndex = 7
        Me.mnu_BarreStatut.Name = "mnu_BarreStatut"
        resources.ApplyResources(Me.mnu_BarreStatut, "mnu_BarreStatut")
        '
        'mnut_Opportunites
        '
        Me.mnut_Opportunites.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauOpport, Me.mnu_ModifierOpportunite, Me.mnu_SupprimerOpportunite})
        Me.mnut_Opportunites.MergeIndex = 4
        Me.mnut_Opportunites.Name = "mnut_Opportunites"
        resources.ApplyResources(Me.mnut_Opportunites, "mnut_Opportunites")
        '
        'mnu_NouveauOpport
        '
        Me.mnu_NouveauOpport.MergeIndex = 0
        Me.mnu_NouveauOpport.Name = "mnu_NouveauOpport"
        resources.ApplyResources(Me.mnu_NouveauOpport, "mnu_NouveauOpport")
        '
        'mnu_ModifierOpportunite
        '
        Me.mnu_ModifierOpportunite.MergeIndex = 1
        Me.mnu_ModifierOpportunite.Name = "mnu_ModifierOpportunite"
        resources.ApplyResources(Me.mnu_ModifierOpportunite, "mnu_ModifierOpportunite")
        '
        'mnu_SupprimerOpportunite
        '
        Me.mnu_SupprimerOpportunite.MergeIndex = 2
        Me.mnu_SupprimerOpportunite.Name = "mnu_SupprimerOpportunite"
        resources.ApplyResources(Me.mnu_SupprimerOpportunite, "mnu_SupprimerOpportunite")
        '
        'mnut_Rdv
        '
        Me.mnut_Rdv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauRdv, Me.mnu_ModifierRdv, Me.mnu_SupprimerRdv})
        Me.mnut_Rdv.MergeIndex = 6
        Me.mnut_Rdv.Name = "mnut_Rdv"
        resources.ApplyResources(Me.mnut_Rdv, "mnut_Rdv")
        '
        'mnu_NouveauRdv
        '
        Me.mnu_NouveauRdv.MergeIndex = 0
        Me.mnu_NouveauRdv.Name = "mnu_NouveauRdv"
        resources.ApplyResources(Me.mnu_NouveauRdv, "mnu_NouveauRdv")
        '
        'mnu_ModifierRdv
        '
        Me.mnu_ModifierRdv.MergeIndex = 1
        Me.mnu_ModifierRdv.Name = "mnu_ModifierRdv"
        resources.ApplyResources(Me.mnu_ModifierRdv, "mnu_ModifierRdv")
        '
        'mnu_SupprimerRdv
        '
        Me.mnu_SupprimerRdv.MergeIndex = 2
        Me.mnu_SupprimerRdv.Name = "mnu_SupprimerRdv"
        resources.ApplyResources(Me.mnu_SupprimerRdv, "mnu_SupprimerRdv")
        '
        'mnut_Memo
        '
        Me.mnut_Memo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauMemo, Me.mnu_ModifierMemo, Me.mnu_SupprimerMemo})
        Me.mnut_Memo.MergeIndex = 5
        Me.mnut_Memo.Name = "mnut_Memo"
        resources.ApplyResources(Me.mnut_Memo, "mnut_Memo")
        '
        'mnu_NouveauMemo
        '
        Me.mnu_NouveauMemo.MergeIndex = 0
        Me.mnu_NouveauMemo.Name = "mnu_NouveauMemo"
        resources.ApplyResources(Me.mnu_NouveauMemo, "mnu_NouveauMemo")
        '
        'mnu_ModifierMemo
        '
        Me.mnu_ModifierMemo.MergeIndex = 1
        Me.mnu_ModifierMemo.Name = "mnu_ModifierMemo"
        resources.ApplyResources(Me.mnu_ModifierMemo, "mnu_ModifierMemo")
        '
        'mnu_SupprimerMemo
        '
        Me.mnu_SupprimerMemo.MergeIndex = 2
        Me.mnu_SupprimerMemo.Name = "mnu_SupprimerMemo"
        resources.ApplyResources(Me.mnu_SupprimerMemo, "mnu_SupprimerMemo")
        '
        'ts_Outils
        '
        Me.ts_Outils.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Outils_Enregistrer_Fermer, Me.btn_ts_Outils_Enregistrer, Me.btn_ts_Outils_Enregistrer_Nouveau, Me.ts_Outils_Sep2, Me.btn_ts_Outils_Supprimer, Me.ts_Outils_Sep3, Me.btn_ts_Outils_Apercu, Me.btn_ts_Outils_Imprimer, Me.ts_Outils_Sep1, Me.btn_ts_Outils_Couper, Me.btn_ts_Outils_Copier, Me.btn_ts_Outils_Coller, Me.ts_Outils_Sep5, Me.btn_ts_Outils_LivreBord_Precedent, Me.btn_ts_Outils_LivreBord_Suivant, Me.ts_Outils_Sep6, Me.btn_ts_Outils_Element_Premier, Me.btn_ts_Outils_Element_Precedent, Me.btn_ts_Outils_Element_Suivant, Me.btn_ts_Outils_Element_Dernier, Me.ts_Outils_Sep_Action, Me.btn_ts_Outils_Rdv_Nouveau_Rapide, Me.lbl_ts_Annule})
        resources.ApplyResources(Me.ts_Outils, "ts_Outils")
        Me.ts_Outils.Name = "ts_Outils"
        '
        'btn_ts_Outils_Enregistrer_Fermer
        '
        Me.btn_ts_Outils_Enregistrer_Fermer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
        resources.ApplyResources(Me.btn_ts_Outils_Enregistrer_Fermer, "btn_ts_Outils_Enregistrer_Fermer")
        Me.btn_ts_Outils_Enregistrer_Fermer.Name = "btn_ts_Outils_Enregistrer_Fermer"
        '
        'btn_ts_Outils_Enregistrer
        '
        Me.btn_ts_Outils_Enregistrer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Enregistrer.Image = My.Resources.resImages.enregistrer
        resources.ApplyResources(Me.btn_ts_Outils_Enregistrer, "btn_ts_Outils_Enregistrer")
        Me.btn_ts_Outils_Enregistrer.Name = "btn_ts_Outils_Enregistrer"
        '
        'btn_ts_Outils_Enregistrer_Nouveau
        '
        Me.btn_ts_Outils_Enregistrer_Nouveau.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau
        resources.ApplyResources(Me.btn_ts_Outils_Enregistrer_Nouveau, "btn_ts_Outils_Enregistrer_Nouveau")
        Me.btn_ts_Outils_Enregistrer_Nouveau.Name = "btn_ts_Outils_Enregistrer_Nouveau"
        '
        'ts_Outils_Sep2
        '
        Me.ts_Outils_Sep2.Name = "ts_Outils_Sep2"
        resources.ApplyResources(Me.ts_Outils_Sep2, "ts_Outils_Sep2")
        '
        'btn_ts_Outils_Supprimer
        '
        Me.btn_ts_Outils_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Outils_Supprimer, "btn_ts_Outils_Supprimer")
        Me.btn_ts_Outils_Supprimer.Name = "btn_ts_Outils_Supprimer"
        '
        'ts_Outils_Sep3
        '
        Me.ts_Outils_Sep3.Name = "ts_Outils_Sep3"
        resources.ApplyResources(Me.ts_Outils_Sep3, "ts_Outils_Sep3")
        '
        'btn_ts_Outils_Apercu
        '
        Me.btn_ts_Outils_Apercu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Apercu.Image = My.Resources.resImages.apercu
        resources.ApplyResources(Me.btn_ts_Outils_Apercu, "btn_ts_Outils_Apercu")
        Me.btn_ts_Outils_Apercu.Name = "btn_ts_Outils_Apercu"
        '
        'btn_ts_Outils_Imprimer
        '
        Me.btn_ts_Outils_Imprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Imprimer.Image = My.Resources.resImages.imprimer
        resources.ApplyResources(Me.btn_ts_Outils_Imprimer, "btn_ts_Outils_Imprimer")
        Me.btn_ts_Outils_Imprimer.Name = "btn_ts_Outils_Imprimer"
        '
        'ts_Outils_Sep1
        '
        Me.ts_Outils_Sep1.Name = "ts_Outils_Sep1"
        resources.ApplyResources(Me.ts_Outils_Sep1, "ts_Outils_Sep1")
        '
        'btn_ts_Outils_Couper
        '
        Me.btn_ts_Outils_Couper.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Couper.Image = My.Resources.resImages.couper
        resources.ApplyResources(Me.btn_ts_Outils_Couper, "btn_ts_Outils_Couper")
        Me.btn_ts_Outils_Couper.Name = "btn_ts_Outils_Couper"
        '
        'btn_ts_Outils_Copier
        '
        Me.btn_ts_Outils_Copier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Copier.Image = My.Resources.resImages.copier
        resources.ApplyResources(Me.btn_ts_Outils_Copier, "btn_ts_Outils_Copier")
        Me.btn_ts_Outils_Copier.Name = "btn_ts_Outils_Copier"
        '
        'btn_ts_Outils_Coller
        '
        Me.btn_ts_Outils_Coller.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Coller.Image = My.Resources.resImages.coller
        resources.ApplyResources(Me.btn_ts_Outils_Coller, "btn_ts_Outils_Coller")
        Me.btn_ts_Outils_Coller.Name = "btn_ts_Outils_Coller"
        '
        'ts_Outils_Sep5
        '
        Me.ts_Outils_Sep5.Name = "ts_Outils_Sep5"
        resources.ApplyResources(Me.ts_Outils_Sep5, "ts_Outils_Sep5")
        '
        'btn_ts_Outils_LivreBord_Precedent
        '
        Me.btn_ts_Outils_LivreBord_Precedent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_LivreBord_Precedent.Image = My.Resources.resImages.flecheGauche
        resources.ApplyResources(Me.btn_ts_Outils_LivreBord_Precedent, "btn_ts_Outils_LivreBord_Precedent")
        Me.btn_ts_Outils_LivreBord_Precedent.Name = "btn_ts_Outils_LivreBord_Precedent"
        '
        'btn_ts_Outils_LivreBord_Suivant
        '
        Me.btn_ts_Outils_LivreBord_Suivant.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_LivreBord_Suivant.Image = My.Resources.resImages.flecheDroite
        resources.ApplyResources(Me.btn_ts_Outils_LivreBord_Suivant, "btn_ts_Outils_LivreBord_Suivant")
        Me.btn_ts_Outils_LivreBord_Suivant.Name = "btn_ts_Outils_LivreBord_Suivant"
        '
        'ts_Outils_Sep6
        '
        Me.ts_Outils_Sep6.Name = "ts_Outils_Sep6"
        resources.ApplyResources(Me.ts_Outils_Sep6, "ts_Outils_Sep6")
        '
        'btn_ts_Outils_Element_Premier
        '
        Me.btn_ts_Outils_Element_Premier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Premier.Image = My.Resources.resImages.flechePremier
        resources.ApplyResources(Me.btn_ts_Outils_Element_Premier, "btn_ts_Outils_Element_Premier")
        Me.btn_ts_Outils_Element_Premier.Name = "btn_ts_Outils_Element_Premier"
        '
        'btn_ts_Outils_Element_Precedent
        '
        Me.btn_ts_Outils_Element_Precedent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Precedent.Image = My.Resources.resImages.flechePrec
        resources.ApplyResources(Me.btn_ts_Outils_Element_Precedent, "btn_ts_Outils_Element_Precedent")
        Me.btn_ts_Outils_Element_Precedent.Name = "btn_ts_Outils_Element_Precedent"
        '
        'btn_ts_Outils_Element_Suivant
        '
        Me.btn_ts_Outils_Element_Suivant.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
        resources.ApplyResources(Me.btn_ts_Outils_Element_Suivant, "btn_ts_Outils_Element_Suivant")
        Me.btn_ts_Outils_Element_Suivant.Name = "btn_ts_Outils_Element_Suivant"
        '
        'btn_ts_Outils_Element_Dernier
        '
        Me.btn_ts_Outils_Element_Dernier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Dernier.Image = My.Resources.resImages.flecheDernier
        resources.ApplyResources(Me.btn_ts_Outils_Element_Dernier, "btn_ts_Outils_Element_Dernier")
        Me.btn_ts_Outils_Element_Dernier.Name = "btn_ts_Outils_Element_Dernier"
        '
        'ts_Outils_Sep_Action
        '
        Me.ts_Outils_Sep_Action.Name = "ts_Outils_Sep_Action"
        resources.ApplyResources(Me.ts_Outils_Sep_Action, "ts_Outils_Sep_Action")
        '
        'btn_ts_Outils_Rdv_Nouveau_Rapide
        '
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Image = My.Resources.resImages.rdv
        resources.ApplyResources(Me.btn_ts_Outils_Rdv_Nouveau_Rapide, "btn_ts_Outils_Rdv_Nouveau_Rapide")
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Name = "btn_ts_Outils_Rdv_Nouveau_Rapide"
        '
        'lbl_ts_Annule
        '
        Me.lbl_ts_Annule.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.lbl_ts_Annule, "lbl_ts_Annule")
        Me.lbl_ts_Annule.ForeColor = System.Drawing.Color.Red
        Me.lbl_ts_Annule.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lbl_ts_Annule.Name = "lbl_ts_Annule"
        '
        'Pan_bar_Outlook
        '
        Me.Pan_bar_Outlook.Controls.Add(Me.ts_bar_Outlook)
        resources.ApplyResources(Me.Pan_bar_Outlook, "Pan_bar_Outlook")
        Me.Pan_bar_Outlook.Name = "Pan_bar_Outlook"
        '
        'ts_bar_Outlook
        '
        Me.ts_bar_Outlook.Controls.Add(Me.ts_cat_Donnees)
        resources.ApplyResources(Me.ts_bar_Outlook, "ts_bar_Outlook")
        Me.ts_bar_Outlook.HotTrack = True
        Me.ts_bar_Outlook.Multiline = True
        Me.ts_bar_Outlook.Name = "ts_bar_Outlook"
        Me.ts_bar_Outlook.SelectedIndex = 0
        Me.ts_bar_Outlook.Style = CalreVo.Controls.VSTabControlStyle.StyleOutlook
        '
        'ts_cat_Donnees
        '
        Me.ts_cat_Donnees.BackColor = System.Drawing.SystemColors.Window
        Me.ts_cat_Donnees.Controls.Add(Me.ts_Donnees)
        resources.ApplyResources(Me.ts_cat_Donnees, "ts_cat_Donnees")
        Me.ts_cat_Donnees.Name = "ts_cat_Donnees"
        '
        'ts_Donnees
        '
        Me.ts_Donnees.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ts_Donnees, "ts_Donnees")
        Me.ts_Donnees.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Donnees.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_btn_General, Me.ts_btn_ListeOpportunites, Me.ts_btn_ListeRdv})
        Me.ts_Donnees.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ts_Donnees.Name = "ts_Donnees"
        '
        'ts_btn_General
        '
        Me.ts_btn_General.CheckOnClick = True
        Me.ts_btn_General.Image = My.Resources.resImages.crm_accueil
        resources.ApplyResources(Me.ts_btn_General, "ts_btn_General")
        Me.ts_btn_General.Name = "ts_btn_General"
        '
        'ts_btn_ListeOpportunites
        '
        Me.ts_btn_ListeOpportunites.CheckOnClick = True
        Me.ts_btn_ListeOpportunites.Image = My.Resources.resImages.crm_opportunite
        resources.ApplyResources(Me.ts_btn_ListeOpportunites, "ts_btn_ListeOpportunites")
        Me.ts_btn_ListeOpportunites.Name = "ts_btn_ListeOpportunites"
        '
        'ts_btn_ListeRdv
        '
        Me.ts_btn_ListeRdv.CheckOnClick = True
        Me.ts_btn_ListeRdv.Image = My.Resources.resImages.rdv
        resources.ApplyResources(Me.ts_btn_ListeRdv, "ts_btn_ListeRdv")
        Me.ts_btn_ListeRdv.Name = "ts_btn_ListeRdv"
        '
        'popr_ts_ListeRdv
        '
        Me.popr_ts_ListeRdv.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popr_ts_ListeRdv.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauRdv, Me.pop_ts_ModifierRdv, Me.pop_ts_SupprimerRdv})
        Me.popr_ts_ListeRdv.Name = "popr_ts_ListeAction"
        resources.ApplyResources(Me.popr_ts_ListeRdv, "popr_ts_ListeRdv")
        '
        'pop_ts_NouveauRdv
        '
        Me.pop_ts_NouveauRdv.Name = "pop_ts_NouveauRdv"
        resources.ApplyResources(Me.pop_ts_NouveauRdv, "pop_ts_NouveauRdv")
        '
        'pop_ts_ModifierRdv
        '
        Me.pop_ts_ModifierRdv.Name = "pop_ts_ModifierRdv"
        resources.ApplyResources(Me.pop_ts_ModifierRdv, "pop_ts_ModifierRdv")
        '
        'pop_ts_SupprimerRdv
        '
        Me.pop_ts_SupprimerRdv.Name = "pop_ts_SupprimerRdv"
        resources.ApplyResources(Me.pop_ts_SupprimerRdv, "pop_ts_SupprimerRdv")
        '
        'frmDetailContact
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ongr_Contact)
        Me.Controls.Add(Me.Pan_bar_Outlook)
        Me.Controls.Add(Me.ts_Outils)
        Me.Controls.Add(Me.bar_Statut)
        Me.Controls.Add(Me.mnur_Principal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnur_Principal
        Me.MaximizeBox = False
        Me.Name = "frmDetailContact"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.bar_statut_PanelUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_statut_PanelListe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_Statut_PanelMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ongr_Contact.ResumeLayout(False)
        Me.ong_General.ResumeLayout(False)
        Me.ong_Notes.ResumeLayout(False)
        Me.pan_ListeMemo_Bas.ResumeLayout(False)
        Me.popr_ts_ListeMemo.ResumeLayout(False)
        Me.pan_ListeMemo_Haut.ResumeLayout(False)
        Me.pan_ListeMemo_Haut.PerformLayout()
        CType(Me.gri_ListeMemo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_ListeMemo_Entete.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ong_ListeOpportunites.ResumeLayout(False)
        Me.ong_ListeOpportunites.PerformLayout()
        CType(Me.gri_ListeOpport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeOpport.ResumeLayout(False)
        Me.ts_Opport.ResumeLayout(False)
        Me.ts_Opport.PerformLayout()
        Me.pan_ListeOpport_1.ResumeLayout(False)
        Me.ong_ListeRdv.ResumeLayout(False)
        Me.ong_ListeRdv.PerformLayout()
        CType(Me.gri_ListeRdv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Rdv.ResumeLayout(False)
        Me.ts_Rdv.PerformLayout()
        Me.pan_Rdv.ResumeLayout(False)
        Me.mnur_Principal.ResumeLayout(False)
        Me.mnur_Principal.PerformLayout()
        Me.ts_Outils.ResumeLayout(False)
        Me.ts_Outils.PerformLayout()
        Me.Pan_bar_Outlook.ResumeLayout(False)
        Me.ts_bar_Outlook.ResumeLayout(False)
        Me.ts_cat_Donnees.ResumeLayout(False)
        Me.ts_cat_Donnees.PerformLayout()
        Me.ts_Donnees.ResumeLayout(False)
        Me.ts_Donnees.PerformLayout()
        Me.popr_ts_ListeRdv.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
