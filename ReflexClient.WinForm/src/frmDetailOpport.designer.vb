Partial Class frmDetailOpport
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailOpport))
        Me.bar_Statut = New System.Windows.Forms.StatusBar()
        Me.bar_Statut_PanelUser = New System.Windows.Forms.StatusBarPanel()
        Me.bar_Statut_PanelListe = New System.Windows.Forms.StatusBarPanel()
        Me.bar_Statut_PanelMsg = New System.Windows.Forms.StatusBarPanel()
        Me.ima_Outlook = New System.Windows.Forms.ImageList(Me.components)
        Me.popr_ts_ListeProduitService = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_ListeEtape = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_EtapeCourante = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_sep_ListeEtape_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_ts_ModifierEtape = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerEtape = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_ListeMemo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_nouveauMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_ListeContact = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_sep_ListeContact_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_ts_AjouterFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_RetirerFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_ListePartenaire = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_ListeConcurrent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnur_Principal = New System.Windows.Forms.MenuStrip()
        Me.mnut_Fichier = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Enregistrer_Fermer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Enregistrer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Enregistrer_Nouveau = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Fichier_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Supprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Reactiver = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Fichier_2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Configurer_Impression = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Apercu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Imprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Fichier_3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Quitter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Edition = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Couper = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Copier = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Coller = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Edition_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_SelectionnerTout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Affichage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerGeneral = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerContacts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerPartenaires = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerConcurrents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Affichage_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Precedent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Element_Precedent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Element_Premier = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Suivant = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Element_Suivant = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Element_Dernier = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Affichage_2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_BarreOutlook = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_BarreOutils = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_BarreStatut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_ProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerProduitService = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Etape = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EtapeCourante = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Etape_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ModifierEtape = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerEtape = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Contacts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Contact_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_AjouterFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RetirerFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Rdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Taches = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Partenaires = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Concurrents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Memo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.ts_Outils = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Outils_Enregistrer_Fermer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Enregistrer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Enregistrer_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.ts_Outils_Sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.ts_Outils_Sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_Apercu = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Imprimer = New System.Windows.Forms.ToolStripButton()
        Me.ts_Outils_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_Couper = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Copier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Coller = New System.Windows.Forms.ToolStripButton()
        Me.ts_Outils_Sep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_LivreBord_Precedent = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_LivreBord_Suivant = New System.Windows.Forms.ToolStripButton()
        Me.ts_Outils_Sep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_Element_Premier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Element_Precedent = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Element_Suivant = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Element_Dernier = New System.Windows.Forms.ToolStripButton()
        Me.ts_Outils_Sep_Action = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Outils_Tache_Nouveau_Rapide = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Annule = New System.Windows.Forms.ToolStripLabel()
        Me.Pan_bar_Outlook = New System.Windows.Forms.Panel()
        Me.ts_bar_Outlook = New CalreVo.Controls.VSTabControl()
        Me.ts_cat_Donnees = New System.Windows.Forms.TabPage()
        Me.ts_Donnees = New System.Windows.Forms.ToolStrip()
        Me.ts_btn_General = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeContact = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeRdv = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeTache = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListePartenaires = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeConcurrents = New System.Windows.Forms.ToolStripButton()
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ong_ListeRdv = New System.Windows.Forms.TabPage()
        Me.gri_ListeRdv = New CalreVo.Controls.VSDataGrid()
        Me.ts_Rdv = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Rdv_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Rdv_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Rdv_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Rdv_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_Rdv = New System.Windows.Forms.Panel()
        Me.cbo_RdvFamRdv = New CalreVo.Controls.VSComboBox()
        Me.chk_FiltreRdv_Passe = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreRdv_Mes = New System.Windows.Forms.CheckBox()
        Me.cbo_RdvOrganisateur = New CalreVo.Controls.VSComboBox()
        Me.gri_ListeAction = New CalreVo.Controls.VSDataGrid()
        Me.ong_ListeConcurrents = New System.Windows.Forms.TabPage()
        Me.gri_ListeOpportConc = New CalreVo.Controls.VSDataGrid()
        Me.ts_Concurrent = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Concurrent_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Concurrent_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Concurrent_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Concurrent_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_ListePartenaires = New System.Windows.Forms.TabPage()
        Me.gri_ListeOpportPart = New CalreVo.Controls.VSDataGrid()
        Me.ts_Partenaire = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Partenaire_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Partenaire_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Partenaire_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Partenaire_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_ListeContacts = New System.Windows.Forms.TabPage()
        Me.gri_ListeContact = New CalreVo.Controls.VSDataGrid()
        Me.ts_Contacts = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Contact_Favoris_Retirer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Contact_Favoris_Ajouter = New System.Windows.Forms.ToolStripButton()
        Me.sep_ts_Contact_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Contact_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Contact_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Contact_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Contact_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_Notes = New System.Windows.Forms.TabPage()
        Me.pan_ListeMemo_Bas = New System.Windows.Forms.Panel()
        Me.txt_VisuMemo = New CalreVo.Controls.VSRichTextBox()
        Me.lvw_PJ = New System.Windows.Forms.ListView()
        Me.Split_Memo = New System.Windows.Forms.Splitter()
        Me.pan_ListeMemo_Haut = New System.Windows.Forms.Panel()
        Me.gri_ListeMemo = New CalreVo.Controls.VSDataGrid()
        Me.pan_ListeMemo_Entete = New System.Windows.Forms.Panel()
        Me.cbo_UserCreationMemo = New CalreVo.Controls.VSComboBox()
        Me.cbo_CategorieMemo = New CalreVo.Controls.VSComboBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Memo_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Memo_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Memo_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.ong_Detail = New System.Windows.Forms.TabPage()
        Me.txt_User_modif = New CalreVo.Controls.VSTextBox()
        Me.dat_date_modif = New CalreVo.Controls.VSDateTimeBox()
        Me.txt_User_creation = New CalreVo.Controls.VSTextBox()
        Me.txt_Motif_cloture = New CalreVo.Controls.VSTextBox()
        Me.dat_date_cloture = New CalreVo.Controls.VSDateTimeBox()
        Me.dat_date_creation = New CalreVo.Controls.VSDateTimeBox()
        Me.txt_Memo_origine = New CalreVo.Controls.VSTextBox()
        Me.cbo_origine = New CalreVo.Controls.VSComboBox()
        Me.ong_General = New System.Windows.Forms.TabPage()
        Me.txt_User_resp = New CalreVo.Controls.VSTextBox()
        Me.cbo_Fam_Opport = New CalreVo.Controls.VSComboBox()
        Me.txt_Lib_Projet = New CalreVo.Controls.VSTextBox()
        Me.pan_Produit = New System.Windows.Forms.Panel()
        Me.gri_ListeOpportProd = New CalreVo.Controls.VSDataGrid()
        Me.ts_Produit = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Produit_Descendre = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Produit_Monter = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Produit_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Produit_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Produit_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Produit_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_EtapeVente = New System.Windows.Forms.Panel()
        Me.gri_ListeOpportEtape = New CalreVo.Controls.VSDataGrid()
        Me.txt_Etape_courante = New CalreVo.Controls.VSTextBox()
        Me.ts_EtapeVente = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_EtapeVente_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_EtapeVente_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_EtapeVente_Courante = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_EtapeVente_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.txt_Etat_Opport = New CalreVo.Controls.VSTextBox()
        Me.cbo_scenario_vente = New CalreVo.Controls.VSComboBox()
        Me.txt_Lib_Contact = New CalreVo.Controls.VSTextBox()
        Me.cbo_Priorite = New CalreVo.Controls.VSComboBox()
        Me.txt_Lib_Groupe = New CalreVo.Controls.VSTextBox()
        Me.txt_Lib_Etablis = New CalreVo.Controls.VSTextBox()
        Me.txt_Lib_Societe = New CalreVo.Controls.VSTextBox()
        Me.txt_Objet = New CalreVo.Controls.VSTextBox()
        Me.ongr_Opport = New System.Windows.Forms.TabControl()
        Me.ong_ListeTaches = New System.Windows.Forms.TabPage()
        Me.gri_ListeTache = New CalreVo.Controls.VSDataGrid()
        Me.ts_Tache = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Tache_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Tache_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Tache_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Tache_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_Tache = New System.Windows.Forms.Panel()
        Me.chk_FiltreTache_Abandonne = New System.Windows.Forms.CheckBox()
        Me.cbo_TacheTypeTache = New CalreVo.Controls.VSComboBox()
        Me.chk_FiltreTache_Mes = New System.Windows.Forms.CheckBox()
        Me.cbo_TacheProprietaire = New CalreVo.Controls.VSComboBox()
        Me.chk_FiltreTache_Termine = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreTache_Attente = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreTache_EnCours = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreTache_NonCommence = New System.Windows.Forms.CheckBox()
        Me.popr_ts_ListeRdv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_ListeTache = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        CType(Me.bar_Statut_PanelUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_Statut_PanelListe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_Statut_PanelMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeProduitService.SuspendLayout()
        Me.popr_ts_ListeEtape.SuspendLayout()
        Me.popr_ts_ListeMemo.SuspendLayout()
        Me.popr_ts_ListeContact.SuspendLayout()
        Me.popr_ts_ListePartenaire.SuspendLayout()
        Me.popr_ts_ListeConcurrent.SuspendLayout()
        Me.mnur_Principal.SuspendLayout()
        Me.ts_Outils.SuspendLayout()
        Me.Pan_bar_Outlook.SuspendLayout()
        Me.ts_bar_Outlook.SuspendLayout()
        Me.ts_cat_Donnees.SuspendLayout()
        Me.ts_Donnees.SuspendLayout()
        Me.ong_ListeRdv.SuspendLayout()
        CType(Me.gri_ListeRdv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Rdv.SuspendLayout()
        Me.pan_Rdv.SuspendLayout()
        CType(Me.gri_ListeAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ong_ListeConcurrents.SuspendLayout()
        CType(Me.gri_ListeOpportConc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Concurrent.SuspendLayout()
        Me.ong_ListePartenaires.SuspendLayout()
        CType(Me.gri_ListeOpportPart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Partenaire.SuspendLayout()
        Me.ong_ListeContacts.SuspendLayout()
        CType(Me.gri_ListeContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Contacts.SuspendLayout()
        Me.ong_Notes.SuspendLayout()
        Me.pan_ListeMemo_Bas.SuspendLayout()
        Me.pan_ListeMemo_Haut.SuspendLayout()
        CType(Me.gri_ListeMemo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_ListeMemo_Entete.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ong_Detail.SuspendLayout()
        Me.ong_General.SuspendLayout()
        Me.pan_Produit.SuspendLayout()
        CType(Me.gri_ListeOpportProd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Produit.SuspendLayout()
        Me.pan_EtapeVente.SuspendLayout()
        CType(Me.gri_ListeOpportEtape, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_EtapeVente.SuspendLayout()
        Me.ongr_Opport.SuspendLayout()
        Me.ong_ListeTaches.SuspendLayout()
        CType(Me.gri_ListeTache, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Tache.SuspendLayout()
        Me.pan_Tache.SuspendLayout()
        Me.popr_ts_ListeRdv.SuspendLayout()
        Me.popr_ts_ListeTache.SuspendLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Statut
        '
        resources.ApplyResources(Me.bar_Statut, "bar_Statut")
        Me.bar_Statut.Name = "bar_Statut"
        Me.bar_Statut.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.bar_Statut_PanelUser, Me.bar_Statut_PanelListe, Me.bar_Statut_PanelMsg})
        Me.bar_Statut.ShowPanels = True
        Me.bar_Statut.SizingGrip = False
        '
        'bar_Statut_PanelUser
        '
        resources.ApplyResources(Me.bar_Statut_PanelUser, "bar_Statut_PanelUser")
        '
        'bar_Statut_PanelListe
        '
        resources.ApplyResources(Me.bar_Statut_PanelListe, "bar_Statut_PanelListe")
        '
        'bar_Statut_PanelMsg
        '
        Me.bar_Statut_PanelMsg.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        resources.ApplyResources(Me.bar_Statut_PanelMsg, "bar_Statut_PanelMsg")
        '
        'ima_Outlook
        '
        Me.ima_Outlook.ImageStream = CType(resources.GetObject("ima_Outlook.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ima_Outlook.TransparentColor = System.Drawing.Color.Transparent
        Me.ima_Outlook.Images.SetKeyName(0, "")
        Me.ima_Outlook.Images.SetKeyName(1, "")
        Me.ima_Outlook.Images.SetKeyName(2, "")
        Me.ima_Outlook.Images.SetKeyName(3, "")
        Me.ima_Outlook.Images.SetKeyName(4, "")
        '
        'popr_ts_ListeProduitService
        '
        Me.popr_ts_ListeProduitService.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauProduitService, Me.pop_ts_ModifierProduitService, Me.pop_ts_SupprimerProduitService})
        Me.popr_ts_ListeProduitService.Name = "popr_ts_ListeProduitService"
        resources.ApplyResources(Me.popr_ts_ListeProduitService, "popr_ts_ListeProduitService")
        '
        'pop_ts_NouveauProduitService
        '
        Me.pop_ts_NouveauProduitService.MergeIndex = 0
        Me.pop_ts_NouveauProduitService.Name = "pop_ts_NouveauProduitService"
        resources.ApplyResources(Me.pop_ts_NouveauProduitService, "pop_ts_NouveauProduitService")
        '
        'pop_ts_ModifierProduitService
        '
        Me.pop_ts_ModifierProduitService.MergeIndex = 1
        Me.pop_ts_ModifierProduitService.Name = "pop_ts_ModifierProduitService"
        resources.ApplyResources(Me.pop_ts_ModifierProduitService, "pop_ts_ModifierProduitService")
        '
        'pop_ts_SupprimerProduitService
        '
        Me.pop_ts_SupprimerProduitService.MergeIndex = 2
        Me.pop_ts_SupprimerProduitService.Name = "pop_ts_SupprimerProduitService"
        resources.ApplyResources(Me.pop_ts_SupprimerProduitService, "pop_ts_SupprimerProduitService")
        '
        'popr_ts_ListeEtape
        '
        Me.popr_ts_ListeEtape.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_EtapeCourante, Me.pop_ts_sep_ListeEtape_1, Me.pop_ts_ModifierEtape, Me.pop_ts_SupprimerEtape})
        Me.popr_ts_ListeEtape.Name = "popr_ts_ListeEtape"
        resources.ApplyResources(Me.popr_ts_ListeEtape, "popr_ts_ListeEtape")
        '
        'pop_ts_EtapeCourante
        '
        Me.pop_ts_EtapeCourante.MergeIndex = 0
        Me.pop_ts_EtapeCourante.Name = "pop_ts_EtapeCourante"
        resources.ApplyResources(Me.pop_ts_EtapeCourante, "pop_ts_EtapeCourante")
        '
        'pop_ts_sep_ListeEtape_1
        '
        Me.pop_ts_sep_ListeEtape_1.MergeIndex = 1
        Me.pop_ts_sep_ListeEtape_1.Name = "pop_ts_sep_ListeEtape_1"
        resources.ApplyResources(Me.pop_ts_sep_ListeEtape_1, "pop_ts_sep_ListeEtape_1")
        '
        'pop_ts_ModifierEtape
        '
        Me.pop_ts_ModifierEtape.MergeIndex = 2
        Me.pop_ts_ModifierEtape.Name = "pop_ts_ModifierEtape"
        resources.ApplyResources(Me.pop_ts_ModifierEtape, "pop_ts_ModifierEtape")
        '
        'pop_ts_SupprimerEtape
        '
        Me.pop_ts_SupprimerEtape.MergeIndex = 3
        Me.pop_ts_SupprimerEtape.Name = "pop_ts_SupprimerEtape"
        resources.ApplyResources(Me.pop_ts_SupprimerEtape, "pop_ts_SupprimerEtape")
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
        'popr_ts_ListeContact
        '
        Me.popr_ts_ListeContact.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauContact, Me.pop_ts_ModifierContact, Me.pop_ts_SupprimerContact, Me.pop_ts_sep_ListeContact_1, Me.pop_ts_AjouterFavorisContact, Me.pop_ts_RetirerFavorisContact})
        Me.popr_ts_ListeContact.Name = "popr_ts_ListeContact"
        resources.ApplyResources(Me.popr_ts_ListeContact, "popr_ts_ListeContact")
        '
        'pop_ts_NouveauContact
        '
        Me.pop_ts_NouveauContact.MergeIndex = 0
        Me.pop_ts_NouveauContact.Name = "pop_ts_NouveauContact"
        resources.ApplyResources(Me.pop_ts_NouveauContact, "pop_ts_NouveauContact")
        '
        'pop_ts_ModifierContact
        '
        Me.pop_ts_ModifierContact.MergeIndex = 1
        Me.pop_ts_ModifierContact.Name = "pop_ts_ModifierContact"
        resources.ApplyResources(Me.pop_ts_ModifierContact, "pop_ts_ModifierContact")
        '
        'pop_ts_SupprimerContact
        '
        Me.pop_ts_SupprimerContact.MergeIndex = 2
        Me.pop_ts_SupprimerContact.Name = "pop_ts_SupprimerContact"
        resources.ApplyResources(Me.pop_ts_SupprimerContact, "pop_ts_SupprimerContact")
        '
        'pop_ts_sep_ListeContact_1
        '
        Me.pop_ts_sep_ListeContact_1.MergeIndex = 3
        Me.pop_ts_sep_ListeContact_1.Name = "pop_ts_sep_ListeContact_1"
        resources.ApplyResources(Me.pop_ts_sep_ListeContact_1, "pop_ts_sep_ListeContact_1")
        '
        'pop_ts_AjouterFavorisContact
        '
        Me.pop_ts_AjouterFavorisContact.MergeIndex = 4
        Me.pop_ts_AjouterFavorisContact.Name = "pop_ts_AjouterFavorisContact"
        resources.ApplyResources(Me.pop_ts_AjouterFavorisContact, "pop_ts_AjouterFavorisContact")
        '
        'pop_ts_RetirerFavorisContact
        '
        Me.pop_ts_RetirerFavorisContact.MergeIndex = 5
        Me.pop_ts_RetirerFavorisContact.Name = "pop_ts_RetirerFavorisContact"
        resources.ApplyResources(Me.pop_ts_RetirerFavorisContact, "pop_ts_RetirerFavorisContact")
        '
        'popr_ts_ListePartenaire
        '
        Me.popr_ts_ListePartenaire.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauPartenaire, Me.pop_ts_ModifierPartenaire, Me.pop_ts_SupprimerPartenaire})
        Me.popr_ts_ListePartenaire.Name = "popr_ts_ListePartenaire"
        resources.ApplyResources(Me.popr_ts_ListePartenaire, "popr_ts_ListePartenaire")
        '
        'pop_ts_NouveauPartenaire
        '
        Me.pop_ts_NouveauPartenaire.MergeIndex = 0
        Me.pop_ts_NouveauPartenaire.Name = "pop_ts_NouveauPartenaire"
        resources.ApplyResources(Me.pop_ts_NouveauPartenaire, "pop_ts_NouveauPartenaire")
        '
        'pop_ts_ModifierPartenaire
        '
        Me.pop_ts_ModifierPartenaire.MergeIndex = 1
        Me.pop_ts_ModifierPartenaire.Name = "pop_ts_ModifierPartenaire"
        resources.ApplyResources(Me.pop_ts_ModifierPartenaire, "pop_ts_ModifierPartenaire")
        '
        'pop_ts_SupprimerPartenaire
        '
        Me.pop_ts_SupprimerPartenaire.MergeIndex = 2
        Me.pop_ts_SupprimerPartenaire.Name = "pop_ts_SupprimerPartenaire"
        resources.ApplyResources(Me.pop_ts_SupprimerPartenaire, "pop_ts_SupprimerPartenaire")
        '
        'popr_ts_ListeConcurrent
        '
        Me.popr_ts_ListeConcurrent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauConcurrent, Me.pop_ts_ModifierConcurrent, Me.pop_ts_SupprimerConcurrent})
        Me.popr_ts_ListeConcurrent.Name = "popr_ts_ListeConcurrent"
        resources.ApplyResources(Me.popr_ts_ListeConcurrent, "popr_ts_ListeConcurrent")
        '
        'pop_ts_NouveauConcurrent
        '
        Me.pop_ts_NouveauConcurrent.MergeIndex = 0
        Me.pop_ts_NouveauConcurrent.Name = "pop_ts_NouveauConcurrent"
        resources.ApplyResources(Me.pop_ts_NouveauConcurrent, "pop_ts_NouveauConcurrent")
        '
        'pop_ts_ModifierConcurrent
        '
        Me.pop_ts_ModifierConcurrent.MergeIndex = 1
        Me.pop_ts_ModifierConcurrent.Name = "pop_ts_ModifierConcurrent"
        resources.ApplyResources(Me.pop_ts_ModifierConcurrent, "pop_ts_ModifierConcurrent")
        '
        'pop_ts_SupprimerConcurrent
        '
        Me.pop_ts_SupprimerConcurrent.MergeIndex = 2
        Me.pop_ts_SupprimerConcurrent.Name = "pop_ts_SupprimerConcurrent"
        resources.ApplyResources(Me.pop_ts_SupprimerConcurrent, "pop_ts_SupprimerConcurrent")
        '
        'mnur_Principal
        '
        Me.mnur_Principal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnut_Fichier, Me.mnut_Edition, Me.mnut_Affichage, Me.mnut_ProduitService, Me.mnut_Etape, Me.mnut_Contacts, Me.mnut_Rdv, Me.mnut_Taches, Me.mnut_Partenaires, Me.mnut_Concurrents, Me.mnut_Memo})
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
        Me.mnu_AllerA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerGeneral, Me.mnu_AllerContacts, Me.mnu_AllerPartenaires, Me.mnu_AllerConcurrents})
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
        'mnu_AllerContacts
        '
        Me.mnu_AllerContacts.MergeIndex = 1
        Me.mnu_AllerContacts.Name = "mnu_AllerContacts"
        resources.ApplyResources(Me.mnu_AllerContacts, "mnu_AllerContacts")
        '
        'mnu_AllerPartenaires
        '
        Me.mnu_AllerPartenaires.MergeIndex = 3
        Me.mnu_AllerPartenaires.Name = "mnu_AllerPartenaires"
        resources.ApplyResources(Me.mnu_AllerPartenaires, "mnu_AllerPartenaires")
        '
        'mnu_AllerConcurrents
        '
        Me.mnu_AllerConcurrents.MergeIndex = 4
        Me.mnu_AllerConcurrents.Name = "mnu_AllerConcurrents"
        resources.ApplyResources(Me.mnu_AllerConcurrents, "mnu_AllerConcurrents")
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
        'mnut_ProduitService
        '
        Me.mnut_ProduitService.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauProduitService, Me.mnu_ModifierProduitService, Me.mnu_SupprimerProduitService})
        Me.mnut_ProduitService.MergeIndex = 3
        Me.mnut_ProduitService.Name = "mnut_ProduitService"
        resources.ApplyResources(Me.mnut_ProduitService, "mnut_ProduitService")
        '
        'mnu_NouveauProduitService
        '
        Me.mnu_NouveauProduitService.MergeIndex = 0
        Me.mnu_NouveauProduitService.Name = "mnu_NouveauProduitService"
        resources.ApplyResources(Me.mnu_NouveauProduitService, "mnu_NouveauProduitService")
        '
        'mnu_ModifierProduitService
        '
        Me.mnu_ModifierProduitService.MergeIndex = 1
        Me.mnu_ModifierProduitService.Name = "mnu_ModifierProduitService"
        resources.ApplyResources(Me.mnu_ModifierProduitService, "mnu_ModifierProduitService")
        '
        'mnu_SupprimerProduitService
        '
        Me.mnu_SupprimerProduitService.MergeIndex = 2
        Me.mnu_SupprimerProduitService.Name = "mnu_SupprimerProduitService"
        resources.ApplyResources(Me.mnu_SupprimerProduitService, "mnu_SupprimerProduitService")
        '
        'mnut_Etape
        '
        Me.mnut_Etape.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_EtapeCourante, Me.mnu_sep_Etape_1, Me.mnu_ModifierEtape, Me.mnu_SupprimerEtape})
        Me.mnut_Etape.MergeIndex = 4
        Me.mnut_Etape.Name = "mnut_Etape"
        resources.ApplyResources(Me.mnut_Etape, "mnut_Etape")
        '
        'mnu_EtapeCourante
        '
        Me.mnu_EtapeCourante.MergeIndex = 0
        Me.mnu_EtapeCourante.Name = "mnu_EtapeCourante"
        resources.ApplyResources(Me.mnu_EtapeCourante, "mnu_EtapeCourante")
        '
        'mnu_sep_Etape_1
        '
        Me.mnu_sep_Etape_1.MergeIndex = 1
        Me.mnu_sep_Etape_1.Name = "mnu_sep_Etape_1"
        resources.ApplyResources(Me.mnu_sep_Etape_1, "mnu_sep_Etape_1")
        '
        'mnu_ModifierEtape
        '
        Me.mnu_ModifierEtape.MergeIndex = 2
        Me.mnu_ModifierEtape.Name = "mnu_ModifierEtape"
        resources.ApplyResources(Me.mnu_ModifierEtape, "mnu_ModifierEtape")
        '
        'mnu_SupprimerEtape
        '
        Me.mnu_SupprimerEtape.MergeIndex = 3
        Me.mnu_SupprimerEtape.Name = "mnu_SupprimerEtape"
        resources.ApplyResources(Me.mnu_SupprimerEtape, "mnu_SupprimerEtape")
        '
        'mnut_Contacts
        '
        Me.mnut_Contacts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauContact, Me.mnu_ModifierContact, Me.mnu_SupprimerContact, Me.mnu_sep_Contact_1, Me.mnu_AjouterFavorisContact, Me.mnu_RetirerFavorisContact})
        Me.mnut_Contacts.MergeIndex = 5
        Me.mnut_Contacts.Name = "mnut_Contacts"
        resources.ApplyResources(Me.mnut_Contacts, "mnut_Contacts")
        '
        'mnu_NouveauContact
        '
        Me.mnu_NouveauContact.MergeIndex = 0
        Me.mnu_NouveauContact.Name = "mnu_NouveauContact"
        resources.ApplyResources(Me.mnu_NouveauContact, "mnu_NouveauContact")
        '
        'mnu_ModifierContact
        '
        Me.mnu_ModifierContact.MergeIndex = 1
        Me.mnu_ModifierContact.Name = "mnu_ModifierContact"
        resources.ApplyResources(Me.mnu_ModifierContact, "mnu_ModifierContact")
        '
        'mnu_SupprimerContact
        '
        Me.mnu_SupprimerContact.MergeIndex = 2
        Me.mnu_SupprimerContact.Name = "mnu_SupprimerContact"
        resources.ApplyResources(Me.mnu_SupprimerContact, "mnu_SupprimerContact")
        '
        'mnu_sep_Contact_1
        '
        Me.mnu_sep_Contact_1.MergeIndex = 3
        Me.mnu_sep_Contact_1.Name = "mnu_sep_Contact_1"
        resources.ApplyResources(Me.mnu_sep_Contact_1, "mnu_sep_Contact_1")
        '
        'mnu_AjouterFavorisContact
        '
        Me.mnu_AjouterFavorisContact.MergeIndex = 4
        Me.mnu_AjouterFavorisContact.Name = "mnu_AjouterFavorisContact"
        resources.ApplyResources(Me.mnu_AjouterFavorisContact, "mnu_AjouterFavorisContact")
        '
        'mnu_RetirerFavorisContact
        '
        Me.mnu_RetirerFavorisContact.MergeIndex = 5
        Me.mnu_RetirerFavorisContact.Name = "mnu_RetirerFavorisContact"
        resources.ApplyResources(Me.mnu_RetirerFavorisContact, "mnu_RetirerFavorisContact")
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
        'mnut_Taches
        '
        Me.mnut_Taches.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauTache, Me.mnu_ModifierTache, Me.mnu_SupprimerTache})
        Me.mnut_Taches.Name = "mnut_Taches"
        resources.ApplyResources(Me.mnut_Taches, "mnut_Taches")
        '
        'mnu_NouveauTache
        '
        Me.mnu_NouveauTache.Name = "mnu_NouveauTache"
        resources.ApplyResources(Me.mnu_NouveauTache, "mnu_NouveauTache")
        '
        'mnu_ModifierTache
        '
        Me.mnu_ModifierTache.Name = "mnu_ModifierTache"
        resources.ApplyResources(Me.mnu_ModifierTache, "mnu_ModifierTache")
        '
        'mnu_SupprimerTache
        '
        Me.mnu_SupprimerTache.Name = "mnu_SupprimerTache"
        resources.ApplyResources(Me.mnu_SupprimerTache, "mnu_SupprimerTache")
        '
        'mnut_Partenaires
        '
        Me.mnut_Partenaires.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauPartenaire, Me.mnu_ModifierPartenaire, Me.mnu_SupprimerPartenaire})
        Me.mnut_Partenaires.MergeIndex = 7
        Me.mnut_Partenaires.Name = "mnut_Partenaires"
        resources.ApplyResources(Me.mnut_Partenaires, "mnut_Partenaires")
        '
        'mnu_NouveauPartenaire
        '
        Me.mnu_NouveauPartenaire.MergeIndex = 0
        Me.mnu_NouveauPartenaire.Name = "mnu_NouveauPartenaire"
        resources.ApplyResources(Me.mnu_NouveauPartenaire, "mnu_NouveauPartenaire")
        '
        'mnu_ModifierPartenaire
        '
        Me.mnu_ModifierPartenaire.MergeIndex = 1
        Me.mnu_ModifierPartenaire.Name = "mnu_ModifierPartenaire"
        resources.ApplyResources(Me.mnu_ModifierPartenaire, "mnu_ModifierPartenaire")
        '
        'mnu_SupprimerPartenaire
        '
        Me.mnu_SupprimerPartenaire.MergeIndex = 2
        Me.mnu_SupprimerPartenaire.Name = "mnu_SupprimerPartenaire"
        resources.ApplyResources(Me.mnu_SupprimerPartenaire, "mnu_SupprimerPartenaire")
        '
        'mnut_Concurrents
        '
        Me.mnut_Concurrents.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauConcurrent, Me.mnu_ModifierConcurrent, Me.mnu_SupprimerConcurrent})
        Me.mnut_Concurrents.MergeIndex = 8
        Me.mnut_Concurrents.Name = "mnut_Concurrents"
        resources.ApplyResources(Me.mnut_Concurrents, "mnut_Concurrents")
        '
        'mnu_NouveauConcurrent
        '
        Me.mnu_NouveauConcurrent.MergeIndex = 0
        Me.mnu_NouveauConcurrent.Name = "mnu_NouveauConcurrent"
        resources.ApplyResources(Me.mnu_NouveauConcurrent, "mnu_NouveauConcurrent")
        '
        'mnu_ModifierConcurrent
        '
        Me.mnu_ModifierConcurrent.MergeIndex = 1
        Me.mnu_ModifierConcurrent.Name = "mnu_ModifierConcurrent"
        resources.ApplyResources(Me.mnu_ModifierConcurrent, "mnu_ModifierConcurrent")
        '
        'mnu_SupprimerConcurrent
        '
        Me.mnu_SupprimerConcurrent.MergeIndex = 2
        Me.mnu_SupprimerConcurrent.Name = "mnu_SupprimerConcurrent"
        resources.ApplyResources(Me.mnu_SupprimerConcurrent, "mnu_SupprimerConcurrent")
        '
        'mnut_Memo
        '
        Me.mnut_Memo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauMemo, Me.mnu_ModifierMemo, Me.mnu_SupprimerMemo})
        Me.mnut_Memo.MergeIndex = 9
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
        'ToolBarButton1
        '
        resources.ApplyResources(Me.ToolBarButton1, "ToolBarButton1")
        Me.ToolBarButton1.Name = "ToolBarButton1"
        '
        'ToolBarButton2
        '
        resources.ApplyResources(Me.ToolBarButton2, "ToolBarButton2")
        Me.ToolBarButton2.Name = "ToolBarButton2"
        '
        'ToolBarButton3
        '
        resources.ApplyResources(Me.ToolBarButton3, "ToolBarButton3")
        Me.ToolBarButton3.Name = "ToolBarButton3"
        '
        'ToolBarButton4
        '
        resources.ApplyResources(Me.ToolBarButton4, "ToolBarButton4")
        Me.ToolBarButton4.Name = "ToolBarButton4"
        '
        'ToolBarButton5
        '
        resources.ApplyResources(Me.ToolBarButton5, "ToolBarButton5")
        Me.ToolBarButton5.Name = "ToolBarButton5"
        '
        'ts_Outils
        '
        Me.ts_Outils.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Outils_Enregistrer_Fermer, Me.btn_ts_Outils_Enregistrer, Me.btn_ts_Outils_Enregistrer_Nouveau, Me.ts_Outils_Sep2, Me.btn_ts_Outils_Supprimer, Me.ts_Outils_Sep3, Me.btn_ts_Outils_Apercu, Me.btn_ts_Outils_Imprimer, Me.ts_Outils_Sep1, Me.btn_ts_Outils_Couper, Me.btn_ts_Outils_Copier, Me.btn_ts_Outils_Coller, Me.ts_Outils_Sep5, Me.btn_ts_Outils_LivreBord_Precedent, Me.btn_ts_Outils_LivreBord_Suivant, Me.ts_Outils_Sep6, Me.btn_ts_Outils_Element_Premier, Me.btn_ts_Outils_Element_Precedent, Me.btn_ts_Outils_Element_Suivant, Me.btn_ts_Outils_Element_Dernier, Me.ts_Outils_Sep_Action, Me.btn_ts_Outils_Rdv_Nouveau_Rapide, Me.btn_ts_Outils_Tache_Nouveau_Rapide, Me.lbl_ts_Annule})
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
        'btn_ts_Outils_Tache_Nouveau_Rapide
        '
        Me.btn_ts_Outils_Tache_Nouveau_Rapide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Tache_Nouveau_Rapide.Image = My.Resources.resImages.tache
        resources.ApplyResources(Me.btn_ts_Outils_Tache_Nouveau_Rapide, "btn_ts_Outils_Tache_Nouveau_Rapide")
        Me.btn_ts_Outils_Tache_Nouveau_Rapide.Name = "btn_ts_Outils_Tache_Nouveau_Rapide"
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
        Me.ts_bar_Outlook.Style = CalreVo.Controls.VSTabControlStyle.[Default]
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
        Me.ts_Donnees.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_btn_General, Me.ts_btn_ListeContact, Me.ts_btn_ListeRdv, Me.ts_btn_ListeTache, Me.ts_btn_ListePartenaires, Me.ts_btn_ListeConcurrents})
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
        'ts_btn_ListeContact
        '
        Me.ts_btn_ListeContact.CheckOnClick = True
        Me.ts_btn_ListeContact.Image = My.Resources.resImages.crm_contact
        resources.ApplyResources(Me.ts_btn_ListeContact, "ts_btn_ListeContact")
        Me.ts_btn_ListeContact.Name = "ts_btn_ListeContact"
        '
        'ts_btn_ListeRdv
        '
        Me.ts_btn_ListeRdv.CheckOnClick = True
        Me.ts_btn_ListeRdv.Image = My.Resources.resImages.rdv
        resources.ApplyResources(Me.ts_btn_ListeRdv, "ts_btn_ListeRdv")
        Me.ts_btn_ListeRdv.Name = "ts_btn_ListeRdv"
        '
        'ts_btn_ListeTache
        '
        Me.ts_btn_ListeTache.CheckOnClick = True
        Me.ts_btn_ListeTache.Image = My.Resources.resImages.tache
        resources.ApplyResources(Me.ts_btn_ListeTache, "ts_btn_ListeTache")
        Me.ts_btn_ListeTache.Name = "ts_btn_ListeTache"
        '
        'ts_btn_ListePartenaires
        '
        Me.ts_btn_ListePartenaires.CheckOnClick = True
        Me.ts_btn_ListePartenaires.Image = My.Resources.resImages.crm_partenaire
        resources.ApplyResources(Me.ts_btn_ListePartenaires, "ts_btn_ListePartenaires")
        Me.ts_btn_ListePartenaires.Name = "ts_btn_ListePartenaires"
        '
        'ts_btn_ListeConcurrents
        '
        Me.ts_btn_ListeConcurrents.CheckOnClick = True
        Me.ts_btn_ListeConcurrents.Image = My.Resources.resImages.crm_concurrent
        resources.ApplyResources(Me.ts_btn_ListeConcurrents, "ts_btn_ListeConcurrents")
        Me.ts_btn_ListeConcurrents.Name = "ts_btn_ListeConcurrents"
        '
        'miniToolStrip
        '
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        resources.ApplyResources(Me.miniToolStrip, "miniToolStrip")
        Me.miniToolStrip.Name = "miniToolStrip"
        '
        'ong_ListeRdv
        '
        Me.ong_ListeRdv.BackColor = System.Drawing.SystemColors.Window
        Me.ong_ListeRdv.Controls.Add(Me.gri_ListeRdv)
        Me.ong_ListeRdv.Controls.Add(Me.ts_Rdv)
        Me.ong_ListeRdv.Controls.Add(Me.pan_Rdv)
        Me.ong_ListeRdv.Controls.Add(Me.gri_ListeAction)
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
        'gri_ListeAction
        '
        Me.gri_ListeAction.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeAction.BackColor = System.Drawing.Color.White
        Me.gri_ListeAction.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeAction.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeAction.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        resources.ApplyResources(Me.gri_ListeAction, "gri_ListeAction")
        Me.gri_ListeAction.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeAction.CaptionVisible = False
        Me.gri_ListeAction.DataMember = ""
        Me.gri_ListeAction.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeAction.ExportColumnHeaders = True
        Me.gri_ListeAction.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeAction.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeAction.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeAction.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeAction.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeAction.Name = "gri_ListeAction"
        Me.gri_ListeAction.PreferredColumnWidth = 50
        Me.gri_ListeAction.PreferredRowHeight = 15
        Me.gri_ListeAction.ReadOnly = True
        Me.gri_ListeAction.RowHeaderWidth = 30
        Me.gri_ListeAction.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeAction.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeAction.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeAction.SelectionForeColor = System.Drawing.Color.White
        '
        'ong_ListeConcurrents
        '
        Me.ong_ListeConcurrents.BackColor = System.Drawing.SystemColors.Window
        Me.ong_ListeConcurrents.Controls.Add(Me.gri_ListeOpportConc)
        Me.ong_ListeConcurrents.Controls.Add(Me.ts_Concurrent)
        resources.ApplyResources(Me.ong_ListeConcurrents, "ong_ListeConcurrents")
        Me.ong_ListeConcurrents.Name = "ong_ListeConcurrents"
        '
        'gri_ListeOpportConc
        '
        Me.gri_ListeOpportConc.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeOpportConc.BackColor = System.Drawing.Color.White
        Me.gri_ListeOpportConc.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeOpportConc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeOpportConc.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        resources.ApplyResources(Me.gri_ListeOpportConc, "gri_ListeOpportConc")
        Me.gri_ListeOpportConc.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeOpportConc.CaptionVisible = False
        Me.gri_ListeOpportConc.ContextMenuStrip = Me.popr_ts_ListeConcurrent
        Me.gri_ListeOpportConc.DataMember = ""
        Me.gri_ListeOpportConc.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeOpportConc.ExportColumnHeaders = True
        Me.gri_ListeOpportConc.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeOpportConc.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeOpportConc.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeOpportConc.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeOpportConc.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeOpportConc.Name = "gri_ListeOpportConc"
        Me.gri_ListeOpportConc.PreferredColumnWidth = 50
        Me.gri_ListeOpportConc.PreferredRowHeight = 15
        Me.gri_ListeOpportConc.ReadOnly = True
        Me.gri_ListeOpportConc.RowHeaderWidth = 30
        Me.gri_ListeOpportConc.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeOpportConc.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeOpportConc.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeOpportConc.SelectionForeColor = System.Drawing.Color.White
        '
        'ts_Concurrent
        '
        Me.ts_Concurrent.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Concurrent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Concurrent_Supprimer, Me.btn_ts_Concurrent_Modifier, Me.btn_ts_Concurrent_Nouveau, Me.lbl_ts_Concurrent_Titre})
        resources.ApplyResources(Me.ts_Concurrent, "ts_Concurrent")
        Me.ts_Concurrent.Name = "ts_Concurrent"
        '
        'btn_ts_Concurrent_Supprimer
        '
        Me.btn_ts_Concurrent_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Concurrent_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Concurrent_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Concurrent_Supprimer, "btn_ts_Concurrent_Supprimer")
        Me.btn_ts_Concurrent_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Concurrent_Supprimer.Name = "btn_ts_Concurrent_Supprimer"
        '
        'btn_ts_Concurrent_Modifier
        '
        Me.btn_ts_Concurrent_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Concurrent_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Concurrent_Modifier, "btn_ts_Concurrent_Modifier")
        Me.btn_ts_Concurrent_Modifier.Name = "btn_ts_Concurrent_Modifier"
        '
        'btn_ts_Concurrent_Nouveau
        '
        Me.btn_ts_Concurrent_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Concurrent_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Concurrent_Nouveau, "btn_ts_Concurrent_Nouveau")
        Me.btn_ts_Concurrent_Nouveau.Name = "btn_ts_Concurrent_Nouveau"
        '
        'lbl_ts_Concurrent_Titre
        '
        Me.lbl_ts_Concurrent_Titre.Name = "lbl_ts_Concurrent_Titre"
        resources.ApplyResources(Me.lbl_ts_Concurrent_Titre, "lbl_ts_Concurrent_Titre")
        '
        'ong_ListePartenaires
        '
        Me.ong_ListePartenaires.BackColor = System.Drawing.SystemColors.Window
        Me.ong_ListePartenaires.Controls.Add(Me.gri_ListeOpportPart)
        Me.ong_ListePartenaires.Controls.Add(Me.ts_Partenaire)
        resources.ApplyResources(Me.ong_ListePartenaires, "ong_ListePartenaires")
        Me.ong_ListePartenaires.Name = "ong_ListePartenaires"
        '
        'gri_ListeOpportPart
        '
        Me.gri_ListeOpportPart.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeOpportPart.BackColor = System.Drawing.Color.White
        Me.gri_ListeOpportPart.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeOpportPart.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeOpportPart.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        resources.ApplyResources(Me.gri_ListeOpportPart, "gri_ListeOpportPart")
        Me.gri_ListeOpportPart.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeOpportPart.CaptionVisible = False
        Me.gri_ListeOpportPart.ContextMenuStrip = Me.popr_ts_ListePartenaire
        Me.gri_ListeOpportPart.DataMember = ""
        Me.gri_ListeOpportPart.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeOpportPart.ExportColumnHeaders = True
        Me.gri_ListeOpportPart.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeOpportPart.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeOpportPart.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeOpportPart.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeOpportPart.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gri_ListeOpportPart.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeOpportPart.Name = "gri_ListeOpportPart"
        Me.gri_ListeOpportPart.PreferredColumnWidth = 50
        Me.gri_ListeOpportPart.PreferredRowHeight = 15
        Me.gri_ListeOpportPart.ReadOnly = True
        Me.gri_ListeOpportPart.RowHeaderWidth = 30
        Me.gri_ListeOpportPart.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeOpportPart.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeOpportPart.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeOpportPart.SelectionForeColor = System.Drawing.Color.White
        '
        'ts_Partenaire
        '
        Me.ts_Partenaire.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Partenaire.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Partenaire_Supprimer, Me.btn_ts_Partenaire_Modifier, Me.btn_ts_Partenaire_Nouveau, Me.lbl_ts_Partenaire_Titre})
        resources.ApplyResources(Me.ts_Partenaire, "ts_Partenaire")
        Me.ts_Partenaire.Name = "ts_Partenaire"
        '
        'btn_ts_Partenaire_Supprimer
        '
        Me.btn_ts_Partenaire_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Partenaire_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Partenaire_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Partenaire_Supprimer, "btn_ts_Partenaire_Supprimer")
        Me.btn_ts_Partenaire_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Partenaire_Supprimer.Name = "btn_ts_Partenaire_Supprimer"
        '
        'btn_ts_Partenaire_Modifier
        '
        Me.btn_ts_Partenaire_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Partenaire_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Partenaire_Modifier, "btn_ts_Partenaire_Modifier")
        Me.btn_ts_Partenaire_Modifier.Name = "btn_ts_Partenaire_Modifier"
        '
        'btn_ts_Partenaire_Nouveau
        '
        Me.btn_ts_Partenaire_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Partenaire_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Partenaire_Nouveau, "btn_ts_Partenaire_Nouveau")
        Me.btn_ts_Partenaire_Nouveau.Name = "btn_ts_Partenaire_Nouveau"
        '
        'lbl_ts_Partenaire_Titre
        '
        Me.lbl_ts_Partenaire_Titre.Name = "lbl_ts_Partenaire_Titre"
        resources.ApplyResources(Me.lbl_ts_Partenaire_Titre, "lbl_ts_Partenaire_Titre")
        '
        'ong_ListeContacts
        '
        Me.ong_ListeContacts.BackColor = System.Drawing.SystemColors.Window
        Me.ong_ListeContacts.Controls.Add(Me.gri_ListeContact)
        Me.ong_ListeContacts.Controls.Add(Me.ts_Contacts)
        resources.ApplyResources(Me.ong_ListeContacts, "ong_ListeContacts")
        Me.ong_ListeContacts.Name = "ong_ListeContacts"
        '
        'gri_ListeContact
        '
        Me.gri_ListeContact.AllowDrop = True
        Me.gri_ListeContact.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeContact.BackColor = System.Drawing.Color.White
        Me.gri_ListeContact.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeContact.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeContact.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        resources.ApplyResources(Me.gri_ListeContact, "gri_ListeContact")
        Me.gri_ListeContact.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeContact.CaptionVisible = False
        Me.gri_ListeContact.ContextMenuStrip = Me.popr_ts_ListeContact
        Me.gri_ListeContact.DataMember = ""
        Me.gri_ListeContact.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeContact.ExportColumnHeaders = True
        Me.gri_ListeContact.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeContact.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeContact.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeContact.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeContact.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeContact.Name = "gri_ListeContact"
        Me.gri_ListeContact.PreferredColumnWidth = 50
        Me.gri_ListeContact.PreferredRowHeight = 15
        Me.gri_ListeContact.ReadOnly = True
        Me.gri_ListeContact.RowHeadersVisible = False
        Me.gri_ListeContact.RowHeaderWidth = 30
        Me.gri_ListeContact.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeContact.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeContact.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeContact.SelectionForeColor = System.Drawing.Color.White
        '
        'ts_Contacts
        '
        Me.ts_Contacts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Contacts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Contact_Favoris_Retirer, Me.btn_ts_Contact_Favoris_Ajouter, Me.sep_ts_Contact_1, Me.btn_ts_Contact_Supprimer, Me.btn_ts_Contact_Modifier, Me.btn_ts_Contact_Nouveau, Me.lbl_ts_Contact_Titre})
        resources.ApplyResources(Me.ts_Contacts, "ts_Contacts")
        Me.ts_Contacts.Name = "ts_Contacts"
        '
        'btn_ts_Contact_Favoris_Retirer
        '
        Me.btn_ts_Contact_Favoris_Retirer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Contact_Favoris_Retirer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Contact_Favoris_Retirer.Image = My.Resources.resImages.supprimerFavori
        resources.ApplyResources(Me.btn_ts_Contact_Favoris_Retirer, "btn_ts_Contact_Favoris_Retirer")
        Me.btn_ts_Contact_Favoris_Retirer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Contact_Favoris_Retirer.Name = "btn_ts_Contact_Favoris_Retirer"
        '
        'btn_ts_Contact_Favoris_Ajouter
        '
        Me.btn_ts_Contact_Favoris_Ajouter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Contact_Favoris_Ajouter.Image = My.Resources.resImages.ajouterFavori
        resources.ApplyResources(Me.btn_ts_Contact_Favoris_Ajouter, "btn_ts_Contact_Favoris_Ajouter")
        Me.btn_ts_Contact_Favoris_Ajouter.Name = "btn_ts_Contact_Favoris_Ajouter"
        '
        'sep_ts_Contact_1
        '
        Me.sep_ts_Contact_1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.sep_ts_Contact_1.Name = "sep_ts_Contact_1"
        resources.ApplyResources(Me.sep_ts_Contact_1, "sep_ts_Contact_1")
        '
        'btn_ts_Contact_Supprimer
        '
        Me.btn_ts_Contact_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Contact_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Contact_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Contact_Supprimer, "btn_ts_Contact_Supprimer")
        Me.btn_ts_Contact_Supprimer.Margin = New System.Windows.Forms.Padding(0)
        Me.btn_ts_Contact_Supprimer.Name = "btn_ts_Contact_Supprimer"
        '
        'btn_ts_Contact_Modifier
        '
        Me.btn_ts_Contact_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Contact_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Contact_Modifier, "btn_ts_Contact_Modifier")
        Me.btn_ts_Contact_Modifier.Name = "btn_ts_Contact_Modifier"
        '
        'btn_ts_Contact_Nouveau
        '
        Me.btn_ts_Contact_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Contact_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Contact_Nouveau, "btn_ts_Contact_Nouveau")
        Me.btn_ts_Contact_Nouveau.Name = "btn_ts_Contact_Nouveau"
        '
        'lbl_ts_Contact_Titre
        '
        Me.lbl_ts_Contact_Titre.Name = "lbl_ts_Contact_Titre"
        resources.ApplyResources(Me.lbl_ts_Contact_Titre, "lbl_ts_Contact_Titre")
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
        resources.ApplyResources(Me.btn_ts_Memo_Supprimer, "btn_ts_Memo_Supprimer")
        Me.btn_ts_Memo_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Memo_Supprimer.Name = "btn_ts_Memo_Supprimer"
        '
        'btn_ts_Memo_Modifier
        '
        Me.btn_ts_Memo_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Memo_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Memo_Modifier, "btn_ts_Memo_Modifier")
        Me.btn_ts_Memo_Modifier.Name = "btn_ts_Memo_Modifier"
        '
        'btn_ts_Memo_Nouveau
        '
        Me.btn_ts_Memo_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Memo_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Memo_Nouveau, "btn_ts_Memo_Nouveau")
        Me.btn_ts_Memo_Nouveau.Name = "btn_ts_Memo_Nouveau"
        '
        'ong_Detail
        '
        Me.ong_Detail.BackColor = System.Drawing.SystemColors.Window
        Me.ong_Detail.Controls.Add(Me.txt_User_modif)
        Me.ong_Detail.Controls.Add(Me.dat_date_modif)
        Me.ong_Detail.Controls.Add(Me.txt_User_creation)
        Me.ong_Detail.Controls.Add(Me.txt_Motif_cloture)
        Me.ong_Detail.Controls.Add(Me.dat_date_cloture)
        Me.ong_Detail.Controls.Add(Me.dat_date_creation)
        Me.ong_Detail.Controls.Add(Me.txt_Memo_origine)
        Me.ong_Detail.Controls.Add(Me.cbo_origine)
        resources.ApplyResources(Me.ong_Detail, "ong_Detail")
        Me.ong_Detail.Name = "ong_Detail"
        '
        'txt_User_modif
        '
        Me.txt_User_modif.Autoscaling = True
        Me.txt_User_modif.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_User_modif.BoxWidth = 160
        Me.txt_User_modif.CausesValidation = False
        Me.txt_User_modif.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_User_modif, "txt_User_modif")
        Me.txt_User_modif.LbtnImage = CType(resources.GetObject("txt_User_modif.LbtnImage"), System.Drawing.Image)
        Me.txt_User_modif.LbtnVisible = True
        Me.txt_User_modif.MaxLength = 32767
        Me.txt_User_modif.MinValue = -2147483648
        Me.txt_User_modif.Name = "txt_User_modif"
        Me.txt_User_modif.ReadOnly = True
        '
        'dat_date_modif
        '
        Me.dat_date_modif.BackColor = System.Drawing.Color.Transparent
        Me.dat_date_modif.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_date_modif.BoxTime = New Date(CType(0, Long))
        resources.ApplyResources(Me.dat_date_modif, "dat_date_modif")
        Me.dat_date_modif.Controle_Reference = Nothing
        Me.dat_date_modif.Creneau = CType(30, Short)
        Me.dat_date_modif.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_date_modif.Name = "dat_date_modif"
        Me.dat_date_modif.ReadOnly = True
        Me.dat_date_modif.TimeBtnVisible = True
        '
        'txt_User_creation
        '
        Me.txt_User_creation.Autoscaling = True
        Me.txt_User_creation.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_User_creation.BoxWidth = 160
        Me.txt_User_creation.CausesValidation = False
        Me.txt_User_creation.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_User_creation, "txt_User_creation")
        Me.txt_User_creation.LbtnImage = CType(resources.GetObject("txt_User_creation.LbtnImage"), System.Drawing.Image)
        Me.txt_User_creation.LbtnVisible = True
        Me.txt_User_creation.MaxLength = 32767
        Me.txt_User_creation.MinValue = -2147483648
        Me.txt_User_creation.Name = "txt_User_creation"
        Me.txt_User_creation.ReadOnly = True
        '
        'txt_Motif_cloture
        '
        Me.txt_Motif_cloture.Autoscaling = True
        Me.txt_Motif_cloture.BackColor = System.Drawing.Color.Transparent
        Me.txt_Motif_cloture.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Motif_cloture.BoxWidth = 160
        Me.txt_Motif_cloture.CausesValidation = False
        Me.txt_Motif_cloture.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Motif_cloture, "txt_Motif_cloture")
        Me.txt_Motif_cloture.MaxLength = 32767
        Me.txt_Motif_cloture.MinValue = -2147483648
        Me.txt_Motif_cloture.Name = "txt_Motif_cloture"
        Me.txt_Motif_cloture.ReadOnly = True
        '
        'dat_date_cloture
        '
        Me.dat_date_cloture.BackColor = System.Drawing.Color.Transparent
        Me.dat_date_cloture.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_date_cloture.BoxTime = New Date(CType(0, Long))
        resources.ApplyResources(Me.dat_date_cloture, "dat_date_cloture")
        Me.dat_date_cloture.Controle_Reference = Nothing
        Me.dat_date_cloture.Creneau = CType(30, Short)
        Me.dat_date_cloture.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dat_date_cloture.Name = "dat_date_cloture"
        Me.dat_date_cloture.ReadOnly = True
        Me.dat_date_cloture.TimeBtnVisible = True
        '
        'dat_date_creation
        '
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
        '
        'txt_Memo_origine
        '
        Me.txt_Memo_origine.Autoscaling = True
        Me.txt_Memo_origine.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo_origine.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Memo_origine.BoxWidth = 160
        Me.txt_Memo_origine.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Memo_origine, "txt_Memo_origine")
        Me.txt_Memo_origine.MaxLength = 32767
        Me.txt_Memo_origine.MinValue = -2147483648
        Me.txt_Memo_origine.Multiline = True
        Me.txt_Memo_origine.Name = "txt_Memo_origine"
        '
        'cbo_origine
        '
        Me.cbo_origine.BackColor = System.Drawing.Color.Transparent
        Me.cbo_origine.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_origine, "cbo_origine")
        Me.cbo_origine.DropDownHeight = 106
        Me.cbo_origine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_origine.DropDownWidth = 160
        Me.cbo_origine.ImageList = Nothing
        Me.cbo_origine.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_origine.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_origine.LbtnButtonEnabled = False
        Me.cbo_origine.Name = "cbo_origine"
        Me.cbo_origine.RbtnButtonEnabled = False
        Me.cbo_origine.SelectedKey = Nothing
        '
        'ong_General
        '
        Me.ong_General.BackColor = System.Drawing.SystemColors.Window
        Me.ong_General.Controls.Add(Me.txt_User_resp)
        Me.ong_General.Controls.Add(Me.cbo_Fam_Opport)
        Me.ong_General.Controls.Add(Me.txt_Lib_Projet)
        Me.ong_General.Controls.Add(Me.pan_Produit)
        Me.ong_General.Controls.Add(Me.pan_EtapeVente)
        Me.ong_General.Controls.Add(Me.txt_Etat_Opport)
        Me.ong_General.Controls.Add(Me.cbo_scenario_vente)
        Me.ong_General.Controls.Add(Me.txt_Lib_Contact)
        Me.ong_General.Controls.Add(Me.cbo_Priorite)
        Me.ong_General.Controls.Add(Me.txt_Lib_Groupe)
        Me.ong_General.Controls.Add(Me.txt_Lib_Etablis)
        Me.ong_General.Controls.Add(Me.txt_Lib_Societe)
        Me.ong_General.Controls.Add(Me.txt_Objet)
        resources.ApplyResources(Me.ong_General, "ong_General")
        Me.ong_General.Name = "ong_General"
        '
        'txt_User_resp
        '
        Me.txt_User_resp.Autoscaling = True
        Me.txt_User_resp.BackColor = System.Drawing.Color.Transparent
        Me.txt_User_resp.BoxLeft = 140
        Me.txt_User_resp.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_User_resp.BoxWidth = 150
        Me.txt_User_resp.CausesValidation = False
        Me.txt_User_resp.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_User_resp, "txt_User_resp")
        Me.txt_User_resp.LbtnImage = CType(resources.GetObject("txt_User_resp.LbtnImage"), System.Drawing.Image)
        Me.txt_User_resp.LbtnVisible = True
        Me.txt_User_resp.MaxLength = 32767
        Me.txt_User_resp.MinValue = -2147483648
        Me.txt_User_resp.Name = "txt_User_resp"
        Me.txt_User_resp.RbtnImage = CType(resources.GetObject("txt_User_resp.RbtnImage"), System.Drawing.Image)
        Me.txt_User_resp.RbtnVisible = True
        Me.txt_User_resp.ReadOnly = True
        '
        'cbo_Fam_Opport
        '
        Me.cbo_Fam_Opport.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Fam_Opport.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Fam_Opport, "cbo_Fam_Opport")
        Me.cbo_Fam_Opport.DropDownHeight = 106
        Me.cbo_Fam_Opport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Fam_Opport.DropDownWidth = 170
        Me.cbo_Fam_Opport.ImageList = Nothing
        Me.cbo_Fam_Opport.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Fam_Opport.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Fam_Opport.LbtnButtonEnabled = False
        Me.cbo_Fam_Opport.Name = "cbo_Fam_Opport"
        Me.cbo_Fam_Opport.RbtnButtonEnabled = False
        Me.cbo_Fam_Opport.SelectedKey = Nothing
        '
        'txt_Lib_Projet
        '
        Me.txt_Lib_Projet.Autoscaling = True
        Me.txt_Lib_Projet.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Projet.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Projet.BoxWidth = 160
        resources.ApplyResources(Me.txt_Lib_Projet, "txt_Lib_Projet")
        Me.txt_Lib_Projet.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lib_Projet.MaxLength = 32767
        Me.txt_Lib_Projet.MinValue = -2147483648
        Me.txt_Lib_Projet.Name = "txt_Lib_Projet"
        Me.txt_Lib_Projet.RbtnImage = CType(resources.GetObject("txt_Lib_Projet.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Projet.RbtnVisible = True
        Me.txt_Lib_Projet.ReadOnly = True
        '
        'pan_Produit
        '
        Me.pan_Produit.BackColor = System.Drawing.Color.Transparent
        Me.pan_Produit.Controls.Add(Me.gri_ListeOpportProd)
        Me.pan_Produit.Controls.Add(Me.ts_Produit)
        resources.ApplyResources(Me.pan_Produit, "pan_Produit")
        Me.pan_Produit.Name = "pan_Produit"
        '
        'gri_ListeOpportProd
        '
        Me.gri_ListeOpportProd.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeOpportProd.BackColor = System.Drawing.Color.White
        Me.gri_ListeOpportProd.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeOpportProd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeOpportProd.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        resources.ApplyResources(Me.gri_ListeOpportProd, "gri_ListeOpportProd")
        Me.gri_ListeOpportProd.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeOpportProd.CaptionVisible = False
        Me.gri_ListeOpportProd.ContextMenuStrip = Me.popr_ts_ListeProduitService
        Me.gri_ListeOpportProd.DataMember = ""
        Me.gri_ListeOpportProd.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeOpportProd.ExportColumnHeaders = True
        Me.gri_ListeOpportProd.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeOpportProd.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeOpportProd.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeOpportProd.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeOpportProd.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeOpportProd.Name = "gri_ListeOpportProd"
        Me.gri_ListeOpportProd.PreferredColumnWidth = 50
        Me.gri_ListeOpportProd.PreferredRowHeight = 15
        Me.gri_ListeOpportProd.ReadOnly = True
        Me.gri_ListeOpportProd.RowHeaderWidth = 30
        Me.gri_ListeOpportProd.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeOpportProd.RowSelectionEnabled = False
        Me.gri_ListeOpportProd.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeOpportProd.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeOpportProd.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeOpportProd.TabStop = False
        '
        'ts_Produit
        '
        Me.ts_Produit.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Produit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Produit_Descendre, Me.btn_ts_Produit_Monter, Me.ToolStripSeparator1, Me.btn_ts_Produit_Supprimer, Me.btn_ts_Produit_Modifier, Me.btn_ts_Produit_Nouveau, Me.lbl_ts_Produit_Titre})
        resources.ApplyResources(Me.ts_Produit, "ts_Produit")
        Me.ts_Produit.Name = "ts_Produit"
        '
        'btn_ts_Produit_Descendre
        '
        Me.btn_ts_Produit_Descendre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Produit_Descendre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Produit_Descendre.Image = My.Resources.resImages.flecheOrangeBas
        resources.ApplyResources(Me.btn_ts_Produit_Descendre, "btn_ts_Produit_Descendre")
        Me.btn_ts_Produit_Descendre.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Produit_Descendre.Name = "btn_ts_Produit_Descendre"
        '
        'btn_ts_Produit_Monter
        '
        Me.btn_ts_Produit_Monter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Produit_Monter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Produit_Monter.Image = My.Resources.resImages.flecheOrangeHaut
        resources.ApplyResources(Me.btn_ts_Produit_Monter, "btn_ts_Produit_Monter")
        Me.btn_ts_Produit_Monter.Name = "btn_ts_Produit_Monter"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'btn_ts_Produit_Supprimer
        '
        Me.btn_ts_Produit_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Produit_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Produit_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Produit_Supprimer, "btn_ts_Produit_Supprimer")
        Me.btn_ts_Produit_Supprimer.Margin = New System.Windows.Forms.Padding(0)
        Me.btn_ts_Produit_Supprimer.Name = "btn_ts_Produit_Supprimer"
        '
        'btn_ts_Produit_Modifier
        '
        Me.btn_ts_Produit_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Produit_Modifier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Produit_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Produit_Modifier, "btn_ts_Produit_Modifier")
        Me.btn_ts_Produit_Modifier.Name = "btn_ts_Produit_Modifier"
        '
        'btn_ts_Produit_Nouveau
        '
        Me.btn_ts_Produit_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Produit_Nouveau.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Produit_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Produit_Nouveau, "btn_ts_Produit_Nouveau")
        Me.btn_ts_Produit_Nouveau.Name = "btn_ts_Produit_Nouveau"
        '
        'lbl_ts_Produit_Titre
        '
        Me.lbl_ts_Produit_Titre.Name = "lbl_ts_Produit_Titre"
        resources.ApplyResources(Me.lbl_ts_Produit_Titre, "lbl_ts_Produit_Titre")
        '
        'pan_EtapeVente
        '
        Me.pan_EtapeVente.BackColor = System.Drawing.Color.Transparent
        Me.pan_EtapeVente.Controls.Add(Me.gri_ListeOpportEtape)
        Me.pan_EtapeVente.Controls.Add(Me.txt_Etape_courante)
        Me.pan_EtapeVente.Controls.Add(Me.ts_EtapeVente)
        resources.ApplyResources(Me.pan_EtapeVente, "pan_EtapeVente")
        Me.pan_EtapeVente.Name = "pan_EtapeVente"
        '
        'gri_ListeOpportEtape
        '
        Me.gri_ListeOpportEtape.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeOpportEtape.BackColor = System.Drawing.Color.White
        Me.gri_ListeOpportEtape.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeOpportEtape.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeOpportEtape.CaptionBackColor = System.Drawing.Color.DarkTurquoise
        resources.ApplyResources(Me.gri_ListeOpportEtape, "gri_ListeOpportEtape")
        Me.gri_ListeOpportEtape.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeOpportEtape.CaptionVisible = False
        Me.gri_ListeOpportEtape.ContextMenuStrip = Me.popr_ts_ListeEtape
        Me.gri_ListeOpportEtape.DataMember = ""
        Me.gri_ListeOpportEtape.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeOpportEtape.ExportColumnHeaders = True
        Me.gri_ListeOpportEtape.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeOpportEtape.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeOpportEtape.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeOpportEtape.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeOpportEtape.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeOpportEtape.Name = "gri_ListeOpportEtape"
        Me.gri_ListeOpportEtape.PreferredColumnWidth = 50
        Me.gri_ListeOpportEtape.PreferredRowHeight = 15
        Me.gri_ListeOpportEtape.ReadOnly = True
        Me.gri_ListeOpportEtape.RowHeaderWidth = 30
        Me.gri_ListeOpportEtape.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeOpportEtape.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeOpportEtape.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeOpportEtape.SelectionForeColor = System.Drawing.Color.White
        Me.gri_ListeOpportEtape.TabStop = False
        '
        'txt_Etape_courante
        '
        Me.txt_Etape_courante.Autoscaling = True
        Me.txt_Etape_courante.BackColor = System.Drawing.SystemColors.Control
        Me.txt_Etape_courante.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Etape_courante.BoxWidth = 160
        Me.txt_Etape_courante.CausesValidation = False
        Me.txt_Etape_courante.LabelAlignment = System.Drawing.StringAlignment.Center
        Me.txt_Etape_courante.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Etape_courante, "txt_Etape_courante")
        Me.txt_Etape_courante.LabelUnderLine = False
        Me.txt_Etape_courante.LbtnImage = CType(resources.GetObject("txt_Etape_courante.LbtnImage"), System.Drawing.Image)
        Me.txt_Etape_courante.LbtnVisible = True
        Me.txt_Etape_courante.MaxLength = 32767
        Me.txt_Etape_courante.MinValue = -2147483648
        Me.txt_Etape_courante.Name = "txt_Etape_courante"
        Me.txt_Etape_courante.ReadOnly = True
        '
        'ts_EtapeVente
        '
        Me.ts_EtapeVente.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_EtapeVente.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_EtapeVente_Supprimer, Me.btn_ts_EtapeVente_Modifier, Me.btn_ts_EtapeVente_Courante, Me.lbl_ts_EtapeVente_Titre})
        resources.ApplyResources(Me.ts_EtapeVente, "ts_EtapeVente")
        Me.ts_EtapeVente.Name = "ts_EtapeVente"
        '
        'btn_ts_EtapeVente_Supprimer
        '
        Me.btn_ts_EtapeVente_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_EtapeVente_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_EtapeVente_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_EtapeVente_Supprimer, "btn_ts_EtapeVente_Supprimer")
        Me.btn_ts_EtapeVente_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_EtapeVente_Supprimer.Name = "btn_ts_EtapeVente_Supprimer"
        '
        'btn_ts_EtapeVente_Modifier
        '
        Me.btn_ts_EtapeVente_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_EtapeVente_Modifier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_EtapeVente_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_EtapeVente_Modifier, "btn_ts_EtapeVente_Modifier")
        Me.btn_ts_EtapeVente_Modifier.Name = "btn_ts_EtapeVente_Modifier"
        '
        'btn_ts_EtapeVente_Courante
        '
        Me.btn_ts_EtapeVente_Courante.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_EtapeVente_Courante.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_EtapeVente_Courante.Image = My.Resources.resImages.flecheEtape
        resources.ApplyResources(Me.btn_ts_EtapeVente_Courante, "btn_ts_EtapeVente_Courante")
        Me.btn_ts_EtapeVente_Courante.Name = "btn_ts_EtapeVente_Courante"
        '
        'lbl_ts_EtapeVente_Titre
        '
        Me.lbl_ts_EtapeVente_Titre.Name = "lbl_ts_EtapeVente_Titre"
        resources.ApplyResources(Me.lbl_ts_EtapeVente_Titre, "lbl_ts_EtapeVente_Titre")
        '
        'txt_Etat_Opport
        '
        Me.txt_Etat_Opport.Autoscaling = True
        Me.txt_Etat_Opport.BackColor = System.Drawing.Color.Transparent
        Me.txt_Etat_Opport.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Etat_Opport.BoxWidth = 150
        Me.txt_Etat_Opport.CausesValidation = False
        Me.txt_Etat_Opport.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Etat_Opport, "txt_Etat_Opport")
        Me.txt_Etat_Opport.MaxLength = 32767
        Me.txt_Etat_Opport.MinValue = -2147483648
        Me.txt_Etat_Opport.Name = "txt_Etat_Opport"
        Me.txt_Etat_Opport.RbtnImage = CType(resources.GetObject("txt_Etat_Opport.RbtnImage"), System.Drawing.Image)
        Me.txt_Etat_Opport.RbtnVisible = True
        Me.txt_Etat_Opport.ReadOnly = True
        '
        'cbo_scenario_vente
        '
        Me.cbo_scenario_vente.BackColor = System.Drawing.Color.Transparent
        Me.cbo_scenario_vente.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_scenario_vente, "cbo_scenario_vente")
        Me.cbo_scenario_vente.DropDownHeight = 106
        Me.cbo_scenario_vente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_scenario_vente.DropDownWidth = 170
        Me.cbo_scenario_vente.ImageList = Nothing
        Me.cbo_scenario_vente.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_scenario_vente.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_scenario_vente.LbtnButtonEnabled = False
        Me.cbo_scenario_vente.Name = "cbo_scenario_vente"
        Me.cbo_scenario_vente.RbtnButtonEnabled = False
        Me.cbo_scenario_vente.SelectedKey = Nothing
        '
        'txt_Lib_Contact
        '
        Me.txt_Lib_Contact.Autoscaling = True
        Me.txt_Lib_Contact.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Contact.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Contact.BoxWidth = 160
        Me.txt_Lib_Contact.CausesValidation = False
        Me.txt_Lib_Contact.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Lib_Contact, "txt_Lib_Contact")
        Me.txt_Lib_Contact.LbtnImage = CType(resources.GetObject("txt_Lib_Contact.LbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Contact.LbtnVisible = True
        Me.txt_Lib_Contact.MaxLength = 32767
        Me.txt_Lib_Contact.MinValue = -2147483648
        Me.txt_Lib_Contact.Name = "txt_Lib_Contact"
        Me.txt_Lib_Contact.RbtnImage = CType(resources.GetObject("txt_Lib_Contact.RbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Contact.RbtnVisible = True
        Me.txt_Lib_Contact.ReadOnly = True
        '
        'cbo_Priorite
        '
        Me.cbo_Priorite.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Priorite.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Priorite, "cbo_Priorite")
        Me.cbo_Priorite.DropDownHeight = 106
        Me.cbo_Priorite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Priorite.DropDownWidth = 170
        Me.cbo_Priorite.ImageList = Nothing
        Me.cbo_Priorite.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Priorite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Priorite.LbtnButtonEnabled = False
        Me.cbo_Priorite.Name = "cbo_Priorite"
        Me.cbo_Priorite.RbtnButtonEnabled = False
        Me.cbo_Priorite.SelectedKey = Nothing
        '
        'txt_Lib_Groupe
        '
        Me.txt_Lib_Groupe.Autoscaling = True
        Me.txt_Lib_Groupe.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Groupe.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Groupe.BoxWidth = 160
        Me.txt_Lib_Groupe.CausesValidation = False
        Me.txt_Lib_Groupe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Lib_Groupe, "txt_Lib_Groupe")
        Me.txt_Lib_Groupe.LbtnImage = CType(resources.GetObject("txt_Lib_Groupe.LbtnImage"), System.Drawing.Image)
        Me.txt_Lib_Groupe.LbtnVisible = True
        Me.txt_Lib_Groupe.MaxLength = 32767
        Me.txt_Lib_Groupe.MinValue = -2147483648
        Me.txt_Lib_Groupe.Name = "txt_Lib_Groupe"
        Me.txt_Lib_Groupe.ReadOnly = True
        '
        'txt_Lib_Etablis
        '
        Me.txt_Lib_Etablis.Autoscaling = True
        Me.txt_Lib_Etablis.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Etablis.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Etablis.BoxWidth = 160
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
        'txt_Lib_Societe
        '
        Me.txt_Lib_Societe.Autoscaling = True
        Me.txt_Lib_Societe.BackColor = System.Drawing.Color.Transparent
        Me.txt_Lib_Societe.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Lib_Societe.BoxWidth = 160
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
        'txt_Objet
        '
        Me.txt_Objet.Autoscaling = True
        Me.txt_Objet.BackColor = System.Drawing.Color.Transparent
        Me.txt_Objet.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Objet.BoxWidth = 499
        Me.txt_Objet.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Objet, "txt_Objet")
        Me.txt_Objet.MaxLength = 32767
        Me.txt_Objet.MinValue = -2147483648
        Me.txt_Objet.Name = "txt_Objet"
        '
        'ongr_Opport
        '
        Me.ongr_Opport.Controls.Add(Me.ong_General)
        Me.ongr_Opport.Controls.Add(Me.ong_Detail)
        Me.ongr_Opport.Controls.Add(Me.ong_Notes)
        Me.ongr_Opport.Controls.Add(Me.ong_ListeContacts)
        Me.ongr_Opport.Controls.Add(Me.ong_ListePartenaires)
        Me.ongr_Opport.Controls.Add(Me.ong_ListeConcurrents)
        Me.ongr_Opport.Controls.Add(Me.ong_ListeRdv)
        Me.ongr_Opport.Controls.Add(Me.ong_ListeTaches)
        resources.ApplyResources(Me.ongr_Opport, "ongr_Opport")
        Me.ongr_Opport.Name = "ongr_Opport"
        Me.ongr_Opport.SelectedIndex = 0
        '
        'ong_ListeTaches
        '
        Me.ong_ListeTaches.Controls.Add(Me.gri_ListeTache)
        Me.ong_ListeTaches.Controls.Add(Me.ts_Tache)
        Me.ong_ListeTaches.Controls.Add(Me.pan_Tache)
        resources.ApplyResources(Me.ong_ListeTaches, "ong_ListeTaches")
        Me.ong_ListeTaches.Name = "ong_ListeTaches"
        Me.ong_ListeTaches.UseVisualStyleBackColor = True
        '
        'gri_ListeTache
        '
        Me.gri_ListeTache.AlternatingBackColor = System.Drawing.Color.Lavender
        Me.gri_ListeTache.BackColor = System.Drawing.Color.White
        Me.gri_ListeTache.BackgroundColor = System.Drawing.Color.White
        Me.gri_ListeTache.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gri_ListeTache.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(Me.gri_ListeTache, "gri_ListeTache")
        Me.gri_ListeTache.CaptionForeColor = System.Drawing.SystemColors.WindowText
        Me.gri_ListeTache.CaptionVisible = False
        Me.gri_ListeTache.DataMember = ""
        Me.gri_ListeTache.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        Me.gri_ListeTache.ExportColumnHeaders = True
        Me.gri_ListeTache.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        Me.gri_ListeTache.ExportStartStepMessage = "Ouverture du tableur"
        Me.gri_ListeTache.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        Me.gri_ListeTache.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.gri_ListeTache.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gri_ListeTache.Name = "gri_ListeTache"
        Me.gri_ListeTache.PreferredColumnWidth = 50
        Me.gri_ListeTache.PreferredRowHeight = 15
        Me.gri_ListeTache.ReadOnly = True
        Me.gri_ListeTache.RowHeaderWidth = 30
        Me.gri_ListeTache.RowSelectionBackColor = System.Drawing.Color.LightBlue
        Me.gri_ListeTache.RowSelectionForeColor = System.Drawing.Color.Black
        Me.gri_ListeTache.SelectionBackColor = System.Drawing.Color.SteelBlue
        Me.gri_ListeTache.SelectionForeColor = System.Drawing.Color.White
        '
        'ts_Tache
        '
        Me.ts_Tache.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Tache.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ts_Tache.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Tache_Supprimer, Me.btn_ts_Tache_Modifier, Me.btn_ts_Tache_Nouveau, Me.lbl_ts_Tache_Titre})
        resources.ApplyResources(Me.ts_Tache, "ts_Tache")
        Me.ts_Tache.Name = "ts_Tache"
        '
        'btn_ts_Tache_Supprimer
        '
        Me.btn_ts_Tache_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Tache_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Tache_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Tache_Supprimer, "btn_ts_Tache_Supprimer")
        Me.btn_ts_Tache_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Tache_Supprimer.Name = "btn_ts_Tache_Supprimer"
        '
        'btn_ts_Tache_Modifier
        '
        Me.btn_ts_Tache_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Tache_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Tache_Modifier, "btn_ts_Tache_Modifier")
        Me.btn_ts_Tache_Modifier.Name = "btn_ts_Tache_Modifier"
        '
        'btn_ts_Tache_Nouveau
        '
        Me.btn_ts_Tache_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Tache_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Tache_Nouveau, "btn_ts_Tache_Nouveau")
        Me.btn_ts_Tache_Nouveau.Name = "btn_ts_Tache_Nouveau"
        '
        'lbl_ts_Tache_Titre
        '
        Me.lbl_ts_Tache_Titre.Name = "lbl_ts_Tache_Titre"
        resources.ApplyResources(Me.lbl_ts_Tache_Titre, "lbl_ts_Tache_Titre")
        '
        'pan_Tache
        '
        Me.pan_Tache.BackColor = System.Drawing.Color.Transparent
        Me.pan_Tache.Controls.Add(Me.PictureBox10)
        Me.pan_Tache.Controls.Add(Me.PictureBox9)
        Me.pan_Tache.Controls.Add(Me.PictureBox8)
        Me.pan_Tache.Controls.Add(Me.PictureBox7)
        Me.pan_Tache.Controls.Add(Me.PictureBox6)
        Me.pan_Tache.Controls.Add(Me.chk_FiltreTache_Abandonne)
        Me.pan_Tache.Controls.Add(Me.cbo_TacheTypeTache)
        Me.pan_Tache.Controls.Add(Me.chk_FiltreTache_Mes)
        Me.pan_Tache.Controls.Add(Me.cbo_TacheProprietaire)
        Me.pan_Tache.Controls.Add(Me.chk_FiltreTache_Termine)
        Me.pan_Tache.Controls.Add(Me.chk_FiltreTache_Attente)
        Me.pan_Tache.Controls.Add(Me.chk_FiltreTache_EnCours)
        Me.pan_Tache.Controls.Add(Me.chk_FiltreTache_NonCommence)
        resources.ApplyResources(Me.pan_Tache, "pan_Tache")
        Me.pan_Tache.Name = "pan_Tache"
        '
        'chk_FiltreTache_Abandonne
        '
        resources.ApplyResources(Me.chk_FiltreTache_Abandonne, "chk_FiltreTache_Abandonne")
        Me.chk_FiltreTache_Abandonne.Name = "chk_FiltreTache_Abandonne"
        '
        'cbo_TacheTypeTache
        '
        Me.cbo_TacheTypeTache.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_TacheTypeTache, "cbo_TacheTypeTache")
        Me.cbo_TacheTypeTache.DropDownHeight = 106
        Me.cbo_TacheTypeTache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_TacheTypeTache.DropDownWidth = 121
        Me.cbo_TacheTypeTache.ImageList = Nothing
        Me.cbo_TacheTypeTache.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_TacheTypeTache.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_TacheTypeTache.LbtnButtonEnabled = False
        Me.cbo_TacheTypeTache.Name = "cbo_TacheTypeTache"
        Me.cbo_TacheTypeTache.RbtnButtonEnabled = False
        Me.cbo_TacheTypeTache.SelectedKey = Nothing
        '
        'chk_FiltreTache_Mes
        '
        resources.ApplyResources(Me.chk_FiltreTache_Mes, "chk_FiltreTache_Mes")
        Me.chk_FiltreTache_Mes.Name = "chk_FiltreTache_Mes"
        '
        'cbo_TacheProprietaire
        '
        Me.cbo_TacheProprietaire.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_TacheProprietaire, "cbo_TacheProprietaire")
        Me.cbo_TacheProprietaire.DropDownHeight = 106
        Me.cbo_TacheProprietaire.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_TacheProprietaire.DropDownWidth = 121
        Me.cbo_TacheProprietaire.ImageList = Nothing
        Me.cbo_TacheProprietaire.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_TacheProprietaire.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_TacheProprietaire.LbtnButtonEnabled = False
        Me.cbo_TacheProprietaire.Name = "cbo_TacheProprietaire"
        Me.cbo_TacheProprietaire.RbtnButtonEnabled = False
        Me.cbo_TacheProprietaire.SelectedKey = Nothing
        '
        'chk_FiltreTache_Termine
        '
        resources.ApplyResources(Me.chk_FiltreTache_Termine, "chk_FiltreTache_Termine")
        Me.chk_FiltreTache_Termine.Name = "chk_FiltreTache_Termine"
        '
        'chk_FiltreTache_Attente
        '
        resources.ApplyResources(Me.chk_FiltreTache_Attente, "chk_FiltreTache_Attente")
        Me.chk_FiltreTache_Attente.Name = "chk_FiltreTache_Attente"
        '
        'chk_FiltreTache_EnCours
        '
        resources.ApplyResources(Me.chk_FiltreTache_EnCours, "chk_FiltreTache_EnCours")
        Me.chk_FiltreTache_EnCours.Name = "chk_FiltreTache_EnCours"
        '
        'chk_FiltreTache_NonCommence
        '
        resources.ApplyResources(Me.chk_FiltreTache_NonCommence, "chk_FiltreTache_NonCommence")
        Me.chk_FiltreTache_NonCommence.Name = "chk_FiltreTache_NonCommence"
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
        'popr_ts_ListeTache
        '
        Me.popr_ts_ListeTache.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popr_ts_ListeTache.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauTache, Me.pop_ts_ModifierTache, Me.pop_ts_SupprimerTache})
        Me.popr_ts_ListeTache.Name = "popr_ts_ListeAction"
        resources.ApplyResources(Me.popr_ts_ListeTache, "popr_ts_ListeTache")
        '
        'pop_ts_NouveauTache
        '
        Me.pop_ts_NouveauTache.Name = "pop_ts_NouveauTache"
        resources.ApplyResources(Me.pop_ts_NouveauTache, "pop_ts_NouveauTache")
        '
        'pop_ts_ModifierTache
        '
        Me.pop_ts_ModifierTache.Name = "pop_ts_ModifierTache"
        resources.ApplyResources(Me.pop_ts_ModifierTache, "pop_ts_ModifierTache")
        '
        'pop_ts_SupprimerTache
        '
        Me.pop_ts_SupprimerTache.Name = "pop_ts_SupprimerTache"
        resources.ApplyResources(Me.pop_ts_SupprimerTache, "pop_ts_SupprimerTache")
        '
        'PictureBox9
        '
        resources.ApplyResources(Me.PictureBox9, "PictureBox9")
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.TabStop = False
        '
        'PictureBox8
        '
        resources.ApplyResources(Me.PictureBox8, "PictureBox8")
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.TabStop = False
        '
        'PictureBox7
        '
        resources.ApplyResources(Me.PictureBox7, "PictureBox7")
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.TabStop = False
        '
        'PictureBox6
        '
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        '
        'PictureBox10
        '
        resources.ApplyResources(Me.PictureBox10, "PictureBox10")
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.TabStop = False
        '
        'frmDetailOpport
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ongr_Opport)
        Me.Controls.Add(Me.Pan_bar_Outlook)
        Me.Controls.Add(Me.ts_Outils)
        Me.Controls.Add(Me.bar_Statut)
        Me.Controls.Add(Me.mnur_Principal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnur_Principal
        Me.MaximizeBox = False
        Me.Name = "frmDetailOpport"
        CType(Me.bar_Statut_PanelUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_Statut_PanelListe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_Statut_PanelMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeProduitService.ResumeLayout(False)
        Me.popr_ts_ListeEtape.ResumeLayout(False)
        Me.popr_ts_ListeMemo.ResumeLayout(False)
        Me.popr_ts_ListeContact.ResumeLayout(False)
        Me.popr_ts_ListePartenaire.ResumeLayout(False)
        Me.popr_ts_ListeConcurrent.ResumeLayout(False)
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
        Me.ong_ListeRdv.ResumeLayout(False)
        Me.ong_ListeRdv.PerformLayout()
        CType(Me.gri_ListeRdv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Rdv.ResumeLayout(False)
        Me.ts_Rdv.PerformLayout()
        Me.pan_Rdv.ResumeLayout(False)
        CType(Me.gri_ListeAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ong_ListeConcurrents.ResumeLayout(False)
        Me.ong_ListeConcurrents.PerformLayout()
        CType(Me.gri_ListeOpportConc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Concurrent.ResumeLayout(False)
        Me.ts_Concurrent.PerformLayout()
        Me.ong_ListePartenaires.ResumeLayout(False)
        Me.ong_ListePartenaires.PerformLayout()
        CType(Me.gri_ListeOpportPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Partenaire.ResumeLayout(False)
        Me.ts_Partenaire.PerformLayout()
        Me.ong_ListeContacts.ResumeLayout(False)
        Me.ong_ListeContacts.PerformLayout()
        CType(Me.gri_ListeContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Contacts.ResumeLayout(False)
        Me.ts_Contacts.PerformLayout()
        Me.ong_Notes.ResumeLayout(False)
        Me.pan_ListeMemo_Bas.ResumeLayout(False)
        Me.pan_ListeMemo_Haut.ResumeLayout(False)
        Me.pan_ListeMemo_Haut.PerformLayout()
        CType(Me.gri_ListeMemo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_ListeMemo_Entete.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ong_Detail.ResumeLayout(False)
        Me.ong_General.ResumeLayout(False)
        Me.pan_Produit.ResumeLayout(False)
        Me.pan_Produit.PerformLayout()
        CType(Me.gri_ListeOpportProd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Produit.ResumeLayout(False)
        Me.ts_Produit.PerformLayout()
        Me.pan_EtapeVente.ResumeLayout(False)
        Me.pan_EtapeVente.PerformLayout()
        CType(Me.gri_ListeOpportEtape, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_EtapeVente.ResumeLayout(False)
        Me.ts_EtapeVente.PerformLayout()
        Me.ongr_Opport.ResumeLayout(False)
        Me.ong_ListeTaches.ResumeLayout(False)
        Me.ong_ListeTaches.PerformLayout()
        CType(Me.gri_ListeTache, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Tache.ResumeLayout(False)
        Me.ts_Tache.PerformLayout()
        Me.pan_Tache.ResumeLayout(False)
        Me.pan_Tache.PerformLayout()
        Me.popr_ts_ListeRdv.ResumeLayout(False)
        Me.popr_ts_ListeTache.ResumeLayout(False)
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
