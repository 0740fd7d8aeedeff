Partial Class frmCube
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCube))
        Dim VsCubeTitle1 As ReflexCube.VSCubeTitle = New ReflexCube.VSCubeTitle()
        Dim VsCubeDate1 As ReflexCube.VSCubeDate = New ReflexCube.VSCubeDate()
        Dim VsCubeTitle2 As ReflexCube.VSCubeTitle = New ReflexCube.VSCubeTitle()
        Dim VsCubeScore1 As ReflexCube.VSCubeScore = New ReflexCube.VSCubeScore()
        Dim VsCubeTitle3 As ReflexCube.VSCubeTitle = New ReflexCube.VSCubeTitle()
        Dim VsCubeTitle4 As ReflexCube.VSCubeTitle = New ReflexCube.VSCubeTitle()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.mnu_Main = New System.Windows.Forms.MenuStrip()
        Me.mnut_Fichier = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Nouveau = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Ouvrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Recharger = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Enregistrer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EnregistrerSous = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Renommer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ExportTableur = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_ConfigImpression = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Apercu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Imprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Quitter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Affichage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerTableau = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_AllerGraphique = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SepConstruction = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_PanConstruction = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_PanSelection1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_PanSelection2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Sep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_PanGraphique = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Tableau = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TableauCalculer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TableauConfigurer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TableauMesures = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TableauRAZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep_TableauExterne = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_TableauExterneOuvrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_TableauExterneImporter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnut_Graphique = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_GraphiqueActualiser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ongr_Principal = New System.Windows.Forms.TabControl()
        Me.ong_Tableau = New System.Windows.Forms.TabPage()
        Me.pan_Selection2 = New System.Windows.Forms.Panel()
        Me.grp_FiltreDates = New System.Windows.Forms.GroupBox()
        Me.VsLine2 = New CalreVo.Controls.VSLine()
        Me.lbl_MoisFin = New System.Windows.Forms.Label()
        Me.lbl_MoisDeb = New System.Windows.Forms.Label()
        Me.txt_FiltreAnneeDeb = New CalreVo.Controls.VSTextBox()
        Me.txt_FiltreAnneeFin = New CalreVo.Controls.VSTextBox()
        Me.txt_FiltreMoisDeb = New CalreVo.Controls.VSTextBox()
        Me.txt_FiltreMoisFin = New CalreVo.Controls.VSTextBox()
        Me.txt_FiltreJourDeb = New CalreVo.Controls.VSTextBox()
        Me.txt_FiltreJourFin = New CalreVo.Controls.VSTextBox()
        Me.chk_AnneeACeJourAuto = New System.Windows.Forms.CheckBox()
        Me.txt_FiltreSemFin = New CalreVo.Controls.VSTextBox()
        Me.dat_AnneeACeJour = New CalreVo.Controls.VSDateTimeBox()
        Me.chk_AnneeACeJour = New System.Windows.Forms.CheckBox()
        Me.txt_FiltreSemDeb = New CalreVo.Controls.VSTextBox()
        Me.lbl_FiltrePeriodeComplet = New System.Windows.Forms.Label()
        Me.cbo_FiltreNbPeriodes = New CalreVo.Controls.VSComboBox()
        Me.lbl_FiltreNbPeriodes = New System.Windows.Forms.Label()
        Me.chk_FiltrePeriodeEnCours = New System.Windows.Forms.CheckBox()
        Me.chk_FiltreNbPeriodes = New System.Windows.Forms.CheckBox()
        Me.upd_FiltreNbPeriodes = New System.Windows.Forms.NumericUpDown()
        Me.dat_FiltreDateAu = New CalreVo.Controls.VSDateTimeBox()
        Me.dat_FiltreDateDu = New CalreVo.Controls.VSDateTimeBox()
        Me.txt_FiltreTrimestreDeb = New CalreVo.Controls.VSTextBox()
        Me.txt_FiltreTrimestreFin = New CalreVo.Controls.VSTextBox()
        Me.lbl_AideFiltreJour = New System.Windows.Forms.Label()
        Me.grp_RefDates = New System.Windows.Forms.GroupBox()
        Me.pnl_AnneeRef = New System.Windows.Forms.Panel()
        Me.VsLine1 = New CalreVo.Controls.VSLine()
        Me.rad_AnneeRef_Encours = New System.Windows.Forms.RadioButton()
        Me.lbl_AnneeRef = New System.Windows.Forms.Label()
        Me.rad_AnneeRef_Forcee = New System.Windows.Forms.RadioButton()
        Me.txt_AnneeRef = New CalreVo.Controls.VSTextBox()
        Me.lbl_AideAnneeRef = New System.Windows.Forms.Label()
        Me.pan_Construction = New System.Windows.Forms.Panel()
        Me.pan_Container_R = New System.Windows.Forms.Panel()
        Me.pan_container_C = New System.Windows.Forms.Panel()
        Me.tvw_Disponible = New System.Windows.Forms.TreeView()
        Me.lbl_Message_Cube = New System.Windows.Forms.Label()
        Me.btn_Construction_Calculer = New System.Windows.Forms.Button()
        Me.lbl_Disponible = New System.Windows.Forms.Label()
        Me.lbl_Ligne = New System.Windows.Forms.Label()
        Me.lbl_Colonne = New System.Windows.Forms.Label()
        Me.pan_Selection1 = New System.Windows.Forms.Panel()
        Me.grp_Affretement = New System.Windows.Forms.GroupBox()
        Me.chk_Aff_Definitif = New System.Windows.Forms.CheckBox()
        Me.grp_PrixRevient = New System.Windows.Forms.GroupBox()
        Me.chk_Cde_dossier_clos = New System.Windows.Forms.CheckBox()
        Me.chk_Cde_dossier_histo = New System.Windows.Forms.CheckBox()
        Me.grp_Opport_Probabilite = New System.Windows.Forms.GroupBox()
        Me.lbl_Opport_Probabilite = New System.Windows.Forms.Label()
        Me.lbl_Opport_0 = New System.Windows.Forms.Label()
        Me.lbl_Opport_50 = New System.Windows.Forms.Label()
        Me.lbl_Opport_100 = New System.Windows.Forms.Label()
        Me.trk_Opport_Probabilite = New System.Windows.Forms.TrackBar()
        Me.grp_Opport = New System.Windows.Forms.GroupBox()
        Me.cbo_Opport_Etape = New CalreVo.Controls.VSComboBox()
        Me.chk_Opport_Abandon = New System.Windows.Forms.CheckBox()
        Me.chk_Opport_Perdu = New System.Windows.Forms.CheckBox()
        Me.chk_Opport_Ouvert = New System.Windows.Forms.CheckBox()
        Me.chk_Opport_Gagne = New System.Windows.Forms.CheckBox()
        Me.grp_Devis = New System.Windows.Forms.GroupBox()
        Me.chk_Devis_accepte = New System.Windows.Forms.CheckBox()
        Me.chk_Devis_renouvellement = New System.Windows.Forms.CheckBox()
        Me.btn_FiltreAvance = New System.Windows.Forms.Button()
        Me.grp_Commande = New System.Windows.Forms.GroupBox()
        Me.chk_Cde_Autre = New System.Windows.Forms.CheckBox()
        Me.chk_Cde_commerciale = New System.Windows.Forms.CheckBox()
        Me.chk_Cde_production = New System.Windows.Forms.CheckBox()
        Me.grp_Filtres = New System.Windows.Forms.GroupBox()
        Me.txt_Filtre9 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre8 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre7 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre6 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre5 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre4 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre3 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre2 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre1 = New CalreVo.Controls.VSFilterTextBox()
        Me.txt_Filtre0 = New CalreVo.Controls.VSFilterTextBox()
        Me.grp_FiltreRestriction = New System.Windows.Forms.GroupBox()
        Me.txt_FiltreCommerciauxAcheteurs = New CalreVo.Controls.VSTextBox()
        Me.ts_ChoixPanelTableau = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_ChoixPanel_Construction = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_ChoixPanel_Selection = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_ChoixPanel_FiltresTemporels = New System.Windows.Forms.ToolStripButton()
        Me.pan_Cube = New System.Windows.Forms.Panel()
        Me._oCube = New ReflexCube.VSCube()
        Me.ong_Graphique = New System.Windows.Forms.TabPage()
        Me.pan_Chart = New System.Windows.Forms.Panel()
        Me.pan_Graph = New System.Windows.Forms.Panel()
        Me.pan_Graph_Buttons = New System.Windows.Forms.Panel()
        Me.lbl_Graphic_Message = New System.Windows.Forms.Label()
        Me.tvw_Graph = New CalreVo.Controls.VSTreeView()
        Me.iml_Treeview = New System.Windows.Forms.ImageList(Me.components)
        Me.grp_Graph_Valeurs = New System.Windows.Forms.GroupBox()
        Me.lbl_GraphicValeurs = New System.Windows.Forms.Label()
        Me.chk_Graph_IgnorerAutres = New System.Windows.Forms.CheckBox()
        Me.grp_Graph_Axes = New System.Windows.Forms.GroupBox()
        Me.chk_Graph_Groupement = New System.Windows.Forms.CheckBox()
        Me.chklis_Graph_Mesure = New System.Windows.Forms.CheckedListBox()
        Me.txt_Graph_Selection = New CalreVo.Controls.VSFilterTextBox()
        Me.cbo_Graph_Detaille = New CalreVo.Controls.VSComboBox()
        Me.cbo_Graph_Mesure2 = New CalreVo.Controls.VSComboBox()
        Me.cbo_Graph_Abscisse = New CalreVo.Controls.VSComboBox()
        Me.cbo_Graph_Mesure1 = New CalreVo.Controls.VSComboBox()
        Me.lin_Graph_Mesure = New CalreVo.Controls.VSLine()
        Me.lbl_Graph_Mesure = New System.Windows.Forms.Label()
        Me.grp_Graph_Options = New System.Windows.Forms.GroupBox()
        Me.lbl_GraphicOptions = New System.Windows.Forms.Label()
        Me.flp_Graph_Options = New System.Windows.Forms.FlowLayoutPanel()
        Me.chk_Graph_Interpol = New System.Windows.Forms.CheckBox()
        Me.chk_Graph_Etiquettes = New System.Windows.Forms.CheckBox()
        Me.chk_Graph_EtiquettesDetail = New System.Windows.Forms.CheckBox()
        Me.chk_Graph_Pourcentages = New System.Windows.Forms.CheckBox()
        Me.chk_Graph_Total = New System.Windows.Forms.CheckBox()
        Me.ts_ChoixPanelGraphique = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_ChoixPanelGraphique_Construction = New System.Windows.Forms.ToolStripButton()
        Me.iml_Textbox = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.iml_Scorecards = New System.Windows.Forms.ImageList(Me.components)
        Me.ts_Actions = New System.Windows.Forms.ToolStrip()
        Me.btn_ts_Actions_Nouveau = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Ouvrir = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Enregistrer = New System.Windows.Forms.ToolStripButton()
        Me.ts_Actions_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Actions_Apercu = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Imprimer = New System.Windows.Forms.ToolStripButton()
        Me.ts_Actions_Sep_Configurer = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Actions_Configurer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Mesures = New System.Windows.Forms.ToolStripButton()
        Me.ts_Actions_Sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ts_Actions_EffacerSelection = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Recharger = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Externe = New System.Windows.Forms.ToolStripSplitButton()
        Me.btn_ts_Actions_Externe_Ouvrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ts_Actions_Externe_Importer = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ts_Actions_Calculer = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_Graphique = New System.Windows.Forms.ToolStripButton()
        Me.btn_ts_Actions_ExportTableur = New System.Windows.Forms.ToolStripSplitButton()
        Me.bar_Status = New System.Windows.Forms.StatusStrip()
        Me.bar_Status_Id = New System.Windows.Forms.ToolStripStatusLabel()
        Me.bar_Status_Msg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cms_Cube = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_Main.SuspendLayout()
        Me.ongr_Principal.SuspendLayout()
        Me.ong_Tableau.SuspendLayout()
        Me.pan_Selection2.SuspendLayout()
        Me.grp_FiltreDates.SuspendLayout()
        CType(Me.upd_FiltreNbPeriodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_RefDates.SuspendLayout()
        Me.pnl_AnneeRef.SuspendLayout()
        Me.pan_Construction.SuspendLayout()
        Me.pan_Selection1.SuspendLayout()
        Me.grp_Affretement.SuspendLayout()
        Me.grp_PrixRevient.SuspendLayout()
        Me.grp_Opport_Probabilite.SuspendLayout()
        CType(Me.trk_Opport_Probabilite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_Opport.SuspendLayout()
        Me.grp_Devis.SuspendLayout()
        Me.grp_Commande.SuspendLayout()
        Me.grp_Filtres.SuspendLayout()
        Me.grp_FiltreRestriction.SuspendLayout()
        Me.ts_ChoixPanelTableau.SuspendLayout()
        Me.pan_Cube.SuspendLayout()
        Me.ong_Graphique.SuspendLayout()
        Me.pan_Graph.SuspendLayout()
        Me.grp_Graph_Valeurs.SuspendLayout()
        Me.grp_Graph_Axes.SuspendLayout()
        Me.grp_Graph_Options.SuspendLayout()
        Me.flp_Graph_Options.SuspendLayout()
        Me.ts_ChoixPanelGraphique.SuspendLayout()
        Me.ts_Actions.SuspendLayout()
        Me.bar_Status.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu_Main
        '
        Me.mnu_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnut_Fichier, Me.mnut_Affichage, Me.mnut_Tableau, Me.mnut_Graphique})
        resources.ApplyResources(Me.mnu_Main, "mnu_Main")
        Me.mnu_Main.Name = "mnu_Main"
        '
        'mnut_Fichier
        '
        Me.mnut_Fichier.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Nouveau, Me.mnu_Ouvrir, Me.mnu_Recharger, Me.mnu_Enregistrer, Me.mnu_EnregistrerSous, Me.mnu_Renommer, Me.mnu_Sep2, Me.mnu_ExportTableur, Me.mnu_Sep3, Me.mnu_ConfigImpression, Me.mnu_Apercu, Me.mnu_Imprimer, Me.mnu_Sep1, Me.mnu_Quitter})
        Me.mnut_Fichier.MergeIndex = 0
        Me.mnut_Fichier.Name = "mnut_Fichier"
        resources.ApplyResources(Me.mnut_Fichier, "mnut_Fichier")
        '
        'mnu_Nouveau
        '
        Me.mnu_Nouveau.Image = My.Resources.resImages.nouveau
        Me.mnu_Nouveau.MergeIndex = 0
        Me.mnu_Nouveau.Name = "mnu_Nouveau"
        resources.ApplyResources(Me.mnu_Nouveau, "mnu_Nouveau")
        '
        'mnu_Ouvrir
        '
        Me.mnu_Ouvrir.Image = My.Resources.resImages.charger
        Me.mnu_Ouvrir.MergeIndex = 1
        Me.mnu_Ouvrir.Name = "mnu_Ouvrir"
        resources.ApplyResources(Me.mnu_Ouvrir, "mnu_Ouvrir")
        '
        'mnu_Recharger
        '
        Me.mnu_Recharger.Image = My.Resources.resImages.recharger_modele
        Me.mnu_Recharger.Name = "mnu_Recharger"
        resources.ApplyResources(Me.mnu_Recharger, "mnu_Recharger")
        '
        'mnu_Enregistrer
        '
        Me.mnu_Enregistrer.Image = My.Resources.resImages.enregistrer
        Me.mnu_Enregistrer.MergeIndex = 2
        Me.mnu_Enregistrer.Name = "mnu_Enregistrer"
        resources.ApplyResources(Me.mnu_Enregistrer, "mnu_Enregistrer")
        '
        'mnu_EnregistrerSous
        '
        Me.mnu_EnregistrerSous.MergeIndex = 3
        Me.mnu_EnregistrerSous.Name = "mnu_EnregistrerSous"
        resources.ApplyResources(Me.mnu_EnregistrerSous, "mnu_EnregistrerSous")
        '
        'mnu_Renommer
        '
        Me.mnu_Renommer.Name = "mnu_Renommer"
        resources.ApplyResources(Me.mnu_Renommer, "mnu_Renommer")
        '
        'mnu_Sep2
        '
        Me.mnu_Sep2.MergeIndex = 7
        Me.mnu_Sep2.Name = "mnu_Sep2"
        resources.ApplyResources(Me.mnu_Sep2, "mnu_Sep2")
        '
        'mnu_ExportTableur
        '
        Me.mnu_ExportTableur.Image = My.Resources.resImages.excel
        Me.mnu_ExportTableur.MergeIndex = 8
        Me.mnu_ExportTableur.Name = "mnu_ExportTableur"
        resources.ApplyResources(Me.mnu_ExportTableur, "mnu_ExportTableur")
        '
        'mnu_Sep3
        '
        Me.mnu_Sep3.MergeIndex = 9
        Me.mnu_Sep3.Name = "mnu_Sep3"
        resources.ApplyResources(Me.mnu_Sep3, "mnu_Sep3")
        '
        'mnu_ConfigImpression
        '
        Me.mnu_ConfigImpression.MergeIndex = 10
        Me.mnu_ConfigImpression.Name = "mnu_ConfigImpression"
        resources.ApplyResources(Me.mnu_ConfigImpression, "mnu_ConfigImpression")
        '
        'mnu_Apercu
        '
        Me.mnu_Apercu.Image = My.Resources.resImages.apercu
        Me.mnu_Apercu.MergeIndex = 11
        Me.mnu_Apercu.Name = "mnu_Apercu"
        resources.ApplyResources(Me.mnu_Apercu, "mnu_Apercu")
        '
        'mnu_Imprimer
        '
        Me.mnu_Imprimer.Image = My.Resources.resImages.imprimer
        Me.mnu_Imprimer.MergeIndex = 12
        Me.mnu_Imprimer.Name = "mnu_Imprimer"
        resources.ApplyResources(Me.mnu_Imprimer, "mnu_Imprimer")
        '
        'mnu_Sep1
        '
        Me.mnu_Sep1.MergeIndex = 13
        Me.mnu_Sep1.Name = "mnu_Sep1"
        resources.ApplyResources(Me.mnu_Sep1, "mnu_Sep1")
        '
        'mnu_Quitter
        '
        Me.mnu_Quitter.Image = My.Resources.resImages.quitter
        Me.mnu_Quitter.MergeIndex = 14
        Me.mnu_Quitter.Name = "mnu_Quitter"
        resources.ApplyResources(Me.mnu_Quitter, "mnu_Quitter")
        '
        'mnut_Affichage
        '
        Me.mnut_Affichage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerA, Me.mnu_SepConstruction, Me.mnu_PanConstruction, Me.mnu_PanSelection1, Me.mnu_PanSelection2, Me.mnu_Sep4, Me.mnu_PanGraphique})
        Me.mnut_Affichage.MergeIndex = 1
        Me.mnut_Affichage.Name = "mnut_Affichage"
        resources.ApplyResources(Me.mnut_Affichage, "mnut_Affichage")
        '
        'mnu_AllerA
        '
        Me.mnu_AllerA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerTableau, Me.mnu_AllerGraphique})
        Me.mnu_AllerA.MergeIndex = 0
        Me.mnu_AllerA.Name = "mnu_AllerA"
        resources.ApplyResources(Me.mnu_AllerA, "mnu_AllerA")
        '
        'mnu_AllerTableau
        '
        Me.mnu_AllerTableau.MergeIndex = 0
        Me.mnu_AllerTableau.Name = "mnu_AllerTableau"
        resources.ApplyResources(Me.mnu_AllerTableau, "mnu_AllerTableau")
        '
        'mnu_AllerGraphique
        '
        Me.mnu_AllerGraphique.MergeIndex = 1
        Me.mnu_AllerGraphique.Name = "mnu_AllerGraphique"
        resources.ApplyResources(Me.mnu_AllerGraphique, "mnu_AllerGraphique")
        '
        'mnu_SepConstruction
        '
        Me.mnu_SepConstruction.MergeIndex = 1
        Me.mnu_SepConstruction.Name = "mnu_SepConstruction"
        resources.ApplyResources(Me.mnu_SepConstruction, "mnu_SepConstruction")
        '
        'mnu_PanConstruction
        '
        Me.mnu_PanConstruction.MergeIndex = 3
        Me.mnu_PanConstruction.Name = "mnu_PanConstruction"
        resources.ApplyResources(Me.mnu_PanConstruction, "mnu_PanConstruction")
        '
        'mnu_PanSelection1
        '
        Me.mnu_PanSelection1.MergeIndex = 2
        Me.mnu_PanSelection1.Name = "mnu_PanSelection1"
        resources.ApplyResources(Me.mnu_PanSelection1, "mnu_PanSelection1")
        '
        'mnu_PanSelection2
        '
        Me.mnu_PanSelection2.Name = "mnu_PanSelection2"
        resources.ApplyResources(Me.mnu_PanSelection2, "mnu_PanSelection2")
        '
        'mnu_Sep4
        '
        Me.mnu_Sep4.MergeIndex = 4
        Me.mnu_Sep4.Name = "mnu_Sep4"
        resources.ApplyResources(Me.mnu_Sep4, "mnu_Sep4")
        '
        'mnu_PanGraphique
        '
        Me.mnu_PanGraphique.MergeIndex = 5
        Me.mnu_PanGraphique.Name = "mnu_PanGraphique"
        resources.ApplyResources(Me.mnu_PanGraphique, "mnu_PanGraphique")
        '
        'mnut_Tableau
        '
        Me.mnut_Tableau.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_TableauCalculer, Me.mnu_TableauConfigurer, Me.mnu_TableauMesures, Me.mnu_TableauRAZ, Me.sep_TableauExterne, Me.mnu_TableauExterneOuvrir, Me.mnu_TableauExterneImporter})
        Me.mnut_Tableau.MergeIndex = 2
        Me.mnut_Tableau.Name = "mnut_Tableau"
        resources.ApplyResources(Me.mnut_Tableau, "mnut_Tableau")
        '
        'mnu_TableauCalculer
        '
        Me.mnu_TableauCalculer.Image = My.Resources.resImages.cube_calcul
        Me.mnu_TableauCalculer.MergeIndex = 0
        Me.mnu_TableauCalculer.Name = "mnu_TableauCalculer"
        resources.ApplyResources(Me.mnu_TableauCalculer, "mnu_TableauCalculer")
        '
        'mnu_TableauConfigurer
        '
        Me.mnu_TableauConfigurer.Name = "mnu_TableauConfigurer"
        resources.ApplyResources(Me.mnu_TableauConfigurer, "mnu_TableauConfigurer")
        '
        'mnu_TableauMesures
        '
        Me.mnu_TableauMesures.Name = "mnu_TableauMesures"
        resources.ApplyResources(Me.mnu_TableauMesures, "mnu_TableauMesures")
        '
        'mnu_TableauRAZ
        '
        Me.mnu_TableauRAZ.MergeIndex = 1
        Me.mnu_TableauRAZ.Name = "mnu_TableauRAZ"
        resources.ApplyResources(Me.mnu_TableauRAZ, "mnu_TableauRAZ")
        '
        'sep_TableauExterne
        '
        Me.sep_TableauExterne.Name = "sep_TableauExterne"
        resources.ApplyResources(Me.sep_TableauExterne, "sep_TableauExterne")
        '
        'mnu_TableauExterneOuvrir
        '
        Me.mnu_TableauExterneOuvrir.Image = My.Resources.resImages.fichier_xlsx16
        Me.mnu_TableauExterneOuvrir.Name = "mnu_TableauExterneOuvrir"
        resources.ApplyResources(Me.mnu_TableauExterneOuvrir, "mnu_TableauExterneOuvrir")
        '
        'mnu_TableauExterneImporter
        '
        Me.mnu_TableauExterneImporter.Image = My.Resources.resImages.fichier_importer16
        Me.mnu_TableauExterneImporter.Name = "mnu_TableauExterneImporter"
        resources.ApplyResources(Me.mnu_TableauExterneImporter, "mnu_TableauExterneImporter")
        '
        'mnut_Graphique
        '
        Me.mnut_Graphique.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_GraphiqueActualiser})
        Me.mnut_Graphique.MergeIndex = 3
        Me.mnut_Graphique.Name = "mnut_Graphique"
        resources.ApplyResources(Me.mnut_Graphique, "mnut_Graphique")
        '
        'mnu_GraphiqueActualiser
        '
        Me.mnu_GraphiqueActualiser.Image = My.Resources.resImages.graphique
        Me.mnu_GraphiqueActualiser.MergeIndex = 0
        Me.mnu_GraphiqueActualiser.Name = "mnu_GraphiqueActualiser"
        resources.ApplyResources(Me.mnu_GraphiqueActualiser, "mnu_GraphiqueActualiser")
        '
        'ongr_Principal
        '
        Me.ongr_Principal.Controls.Add(Me.ong_Tableau)
        Me.ongr_Principal.Controls.Add(Me.ong_Graphique)
        resources.ApplyResources(Me.ongr_Principal, "ongr_Principal")
        Me.ongr_Principal.Name = "ongr_Principal"
        Me.ongr_Principal.SelectedIndex = 0
        '
        'ong_Tableau
        '
        Me.ong_Tableau.Controls.Add(Me.pan_Selection2)
        Me.ong_Tableau.Controls.Add(Me.pan_Construction)
        Me.ong_Tableau.Controls.Add(Me.pan_Selection1)
        Me.ong_Tableau.Controls.Add(Me.ts_ChoixPanelTableau)
        Me.ong_Tableau.Controls.Add(Me.pan_Cube)
        resources.ApplyResources(Me.ong_Tableau, "ong_Tableau")
        Me.ong_Tableau.Name = "ong_Tableau"
        Me.ong_Tableau.UseVisualStyleBackColor = True
        '
        'pan_Selection2
        '
        Me.pan_Selection2.BackColor = System.Drawing.Color.PowderBlue
        Me.pan_Selection2.BackgroundImage = My.Resources.resImages.fond_bleu_vert_cube
        resources.ApplyResources(Me.pan_Selection2, "pan_Selection2")
        Me.pan_Selection2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Selection2.Controls.Add(Me.grp_FiltreDates)
        Me.pan_Selection2.Controls.Add(Me.grp_RefDates)
        Me.pan_Selection2.Name = "pan_Selection2"
        '
        'grp_FiltreDates
        '
        Me.grp_FiltreDates.BackColor = System.Drawing.Color.Transparent
        Me.grp_FiltreDates.Controls.Add(Me.VsLine2)
        Me.grp_FiltreDates.Controls.Add(Me.lbl_MoisFin)
        Me.grp_FiltreDates.Controls.Add(Me.lbl_MoisDeb)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreAnneeDeb)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreAnneeFin)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreMoisDeb)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreMoisFin)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreJourDeb)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreJourFin)
        Me.grp_FiltreDates.Controls.Add(Me.chk_AnneeACeJourAuto)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreSemFin)
        Me.grp_FiltreDates.Controls.Add(Me.dat_AnneeACeJour)
        Me.grp_FiltreDates.Controls.Add(Me.chk_AnneeACeJour)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreSemDeb)
        Me.grp_FiltreDates.Controls.Add(Me.lbl_FiltrePeriodeComplet)
        Me.grp_FiltreDates.Controls.Add(Me.cbo_FiltreNbPeriodes)
        Me.grp_FiltreDates.Controls.Add(Me.lbl_FiltreNbPeriodes)
        Me.grp_FiltreDates.Controls.Add(Me.chk_FiltrePeriodeEnCours)
        Me.grp_FiltreDates.Controls.Add(Me.chk_FiltreNbPeriodes)
        Me.grp_FiltreDates.Controls.Add(Me.upd_FiltreNbPeriodes)
        Me.grp_FiltreDates.Controls.Add(Me.dat_FiltreDateAu)
        Me.grp_FiltreDates.Controls.Add(Me.dat_FiltreDateDu)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreTrimestreDeb)
        Me.grp_FiltreDates.Controls.Add(Me.txt_FiltreTrimestreFin)
        Me.grp_FiltreDates.Controls.Add(Me.lbl_AideFiltreJour)
        resources.ApplyResources(Me.grp_FiltreDates, "grp_FiltreDates")
        Me.grp_FiltreDates.Name = "grp_FiltreDates"
        Me.grp_FiltreDates.TabStop = False
        '
        'VsLine2
        '
        Me.VsLine2.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.VsLine2, "VsLine2")
        Me.VsLine2.Name = "VsLine2"
        Me.VsLine2.Style = CalreVo.Controls.VSLine.VSLine_STYLE.ColorFlat
        Me.VsLine2.TabStop = False
        '
        'lbl_MoisFin
        '
        resources.ApplyResources(Me.lbl_MoisFin, "lbl_MoisFin")
        Me.lbl_MoisFin.ForeColor = System.Drawing.Color.Blue
        Me.lbl_MoisFin.Name = "lbl_MoisFin"
        '
        'lbl_MoisDeb
        '
        resources.ApplyResources(Me.lbl_MoisDeb, "lbl_MoisDeb")
        Me.lbl_MoisDeb.ForeColor = System.Drawing.Color.Blue
        Me.lbl_MoisDeb.Name = "lbl_MoisDeb"
        '
        'txt_FiltreAnneeDeb
        '
        Me.txt_FiltreAnneeDeb.Autoscaling = True
        Me.txt_FiltreAnneeDeb.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreAnneeDeb.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreAnneeDeb.BoxWidth = 60
        Me.txt_FiltreAnneeDeb.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreAnneeDeb, "txt_FiltreAnneeDeb")
        Me.txt_FiltreAnneeDeb.MaxValue = 2999
        Me.txt_FiltreAnneeDeb.MinValue = 1900
        Me.txt_FiltreAnneeDeb.Name = "txt_FiltreAnneeDeb"
        Me.txt_FiltreAnneeDeb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_FiltreAnneeFin
        '
        Me.txt_FiltreAnneeFin.Autoscaling = True
        Me.txt_FiltreAnneeFin.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreAnneeFin.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreAnneeFin.BoxWidth = 60
        Me.txt_FiltreAnneeFin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreAnneeFin, "txt_FiltreAnneeFin")
        Me.txt_FiltreAnneeFin.MaxValue = 2999
        Me.txt_FiltreAnneeFin.MinValue = 1900
        Me.txt_FiltreAnneeFin.Name = "txt_FiltreAnneeFin"
        Me.txt_FiltreAnneeFin.RbtnImage = CType(resources.GetObject("txt_FiltreAnneeFin.RbtnImage"), System.Drawing.Image)
        Me.txt_FiltreAnneeFin.RbtnVisible = True
        Me.txt_FiltreAnneeFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_FiltreMoisDeb
        '
        Me.txt_FiltreMoisDeb.Autoscaling = True
        Me.txt_FiltreMoisDeb.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreMoisDeb.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreMoisDeb.BoxWidth = 60
        Me.txt_FiltreMoisDeb.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreMoisDeb, "txt_FiltreMoisDeb")
        Me.txt_FiltreMoisDeb.MaxValue = 12
        Me.txt_FiltreMoisDeb.MinValue = 1
        Me.txt_FiltreMoisDeb.Name = "txt_FiltreMoisDeb"
        Me.txt_FiltreMoisDeb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_FiltreMoisFin
        '
        Me.txt_FiltreMoisFin.Autoscaling = True
        Me.txt_FiltreMoisFin.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreMoisFin.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreMoisFin.BoxWidth = 60
        Me.txt_FiltreMoisFin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreMoisFin, "txt_FiltreMoisFin")
        Me.txt_FiltreMoisFin.MaxValue = 12
        Me.txt_FiltreMoisFin.MinValue = 1
        Me.txt_FiltreMoisFin.Name = "txt_FiltreMoisFin"
        Me.txt_FiltreMoisFin.RbtnImage = CType(resources.GetObject("txt_FiltreMoisFin.RbtnImage"), System.Drawing.Image)
        Me.txt_FiltreMoisFin.RbtnVisible = True
        Me.txt_FiltreMoisFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_FiltreJourDeb
        '
        Me.txt_FiltreJourDeb.Autoscaling = True
        Me.txt_FiltreJourDeb.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreJourDeb.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreJourDeb.BoxWidth = 60
        Me.txt_FiltreJourDeb.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreJourDeb, "txt_FiltreJourDeb")
        Me.txt_FiltreJourDeb.MaxValue = 31
        Me.txt_FiltreJourDeb.MinValue = 1
        Me.txt_FiltreJourDeb.Name = "txt_FiltreJourDeb"
        Me.txt_FiltreJourDeb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_FiltreJourFin
        '
        Me.txt_FiltreJourFin.Autoscaling = True
        Me.txt_FiltreJourFin.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreJourFin.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreJourFin.BoxWidth = 60
        Me.txt_FiltreJourFin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreJourFin, "txt_FiltreJourFin")
        Me.txt_FiltreJourFin.MaxValue = 31
        Me.txt_FiltreJourFin.MinValue = 1
        Me.txt_FiltreJourFin.Name = "txt_FiltreJourFin"
        Me.txt_FiltreJourFin.RbtnImage = CType(resources.GetObject("txt_FiltreJourFin.RbtnImage"), System.Drawing.Image)
        Me.txt_FiltreJourFin.RbtnVisible = True
        Me.txt_FiltreJourFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chk_AnneeACeJourAuto
        '
        resources.ApplyResources(Me.chk_AnneeACeJourAuto, "chk_AnneeACeJourAuto")
        Me.chk_AnneeACeJourAuto.Name = "chk_AnneeACeJourAuto"
        '
        'txt_FiltreSemFin
        '
        Me.txt_FiltreSemFin.Autoscaling = True
        Me.txt_FiltreSemFin.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreSemFin.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreSemFin.BoxWidth = 60
        Me.txt_FiltreSemFin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreSemFin, "txt_FiltreSemFin")
        Me.txt_FiltreSemFin.MaxValue = 53
        Me.txt_FiltreSemFin.Name = "txt_FiltreSemFin"
        Me.txt_FiltreSemFin.RbtnImage = CType(resources.GetObject("txt_FiltreSemFin.RbtnImage"), System.Drawing.Image)
        Me.txt_FiltreSemFin.RbtnVisible = True
        Me.txt_FiltreSemFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dat_AnneeACeJour
        '
        Me.dat_AnneeACeJour.BoxLeft = 0
        Me.dat_AnneeACeJour.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_AnneeACeJour.BoxTime = New Date(CType(0, Long))
        Me.dat_AnneeACeJour.CalShowWeekNumbers = True
        Me.dat_AnneeACeJour.Controle_Reference = Nothing
        Me.dat_AnneeACeJour.Creneau = CType(30S, Short)
        Me.dat_AnneeACeJour.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.dat_AnneeACeJour, "dat_AnneeACeJour")
        Me.dat_AnneeACeJour.Name = "dat_AnneeACeJour"
        Me.dat_AnneeACeJour.TimeBtnVisible = True
        '
        'chk_AnneeACeJour
        '
        resources.ApplyResources(Me.chk_AnneeACeJour, "chk_AnneeACeJour")
        Me.chk_AnneeACeJour.Name = "chk_AnneeACeJour"
        '
        'txt_FiltreSemDeb
        '
        Me.txt_FiltreSemDeb.Autoscaling = True
        Me.txt_FiltreSemDeb.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreSemDeb.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreSemDeb.BoxWidth = 60
        Me.txt_FiltreSemDeb.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreSemDeb, "txt_FiltreSemDeb")
        Me.txt_FiltreSemDeb.MaxValue = 53
        Me.txt_FiltreSemDeb.Name = "txt_FiltreSemDeb"
        Me.txt_FiltreSemDeb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_FiltrePeriodeComplet
        '
        resources.ApplyResources(Me.lbl_FiltrePeriodeComplet, "lbl_FiltrePeriodeComplet")
        Me.lbl_FiltrePeriodeComplet.Name = "lbl_FiltrePeriodeComplet"
        '
        'cbo_FiltreNbPeriodes
        '
        Me.cbo_FiltreNbPeriodes.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_FiltreNbPeriodes, "cbo_FiltreNbPeriodes")
        Me.cbo_FiltreNbPeriodes.DropDownHeight = 106
        Me.cbo_FiltreNbPeriodes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_FiltreNbPeriodes.DropDownWidth = 121
        Me.cbo_FiltreNbPeriodes.ImageList = Nothing
        Me.cbo_FiltreNbPeriodes.Item0ForeColor = System.Drawing.Color.White
        Me.cbo_FiltreNbPeriodes.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_FiltreNbPeriodes.LabelUnderLine = False
        Me.cbo_FiltreNbPeriodes.Name = "cbo_FiltreNbPeriodes"
        Me.cbo_FiltreNbPeriodes.SelectedKey = Nothing
        '
        'lbl_FiltreNbPeriodes
        '
        resources.ApplyResources(Me.lbl_FiltreNbPeriodes, "lbl_FiltreNbPeriodes")
        Me.lbl_FiltreNbPeriodes.Name = "lbl_FiltreNbPeriodes"
        '
        'chk_FiltrePeriodeEnCours
        '
        resources.ApplyResources(Me.chk_FiltrePeriodeEnCours, "chk_FiltrePeriodeEnCours")
        Me.chk_FiltrePeriodeEnCours.Name = "chk_FiltrePeriodeEnCours"
        '
        'chk_FiltreNbPeriodes
        '
        resources.ApplyResources(Me.chk_FiltreNbPeriodes, "chk_FiltreNbPeriodes")
        Me.chk_FiltreNbPeriodes.Name = "chk_FiltreNbPeriodes"
        '
        'upd_FiltreNbPeriodes
        '
        resources.ApplyResources(Me.upd_FiltreNbPeriodes, "upd_FiltreNbPeriodes")
        Me.upd_FiltreNbPeriodes.Name = "upd_FiltreNbPeriodes"
        Me.upd_FiltreNbPeriodes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'dat_FiltreDateAu
        '
        Me.dat_FiltreDateAu.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_FiltreDateAu.BoxTime = New Date(CType(0, Long))
        Me.dat_FiltreDateAu.CalShowWeekNumbers = True
        Me.dat_FiltreDateAu.Controle_Reference = Nothing
        Me.dat_FiltreDateAu.Creneau = CType(30S, Short)
        Me.dat_FiltreDateAu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.dat_FiltreDateAu, "dat_FiltreDateAu")
        Me.dat_FiltreDateAu.Name = "dat_FiltreDateAu"
        Me.dat_FiltreDateAu.TimeBtnVisible = True
        '
        'dat_FiltreDateDu
        '
        Me.dat_FiltreDateDu.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dat_FiltreDateDu.BoxTime = New Date(CType(0, Long))
        Me.dat_FiltreDateDu.CalShowWeekNumbers = True
        Me.dat_FiltreDateDu.Controle_Reference = Nothing
        Me.dat_FiltreDateDu.Creneau = CType(30S, Short)
        Me.dat_FiltreDateDu.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.dat_FiltreDateDu, "dat_FiltreDateDu")
        Me.dat_FiltreDateDu.Name = "dat_FiltreDateDu"
        Me.dat_FiltreDateDu.TimeBtnVisible = True
        '
        'txt_FiltreTrimestreDeb
        '
        Me.txt_FiltreTrimestreDeb.Autoscaling = True
        Me.txt_FiltreTrimestreDeb.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreTrimestreDeb.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreTrimestreDeb.BoxWidth = 60
        Me.txt_FiltreTrimestreDeb.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreTrimestreDeb, "txt_FiltreTrimestreDeb")
        Me.txt_FiltreTrimestreDeb.MaxValue = 4
        Me.txt_FiltreTrimestreDeb.MinValue = 1
        Me.txt_FiltreTrimestreDeb.Name = "txt_FiltreTrimestreDeb"
        Me.txt_FiltreTrimestreDeb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_FiltreTrimestreFin
        '
        Me.txt_FiltreTrimestreFin.Autoscaling = True
        Me.txt_FiltreTrimestreFin.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_FiltreTrimestreFin.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreTrimestreFin.BoxWidth = 60
        Me.txt_FiltreTrimestreFin.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreTrimestreFin, "txt_FiltreTrimestreFin")
        Me.txt_FiltreTrimestreFin.MaxValue = 4
        Me.txt_FiltreTrimestreFin.MinValue = 1
        Me.txt_FiltreTrimestreFin.Name = "txt_FiltreTrimestreFin"
        Me.txt_FiltreTrimestreFin.RbtnImage = CType(resources.GetObject("txt_FiltreTrimestreFin.RbtnImage"), System.Drawing.Image)
        Me.txt_FiltreTrimestreFin.RbtnVisible = True
        Me.txt_FiltreTrimestreFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_AideFiltreJour
        '
        resources.ApplyResources(Me.lbl_AideFiltreJour, "lbl_AideFiltreJour")
        Me.lbl_AideFiltreJour.ForeColor = System.Drawing.Color.Blue
        Me.lbl_AideFiltreJour.Name = "lbl_AideFiltreJour"
        '
        'grp_RefDates
        '
        Me.grp_RefDates.BackColor = System.Drawing.Color.Transparent
        Me.grp_RefDates.Controls.Add(Me.pnl_AnneeRef)
        Me.grp_RefDates.Controls.Add(Me.lbl_AideAnneeRef)
        resources.ApplyResources(Me.grp_RefDates, "grp_RefDates")
        Me.grp_RefDates.Name = "grp_RefDates"
        Me.grp_RefDates.TabStop = False
        '
        'pnl_AnneeRef
        '
        Me.pnl_AnneeRef.BackColor = System.Drawing.Color.Transparent
        Me.pnl_AnneeRef.Controls.Add(Me.VsLine1)
        Me.pnl_AnneeRef.Controls.Add(Me.rad_AnneeRef_Encours)
        Me.pnl_AnneeRef.Controls.Add(Me.lbl_AnneeRef)
        Me.pnl_AnneeRef.Controls.Add(Me.rad_AnneeRef_Forcee)
        Me.pnl_AnneeRef.Controls.Add(Me.txt_AnneeRef)
        resources.ApplyResources(Me.pnl_AnneeRef, "pnl_AnneeRef")
        Me.pnl_AnneeRef.Name = "pnl_AnneeRef"
        '
        'VsLine1
        '
        Me.VsLine1.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.VsLine1, "VsLine1")
        Me.VsLine1.Name = "VsLine1"
        Me.VsLine1.Style = CalreVo.Controls.VSLine.VSLine_STYLE.ColorFlat
        Me.VsLine1.TabStop = False
        '
        'rad_AnneeRef_Encours
        '
        resources.ApplyResources(Me.rad_AnneeRef_Encours, "rad_AnneeRef_Encours")
        Me.rad_AnneeRef_Encours.Name = "rad_AnneeRef_Encours"
        '
        'lbl_AnneeRef
        '
        resources.ApplyResources(Me.lbl_AnneeRef, "lbl_AnneeRef")
        Me.lbl_AnneeRef.Name = "lbl_AnneeRef"
        '
        'rad_AnneeRef_Forcee
        '
        resources.ApplyResources(Me.rad_AnneeRef_Forcee, "rad_AnneeRef_Forcee")
        Me.rad_AnneeRef_Forcee.Name = "rad_AnneeRef_Forcee"
        '
        'txt_AnneeRef
        '
        Me.txt_AnneeRef.Autoscaling = True
        Me.txt_AnneeRef.BoxDataType = CalreVo.Controls.eTextBoxDataType.INTEGER
        Me.txt_AnneeRef.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_AnneeRef.BoxWidth = 50
        Me.txt_AnneeRef.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_AnneeRef, "txt_AnneeRef")
        Me.txt_AnneeRef.LabelUnderLine = False
        Me.txt_AnneeRef.MaxLength = 10
        Me.txt_AnneeRef.MaxValue = 2999
        Me.txt_AnneeRef.MinValue = 1980
        Me.txt_AnneeRef.Name = "txt_AnneeRef"
        Me.txt_AnneeRef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_AideAnneeRef
        '
        resources.ApplyResources(Me.lbl_AideAnneeRef, "lbl_AideAnneeRef")
        Me.lbl_AideAnneeRef.ForeColor = System.Drawing.Color.Blue
        Me.lbl_AideAnneeRef.Name = "lbl_AideAnneeRef"
        '
        'pan_Construction
        '
        Me.pan_Construction.BackColor = System.Drawing.Color.LemonChiffon
        Me.pan_Construction.BackgroundImage = My.Resources.resImages.fond_jaune_cube
        resources.ApplyResources(Me.pan_Construction, "pan_Construction")
        Me.pan_Construction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Construction.Controls.Add(Me.pan_Container_R)
        Me.pan_Construction.Controls.Add(Me.pan_container_C)
        Me.pan_Construction.Controls.Add(Me.tvw_Disponible)
        Me.pan_Construction.Controls.Add(Me.lbl_Message_Cube)
        Me.pan_Construction.Controls.Add(Me.btn_Construction_Calculer)
        Me.pan_Construction.Controls.Add(Me.lbl_Disponible)
        Me.pan_Construction.Controls.Add(Me.lbl_Ligne)
        Me.pan_Construction.Controls.Add(Me.lbl_Colonne)
        Me.pan_Construction.Name = "pan_Construction"
        '
        'pan_Container_R
        '
        Me.pan_Container_R.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pan_Container_R, "pan_Container_R")
        Me.pan_Container_R.Name = "pan_Container_R"
        '
        'pan_container_C
        '
        Me.pan_container_C.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pan_container_C, "pan_container_C")
        Me.pan_container_C.Name = "pan_container_C"
        '
        'tvw_Disponible
        '
        Me.tvw_Disponible.AllowDrop = True
        Me.tvw_Disponible.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.tvw_Disponible, "tvw_Disponible")
        Me.tvw_Disponible.Name = "tvw_Disponible"
        '
        'lbl_Message_Cube
        '
        resources.ApplyResources(Me.lbl_Message_Cube, "lbl_Message_Cube")
        Me.lbl_Message_Cube.BackColor = System.Drawing.Color.Aqua
        Me.lbl_Message_Cube.ForeColor = System.Drawing.Color.MediumBlue
        Me.lbl_Message_Cube.Name = "lbl_Message_Cube"
        '
        'btn_Construction_Calculer
        '
        Me.btn_Construction_Calculer.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Construction_Calculer.Image = My.Resources.resImages.cube_calcul
        resources.ApplyResources(Me.btn_Construction_Calculer, "btn_Construction_Calculer")
        Me.btn_Construction_Calculer.Name = "btn_Construction_Calculer"
        Me.btn_Construction_Calculer.UseVisualStyleBackColor = True
        '
        'lbl_Disponible
        '
        Me.lbl_Disponible.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lbl_Disponible, "lbl_Disponible")
        Me.lbl_Disponible.Name = "lbl_Disponible"
        '
        'lbl_Ligne
        '
        Me.lbl_Ligne.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lbl_Ligne, "lbl_Ligne")
        Me.lbl_Ligne.Name = "lbl_Ligne"
        '
        'lbl_Colonne
        '
        Me.lbl_Colonne.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lbl_Colonne, "lbl_Colonne")
        Me.lbl_Colonne.Name = "lbl_Colonne"
        '
        'pan_Selection1
        '
        Me.pan_Selection1.BackColor = System.Drawing.Color.LightSkyBlue
        Me.pan_Selection1.BackgroundImage = My.Resources.resImages.fond_bleu_cube
        resources.ApplyResources(Me.pan_Selection1, "pan_Selection1")
        Me.pan_Selection1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Selection1.Controls.Add(Me.grp_Affretement)
        Me.pan_Selection1.Controls.Add(Me.grp_PrixRevient)
        Me.pan_Selection1.Controls.Add(Me.grp_Opport_Probabilite)
        Me.pan_Selection1.Controls.Add(Me.grp_Opport)
        Me.pan_Selection1.Controls.Add(Me.grp_Devis)
        Me.pan_Selection1.Controls.Add(Me.btn_FiltreAvance)
        Me.pan_Selection1.Controls.Add(Me.grp_Commande)
        Me.pan_Selection1.Controls.Add(Me.grp_Filtres)
        Me.pan_Selection1.Controls.Add(Me.grp_FiltreRestriction)
        Me.pan_Selection1.Name = "pan_Selection1"
        '
        'grp_Affretement
        '
        Me.grp_Affretement.BackColor = System.Drawing.Color.Transparent
        Me.grp_Affretement.Controls.Add(Me.chk_Aff_Definitif)
        resources.ApplyResources(Me.grp_Affretement, "grp_Affretement")
        Me.grp_Affretement.Name = "grp_Affretement"
        Me.grp_Affretement.TabStop = False
        '
        'chk_Aff_Definitif
        '
        resources.ApplyResources(Me.chk_Aff_Definitif, "chk_Aff_Definitif")
        Me.chk_Aff_Definitif.Name = "chk_Aff_Definitif"
        '
        'grp_PrixRevient
        '
        Me.grp_PrixRevient.BackColor = System.Drawing.Color.Transparent
        Me.grp_PrixRevient.Controls.Add(Me.chk_Cde_dossier_clos)
        Me.grp_PrixRevient.Controls.Add(Me.chk_Cde_dossier_histo)
        resources.ApplyResources(Me.grp_PrixRevient, "grp_PrixRevient")
        Me.grp_PrixRevient.Name = "grp_PrixRevient"
        Me.grp_PrixRevient.TabStop = False
        '
        'chk_Cde_dossier_clos
        '
        resources.ApplyResources(Me.chk_Cde_dossier_clos, "chk_Cde_dossier_clos")
        Me.chk_Cde_dossier_clos.Name = "chk_Cde_dossier_clos"
        '
        'chk_Cde_dossier_histo
        '
        resources.ApplyResources(Me.chk_Cde_dossier_histo, "chk_Cde_dossier_histo")
        Me.chk_Cde_dossier_histo.Name = "chk_Cde_dossier_histo"
        '
        'grp_Opport_Probabilite
        '
        Me.grp_Opport_Probabilite.BackColor = System.Drawing.Color.Transparent
        Me.grp_Opport_Probabilite.Controls.Add(Me.lbl_Opport_Probabilite)
        Me.grp_Opport_Probabilite.Controls.Add(Me.lbl_Opport_0)
        Me.grp_Opport_Probabilite.Controls.Add(Me.lbl_Opport_50)
        Me.grp_Opport_Probabilite.Controls.Add(Me.lbl_Opport_100)
        Me.grp_Opport_Probabilite.Controls.Add(Me.trk_Opport_Probabilite)
        resources.ApplyResources(Me.grp_Opport_Probabilite, "grp_Opport_Probabilite")
        Me.grp_Opport_Probabilite.Name = "grp_Opport_Probabilite"
        Me.grp_Opport_Probabilite.TabStop = False
        '
        'lbl_Opport_Probabilite
        '
        Me.lbl_Opport_Probabilite.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Opport_Probabilite.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lbl_Opport_Probabilite, "lbl_Opport_Probabilite")
        Me.lbl_Opport_Probabilite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Opport_Probabilite.Name = "lbl_Opport_Probabilite"
        '
        'lbl_Opport_0
        '
        resources.ApplyResources(Me.lbl_Opport_0, "lbl_Opport_0")
        Me.lbl_Opport_0.Name = "lbl_Opport_0"
        '
        'lbl_Opport_50
        '
        resources.ApplyResources(Me.lbl_Opport_50, "lbl_Opport_50")
        Me.lbl_Opport_50.Name = "lbl_Opport_50"
        '
        'lbl_Opport_100
        '
        resources.ApplyResources(Me.lbl_Opport_100, "lbl_Opport_100")
        Me.lbl_Opport_100.Name = "lbl_Opport_100"
        '
        'trk_Opport_Probabilite
        '
        Me.trk_Opport_Probabilite.BackColor = System.Drawing.Color.LightSkyBlue
        resources.ApplyResources(Me.trk_Opport_Probabilite, "trk_Opport_Probabilite")
        Me.trk_Opport_Probabilite.LargeChange = 10
        Me.trk_Opport_Probabilite.Maximum = 100
        Me.trk_Opport_Probabilite.Name = "trk_Opport_Probabilite"
        Me.trk_Opport_Probabilite.SmallChange = 5
        Me.trk_Opport_Probabilite.TickFrequency = 10
        Me.trk_Opport_Probabilite.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'grp_Opport
        '
        Me.grp_Opport.BackColor = System.Drawing.Color.Transparent
        Me.grp_Opport.Controls.Add(Me.cbo_Opport_Etape)
        Me.grp_Opport.Controls.Add(Me.chk_Opport_Abandon)
        Me.grp_Opport.Controls.Add(Me.chk_Opport_Perdu)
        Me.grp_Opport.Controls.Add(Me.chk_Opport_Ouvert)
        Me.grp_Opport.Controls.Add(Me.chk_Opport_Gagne)
        resources.ApplyResources(Me.grp_Opport, "grp_Opport")
        Me.grp_Opport.Name = "grp_Opport"
        Me.grp_Opport.TabStop = False
        '
        'cbo_Opport_Etape
        '
        Me.cbo_Opport_Etape.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Opport_Etape, "cbo_Opport_Etape")
        Me.cbo_Opport_Etape.DropDownHeight = 106
        Me.cbo_Opport_Etape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Opport_Etape.DropDownWidth = 180
        Me.cbo_Opport_Etape.ImageList = Nothing
        Me.cbo_Opport_Etape.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Opport_Etape.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Opport_Etape.LbtnButtonEnabled = False
        Me.cbo_Opport_Etape.Name = "cbo_Opport_Etape"
        Me.cbo_Opport_Etape.RbtnButtonEnabled = False
        Me.cbo_Opport_Etape.SelectedKey = Nothing
        '
        'chk_Opport_Abandon
        '
        resources.ApplyResources(Me.chk_Opport_Abandon, "chk_Opport_Abandon")
        Me.chk_Opport_Abandon.Name = "chk_Opport_Abandon"
        '
        'chk_Opport_Perdu
        '
        resources.ApplyResources(Me.chk_Opport_Perdu, "chk_Opport_Perdu")
        Me.chk_Opport_Perdu.Name = "chk_Opport_Perdu"
        '
        'chk_Opport_Ouvert
        '
        resources.ApplyResources(Me.chk_Opport_Ouvert, "chk_Opport_Ouvert")
        Me.chk_Opport_Ouvert.Name = "chk_Opport_Ouvert"
        '
        'chk_Opport_Gagne
        '
        resources.ApplyResources(Me.chk_Opport_Gagne, "chk_Opport_Gagne")
        Me.chk_Opport_Gagne.Name = "chk_Opport_Gagne"
        '
        'grp_Devis
        '
        Me.grp_Devis.BackColor = System.Drawing.Color.Transparent
        Me.grp_Devis.Controls.Add(Me.chk_Devis_accepte)
        Me.grp_Devis.Controls.Add(Me.chk_Devis_renouvellement)
        resources.ApplyResources(Me.grp_Devis, "grp_Devis")
        Me.grp_Devis.Name = "grp_Devis"
        Me.grp_Devis.TabStop = False
        '
        'chk_Devis_accepte
        '
        resources.ApplyResources(Me.chk_Devis_accepte, "chk_Devis_accepte")
        Me.chk_Devis_accepte.Name = "chk_Devis_accepte"
        '
        'chk_Devis_renouvellement
        '
        resources.ApplyResources(Me.chk_Devis_renouvellement, "chk_Devis_renouvellement")
        Me.chk_Devis_renouvellement.Name = "chk_Devis_renouvellement"
        '
        'btn_FiltreAvance
        '
        resources.ApplyResources(Me.btn_FiltreAvance, "btn_FiltreAvance")
        Me.btn_FiltreAvance.Name = "btn_FiltreAvance"
        Me.btn_FiltreAvance.UseVisualStyleBackColor = True
        '
        'grp_Commande
        '
        Me.grp_Commande.BackColor = System.Drawing.Color.Transparent
        Me.grp_Commande.Controls.Add(Me.chk_Cde_Autre)
        Me.grp_Commande.Controls.Add(Me.chk_Cde_commerciale)
        Me.grp_Commande.Controls.Add(Me.chk_Cde_production)
        resources.ApplyResources(Me.grp_Commande, "grp_Commande")
        Me.grp_Commande.Name = "grp_Commande"
        Me.grp_Commande.TabStop = False
        '
        'chk_Cde_Autre
        '
        resources.ApplyResources(Me.chk_Cde_Autre, "chk_Cde_Autre")
        Me.chk_Cde_Autre.Name = "chk_Cde_Autre"
        '
        'chk_Cde_commerciale
        '
        resources.ApplyResources(Me.chk_Cde_commerciale, "chk_Cde_commerciale")
        Me.chk_Cde_commerciale.Name = "chk_Cde_commerciale"
        '
        'chk_Cde_production
        '
        resources.ApplyResources(Me.chk_Cde_production, "chk_Cde_production")
        Me.chk_Cde_production.Name = "chk_Cde_production"
        '
        'grp_Filtres
        '
        Me.grp_Filtres.BackColor = System.Drawing.Color.Transparent
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre9)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre8)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre7)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre6)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre5)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre4)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre3)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre2)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre1)
        Me.grp_Filtres.Controls.Add(Me.txt_Filtre0)
        resources.ApplyResources(Me.grp_Filtres, "grp_Filtres")
        Me.grp_Filtres.Name = "grp_Filtres"
        Me.grp_Filtres.TabStop = False
        '
        'txt_Filtre9
        '
        Me.txt_Filtre9.Autoscaling = True
        Me.txt_Filtre9.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre9.BoxWidth = 200
        Me.txt_Filtre9.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre9.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre9.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre9.LbtnImage = CType(resources.GetObject("txt_Filtre9.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre9.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre9, "txt_Filtre9")
        Me.txt_Filtre9.MaxLength = 256
        Me.txt_Filtre9.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre9.MinValue = -2147483648
        Me.txt_Filtre9.Name = "txt_Filtre9"
        Me.txt_Filtre9.Rbtn2Image = CType(resources.GetObject("txt_Filtre9.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre9.Rbtn2Visible = True
        Me.txt_Filtre9.RbtnImage = CType(resources.GetObject("txt_Filtre9.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre9.RbtnVisible = True
        '
        'txt_Filtre8
        '
        Me.txt_Filtre8.Autoscaling = True
        Me.txt_Filtre8.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre8.BoxWidth = 200
        Me.txt_Filtre8.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre8.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre8.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre8.LbtnImage = CType(resources.GetObject("txt_Filtre8.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre8.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre8, "txt_Filtre8")
        Me.txt_Filtre8.MaxLength = 256
        Me.txt_Filtre8.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre8.MinValue = -2147483648
        Me.txt_Filtre8.Name = "txt_Filtre8"
        Me.txt_Filtre8.Rbtn2Image = CType(resources.GetObject("txt_Filtre8.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre8.Rbtn2Visible = True
        Me.txt_Filtre8.RbtnImage = CType(resources.GetObject("txt_Filtre8.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre8.RbtnVisible = True
        '
        'txt_Filtre7
        '
        Me.txt_Filtre7.Autoscaling = True
        Me.txt_Filtre7.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre7.BoxWidth = 200
        Me.txt_Filtre7.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre7.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre7.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre7.LbtnImage = CType(resources.GetObject("txt_Filtre7.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre7.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre7, "txt_Filtre7")
        Me.txt_Filtre7.MaxLength = 256
        Me.txt_Filtre7.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre7.MinValue = -2147483648
        Me.txt_Filtre7.Name = "txt_Filtre7"
        Me.txt_Filtre7.Rbtn2Image = CType(resources.GetObject("txt_Filtre7.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre7.Rbtn2Visible = True
        Me.txt_Filtre7.RbtnImage = CType(resources.GetObject("txt_Filtre7.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre7.RbtnVisible = True
        '
        'txt_Filtre6
        '
        Me.txt_Filtre6.Autoscaling = True
        Me.txt_Filtre6.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre6.BoxWidth = 200
        Me.txt_Filtre6.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre6.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre6.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre6.LbtnImage = CType(resources.GetObject("txt_Filtre6.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre6.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre6, "txt_Filtre6")
        Me.txt_Filtre6.MaxLength = 256
        Me.txt_Filtre6.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre6.MinValue = -2147483648
        Me.txt_Filtre6.Name = "txt_Filtre6"
        Me.txt_Filtre6.Rbtn2Image = CType(resources.GetObject("txt_Filtre6.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre6.Rbtn2Visible = True
        Me.txt_Filtre6.RbtnImage = CType(resources.GetObject("txt_Filtre6.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre6.RbtnVisible = True
        '
        'txt_Filtre5
        '
        Me.txt_Filtre5.Autoscaling = True
        Me.txt_Filtre5.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre5.BoxWidth = 200
        Me.txt_Filtre5.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre5.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre5.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre5.LbtnImage = CType(resources.GetObject("txt_Filtre5.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre5.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre5, "txt_Filtre5")
        Me.txt_Filtre5.MaxLength = 256
        Me.txt_Filtre5.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre5.MinValue = -2147483648
        Me.txt_Filtre5.Name = "txt_Filtre5"
        Me.txt_Filtre5.Rbtn2Image = CType(resources.GetObject("txt_Filtre5.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre5.Rbtn2Visible = True
        Me.txt_Filtre5.RbtnImage = CType(resources.GetObject("txt_Filtre5.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre5.RbtnVisible = True
        '
        'txt_Filtre4
        '
        Me.txt_Filtre4.Autoscaling = True
        Me.txt_Filtre4.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre4.BoxWidth = 200
        Me.txt_Filtre4.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre4.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre4.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre4.LbtnImage = CType(resources.GetObject("txt_Filtre4.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre4.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre4, "txt_Filtre4")
        Me.txt_Filtre4.MaxLength = 256
        Me.txt_Filtre4.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre4.MinValue = -2147483648
        Me.txt_Filtre4.Name = "txt_Filtre4"
        Me.txt_Filtre4.Rbtn2Image = CType(resources.GetObject("txt_Filtre4.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre4.Rbtn2Visible = True
        Me.txt_Filtre4.RbtnImage = CType(resources.GetObject("txt_Filtre4.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre4.RbtnVisible = True
        '
        'txt_Filtre3
        '
        Me.txt_Filtre3.Autoscaling = True
        Me.txt_Filtre3.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre3.BoxWidth = 200
        Me.txt_Filtre3.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre3.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre3.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre3.LbtnImage = CType(resources.GetObject("txt_Filtre3.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre3.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre3, "txt_Filtre3")
        Me.txt_Filtre3.MaxLength = 256
        Me.txt_Filtre3.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre3.MinValue = -2147483648
        Me.txt_Filtre3.Name = "txt_Filtre3"
        Me.txt_Filtre3.Rbtn2Image = CType(resources.GetObject("txt_Filtre3.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre3.Rbtn2Visible = True
        Me.txt_Filtre3.RbtnImage = CType(resources.GetObject("txt_Filtre3.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre3.RbtnVisible = True
        '
        'txt_Filtre2
        '
        Me.txt_Filtre2.Autoscaling = True
        Me.txt_Filtre2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre2.BoxWidth = 200
        Me.txt_Filtre2.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre2.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre2.LbtnImage = CType(resources.GetObject("txt_Filtre2.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre2.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre2, "txt_Filtre2")
        Me.txt_Filtre2.MaxLength = 256
        Me.txt_Filtre2.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre2.MinValue = -2147483648
        Me.txt_Filtre2.Name = "txt_Filtre2"
        Me.txt_Filtre2.Rbtn2Image = CType(resources.GetObject("txt_Filtre2.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre2.Rbtn2Visible = True
        Me.txt_Filtre2.RbtnImage = CType(resources.GetObject("txt_Filtre2.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre2.RbtnVisible = True
        '
        'txt_Filtre1
        '
        Me.txt_Filtre1.Autoscaling = True
        Me.txt_Filtre1.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre1.BoxWidth = 200
        Me.txt_Filtre1.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre1.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre1.LbtnImage = CType(resources.GetObject("txt_Filtre1.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre1.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre1, "txt_Filtre1")
        Me.txt_Filtre1.MaxLength = 256
        Me.txt_Filtre1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre1.MinValue = -2147483648
        Me.txt_Filtre1.Name = "txt_Filtre1"
        Me.txt_Filtre1.Rbtn2Image = CType(resources.GetObject("txt_Filtre1.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre1.Rbtn2Visible = True
        Me.txt_Filtre1.RbtnImage = CType(resources.GetObject("txt_Filtre1.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre1.RbtnVisible = True
        '
        'txt_Filtre0
        '
        Me.txt_Filtre0.Autoscaling = True
        Me.txt_Filtre0.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Filtre0.BoxWidth = 200
        Me.txt_Filtre0.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Filtre0.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Filtre0.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filtre0.LbtnImage = CType(resources.GetObject("txt_Filtre0.LbtnImage"), System.Drawing.Image)
        Me.txt_Filtre0.LbtnVisible = True
        resources.ApplyResources(Me.txt_Filtre0, "txt_Filtre0")
        Me.txt_Filtre0.MaxLength = 256
        Me.txt_Filtre0.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Filtre0.MinValue = -2147483648
        Me.txt_Filtre0.Name = "txt_Filtre0"
        Me.txt_Filtre0.Rbtn2Image = CType(resources.GetObject("txt_Filtre0.Rbtn2Image"), System.Drawing.Image)
        Me.txt_Filtre0.Rbtn2Visible = True
        Me.txt_Filtre0.RbtnImage = CType(resources.GetObject("txt_Filtre0.RbtnImage"), System.Drawing.Image)
        Me.txt_Filtre0.RbtnVisible = True
        '
        'grp_FiltreRestriction
        '
        Me.grp_FiltreRestriction.BackColor = System.Drawing.Color.Transparent
        Me.grp_FiltreRestriction.Controls.Add(Me.txt_FiltreCommerciauxAcheteurs)
        resources.ApplyResources(Me.grp_FiltreRestriction, "grp_FiltreRestriction")
        Me.grp_FiltreRestriction.Name = "grp_FiltreRestriction"
        Me.grp_FiltreRestriction.TabStop = False
        '
        'txt_FiltreCommerciauxAcheteurs
        '
        Me.txt_FiltreCommerciauxAcheteurs.Autoscaling = True
        Me.txt_FiltreCommerciauxAcheteurs.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_FiltreCommerciauxAcheteurs.BoxWidth = 240
        Me.txt_FiltreCommerciauxAcheteurs.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_FiltreCommerciauxAcheteurs, "txt_FiltreCommerciauxAcheteurs")
        Me.txt_FiltreCommerciauxAcheteurs.MinValue = -2147483648
        Me.txt_FiltreCommerciauxAcheteurs.Name = "txt_FiltreCommerciauxAcheteurs"
        Me.txt_FiltreCommerciauxAcheteurs.ReadOnly = True
        '
        'ts_ChoixPanelTableau
        '
        resources.ApplyResources(Me.ts_ChoixPanelTableau, "ts_ChoixPanelTableau")
        Me.ts_ChoixPanelTableau.BackColor = System.Drawing.Color.Transparent
        Me.ts_ChoixPanelTableau.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_ChoixPanel_Construction, Me.btn_ts_ChoixPanel_Selection, Me.btn_ts_ChoixPanel_FiltresTemporels})
        Me.ts_ChoixPanelTableau.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ts_ChoixPanelTableau.Name = "ts_ChoixPanelTableau"
        '
        'btn_ts_ChoixPanel_Construction
        '
        resources.ApplyResources(Me.btn_ts_ChoixPanel_Construction, "btn_ts_ChoixPanel_Construction")
        Me.btn_ts_ChoixPanel_Construction.BackColor = System.Drawing.Color.LemonChiffon
        Me.btn_ts_ChoixPanel_Construction.CheckOnClick = True
        Me.btn_ts_ChoixPanel_Construction.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btn_ts_ChoixPanel_Construction.Name = "btn_ts_ChoixPanel_Construction"
        Me.btn_ts_ChoixPanel_Construction.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'btn_ts_ChoixPanel_Selection
        '
        resources.ApplyResources(Me.btn_ts_ChoixPanel_Selection, "btn_ts_ChoixPanel_Selection")
        Me.btn_ts_ChoixPanel_Selection.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btn_ts_ChoixPanel_Selection.CheckOnClick = True
        Me.btn_ts_ChoixPanel_Selection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btn_ts_ChoixPanel_Selection.Name = "btn_ts_ChoixPanel_Selection"
        Me.btn_ts_ChoixPanel_Selection.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'btn_ts_ChoixPanel_FiltresTemporels
        '
        resources.ApplyResources(Me.btn_ts_ChoixPanel_FiltresTemporels, "btn_ts_ChoixPanel_FiltresTemporels")
        Me.btn_ts_ChoixPanel_FiltresTemporels.BackColor = System.Drawing.Color.PowderBlue
        Me.btn_ts_ChoixPanel_FiltresTemporels.CheckOnClick = True
        Me.btn_ts_ChoixPanel_FiltresTemporels.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btn_ts_ChoixPanel_FiltresTemporels.Name = "btn_ts_ChoixPanel_FiltresTemporels"
        Me.btn_ts_ChoixPanel_FiltresTemporels.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'pan_Cube
        '
        resources.ApplyResources(Me.pan_Cube, "pan_Cube")
        Me.pan_Cube.BackColor = System.Drawing.Color.White
        Me.pan_Cube.Controls.Add(Me._oCube)
        Me.pan_Cube.Name = "pan_Cube"
        '
        '_oCube
        '
        Me._oCube.AxesStepMessage = "Calcul des axes"
        VsCubeTitle1.Label1 = ""
        VsCubeTitle1.Label2 = ""
        VsCubeTitle1.LabelFont = Nothing
        VsCubeTitle1.Text = ""
        VsCubeTitle1.Text2 = ""
        VsCubeTitle1.TextFont = Nothing
        Me._oCube.AxisTitle = VsCubeTitle1
        Me._oCube.CalcStepMessage = "Calculs complexes"
        Me._oCube.CellHeight = 18
        Me._oCube.CellWidth = 80
        Me._oCube.ColorOrderDimension = ReflexClient.Common.eCubeDimension.DATE_
        VsCubeDate1.BaseYearDate = New Date(2013, 1, 31, 0, 0, 0, 0)
        VsCubeDate1.DateLongText = "Date"
        VsCubeDate1.DateTimeInfo = Nothing
        VsCubeDate1.DayLongText = "Jour"
        VsCubeDate1.DayNumbering = ReflexClient.Common.eCubeDayNumbering.FROM_BASE_DATE
        VsCubeDate1.DisplayDayAndMonth = False
        VsCubeDate1.MonthLag = 0
        VsCubeDate1.MonthLongText = "Mois"
        VsCubeDate1.QuarterLongText = "Trimestre"
        VsCubeDate1.QuarterShortText = "Trim."
        VsCubeDate1.WeekLongText = "Semaine"
        VsCubeDate1.WeekShortText = "Sem."
        VsCubeDate1.YearLongText = "Année"
        Me._oCube.CubeDate = VsCubeDate1
        Me._oCube.CubeStepMessage = "Calcul du cube"
        Me._oCube.CubeTable = Nothing
        Me._oCube.DateFieldName = "Date"
        VsCubeTitle2.Label1 = ""
        VsCubeTitle2.Label2 = ""
        VsCubeTitle2.LabelFont = Nothing
        VsCubeTitle2.Text = ""
        VsCubeTitle2.Text2 = ""
        VsCubeTitle2.TextFont = Nothing
        Me._oCube.EmptyCubeText = VsCubeTitle2
        resources.ApplyResources(Me._oCube, "_oCube")
        Me._oCube.Highlight = False
        Me._oCube.HighlightType = ReflexClient.Common.eCubeHighlightType.Cells
        Me._oCube.HorizontalMargin = 7
        Me._oCube.ImageList = Nothing
        Me._oCube.InitStepMessage = "Initialisation du cube"
        Me._oCube.MaxCellsCount = 20000
        Me._oCube.Name = "_oCube"
        Me._oCube.PrimaryMeasureCubeName = ""
        VsCubeScore1.BaseImageIndex = -1
        VsCubeScore1.ScoreType = ReflexClient.Common.eCubeScoreType.Colors
        Me._oCube.Score = VsCubeScore1
        Me._oCube.ScoreDimension = ReflexClient.Common.eCubeDimension.DATE_
        Me._oCube.ScoreVisible = False
        Me._oCube.SortStepMessage = "Tri du cube"
        VsCubeTitle3.Label1 = ""
        VsCubeTitle3.Label2 = ""
        VsCubeTitle3.LabelFont = Nothing
        VsCubeTitle3.Text = ""
        VsCubeTitle3.Text2 = ""
        VsCubeTitle3.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._oCube.SubTitle = VsCubeTitle3
        Me._oCube.SumBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(91, Byte), Integer))
        Me._oCube.SumForeColor = System.Drawing.Color.Black
        VsCubeTitle4.Label1 = ""
        VsCubeTitle4.Label2 = ""
        VsCubeTitle4.LabelFont = Nothing
        VsCubeTitle4.Text = ""
        VsCubeTitle4.Text2 = ""
        VsCubeTitle4.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._oCube.Title = VsCubeTitle4
        Me._oCube.VerticalMargin = 7
        '
        'ong_Graphique
        '
        Me.ong_Graphique.Controls.Add(Me.pan_Chart)
        Me.ong_Graphique.Controls.Add(Me.pan_Graph)
        Me.ong_Graphique.Controls.Add(Me.ts_ChoixPanelGraphique)
        resources.ApplyResources(Me.ong_Graphique, "ong_Graphique")
        Me.ong_Graphique.Name = "ong_Graphique"
        Me.ong_Graphique.UseVisualStyleBackColor = True
        '
        'pan_Chart
        '
        resources.ApplyResources(Me.pan_Chart, "pan_Chart")
        Me.pan_Chart.BackColor = System.Drawing.Color.White
        Me.pan_Chart.Name = "pan_Chart"
        '
        'pan_Graph
        '
        Me.pan_Graph.BackColor = System.Drawing.Color.PeachPuff
        Me.pan_Graph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pan_Graph.Controls.Add(Me.pan_Graph_Buttons)
        Me.pan_Graph.Controls.Add(Me.lbl_Graphic_Message)
        Me.pan_Graph.Controls.Add(Me.tvw_Graph)
        Me.pan_Graph.Controls.Add(Me.grp_Graph_Valeurs)
        Me.pan_Graph.Controls.Add(Me.grp_Graph_Axes)
        Me.pan_Graph.Controls.Add(Me.grp_Graph_Options)
        resources.ApplyResources(Me.pan_Graph, "pan_Graph")
        Me.pan_Graph.Name = "pan_Graph"
        '
        'pan_Graph_Buttons
        '
        resources.ApplyResources(Me.pan_Graph_Buttons, "pan_Graph_Buttons")
        Me.pan_Graph_Buttons.Name = "pan_Graph_Buttons"
        '
        'lbl_Graphic_Message
        '
        Me.lbl_Graphic_Message.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lbl_Graphic_Message, "lbl_Graphic_Message")
        Me.lbl_Graphic_Message.Name = "lbl_Graphic_Message"
        '
        'tvw_Graph
        '
        resources.ApplyResources(Me.tvw_Graph, "tvw_Graph")
        Me.tvw_Graph.ImageList = Me.iml_Treeview
        Me.tvw_Graph.Name = "tvw_Graph"
        Me.tvw_Graph.SelectedNodesList = CType(resources.GetObject("tvw_Graph.SelectedNodesList"), System.Collections.Generic.List(Of System.Windows.Forms.TreeNode))
        Me.tvw_Graph.ShowLines = False
        Me.tvw_Graph.ShowPlusMinus = False
        Me.tvw_Graph.ShowRootLines = False
        '
        'iml_Treeview
        '
        Me.iml_Treeview.ImageStream = CType(resources.GetObject("iml_Treeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_Treeview.TransparentColor = System.Drawing.Color.Transparent
        Me.iml_Treeview.Images.SetKeyName(0, "")
        Me.iml_Treeview.Images.SetKeyName(1, "")
        Me.iml_Treeview.Images.SetKeyName(2, "Aire_16.png")
        Me.iml_Treeview.Images.SetKeyName(3, "Barre_16.png")
        Me.iml_Treeview.Images.SetKeyName(4, "Bulle_16.png")
        Me.iml_Treeview.Images.SetKeyName(5, "Courbe_16.png")
        Me.iml_Treeview.Images.SetKeyName(6, "Histogramme_16.png")
        Me.iml_Treeview.Images.SetKeyName(7, "Nuage_16.png")
        Me.iml_Treeview.Images.SetKeyName(8, "Pyramide_16.png")
        Me.iml_Treeview.Images.SetKeyName(9, "Radar_16_2.png")
        Me.iml_Treeview.Images.SetKeyName(10, "Secteur_16.png")
        Me.iml_Treeview.Images.SetKeyName(11, "Treemap_16.png")
        '
        'grp_Graph_Valeurs
        '
        Me.grp_Graph_Valeurs.Controls.Add(Me.lbl_GraphicValeurs)
        Me.grp_Graph_Valeurs.Controls.Add(Me.chk_Graph_IgnorerAutres)
        resources.ApplyResources(Me.grp_Graph_Valeurs, "grp_Graph_Valeurs")
        Me.grp_Graph_Valeurs.Name = "grp_Graph_Valeurs"
        Me.grp_Graph_Valeurs.TabStop = False
        '
        'lbl_GraphicValeurs
        '
        resources.ApplyResources(Me.lbl_GraphicValeurs, "lbl_GraphicValeurs")
        Me.lbl_GraphicValeurs.Name = "lbl_GraphicValeurs"
        '
        'chk_Graph_IgnorerAutres
        '
        resources.ApplyResources(Me.chk_Graph_IgnorerAutres, "chk_Graph_IgnorerAutres")
        Me.chk_Graph_IgnorerAutres.Name = "chk_Graph_IgnorerAutres"
        '
        'grp_Graph_Axes
        '
        Me.grp_Graph_Axes.Controls.Add(Me.chk_Graph_Groupement)
        Me.grp_Graph_Axes.Controls.Add(Me.chklis_Graph_Mesure)
        Me.grp_Graph_Axes.Controls.Add(Me.txt_Graph_Selection)
        Me.grp_Graph_Axes.Controls.Add(Me.cbo_Graph_Detaille)
        Me.grp_Graph_Axes.Controls.Add(Me.cbo_Graph_Mesure2)
        Me.grp_Graph_Axes.Controls.Add(Me.cbo_Graph_Abscisse)
        Me.grp_Graph_Axes.Controls.Add(Me.cbo_Graph_Mesure1)
        Me.grp_Graph_Axes.Controls.Add(Me.lin_Graph_Mesure)
        Me.grp_Graph_Axes.Controls.Add(Me.lbl_Graph_Mesure)
        resources.ApplyResources(Me.grp_Graph_Axes, "grp_Graph_Axes")
        Me.grp_Graph_Axes.Name = "grp_Graph_Axes"
        Me.grp_Graph_Axes.TabStop = False
        '
        'chk_Graph_Groupement
        '
        resources.ApplyResources(Me.chk_Graph_Groupement, "chk_Graph_Groupement")
        Me.chk_Graph_Groupement.Name = "chk_Graph_Groupement"
        '
        'chklis_Graph_Mesure
        '
        Me.chklis_Graph_Mesure.CheckOnClick = True
        Me.chklis_Graph_Mesure.FormattingEnabled = True
        resources.ApplyResources(Me.chklis_Graph_Mesure, "chklis_Graph_Mesure")
        Me.chklis_Graph_Mesure.Name = "chklis_Graph_Mesure"
        '
        'txt_Graph_Selection
        '
        Me.txt_Graph_Selection.Autoscaling = True
        Me.txt_Graph_Selection.BoxLeft = 125
        Me.txt_Graph_Selection.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Graph_Selection.BoxWidth = 325
        Me.txt_Graph_Selection.DefaultOperator = CalreVo.Controls.eFilterTextBoxOperator.Equal
        Me.txt_Graph_Selection.Engine = CalreVo.Controls.eFilterTextBoxEngine.SQLServer
        Me.txt_Graph_Selection.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Graph_Selection, "txt_Graph_Selection")
        Me.txt_Graph_Selection.MaxLength = 256
        Me.txt_Graph_Selection.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.txt_Graph_Selection.MinValue = -2147483648
        Me.txt_Graph_Selection.Name = "txt_Graph_Selection"
        Me.txt_Graph_Selection.ReadOnly = True
        '
        'cbo_Graph_Detaille
        '
        Me.cbo_Graph_Detaille.BoxLeft = 125
        Me.cbo_Graph_Detaille.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Graph_Detaille, "cbo_Graph_Detaille")
        Me.cbo_Graph_Detaille.DropDownHeight = 106
        Me.cbo_Graph_Detaille.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Graph_Detaille.DropDownWidth = 340
        Me.cbo_Graph_Detaille.ImageList = Nothing
        Me.cbo_Graph_Detaille.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Graph_Detaille.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Graph_Detaille.Name = "cbo_Graph_Detaille"
        Me.cbo_Graph_Detaille.SelectedKey = Nothing
        '
        'cbo_Graph_Mesure2
        '
        Me.cbo_Graph_Mesure2.BoxLeft = 125
        Me.cbo_Graph_Mesure2.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Graph_Mesure2, "cbo_Graph_Mesure2")
        Me.cbo_Graph_Mesure2.DropDownHeight = 106
        Me.cbo_Graph_Mesure2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Graph_Mesure2.DropDownWidth = 340
        Me.cbo_Graph_Mesure2.ImageList = Nothing
        Me.cbo_Graph_Mesure2.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Graph_Mesure2.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Graph_Mesure2.Name = "cbo_Graph_Mesure2"
        Me.cbo_Graph_Mesure2.SelectedKey = Nothing
        '
        'cbo_Graph_Abscisse
        '
        Me.cbo_Graph_Abscisse.BoxLeft = 125
        Me.cbo_Graph_Abscisse.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Graph_Abscisse, "cbo_Graph_Abscisse")
        Me.cbo_Graph_Abscisse.DropDownHeight = 106
        Me.cbo_Graph_Abscisse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Graph_Abscisse.DropDownWidth = 340
        Me.cbo_Graph_Abscisse.ImageList = Nothing
        Me.cbo_Graph_Abscisse.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Graph_Abscisse.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Graph_Abscisse.Name = "cbo_Graph_Abscisse"
        Me.cbo_Graph_Abscisse.SelectedKey = Nothing
        '
        'cbo_Graph_Mesure1
        '
        Me.cbo_Graph_Mesure1.BoxLeft = 125
        Me.cbo_Graph_Mesure1.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Graph_Mesure1, "cbo_Graph_Mesure1")
        Me.cbo_Graph_Mesure1.DropDownHeight = 106
        Me.cbo_Graph_Mesure1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Graph_Mesure1.DropDownWidth = 340
        Me.cbo_Graph_Mesure1.ImageList = Nothing
        Me.cbo_Graph_Mesure1.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Graph_Mesure1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Graph_Mesure1.Name = "cbo_Graph_Mesure1"
        Me.cbo_Graph_Mesure1.SelectedKey = Nothing
        '
        'lin_Graph_Mesure
        '
        Me.lin_Graph_Mesure.BackColor = System.Drawing.Color.Transparent
        Me.lin_Graph_Mesure.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lin_Graph_Mesure, "lin_Graph_Mesure")
        Me.lin_Graph_Mesure.Name = "lin_Graph_Mesure"
        Me.lin_Graph_Mesure.Style = CalreVo.Controls.VSLine.VSLine_STYLE.ColorFlat
        Me.lin_Graph_Mesure.TabStop = False
        '
        'lbl_Graph_Mesure
        '
        resources.ApplyResources(Me.lbl_Graph_Mesure, "lbl_Graph_Mesure")
        Me.lbl_Graph_Mesure.Name = "lbl_Graph_Mesure"
        '
        'grp_Graph_Options
        '
        Me.grp_Graph_Options.Controls.Add(Me.lbl_GraphicOptions)
        Me.grp_Graph_Options.Controls.Add(Me.flp_Graph_Options)
        resources.ApplyResources(Me.grp_Graph_Options, "grp_Graph_Options")
        Me.grp_Graph_Options.Name = "grp_Graph_Options"
        Me.grp_Graph_Options.TabStop = False
        '
        'lbl_GraphicOptions
        '
        resources.ApplyResources(Me.lbl_GraphicOptions, "lbl_GraphicOptions")
        Me.lbl_GraphicOptions.Name = "lbl_GraphicOptions"
        '
        'flp_Graph_Options
        '
        resources.ApplyResources(Me.flp_Graph_Options, "flp_Graph_Options")
        Me.flp_Graph_Options.Controls.Add(Me.chk_Graph_Interpol)
        Me.flp_Graph_Options.Controls.Add(Me.chk_Graph_Etiquettes)
        Me.flp_Graph_Options.Controls.Add(Me.chk_Graph_EtiquettesDetail)
        Me.flp_Graph_Options.Controls.Add(Me.chk_Graph_Pourcentages)
        Me.flp_Graph_Options.Controls.Add(Me.chk_Graph_Total)
        Me.flp_Graph_Options.Name = "flp_Graph_Options"
        Me.flp_Graph_Options.SetFlowBreak(Me.chk_Graph_Interpol, True)
        '
        'chk_Graph_Interpol
        '
        resources.ApplyResources(Me.chk_Graph_Interpol, "chk_Graph_Interpol")
        Me.chk_Graph_Interpol.Name = "chk_Graph_Interpol"
        '
        'chk_Graph_Etiquettes
        '
        resources.ApplyResources(Me.chk_Graph_Etiquettes, "chk_Graph_Etiquettes")
        Me.chk_Graph_Etiquettes.Name = "chk_Graph_Etiquettes"
        '
        'chk_Graph_EtiquettesDetail
        '
        Me.flp_Graph_Options.SetFlowBreak(Me.chk_Graph_EtiquettesDetail, True)
        resources.ApplyResources(Me.chk_Graph_EtiquettesDetail, "chk_Graph_EtiquettesDetail")
        Me.chk_Graph_EtiquettesDetail.Name = "chk_Graph_EtiquettesDetail"
        '
        'chk_Graph_Pourcentages
        '
        Me.flp_Graph_Options.SetFlowBreak(Me.chk_Graph_Pourcentages, True)
        resources.ApplyResources(Me.chk_Graph_Pourcentages, "chk_Graph_Pourcentages")
        Me.chk_Graph_Pourcentages.Name = "chk_Graph_Pourcentages"
        '
        'chk_Graph_Total
        '
        Me.flp_Graph_Options.SetFlowBreak(Me.chk_Graph_Total, True)
        resources.ApplyResources(Me.chk_Graph_Total, "chk_Graph_Total")
        Me.chk_Graph_Total.Name = "chk_Graph_Total"
        '
        'ts_ChoixPanelGraphique
        '
        resources.ApplyResources(Me.ts_ChoixPanelGraphique, "ts_ChoixPanelGraphique")
        Me.ts_ChoixPanelGraphique.BackColor = System.Drawing.Color.Transparent
        Me.ts_ChoixPanelGraphique.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_ChoixPanelGraphique_Construction})
        Me.ts_ChoixPanelGraphique.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ts_ChoixPanelGraphique.Name = "ts_ChoixPanelGraphique"
        '
        'btn_ts_ChoixPanelGraphique_Construction
        '
        resources.ApplyResources(Me.btn_ts_ChoixPanelGraphique_Construction, "btn_ts_ChoixPanelGraphique_Construction")
        Me.btn_ts_ChoixPanelGraphique_Construction.BackColor = System.Drawing.Color.PeachPuff
        Me.btn_ts_ChoixPanelGraphique_Construction.CheckOnClick = True
        Me.btn_ts_ChoixPanelGraphique_Construction.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btn_ts_ChoixPanelGraphique_Construction.Name = "btn_ts_ChoixPanelGraphique_Construction"
        Me.btn_ts_ChoixPanelGraphique_Construction.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'iml_Textbox
        '
        Me.iml_Textbox.ImageStream = CType(resources.GetObject("iml_Textbox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_Textbox.TransparentColor = System.Drawing.Color.Transparent
        Me.iml_Textbox.Images.SetKeyName(0, "vs_effacer_selection.ico")
        Me.iml_Textbox.Images.SetKeyName(1, "popup_liste16.ico")
        '
        'iml_Scorecards
        '
        Me.iml_Scorecards.ImageStream = CType(resources.GetObject("iml_Scorecards.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_Scorecards.TransparentColor = System.Drawing.Color.Transparent
        Me.iml_Scorecards.Images.SetKeyName(0, "boule2.ico")
        Me.iml_Scorecards.Images.SetKeyName(1, "bas90.ico")
        Me.iml_Scorecards.Images.SetKeyName(2, "bas45.ico")
        Me.iml_Scorecards.Images.SetKeyName(3, "plat.ico")
        Me.iml_Scorecards.Images.SetKeyName(4, "haut45.ico")
        Me.iml_Scorecards.Images.SetKeyName(5, "haut90.ico")
        '
        'ts_Actions
        '
        Me.ts_Actions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Actions_Nouveau, Me.btn_ts_Actions_Ouvrir, Me.btn_ts_Actions_Enregistrer, Me.ts_Actions_Sep1, Me.btn_ts_Actions_Apercu, Me.btn_ts_Actions_Imprimer, Me.ts_Actions_Sep_Configurer, Me.btn_ts_Actions_Configurer, Me.btn_ts_Actions_Mesures, Me.ts_Actions_Sep3, Me.btn_ts_Actions_EffacerSelection, Me.btn_ts_Actions_Recharger, Me.btn_ts_Actions_Externe, Me.btn_ts_Actions_Calculer, Me.btn_ts_Actions_Graphique, Me.btn_ts_Actions_ExportTableur})
        resources.ApplyResources(Me.ts_Actions, "ts_Actions")
        Me.ts_Actions.Name = "ts_Actions"
        '
        'btn_ts_Actions_Nouveau
        '
        Me.btn_ts_Actions_Nouveau.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Actions_Nouveau.Image = My.Resources.resImages.nouveau
        resources.ApplyResources(Me.btn_ts_Actions_Nouveau, "btn_ts_Actions_Nouveau")
        Me.btn_ts_Actions_Nouveau.Name = "btn_ts_Actions_Nouveau"
        '
        'btn_ts_Actions_Ouvrir
        '
        Me.btn_ts_Actions_Ouvrir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Actions_Ouvrir.Image = My.Resources.resImages.charger
        resources.ApplyResources(Me.btn_ts_Actions_Ouvrir, "btn_ts_Actions_Ouvrir")
        Me.btn_ts_Actions_Ouvrir.Name = "btn_ts_Actions_Ouvrir"
        '
        'btn_ts_Actions_Enregistrer
        '
        Me.btn_ts_Actions_Enregistrer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Actions_Enregistrer.Image = My.Resources.resImages.enregistrer
        resources.ApplyResources(Me.btn_ts_Actions_Enregistrer, "btn_ts_Actions_Enregistrer")
        Me.btn_ts_Actions_Enregistrer.Name = "btn_ts_Actions_Enregistrer"
        '
        'ts_Actions_Sep1
        '
        Me.ts_Actions_Sep1.Name = "ts_Actions_Sep1"
        resources.ApplyResources(Me.ts_Actions_Sep1, "ts_Actions_Sep1")
        '
        'btn_ts_Actions_Apercu
        '
        Me.btn_ts_Actions_Apercu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Actions_Apercu.Image = My.Resources.resImages.apercu
        resources.ApplyResources(Me.btn_ts_Actions_Apercu, "btn_ts_Actions_Apercu")
        Me.btn_ts_Actions_Apercu.Name = "btn_ts_Actions_Apercu"
        '
        'btn_ts_Actions_Imprimer
        '
        Me.btn_ts_Actions_Imprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Actions_Imprimer.Image = My.Resources.resImages.imprimer
        resources.ApplyResources(Me.btn_ts_Actions_Imprimer, "btn_ts_Actions_Imprimer")
        Me.btn_ts_Actions_Imprimer.Name = "btn_ts_Actions_Imprimer"
        '
        'ts_Actions_Sep_Configurer
        '
        Me.ts_Actions_Sep_Configurer.Name = "ts_Actions_Sep_Configurer"
        resources.ApplyResources(Me.ts_Actions_Sep_Configurer, "ts_Actions_Sep_Configurer")
        '
        'btn_ts_Actions_Configurer
        '
        Me.btn_ts_Actions_Configurer.Image = My.Resources.resImages.preferences
        resources.ApplyResources(Me.btn_ts_Actions_Configurer, "btn_ts_Actions_Configurer")
        Me.btn_ts_Actions_Configurer.Name = "btn_ts_Actions_Configurer"
        '
        'btn_ts_Actions_Mesures
        '
        Me.btn_ts_Actions_Mesures.Image = My.Resources.resImages.mesure_std
        resources.ApplyResources(Me.btn_ts_Actions_Mesures, "btn_ts_Actions_Mesures")
        Me.btn_ts_Actions_Mesures.Name = "btn_ts_Actions_Mesures"
        '
        'ts_Actions_Sep3
        '
        Me.ts_Actions_Sep3.Name = "ts_Actions_Sep3"
        resources.ApplyResources(Me.ts_Actions_Sep3, "ts_Actions_Sep3")
        '
        'btn_ts_Actions_EffacerSelection
        '
        Me.btn_ts_Actions_EffacerSelection.Image = My.Resources.resImages.filtrer
        resources.ApplyResources(Me.btn_ts_Actions_EffacerSelection, "btn_ts_Actions_EffacerSelection")
        Me.btn_ts_Actions_EffacerSelection.Name = "btn_ts_Actions_EffacerSelection"
        '
        'btn_ts_Actions_Recharger
        '
        Me.btn_ts_Actions_Recharger.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Actions_Recharger.Image = My.Resources.resImages.recharger_modele
        resources.ApplyResources(Me.btn_ts_Actions_Recharger, "btn_ts_Actions_Recharger")
        Me.btn_ts_Actions_Recharger.Name = "btn_ts_Actions_Recharger"
        '
        'btn_ts_Actions_Externe
        '
        Me.btn_ts_Actions_Externe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Actions_Externe_Ouvrir, Me.btn_ts_Actions_Externe_Importer})
        Me.btn_ts_Actions_Externe.Image = My.Resources.resImages.fichier_importer16
        resources.ApplyResources(Me.btn_ts_Actions_Externe, "btn_ts_Actions_Externe")
        Me.btn_ts_Actions_Externe.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.btn_ts_Actions_Externe.Name = "btn_ts_Actions_Externe"
        '
        'btn_ts_Actions_Externe_Ouvrir
        '
        Me.btn_ts_Actions_Externe_Ouvrir.Image = My.Resources.resImages.fichier_xlsx16
        Me.btn_ts_Actions_Externe_Ouvrir.Name = "btn_ts_Actions_Externe_Ouvrir"
        resources.ApplyResources(Me.btn_ts_Actions_Externe_Ouvrir, "btn_ts_Actions_Externe_Ouvrir")
        '
        'btn_ts_Actions_Externe_Importer
        '
        Me.btn_ts_Actions_Externe_Importer.Image = My.Resources.resImages.fichier_importer16
        Me.btn_ts_Actions_Externe_Importer.Name = "btn_ts_Actions_Externe_Importer"
        resources.ApplyResources(Me.btn_ts_Actions_Externe_Importer, "btn_ts_Actions_Externe_Importer")
        '
        'btn_ts_Actions_Calculer
        '
        resources.ApplyResources(Me.btn_ts_Actions_Calculer, "btn_ts_Actions_Calculer")
        Me.btn_ts_Actions_Calculer.Image = My.Resources.resImages.cube_calcul
        Me.btn_ts_Actions_Calculer.Name = "btn_ts_Actions_Calculer"
        '
        'btn_ts_Actions_Graphique
        '
        Me.btn_ts_Actions_Graphique.Image = My.Resources.resImages.graphique
        resources.ApplyResources(Me.btn_ts_Actions_Graphique, "btn_ts_Actions_Graphique")
        Me.btn_ts_Actions_Graphique.Name = "btn_ts_Actions_Graphique"
        '
        'btn_ts_Actions_ExportTableur
        '
        resources.ApplyResources(Me.btn_ts_Actions_ExportTableur, "btn_ts_Actions_ExportTableur")
        Me.btn_ts_Actions_ExportTableur.Name = "btn_ts_Actions_ExportTableur"
        '
        'bar_Status
        '
        Me.bar_Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bar_Status_Id, Me.bar_Status_Msg})
        resources.ApplyResources(Me.bar_Status, "bar_Status")
        Me.bar_Status.Name = "bar_Status"
        '
        'bar_Status_Id
        '
        Me.bar_Status_Id.Name = "bar_Status_Id"
        resources.ApplyResources(Me.bar_Status_Id, "bar_Status_Id")
        '
        'bar_Status_Msg
        '
        Me.bar_Status_Msg.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.bar_Status_Msg.Name = "bar_Status_Msg"
        resources.ApplyResources(Me.bar_Status_Msg, "bar_Status_Msg")
        Me.bar_Status_Msg.Spring = True
        '
        'cms_Cube
        '
        Me.cms_Cube.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.cms_Cube, "cms_Cube")
        '
        'frmCube
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ongr_Principal)
        Me.Controls.Add(Me.bar_Status)
        Me.Controls.Add(Me.ts_Actions)
        Me.Controls.Add(Me.mnu_Main)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnu_Main
        Me.Name = "frmCube"
        Me.mnu_Main.ResumeLayout(False)
        Me.mnu_Main.PerformLayout()
        Me.ongr_Principal.ResumeLayout(False)
        Me.ong_Tableau.ResumeLayout(False)
        Me.pan_Selection2.ResumeLayout(False)
        Me.grp_FiltreDates.ResumeLayout(False)
        Me.grp_FiltreDates.PerformLayout()
        CType(Me.upd_FiltreNbPeriodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_RefDates.ResumeLayout(False)
        Me.pnl_AnneeRef.ResumeLayout(False)
        Me.pan_Construction.ResumeLayout(False)
        Me.pan_Selection1.ResumeLayout(False)
        Me.grp_Affretement.ResumeLayout(False)
        Me.grp_Affretement.PerformLayout()
        Me.grp_PrixRevient.ResumeLayout(False)
        Me.grp_PrixRevient.PerformLayout()
        Me.grp_Opport_Probabilite.ResumeLayout(False)
        Me.grp_Opport_Probabilite.PerformLayout()
        CType(Me.trk_Opport_Probabilite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_Opport.ResumeLayout(False)
        Me.grp_Opport.PerformLayout()
        Me.grp_Devis.ResumeLayout(False)
        Me.grp_Devis.PerformLayout()
        Me.grp_Commande.ResumeLayout(False)
        Me.grp_Commande.PerformLayout()
        Me.grp_Filtres.ResumeLayout(False)
        Me.grp_FiltreRestriction.ResumeLayout(False)
        Me.ts_ChoixPanelTableau.ResumeLayout(False)
        Me.ts_ChoixPanelTableau.PerformLayout()
        Me.pan_Cube.ResumeLayout(False)
        Me.ong_Graphique.ResumeLayout(False)
        Me.pan_Graph.ResumeLayout(False)
        Me.grp_Graph_Valeurs.ResumeLayout(False)
        Me.grp_Graph_Axes.ResumeLayout(False)
        Me.grp_Graph_Options.ResumeLayout(False)
        Me.flp_Graph_Options.ResumeLayout(False)
        Me.ts_ChoixPanelGraphique.ResumeLayout(False)
        Me.ts_ChoixPanelGraphique.PerformLayout()
        Me.ts_Actions.ResumeLayout(False)
        Me.ts_Actions.PerformLayout()
        Me.bar_Status.ResumeLayout(False)
        Me.bar_Status.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
