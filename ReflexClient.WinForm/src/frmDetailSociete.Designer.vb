Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailSociete))
        Me.SplitContainer_Devis = New System.Windows.Forms.SplitContainer()
        Me.lbl_lst_Cubes_Invisible = New System.Windows.Forms.Label()
        Me.lst_Cubes = New System.Windows.Forms.ListBox()
        Me.ts_Cubes = New System.Windows.Forms.ToolStrip()
        Me.ts_Cubes_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.btn_ts_Cubes_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Cubes_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Cubes_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.ts_Cubes_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Cubes_Voir = New System.Windows.Forms.ToolStripButton()
        Me.lbl_lst_ListesCubes_Invisible = New System.Windows.Forms.Label()
        Me.lst_ListesCube = New System.Windows.Forms.ListBox()
        Me.ts_ListesCube = New System.Windows.Forms.ToolStrip()
        Me.ts_ListesCube_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.btn_ts_ListesCube_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_ListesCube_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_ListesCube_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.ts_ListesCube_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_ListesCube_Voir = New System.Windows.Forms.ToolStripButton()
        Me.bar_Statut = New System.Windows.Forms.StatusBar()
        Me.bar_Statut_PanelUser = New System.Windows.Forms.StatusBarPanel()
        Me.bar_Statut_PanelListe = New System.Windows.Forms.StatusBarPanel()
        Me.bar_Statut_PanelMsg = New System.Windows.Forms.StatusBarPanel()
        Me.ongr_Societe = New System.Windows.Forms.TabControl()
        Me.ong_General = New System.Windows.Forms.TabPage()
        Me.lnk_google_maps_adresse = New System.Windows.Forms.LinkLabel()
        Me.lnk_societe_com = New System.Windows.Forms.LinkLabel()
        Me.lnk_google_maps_entreprise = New System.Windows.Forms.LinkLabel()
        Me.lis_Commune = New System.Windows.Forms.ListBox()
        Me.txt_statut_geocod = New CalreVo.Controls.VSTextBox()
        Me.cbo_Validite = New CalreVo.Controls.VSComboBox()
        Me.txt_Cod_societe_erp = New CalreVo.Controls.VSTextBox()
        Me.txt_type_relation = New CalreVo.Controls.VSTextBox()
        Me.txt_Memo_Groupe = New CalreVo.Controls.VSTextBox()
        Me.btn_Doublons = New System.Windows.Forms.Button()
        Me.txt_Groupe = New CalreVo.Controls.VSTextBox()
        Me.txt_Departement = New CalreVo.Controls.VSTextBox()
        Me.cbo_Sect_activite_3 = New CalreVo.Controls.VSComboBox()
        Me.cbo_Sect_activite_2 = New CalreVo.Controls.VSComboBox()
        Me.lin_General_2 = New CalreVo.Controls.VSLine()
        Me.cbo_Dern_Etat = New CalreVo.Controls.VSComboBox()
        Me.cbo_secteur_geo = New CalreVo.Controls.VSComboBox()
        Me.txt_Contact_Principal = New CalreVo.Controls.VSTextBox()
        Me.cbo_Pays = New CalreVo.Controls.VSComboBox()
        Me.txt_Adresse_3 = New CalreVo.Controls.VSTextBox()
        Me.txt_Adresse_1 = New CalreVo.Controls.VSTextBox()
        Me.txt_Adresse_2 = New CalreVo.Controls.VSTextBox()
        Me.txt_Ville = New CalreVo.Controls.VSTextBox()
        Me.txt_Code_postal = New CalreVo.Controls.VSTextBox()
        Me.cbo_Potentiel = New CalreVo.Controls.VSComboBox()
        Me.cbo_Ambiance = New CalreVo.Controls.VSComboBox()
        Me.cbo_Categorie = New CalreVo.Controls.VSComboBox()
        Me.txt_Memo_Sect_activite = New CalreVo.Controls.VSTextBox()
        Me.cbo_Sect_activite = New CalreVo.Controls.VSComboBox()
        Me.txt_Teleph_princip = New CalreVo.Controls.VSPhoneTextBox()
        Me.txt_Teleph_second = New CalreVo.Controls.VSPhoneTextBox()
        Me.txt_site_web = New CalreVo.Controls.VSTextBox()
        Me.txt_FAx = New CalreVo.Controls.VSPhoneTextBox()
        Me.txt_email = New CalreVo.Controls.VSEmailTextBox()
        Me.txt_Societe = New CalreVo.Controls.VSTextBox()
        Me.txt_Region = New CalreVo.Controls.VSTextBox()
        Me.txt_Etat_Province = New CalreVo.Controls.VSTextBox()
        Me.lin_General_1 = New CalreVo.Controls.VSLine()
        Me.ong_Detail = New System.Windows.Forms.TabPage()
        Me.cbo_Echeance = New CalreVo.Controls.VSComboBox()
        Me.cbo_Mode_Reglement = New CalreVo.Controls.VSComboBox()
        Me.txt_Montant_Encours = New CalreVo.Controls.VSTextBox()
        Me.txt_Plafond_Autorise = New CalreVo.Controls.VSTextBox()
        Me.txt_Effectif = New CalreVo.Controls.VSTextBox()
        Me.cbo_Commercial = New CalreVo.Controls.VSComboBox()
        Me.VsLine2 = New CalreVo.Controls.VSLine()
        Me.txt_Cod_fin_siret = New CalreVo.Controls.VSTextBox()
        Me.dat_date_creation = New CalreVo.Controls.VSDateTimeBox()
        Me.txt_Cod_Naf = New CalreVo.Controls.VSTextBox()
        Me.VsLine1 = New CalreVo.Controls.VSLine()
        Me.txt_Memo_Origin_contact = New CalreVo.Controls.VSTextBox()
        Me.cbo_origine = New CalreVo.Controls.VSComboBox()
        Me.cbo_Suivi_affaire = New CalreVo.Controls.VSComboBox()
        Me.txt_Memo_Financier = New CalreVo.Controls.VSTextBox()
        Me.cbo_Score = New CalreVo.Controls.VSComboBox()
        Me.txt_Annee_score = New CalreVo.Controls.VSTextBox()
        Me.txt_Annee_dern_res = New CalreVo.Controls.VSTextBox()
        Me.txt_dern_res = New CalreVo.Controls.VSTextBox()
        Me.txt_Annee_dern_CA = New CalreVo.Controls.VSTextBox()
        Me.txt_Dern_CA_connu = New CalreVo.Controls.VSTextBox()
        Me.txt_Cod_siren = New CalreVo.Controls.VSTextBox()
        Me.cbo_Forme_juridique = New CalreVo.Controls.VSComboBox()
        Me.cbo_Commercial_2 = New CalreVo.Controls.VSComboBox()
        Me.cbo_Commercial_3 = New CalreVo.Controls.VSComboBox()
        Me.txt_Lib_Naf = New CalreVo.Controls.VSTextBox()
        Me.ong_ListePartenaires = New System.Windows.Forms.TabPage()
        Me.gri_ListePart = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListePartenaire = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_ModifierPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_Partenaire = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Partenaire_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Partenaire_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_ListeConcurrents = New System.Windows.Forms.TabPage()
        Me.gri_ListeConc = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListeConcurrent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_ModifierConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_Concurrent = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Concurrent_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Concurrent_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_Notes = New System.Windows.Forms.TabPage()
        Me.pan_ListeMemo_Bas = New System.Windows.Forms.Panel()
        Me.txt_VisuMemo = New CalreVo.Controls.VSRichTextBox()
        Me.popr_ts_ListeMemo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_nouveauMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvw_PJ = New System.Windows.Forms.ListView()
        Me.Split_Memo = New System.Windows.Forms.Splitter()
        Me.pan_ListeMemo_Haut = New System.Windows.Forms.Panel()
        Me.gri_ListeMemo = New CalreVo.Controls.VSDataGrid()
        Me.pan_ListeMemo_Entete = New System.Windows.Forms.Panel()
        Me.cbo_UserCreationMemo = New CalreVo.Controls.VSComboBox()
        Me.cbo_CategorieMemo = New CalreVo.Controls.VSComboBox()
        Me.ts_Notes = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Memo_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Memo_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Memo_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.ong_Groupe = New System.Windows.Forms.TabPage()
        Me.gri_ListeSocietesGroupe = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_SocietesGroupe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_ModifierSocieteGroupe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_SocietesGroupe = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Groupe_Modifier_Societe = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Groupe_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.btn_ts_Groupe_Zoom = New System.Windows.Forms.ToolStripButton()
        Me.txt_ts_Groupe_Nom = New System.Windows.Forms.ToolStripTextBox()
        Me.ong_ListeEtablissements = New System.Windows.Forms.TabPage()
        Me.gri_ListeEtablis = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListeEtablis = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_Etablis = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Etablis_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Etablis_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Etablis_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Etablis_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_ListeFiliales = New System.Windows.Forms.TabPage()
        Me.pan_Filiales = New System.Windows.Forms.Panel()
        Me.dia_Filiale = New CalreVo.Controls.VSDiagram1()
        Me.ima_Relation = New System.Windows.Forms.ImageList(Me.components)
        Me.ts_Filiale = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Filiale_Recentrer = New System.Windows.Forms.ToolStripButton()
        Me.sep_ts_Filiale_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Filiale_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Filiale_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Filiale_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.sep_ts_Filiale_2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cbo_ts_Filiale_Filtre = New System.Windows.Forms.ToolStripComboBox()
        Me.lbl_ts_Filiale_Filtre = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_ts_Filiale_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.ong_ListeContacts = New System.Windows.Forms.TabPage()
        Me.gri_ListeContact = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListeContact = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_sep_ListeContact_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.pop_ts_AjouterFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_RetirerFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_Contacts = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Contact_Favoris_Retirer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Contact_Favoris_Ajouter = New System.Windows.Forms.ToolStripButton()
        Me.sep_ts_Contact_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Contact_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Contact_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Contact_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Contact_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_ListeContacts_1 = New System.Windows.Forms.Panel()
        Me.rad_ListeContacts_Groupe = New System.Windows.Forms.RadioButton()
        Me.rad_ListeContacts_Societe = New System.Windows.Forms.RadioButton()
        Me.lbl_ListeContacts_Groupes = New System.Windows.Forms.Label()
        Me.ong_ListeOpportunites = New System.Windows.Forms.TabPage()
        Me.gri_ListeOpport = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListeOpport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauOpport = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierOpport = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerOpport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_Opport = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Opport_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Opport_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Opport_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Opport_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_ListeOpport_1 = New System.Windows.Forms.Panel()
        Me.cbo_VoirOpport = New CalreVo.Controls.VSComboBox()
        Me.chk_FiltreOpport_Societe = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chk_FiltreOpport_Cloture = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreOpport_Conc = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreOpport_Part = New System.Windows.Forms.CheckBox()
        Me.ong_ListeRdv = New System.Windows.Forms.TabPage()
        Me.gri_ListeRdv = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListeRdv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerRdv = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.ong_ListeTaches = New System.Windows.Forms.TabPage()
        Me.gri_ListeTache = New CalreVo.Controls.VSDataGrid()
        Me.popr_ts_ListeTache = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts_Tache = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Tache_Supprimer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Tache_Modifier = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Tache_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.lbl_ts_Tache_Titre = New System.Windows.Forms.ToolStripLabel()
        Me.pan_Tache = New System.Windows.Forms.Panel()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.chk_FiltreTache_Abandonne = New System.Windows.Forms.CheckBox()
        Me.cbo_TacheTypeTache = New CalreVo.Controls.VSComboBox()
        Me.chk_FiltreTache_Mes = New System.Windows.Forms.CheckBox()
        Me.cbo_TacheProprietaire = New CalreVo.Controls.VSComboBox()
        Me.chk_FiltreTache_Termine = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreTache_Attente = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreTache_EnCours = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreTache_NonCommence = New System.Windows.Forms.CheckBox()
        Me.ong_Cubes = New System.Windows.Forms.TabPage()
        Me.pan_ListesCubes = New System.Windows.Forms.Panel()
        Me.rad_CubesPartage = New System.Windows.Forms.RadioButton()
        Me.rad_CubesReference = New System.Windows.Forms.RadioButton()
        Me.rad_CubesPerso = New System.Windows.Forms.RadioButton()
        Me.lbl_ListeCubes = New System.Windows.Forms.Label()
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
        Me.mnu_AllerGroupe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerFiliales = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerContacts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerOpportunites = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerTache = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.mnut_Groupe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierSocieteGroupe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Etablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerEtablis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Filiales = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Filiales_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_RecentrerFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Contacts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_sep_Contacts_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_AjouterFavorisContacts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_RetirerFavorisContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Rdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerRdv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Taches = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerTache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Opportunites = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauOpportunite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierOpportunite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerOpportunite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Partenaires = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierPartenaire = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Concurrents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierConcurrent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Memo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerMemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Cube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_VoirCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cube_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_VoirListeCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NouveauListeCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ModifierListeCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SupprimerListeCube = New System.Windows.Forms.ToolStripMenuItem()
        Me.popr_ts_DiagramFiliale = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pop_ts_NouveauFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_ModifierFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_SupprimerFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.pop_ts_RecentrerFiliale = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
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
        Me.ts_Outils_Sep_Agenda = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Outils_GeoLoc = New System.Windows.Forms.ToolStripSplitButton()
        Me.btn_ts_Outils_GeoLoc_SocEtab = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ts_Outils_GeoLoc_Soc = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_ts_Annule = New System.Windows.Forms.ToolStripLabel()
        Me.Pan_bar_Outlook = New System.Windows.Forms.Panel()
        Me.ts_bar_Outlook = New CalreVo.Controls.VSTabControl()
        Me.ts_cat_Donnees = New System.Windows.Forms.TabPage()
        Me.ts_Donnees = New System.Windows.Forms.ToolStrip()
        Me.ts_btn_General = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_Groupe = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeEtablissements = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeFiliales = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeContact = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeOpportunites = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeRdv = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeTache = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListePartenaires = New System.Windows.Forms.ToolStripButton()
        Me.ts_btn_ListeConcurrents = New System.Windows.Forms.ToolStripButton()
        Me.ts_sep1_Donnees = New System.Windows.Forms.ToolStripSeparator()
        CType(Me.SplitContainer_Devis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_Devis.Panel1.SuspendLayout()
        Me.SplitContainer_Devis.Panel2.SuspendLayout()
        Me.SplitContainer_Devis.SuspendLayout()
        Me.ts_Cubes.SuspendLayout()
        Me.ts_ListesCube.SuspendLayout()
        CType(Me.bar_Statut_PanelUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_Statut_PanelListe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_Statut_PanelMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ongr_Societe.SuspendLayout()
        Me.ong_General.SuspendLayout()
        Me.ong_Detail.SuspendLayout()
        Me.ong_ListePartenaires.SuspendLayout()
        CType(Me.gri_ListePart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListePartenaire.SuspendLayout()
        Me.ts_Partenaire.SuspendLayout()
        Me.ong_ListeConcurrents.SuspendLayout()
        CType(Me.gri_ListeConc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeConcurrent.SuspendLayout()
        Me.ts_Concurrent.SuspendLayout()
        Me.ong_Notes.SuspendLayout()
        Me.pan_ListeMemo_Bas.SuspendLayout()
        Me.popr_ts_ListeMemo.SuspendLayout()
        Me.pan_ListeMemo_Haut.SuspendLayout()
        CType(Me.gri_ListeMemo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_ListeMemo_Entete.SuspendLayout()
        Me.ts_Notes.SuspendLayout()
        Me.ong_Groupe.SuspendLayout()
        CType(Me.gri_ListeSocietesGroupe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_SocietesGroupe.SuspendLayout()
        Me.ts_SocietesGroupe.SuspendLayout()
        Me.ong_ListeEtablissements.SuspendLayout()
        CType(Me.gri_ListeEtablis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeEtablis.SuspendLayout()
        Me.ts_Etablis.SuspendLayout()
        Me.ong_ListeFiliales.SuspendLayout()
        Me.pan_Filiales.SuspendLayout()
        Me.ts_Filiale.SuspendLayout()
        Me.ong_ListeContacts.SuspendLayout()
        CType(Me.gri_ListeContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeContact.SuspendLayout()
        Me.ts_Contacts.SuspendLayout()
        Me.pan_ListeContacts_1.SuspendLayout()
        Me.ong_ListeOpportunites.SuspendLayout()
        CType(Me.gri_ListeOpport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeOpport.SuspendLayout()
        Me.ts_Opport.SuspendLayout()
        Me.pan_ListeOpport_1.SuspendLayout()
        Me.ong_ListeRdv.SuspendLayout()
        CType(Me.gri_ListeRdv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeRdv.SuspendLayout()
        Me.ts_Rdv.SuspendLayout()
        Me.pan_Rdv.SuspendLayout()
        Me.ong_ListeTaches.SuspendLayout()
        CType(Me.gri_ListeTache, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popr_ts_ListeTache.SuspendLayout()
        Me.ts_Tache.SuspendLayout()
        Me.pan_Tache.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ong_Cubes.SuspendLayout()
        Me.pan_ListesCubes.SuspendLayout()
        Me.mnur_Principal.SuspendLayout()
        Me.popr_ts_DiagramFiliale.SuspendLayout()
        Me.ts_Outils.SuspendLayout()
        Me.Pan_bar_Outlook.SuspendLayout()
        Me.ts_bar_Outlook.SuspendLayout()
        Me.ts_cat_Donnees.SuspendLayout()
        Me.ts_Donnees.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer_Devis
        '
        Me.SplitContainer_Devis.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.SplitContainer_Devis, "SplitContainer_Devis")
        Me.SplitContainer_Devis.Name = "SplitContainer_Devis"
        '
        'SplitContainer_Devis.Panel1
        '
        Me.SplitContainer_Devis.Panel1.Controls.Add(Me.lbl_lst_Cubes_Invisible)
        Me.SplitContainer_Devis.Panel1.Controls.Add(Me.lst_Cubes)
        Me.SplitContainer_Devis.Panel1.Controls.Add(Me.ts_Cubes)
        '
        'SplitContainer_Devis.Panel2
        '
        Me.SplitContainer_Devis.Panel2.Controls.Add(Me.lbl_lst_ListesCubes_Invisible)
        Me.SplitContainer_Devis.Panel2.Controls.Add(Me.lst_ListesCube)
        Me.SplitContainer_Devis.Panel2.Controls.Add(Me.ts_ListesCube)
        '
        'lbl_lst_Cubes_Invisible
        '
        resources.ApplyResources(Me.lbl_lst_Cubes_Invisible, "lbl_lst_Cubes_Invisible")
        Me.lbl_lst_Cubes_Invisible.ForeColor = System.Drawing.Color.Gray
        Me.lbl_lst_Cubes_Invisible.Name = "lbl_lst_Cubes_Invisible"
        '
        'lst_Cubes
        '
        resources.ApplyResources(Me.lst_Cubes, "lst_Cubes")
        Me.lst_Cubes.FormattingEnabled = True
        Me.lst_Cubes.Name = "lst_Cubes"
        '
        'ts_Cubes
        '
        Me.ts_Cubes.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Cubes.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ts_Cubes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Cubes_Titre, Me.btn_ts_Cubes_Supprimer, Me.btn_ts_Cubes_Modifier, Me.btn_ts_Cubes_Nouveau, Me.ts_Cubes_Sep1, Me.btn_ts_Cubes_Voir})
        resources.ApplyResources(Me.ts_Cubes, "ts_Cubes")
        Me.ts_Cubes.Name = "ts_Cubes"
        '
        'ts_Cubes_Titre
        '
        Me.ts_Cubes_Titre.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.ts_Cubes_Titre.Name = "ts_Cubes_Titre"
        resources.ApplyResources(Me.ts_Cubes_Titre, "ts_Cubes_Titre")
        '
        'btn_ts_Cubes_Supprimer
        '
        Me.btn_ts_Cubes_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Cubes_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Cubes_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Cubes_Supprimer, "btn_ts_Cubes_Supprimer")
        Me.btn_ts_Cubes_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_Cubes_Supprimer.Name = "btn_ts_Cubes_Supprimer"
        '
        'btn_ts_Cubes_Modifier
        '
        Me.btn_ts_Cubes_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Cubes_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_Cubes_Modifier, "btn_ts_Cubes_Modifier")
        Me.btn_ts_Cubes_Modifier.Name = "btn_ts_Cubes_Modifier"
        '
        'btn_ts_Cubes_Nouveau
        '
        Me.btn_ts_Cubes_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_Cubes_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_Cubes_Nouveau, "btn_ts_Cubes_Nouveau")
        Me.btn_ts_Cubes_Nouveau.Name = "btn_ts_Cubes_Nouveau"
        '
        'ts_Cubes_Sep1
        '
        Me.ts_Cubes_Sep1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ts_Cubes_Sep1.Name = "ts_Cubes_Sep1"
        resources.ApplyResources(Me.ts_Cubes_Sep1, "ts_Cubes_Sep1")
        '
        'btn_ts_Cubes_Voir
        '
        Me.btn_ts_Cubes_Voir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.btn_ts_Cubes_Voir, "btn_ts_Cubes_Voir")
        Me.btn_ts_Cubes_Voir.Image = My.Resources.resImages.cube
        Me.btn_ts_Cubes_Voir.Name = "btn_ts_Cubes_Voir"
        '
        'lbl_lst_ListesCubes_Invisible
        '
        resources.ApplyResources(Me.lbl_lst_ListesCubes_Invisible, "lbl_lst_ListesCubes_Invisible")
        Me.lbl_lst_ListesCubes_Invisible.ForeColor = System.Drawing.Color.Gray
        Me.lbl_lst_ListesCubes_Invisible.Name = "lbl_lst_ListesCubes_Invisible"
        '
        'lst_ListesCube
        '
        resources.ApplyResources(Me.lst_ListesCube, "lst_ListesCube")
        Me.lst_ListesCube.FormattingEnabled = True
        Me.lst_ListesCube.Name = "lst_ListesCube"
        '
        'ts_ListesCube
        '
        Me.ts_ListesCube.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_ListesCube.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ts_ListesCube.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_ListesCube_Titre, Me.btn_ts_ListesCube_Supprimer, Me.btn_ts_ListesCube_Modifier, Me.btn_ts_ListesCube_Nouveau, Me.ts_ListesCube_Sep1, Me.btn_ts_ListesCube_Voir})
        resources.ApplyResources(Me.ts_ListesCube, "ts_ListesCube")
        Me.ts_ListesCube.Name = "ts_ListesCube"
        '
        'ts_ListesCube_Titre
        '
        Me.ts_ListesCube_Titre.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.ts_ListesCube_Titre.Name = "ts_ListesCube_Titre"
        resources.ApplyResources(Me.ts_ListesCube_Titre, "ts_ListesCube_Titre")
        '
        'btn_ts_ListesCube_Supprimer
        '
        Me.btn_ts_ListesCube_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_ListesCube_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_ListesCube_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_ListesCube_Supprimer, "btn_ts_ListesCube_Supprimer")
        Me.btn_ts_ListesCube_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        Me.btn_ts_ListesCube_Supprimer.Name = "btn_ts_ListesCube_Supprimer"
        '
        'btn_ts_ListesCube_Modifier
        '
        Me.btn_ts_ListesCube_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_ListesCube_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(Me.btn_ts_ListesCube_Modifier, "btn_ts_ListesCube_Modifier")
        Me.btn_ts_ListesCube_Modifier.Name = "btn_ts_ListesCube_Modifier"
        '
        'btn_ts_ListesCube_Nouveau
        '
        Me.btn_ts_ListesCube_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btn_ts_ListesCube_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(Me.btn_ts_ListesCube_Nouveau, "btn_ts_ListesCube_Nouveau")
        Me.btn_ts_ListesCube_Nouveau.Name = "btn_ts_ListesCube_Nouveau"
        '
        'ts_ListesCube_Sep1
        '
        Me.ts_ListesCube_Sep1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ts_ListesCube_Sep1.Name = "ts_ListesCube_Sep1"
        resources.ApplyResources(Me.ts_ListesCube_Sep1, "ts_ListesCube_Sep1")
        '
        'btn_ts_ListesCube_Voir
        '
        Me.btn_ts_ListesCube_Voir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.btn_ts_ListesCube_Voir, "btn_ts_ListesCube_Voir")
        Me.btn_ts_ListesCube_Voir.Image = My.Resources.resImages.Liste
        Me.btn_ts_ListesCube_Voir.Name = "btn_ts_ListesCube_Voir"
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
        'ongr_Societe
        '
        Me.ongr_Societe.Controls.Add(Me.ong_General)
        Me.ongr_Societe.Controls.Add(Me.ong_Detail)
        Me.ongr_Societe.Controls.Add(Me.ong_ListePartenaires)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeConcurrents)
        Me.ongr_Societe.Controls.Add(Me.ong_Notes)
        Me.ongr_Societe.Controls.Add(Me.ong_Groupe)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeEtablissements)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeFiliales)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeContacts)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeOpportunites)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeRdv)
        Me.ongr_Societe.Controls.Add(Me.ong_ListeTaches)
        Me.ongr_Societe.Controls.Add(Me.ong_Cubes)
        resources.ApplyResources(Me.ongr_Societe, "ongr_Societe")
        Me.ongr_Societe.Name = "ongr_Societe"
        Me.ongr_Societe.SelectedIndex = 0
        '
        'ong_General
        '
        Me.ong_General.BackColor = System.Drawing.Color.Transparent
        Me.ong_General.Controls.Add(Me.lnk_google_maps_adresse)
        Me.ong_General.Controls.Add(Me.lnk_societe_com)
        Me.ong_General.Controls.Add(Me.lnk_google_maps_entreprise)
        Me.ong_General.Controls.Add(Me.lis_Commune)
        Me.ong_General.Controls.Add(Me.txt_statut_geocod)
        Me.ong_General.Controls.Add(Me.cbo_Validite)
        Me.ong_General.Controls.Add(Me.txt_Cod_societe_erp)
        Me.ong_General.Controls.Add(Me.txt_type_relation)
        Me.ong_General.Controls.Add(Me.txt_Memo_Groupe)
        Me.ong_General.Controls.Add(Me.btn_Doublons)
        Me.ong_General.Controls.Add(Me.txt_Groupe)
        Me.ong_General.Controls.Add(Me.txt_Departement)
        Me.ong_General.Controls.Add(Me.cbo_Sect_activite_3)
        Me.ong_General.Controls.Add(Me.cbo_Sect_activite_2)
        Me.ong_General.Controls.Add(Me.lin_General_2)
        Me.ong_General.Controls.Add(Me.cbo_Dern_Etat)
        Me.ong_General.Controls.Add(Me.cbo_secteur_geo)
        Me.ong_General.Controls.Add(Me.txt_Contact_Principal)
        Me.ong_General.Controls.Add(Me.cbo_Pays)
        Me.ong_General.Controls.Add(Me.txt_Adresse_3)
        Me.ong_General.Controls.Add(Me.txt_Adresse_1)
        Me.ong_General.Controls.Add(Me.txt_Adresse_2)
        Me.ong_General.Controls.Add(Me.txt_Ville)
        Me.ong_General.Controls.Add(Me.txt_Code_postal)
        Me.ong_General.Controls.Add(Me.cbo_Potentiel)
        Me.ong_General.Controls.Add(Me.cbo_Ambiance)
        Me.ong_General.Controls.Add(Me.cbo_Categorie)
        Me.ong_General.Controls.Add(Me.txt_Memo_Sect_activite)
        Me.ong_General.Controls.Add(Me.cbo_Sect_activite)
        Me.ong_General.Controls.Add(Me.txt_Teleph_princip)
        Me.ong_General.Controls.Add(Me.txt_Teleph_second)
        Me.ong_General.Controls.Add(Me.txt_site_web)
        Me.ong_General.Controls.Add(Me.txt_FAx)
        Me.ong_General.Controls.Add(Me.txt_email)
        Me.ong_General.Controls.Add(Me.txt_Societe)
        Me.ong_General.Controls.Add(Me.txt_Region)
        Me.ong_General.Controls.Add(Me.txt_Etat_Province)
        Me.ong_General.Controls.Add(Me.lin_General_1)
        resources.ApplyResources(Me.ong_General, "ong_General")
        Me.ong_General.Name = "ong_General"
        Me.ong_General.UseVisualStyleBackColor = True
        '
        'lnk_google_maps_adresse
        '
        Me.lnk_google_maps_adresse.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lnk_google_maps_adresse, "lnk_google_maps_adresse")
        Me.lnk_google_maps_adresse.Name = "lnk_google_maps_adresse"
        Me.lnk_google_maps_adresse.TabStop = True
        Me.lnk_google_maps_adresse.UseCompatibleTextRendering = True
        '
        'lnk_societe_com
        '
        Me.lnk_societe_com.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lnk_societe_com, "lnk_societe_com")
        Me.lnk_societe_com.Name = "lnk_societe_com"
        Me.lnk_societe_com.TabStop = True
        '
        'lnk_google_maps_entreprise
        '
        Me.lnk_google_maps_entreprise.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lnk_google_maps_entreprise, "lnk_google_maps_entreprise")
        Me.lnk_google_maps_entreprise.Name = "lnk_google_maps_entreprise"
        Me.lnk_google_maps_entreprise.TabStop = True
        Me.lnk_google_maps_entreprise.UseCompatibleTextRendering = True
        '
        'lis_Commune
        '
        Me.lis_Commune.BackColor = System.Drawing.Color.Cyan
        Me.lis_Commune.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lis_Commune, "lis_Commune")
        Me.lis_Commune.Name = "lis_Commune"
        '
        'txt_statut_geocod
        '
        Me.txt_statut_geocod.Autoscaling = True
        Me.txt_statut_geocod.BackColor = System.Drawing.Color.Transparent
        Me.txt_statut_geocod.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_statut_geocod.BoxWidth = 140
        Me.txt_statut_geocod.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_statut_geocod, "txt_statut_geocod")
        Me.txt_statut_geocod.MinValue = -2147483648
        Me.txt_statut_geocod.Name = "txt_statut_geocod"
        Me.txt_statut_geocod.RbtnImage = CType(resources.GetObject("txt_statut_geocod.RbtnImage"), System.Drawing.Image)
        Me.txt_statut_geocod.RbtnVisible = True
        Me.txt_statut_geocod.ReadOnly = True
        '
        'cbo_Validite
        '
        Me.cbo_Validite.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Validite.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Validite, "cbo_Validite")
        Me.cbo_Validite.DropDownHeight = 106
        Me.cbo_Validite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Validite.DropDownWidth = 160
        Me.cbo_Validite.ImageList = Nothing
        Me.cbo_Validite.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Validite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Validite.LbtnButtonEnabled = False
        Me.cbo_Validite.Name = "cbo_Validite"
        Me.cbo_Validite.RbtnButtonEnabled = False
        Me.cbo_Validite.SelectedKey = Nothing
        '
        'txt_Cod_societe_erp
        '
        Me.txt_Cod_societe_erp.Autoscaling = True
        Me.txt_Cod_societe_erp.BackColor = System.Drawing.Color.Transparent
        Me.txt_Cod_societe_erp.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Cod_societe_erp.BoxWidth = 70
        Me.txt_Cod_societe_erp.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Cod_societe_erp, "txt_Cod_societe_erp")
        Me.txt_Cod_societe_erp.MinValue = -2147483648
        Me.txt_Cod_societe_erp.Name = "txt_Cod_societe_erp"
        Me.txt_Cod_societe_erp.ReadOnly = True
        '
        'txt_type_relation
        '
        Me.txt_type_relation.Autoscaling = True
        Me.txt_type_relation.BackColor = System.Drawing.Color.Transparent
        Me.txt_type_relation.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_type_relation.BoxWidth = 141
        Me.txt_type_relation.CausesValidation = False
        Me.txt_type_relation.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_type_relation, "txt_type_relation")
        Me.txt_type_relation.MinValue = -2147483648
        Me.txt_type_relation.Name = "txt_type_relation"
        Me.txt_type_relation.RbtnImage = CType(resources.GetObject("txt_type_relation.RbtnImage"), System.Drawing.Image)
        Me.txt_type_relation.RbtnVisible = True
        Me.txt_type_relation.ReadOnly = True
        '
        'txt_Memo_Groupe
        '
        Me.txt_Memo_Groupe.Autoscaling = True
        Me.txt_Memo_Groupe.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo_Groupe.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Memo_Groupe.BoxWidth = 160
        Me.txt_Memo_Groupe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Memo_Groupe, "txt_Memo_Groupe")
        Me.txt_Memo_Groupe.MinValue = -2147483648
        Me.txt_Memo_Groupe.Multiline = True
        Me.txt_Memo_Groupe.Name = "txt_Memo_Groupe"
        '
        'btn_Doublons
        '
        resources.ApplyResources(Me.btn_Doublons, "btn_Doublons")
        Me.btn_Doublons.Name = "btn_Doublons"
        '
        'txt_Groupe
        '
        Me.txt_Groupe.Autoscaling = True
        Me.txt_Groupe.BackColor = System.Drawing.Color.Transparent
        Me.txt_Groupe.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Groupe.BoxWidth = 140
        Me.txt_Groupe.CausesValidation = False
        Me.txt_Groupe.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Groupe, "txt_Groupe")
        Me.txt_Groupe.LbtnImage = CType(resources.GetObject("txt_Groupe.LbtnImage"), System.Drawing.Image)
        Me.txt_Groupe.LbtnVisible = True
        Me.txt_Groupe.MinValue = -2147483648
        Me.txt_Groupe.Name = "txt_Groupe"
        Me.txt_Groupe.RbtnImage = CType(resources.GetObject("txt_Groupe.RbtnImage"), System.Drawing.Image)
        Me.txt_Groupe.RbtnVisible = True
        Me.txt_Groupe.ReadOnly = True
        '
        'txt_Departement
        '
        Me.txt_Departement.Autoscaling = True
        Me.txt_Departement.BackColor = System.Drawing.Color.Transparent
        Me.txt_Departement.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Departement.BoxWidth = 160
        Me.txt_Departement.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Departement, "txt_Departement")
        Me.txt_Departement.LbtnImage = CType(resources.GetObject("txt_Departement.LbtnImage"), System.Drawing.Image)
        Me.txt_Departement.LbtnVisible = True
        Me.txt_Departement.MinValue = -2147483648
        Me.txt_Departement.Name = "txt_Departement"
        Me.txt_Departement.ReadOnly = True
        '
        'cbo_Sect_activite_3
        '
        Me.cbo_Sect_activite_3.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Sect_activite_3.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Sect_activite_3, "cbo_Sect_activite_3")
        Me.cbo_Sect_activite_3.DropDownHeight = 106
        Me.cbo_Sect_activite_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Sect_activite_3.DropDownWidth = 160
        Me.cbo_Sect_activite_3.ImageList = Nothing
        Me.cbo_Sect_activite_3.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Sect_activite_3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Sect_activite_3.LbtnButtonEnabled = False
        Me.cbo_Sect_activite_3.Name = "cbo_Sect_activite_3"
        Me.cbo_Sect_activite_3.RbtnButtonEnabled = False
        Me.cbo_Sect_activite_3.SelectedKey = Nothing
        '
        'cbo_Sect_activite_2
        '
        Me.cbo_Sect_activite_2.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Sect_activite_2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Sect_activite_2, "cbo_Sect_activite_2")
        Me.cbo_Sect_activite_2.DropDownHeight = 106
        Me.cbo_Sect_activite_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Sect_activite_2.DropDownWidth = 160
        Me.cbo_Sect_activite_2.ImageList = Nothing
        Me.cbo_Sect_activite_2.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Sect_activite_2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Sect_activite_2.LbtnButtonEnabled = False
        Me.cbo_Sect_activite_2.Name = "cbo_Sect_activite_2"
        Me.cbo_Sect_activite_2.RbtnButtonEnabled = False
        Me.cbo_Sect_activite_2.SelectedKey = Nothing
        '
        'lin_General_2
        '
        Me.lin_General_2.BackColor = System.Drawing.Color.Transparent
        Me.lin_General_2.Epaisseur = 3
        Me.lin_General_2.ForeColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lin_General_2, "lin_General_2")
        Me.lin_General_2.Name = "lin_General_2"
        Me.lin_General_2.Style = CalreVo.Controls.VSLine.VSLine_STYLE.ColorFlat
        Me.lin_General_2.TabStop = False
        '
        'cbo_Dern_Etat
        '
        Me.cbo_Dern_Etat.BackColor = System.Drawing.Color.Transparent
        Me.cbo_Dern_Etat.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Dern_Etat, "cbo_Dern_Etat")
        Me.cbo_Dern_Etat.DropDownHeight = 106
        Me.cbo_Dern_Etat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Dern_Etat.DropDownWidth = 160
        Me.cbo_Dern_Etat.ImageList = Nothing
        Me.cbo_Dern_Etat.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Dern_Etat.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Dern_Etat.LbtnButtonEnabled = False
        Me.cbo_Dern_Etat.Name = "cbo_Dern_Etat"
        Me.cbo_Dern_Etat.RbtnButtonEnabled = False
        Me.cbo_Dern_Etat.SelectedKey = Nothing
        '
        'cbo_secteur_geo
        '
        Me.cbo_secteur_geo.BackColor = System.Drawing.Color.Transparent
        Me.cbo_secteur_geo.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_secteur_geo, "cbo_secteur_geo")
        Me.cbo_secteur_geo.DropDownHeight = 106
        Me.cbo_secteur_geo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_secteur_geo.DropDownWidth = 160
        Me.cbo_secteur_geo.ImageList = Nothing
        Me.cbo_secteur_geo.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_secteur_geo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_secteur_geo.LbtnButtonVisible = True
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub
End Class
