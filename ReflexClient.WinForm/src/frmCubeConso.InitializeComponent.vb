Partial Public Class frmCubeConso
    Inherits System.Windows.Forms.Form

#Region "Method"

#Region "Initialization"

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeConso))
        Me.ongr_PrilezaMajCube = New System.Windows.Forms.TabControl
        Me.ong_MAJCube = New System.Windows.Forms.TabPage
        Me.grp_Consolidation_Codification = New System.Windows.Forms.GroupBox
        Me.btn_Consolidation_Codification = New System.Windows.Forms.Button
        Me.grp_MAJ = New System.Windows.Forms.GroupBox
        Me.pan_Info = New System.Windows.Forms.Panel
        Me.lbl_Infos_Msg2 = New System.Windows.Forms.Label
        Me.lbl_Infos_Msg1 = New System.Windows.Forms.Label
        Me.lbl_DateJour = New System.Windows.Forms.Label
        Me.pic_Aide_DateFraicheur = New System.Windows.Forms.PictureBox
        Me.flp_Histo = New System.Windows.Forms.FlowLayoutPanel
        Me.lbl_DateSynchro = New System.Windows.Forms.Label
        Me.lbl_DateFraicheur = New System.Windows.Forms.Label
        Me.btn_MAJ = New System.Windows.Forms.Button
        Me.chk_Consolidation_Phase_1 = New System.Windows.Forms.CheckBox
        Me.pan_Progression = New System.Windows.Forms.Panel
        Me.lbl_Message_Progression = New System.Windows.Forms.Label
        Me.lbl_Progression = New System.Windows.Forms.Label
        Me.txt_TempsEcoule = New CalreVo.Controls.VSTextBox
        Me.bar_progress = New System.Windows.Forms.ProgressBar
        Me.lbl_ActionEnCours = New System.Windows.Forms.Label
        Me.grp_action_en_cours = New System.Windows.Forms.GroupBox
        Me.txt_NbEnrBlocLocal = New CalreVo.Controls.VSTextBox
        Me.txt_NbEnrBlocDistant = New CalreVo.Controls.VSTextBox
        Me.txt_CodeBloc = New CalreVo.Controls.VSTextBox
        Me.txt_NbBlocsTotal = New CalreVo.Controls.VSTextBox
        Me.txt_NumBlocCourant = New CalreVo.Controls.VSTextBox
        Me.btn_DeleteCube = New System.Windows.Forms.Button
        Me.chk_Consolidation_Phase_2 = New System.Windows.Forms.CheckBox
        Me.chk_Forcer_Memorisation_n_r = New System.Windows.Forms.CheckBox
        Me.ong_ConfigCube = New System.Windows.Forms.TabPage
        Me.ongr_SourcesEtCubes = New System.Windows.Forms.TabControl
        Me.ong_ConfigConsolidation = New System.Windows.Forms.TabPage
        Me.chk_CacherColonnesNonRenseignees = New System.Windows.Forms.CheckBox
        Me.grp_Consolidation_Cubes = New System.Windows.Forms.GroupBox
        Me.flp_Consolidation_Cubes = New System.Windows.Forms.FlowLayoutPanel
        Me.ong_SourceConsolidation = New System.Windows.Forms.TabPage
        Me.lbl_Source_DateSynchro = New System.Windows.Forms.Label
        Me.lbl_Source_DateFraicheur = New System.Windows.Forms.Label
        Me.lbl_Message_Onglet_Cube = New System.Windows.Forms.Label
        Me.lbl_Titre_consolidation = New System.Windows.Forms.Label
        Me.pan_Restriction = New System.Windows.Forms.Panel
        Me.txt_AnneeMini = New CalreVo.Controls.VSTextBox
        Me.btn_AfficherRequete = New System.Windows.Forms.Button
        Me.btn_TesterSyntaxe = New System.Windows.Forms.Button
        Me.txt_ComplementSelect = New CalreVo.Controls.VSTextBox
        Me.cbo_TypeCube = New CalreVo.Controls.VSComboBox
        Me.Line_Restriction = New CalreVo.Controls.VSLine
        Me.btn_TesterConnexion = New System.Windows.Forms.Button
        Me.txt_lib_Env_Source_Distant = New CalreVo.Controls.VSTextBox
        Me.txt_Datasourcename = New CalreVo.Controls.VSTextBox
        Me.txt_Databasename = New CalreVo.Controls.VSTextBox
        Me.txt_Id_Env_Source_Distant = New CalreVo.Controls.VSTextBox
        Me.Line_Configuration = New CalreVo.Controls.VSLine
        Me.cbo_Env_Source = New CalreVo.Controls.VSComboBox
        Me.lbl_Titre_Source = New System.Windows.Forms.Label
        Me.ong_CubeParametre = New System.Windows.Forms.TabPage
        Me.box_Parametres = New System.Windows.Forms.GroupBox
        Me.pan_Parametres = New System.Windows.Forms.Panel
        Me.pan_Devise = New System.Windows.Forms.Panel
        Me.txt_Devise = New CalreVo.Controls.VSTextBox
        Me.btn_MajAutoParametres = New System.Windows.Forms.Button
        Me.ong_ImportExport = New System.Windows.Forms.TabPage
        Me.grp_ImportExport_ConfigConso = New System.Windows.Forms.GroupBox
        Me.btn_ImporterConfigConsoXML = New System.Windows.Forms.Button
        Me.btn_ExporterConfigConsoXML = New System.Windows.Forms.Button
        Me.grp_ImportExport_ConfigMesures = New System.Windows.Forms.GroupBox
        Me.btn_ImporterConfigMesures = New System.Windows.Forms.Button
        Me.btn_ExporterConfigMesures = New System.Windows.Forms.Button
        Me.grp_ImportExport_ConfigCube = New System.Windows.Forms.GroupBox
        Me.cbo_ImportExport_TypeCube = New CalreVo.Controls.VSComboBox
        Me.btn_ImporterConfigCube = New System.Windows.Forms.Button
        Me.btn_ExporterConfigCube = New System.Windows.Forms.Button
        Me.grp_ImportExport_ConfigComp = New System.Windows.Forms.GroupBox
        Me.btn_ImporterConfigXML = New System.Windows.Forms.Button
        Me.btn_ExporterConfigXML = New System.Windows.Forms.Button
        Me.btn_SaveConfig = New System.Windows.Forms.Button
        Me.btn_Fermer = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ongr_PrilezaMajCube.SuspendLayout()
        Me.ong_MAJCube.SuspendLayout()
        Me.grp_Consolidation_Codification.SuspendLayout()
        Me.grp_MAJ.SuspendLayout()
        Me.pan_Info.SuspendLayout()
        CType(Me.pic_Aide_DateFraicheur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pan_Progression.SuspendLayout()
        Me.grp_action_en_cours.SuspendLayout()
        Me.ong_ConfigCube.SuspendLayout()
        Me.ongr_SourcesEtCubes.SuspendLayout()
        Me.ong_ConfigConsolidation.SuspendLayout()
        Me.grp_Consolidation_Cubes.SuspendLayout()
        Me.ong_SourceConsolidation.SuspendLayout()
        Me.pan_Restriction.SuspendLayout()
        Me.ong_CubeParametre.SuspendLayout()
        Me.box_Parametres.SuspendLayout()
        Me.pan_Devise.SuspendLayout()
        Me.ong_ImportExport.SuspendLayout()
        Me.grp_ImportExport_ConfigConso.SuspendLayout()
        Me.grp_ImportExport_ConfigMesures.SuspendLayout()
        Me.grp_ImportExport_ConfigCube.SuspendLayout()
        Me.grp_ImportExport_ConfigComp.SuspendLayout()
        Me.SuspendLayout()
        '
        'ongr_PrilezaMajCube
        '
        Me.ongr_PrilezaMajCube.Controls.Add(Me.ong_MAJCube)
        Me.ongr_PrilezaMajCube.Controls.Add(Me.ong_ConfigCube)
        Me.ongr_PrilezaMajCube.HotTrack = True
        resources.ApplyResources(Me.ongr_PrilezaMajCube, "ongr_PrilezaMajCube")
        Me.ongr_PrilezaMajCube.Name = "ongr_PrilezaMajCube"
        Me.ongr_PrilezaMajCube.SelectedIndex = 0
        '
        'ong_MAJCube
        '
        Me.ong_MAJCube.Controls.Add(Me.grp_Consolidation_Codification)
        Me.ong_MAJCube.Controls.Add(Me.grp_MAJ)
        resources.ApplyResources(Me.ong_MAJCube, "ong_MAJCube")
        Me.ong_MAJCube.Name = "ong_MAJCube"
        Me.ong_MAJCube.UseVisualStyleBackColor = True
        '
        'grp_Consolidation_Codification
        '
        Me.grp_Consolidation_Codification.Controls.Add(Me.btn_Consolidation_Codification)
        resources.ApplyResources(Me.grp_Consolidation_Codification, "grp_Consolidation_Codification")
        Me.grp_Consolidation_Codification.Name = "grp_Consolidation_Codification"
        Me.grp_Consolidation_Codification.TabStop = False
        '
        'btn_Consolidation_Codification
        '
        resources.ApplyResources(Me.btn_Consolidation_Codification, "btn_Consolidation_Codification")
        Me.btn_Consolidation_Codification.Name = "btn_Consolidation_Codification"
        '
        'grp_MAJ
        '
        Me.grp_MAJ.Controls.Add(Me.pan_Info)
        Me.grp_MAJ.Controls.Add(Me.btn_MAJ)
        Me.grp_MAJ.Controls.Add(Me.chk_Consolidation_Phase_1)
        Me.grp_MAJ.Controls.Add(Me.pan_Progression)
        Me.grp_MAJ.Controls.Add(Me.btn_DeleteCube)
        Me.grp_MAJ.Controls.Add(Me.chk_Consolidation_Phase_2)
        Me.grp_MAJ.Controls.Add(Me.chk_Forcer_Memorisation_n_r)
        resources.ApplyResources(Me.grp_MAJ, "grp_MAJ")
        Me.grp_MAJ.Name = "grp_MAJ"
        Me.grp_MAJ.TabStop = False
        '
        'pan_Info
        '
        Me.pan_Info.Controls.Add(Me.lbl_Infos_Msg2)
        Me.pan_Info.Controls.Add(Me.lbl_Infos_Msg1)
        Me.pan_Info.Controls.Add(Me.lbl_DateJour)
        Me.pan_Info.Controls.Add(Me.pic_Aide_DateFraicheur)
        Me.pan_Info.Controls.Add(Me.flp_Histo)
        Me.pan_Info.Controls.Add(Me.lbl_DateSynchro)
        Me.pan_Info.Controls.Add(Me.lbl_DateFraicheur)
        resources.ApplyResources(Me.pan_Info, "pan_Info")
        Me.pan_Info.Name = "pan_Info"
        '
        'lbl_Infos_Msg2
        '
        resources.ApplyResources(Me.lbl_Infos_Msg2, "lbl_Infos_Msg2")
        Me.lbl_Infos_Msg2.Name = "lbl_Infos_Msg2"
        '
        'lbl_Infos_Msg1
        '
        resources.ApplyResources(Me.lbl_Infos_Msg1, "lbl_Infos_Msg1")
        Me.lbl_Infos_Msg1.Name = "lbl_Infos_Msg1"
        '
        'lbl_DateJour
        '
        resources.ApplyResources(Me.lbl_DateJour, "lbl_DateJour")
        Me.lbl_DateJour.Name = "lbl_DateJour"
        '
        'pic_Aide_DateFraicheur
        '
        Me.pic_Aide_DateFraicheur.Image = Global.ReflexClient.WinForm.My.Resources.resImages.Help_16
        resources.ApplyResources(Me.pic_Aide_DateFraicheur, "pic_Aide_DateFraicheur")
        Me.pic_Aide_DateFraicheur.Name = "pic_Aide_DateFraicheur"
        Me.pic_Aide_DateFraicheur.TabStop = False
        '
        'flp_Histo
        '
        resources.ApplyResources(Me.flp_Histo, "flp_Histo")
        Me.flp_Histo.Name = "flp_Histo"
        '
        'lbl_DateSynchro
        '
        resources.ApplyResources(Me.lbl_DateSynchro, "lbl_DateSynchro")
        Me.lbl_DateSynchro.Name = "lbl_DateSynchro"
        '
        'lbl_DateFraicheur
        '
        resources.ApplyResources(Me.lbl_DateFraicheur, "lbl_DateFraicheur")
        Me.lbl_DateFraicheur.Name = "lbl_DateFraicheur"
        '
        'btn_MAJ
        '
        resources.ApplyResources(Me.btn_MAJ, "btn_MAJ")
        Me.btn_MAJ.Name = "btn_MAJ"
        '
        'chk_Consolidation_Phase_1
        '
        resources.ApplyResources(Me.chk_Consolidation_Phase_1, "chk_Consolidation_Phase_1")
        Me.chk_Consolidation_Phase_1.Name = "chk_Consolidation_Phase_1"
        '
        'pan_Progression
        '
        Me.pan_Progression.Controls.Add(Me.lbl_Message_Progression)
        Me.pan_Progression.Controls.Add(Me.lbl_Progression)
        Me.pan_Progression.Controls.Add(Me.txt_TempsEcoule)
        Me.pan_Progression.Controls.Add(Me.bar_progress)
        Me.pan_Progression.Controls.Add(Me.lbl_ActionEnCours)
        Me.pan_Progression.Controls.Add(Me.grp_action_en_cours)
        resources.ApplyResources(Me.pan_Progression, "pan_Progression")
        Me.pan_Progression.Name = "pan_Progression"
        '
        'lbl_Message_Progression
        '
        Me.lbl_Message_Progression.ForeColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.lbl_Message_Progression, "lbl_Message_Progression")
        Me.lbl_Message_Progression.Name = "lbl_Message_Progression"
        '
        'lbl_Progression
        '
        resources.ApplyResources(Me.lbl_Progression, "lbl_Progression")
        Me.lbl_Progression.Name = "lbl_Progression"
        '
        'txt_TempsEcoule
        '
        Me.txt_TempsEcoule.Autoscaling = True
        Me.txt_TempsEcoule.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_TempsEcoule.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_TempsEcoule.BoxText = "00:00:00  "
        Me.txt_TempsEcoule.BoxWidth = 60
        Me.txt_TempsEcoule.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_TempsEcoule, "txt_TempsEcoule")
        Me.txt_TempsEcoule.MinValue = -2147483648
        Me.txt_TempsEcoule.Name = "txt_TempsEcoule"
        Me.txt_TempsEcoule.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'bar_progress
        '
        resources.ApplyResources(Me.bar_progress, "bar_progress")
        Me.bar_progress.Name = "bar_progress"
        '
        'lbl_ActionEnCours
        '
        resources.ApplyResources(Me.lbl_ActionEnCours, "lbl_ActionEnCours")
        Me.lbl_ActionEnCours.Name = "lbl_ActionEnCours"
        '
        'grp_action_en_cours
        '
        Me.grp_action_en_cours.Controls.Add(Me.txt_NbEnrBlocLocal)
        Me.grp_action_en_cours.Controls.Add(Me.txt_NbEnrBlocDistant)
        Me.grp_action_en_cours.Controls.Add(Me.txt_CodeBloc)
        Me.grp_action_en_cours.Controls.Add(Me.txt_NbBlocsTotal)
        Me.grp_action_en_cours.Controls.Add(Me.txt_NumBlocCourant)
        Me.grp_action_en_cours.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grp_action_en_cours, "grp_action_en_cours")
        Me.grp_action_en_cours.Name = "grp_action_en_cours"
        Me.grp_action_en_cours.TabStop = False
        '
        'txt_NbEnrBlocLocal
        '
        Me.txt_NbEnrBlocLocal.Autoscaling = True
        Me.txt_NbEnrBlocLocal.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_NbEnrBlocLocal.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_NbEnrBlocLocal.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_NbEnrBlocLocal, "txt_NbEnrBlocLocal")
        Me.txt_NbEnrBlocLocal.MinValue = -2147483648
        Me.txt_NbEnrBlocLocal.Name = "txt_NbEnrBlocLocal"
        Me.txt_NbEnrBlocLocal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_NbEnrBlocDistant
        '
        Me.txt_NbEnrBlocDistant.Autoscaling = True
        Me.txt_NbEnrBlocDistant.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_NbEnrBlocDistant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_NbEnrBlocDistant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_NbEnrBlocDistant, "txt_NbEnrBlocDistant")
        Me.txt_NbEnrBlocDistant.MinValue = -2147483648
        Me.txt_NbEnrBlocDistant.Name = "txt_NbEnrBlocDistant"
        Me.txt_NbEnrBlocDistant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_CodeBloc
        '
        Me.txt_CodeBloc.Autoscaling = True
        Me.txt_CodeBloc.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_CodeBloc.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_CodeBloc.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_CodeBloc, "txt_CodeBloc")
        Me.txt_CodeBloc.MinValue = -2147483648
        Me.txt_CodeBloc.Name = "txt_CodeBloc"
        Me.txt_CodeBloc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_NbBlocsTotal
        '
        Me.txt_NbBlocsTotal.Autoscaling = True
        Me.txt_NbBlocsTotal.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_NbBlocsTotal.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_NbBlocsTotal.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_NbBlocsTotal.BoxText = "0"
        Me.txt_NbBlocsTotal.BoxWidth = 70
        Me.txt_NbBlocsTotal.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_NbBlocsTotal, "txt_NbBlocsTotal")
        Me.txt_NbBlocsTotal.MinValue = -2147483648
        Me.txt_NbBlocsTotal.Name = "txt_NbBlocsTotal"
        Me.txt_NbBlocsTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_NumBlocCourant
        '
        Me.txt_NumBlocCourant.Autoscaling = True
        Me.txt_NumBlocCourant.BoxBackColor = System.Drawing.Color.LemonChiffon
        Me.txt_NumBlocCourant.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_NumBlocCourant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_NumBlocCourant.BoxText = "0"
        Me.txt_NumBlocCourant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_NumBlocCourant, "txt_NumBlocCourant")
        Me.txt_NumBlocCourant.MinValue = -2147483648
        Me.txt_NumBlocCourant.Name = "txt_NumBlocCourant"
        Me.txt_NumBlocCourant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_DeleteCube
        '
        resources.ApplyResources(Me.btn_DeleteCube, "btn_DeleteCube")
        Me.btn_DeleteCube.Name = "btn_DeleteCube"
        '
        'chk_Consolidation_Phase_2
        '
        resources.ApplyResources(Me.chk_Consolidation_Phase_2, "chk_Consolidation_Phase_2")
        Me.chk_Consolidation_Phase_2.Name = "chk_Consolidation_Phase_2"
        '
        'chk_Forcer_Memorisation_n_r
        '
        resources.ApplyResources(Me.chk_Forcer_Memorisation_n_r, "chk_Forcer_Memorisation_n_r")
        Me.chk_Forcer_Memorisation_n_r.Name = "chk_Forcer_Memorisation_n_r"
        '
        'ong_ConfigCube
        '
        Me.ong_ConfigCube.Controls.Add(Me.ongr_SourcesEtCubes)
        Me.ong_ConfigCube.Controls.Add(Me.btn_SaveConfig)
        resources.ApplyResources(Me.ong_ConfigCube, "ong_ConfigCube")
        Me.ong_ConfigCube.Name = "ong_ConfigCube"
        Me.ong_ConfigCube.UseVisualStyleBackColor = True
        '
        'ongr_SourcesEtCubes
        '
        Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_ConfigConsolidation)
        Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_SourceConsolidation)
        Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_CubeParametre)
        Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_ImportExport)
        Me.ongr_SourcesEtCubes.HotTrack = True
        resources.ApplyResources(Me.ongr_SourcesEtCubes, "ongr_SourcesEtCubes")
        Me.ongr_SourcesEtCubes.Multiline = True
        Me.ongr_SourcesEtCubes.Name = "ongr_SourcesEtCubes"
        Me.ongr_SourcesEtCubes.SelectedIndex = 0
        '
        'ong_ConfigConsolidation
        '
        Me.ong_ConfigConsolidation.Controls.Add(Me.chk_CacherColonnesNonRenseignees)
        Me.ong_ConfigConsolidation.Controls.Add(Me.grp_Consolidation_Cubes)
        resources.ApplyResources(Me.ong_ConfigConsolidation, "ong_ConfigConsolidation")
        Me.ong_ConfigConsolidation.Name = "ong_ConfigConsolidation"
        Me.ong_ConfigConsolidation.UseVisualStyleBackColor = True
        '
        'chk_CacherColonnesNonRenseignees
        '
        resources.ApplyResources(Me.chk_CacherColonnesNonRenseignees, "chk_CacherColonnesNonRenseignees")
        Me.chk_CacherColonnesNonRenseignees.Name = "chk_CacherColonnesNonRenseignees"
        '
        'grp_Consolidation_Cubes
        '
        Me.grp_Consolidation_Cubes.Controls.Add(Me.flp_Consolidation_Cubes)
        resources.ApplyResources(Me.grp_Consolidation_Cubes, "grp_Consolidation_Cubes")
        Me.grp_Consolidation_Cubes.Name = "grp_Consolidation_Cubes"
        Me.grp_Consolidation_Cubes.TabStop = False
        '
        'flp_Consolidation_Cubes
        '
        resources.ApplyResources(Me.flp_Consolidation_Cubes, "flp_Consolidation_Cubes")
        Me.flp_Consolidation_Cubes.Name = "flp_Consolidation_Cubes"
        '
        'ong_SourceConsolidation
        '
        Me.ong_SourceConsolidation.Controls.Add(Me.lbl_Source_DateSynchro)
        Me.ong_SourceConsolidation.Controls.Add(Me.lbl_Source_DateFraicheur)
        Me.ong_SourceConsolidation.Controls.Add(Me.lbl_Message_Onglet_Cube)
        Me.ong_SourceConsolidation.Controls.Add(Me.lbl_Titre_consolidation)
        Me.ong_SourceConsolidation.Controls.Add(Me.pan_Restriction)
        Me.ong_SourceConsolidation.Controls.Add(Me.cbo_TypeCube)
        Me.ong_SourceConsolidation.Controls.Add(Me.Line_Restriction)
        Me.ong_SourceConsolidation.Controls.Add(Me.btn_TesterConnexion)
        Me.ong_SourceConsolidation.Controls.Add(Me.txt_lib_Env_Source_Distant)
        Me.ong_SourceConsolidation.Controls.Add(Me.txt_Datasourcename)
        Me.ong_SourceConsolidation.Controls.Add(Me.txt_Databasename)
        Me.ong_SourceConsolidation.Controls.Add(Me.txt_Id_Env_Source_Distant)
        Me.ong_SourceConsolidation.Controls.Add(Me.Line_Configuration)
        Me.ong_SourceConsolidation.Controls.Add(Me.cbo_Env_Source)
        Me.ong_SourceConsolidation.Controls.Add(Me.lbl_Titre_Source)
        resources.ApplyResources(Me.ong_SourceConsolidation, "ong_SourceConsolidation")
        Me.ong_SourceConsolidation.Name = "ong_SourceConsolidation"
        Me.ong_SourceConsolidation.UseVisualStyleBackColor = True
        '
        'lbl_Source_DateSynchro
        '
        resources.ApplyResources(Me.lbl_Source_DateSynchro, "lbl_Source_DateSynchro")
        Me.lbl_Source_DateSynchro.Name = "lbl_Source_DateSynchro"
        '
        'lbl_Source_DateFraicheur
        '
        resources.ApplyResources(Me.lbl_Source_DateFraicheur, "lbl_Source_DateFraicheur")
        Me.lbl_Source_DateFraicheur.Name = "lbl_Source_DateFraicheur"
        '
        'lbl_Message_Onglet_Cube
        '
        resources.ApplyResources(Me.lbl_Message_Onglet_Cube, "lbl_Message_Onglet_Cube")
        Me.lbl_Message_Onglet_Cube.ForeColor = System.Drawing.Color.Blue
        Me.lbl_Message_Onglet_Cube.Name = "lbl_Message_Onglet_Cube"
        '
        'lbl_Titre_consolidation
        '
        resources.ApplyResources(Me.lbl_Titre_consolidation, "lbl_Titre_consolidation")
        Me.lbl_Titre_consolidation.Name = "lbl_Titre_consolidation"
        '
        'pan_Restriction
        '
        Me.pan_Restriction.Controls.Add(Me.txt_AnneeMini)
        Me.pan_Restriction.Controls.Add(Me.btn_AfficherRequete)
        Me.pan_Restriction.Controls.Add(Me.btn_TesterSyntaxe)
        Me.pan_Restriction.Controls.Add(Me.txt_ComplementSelect)
        resources.ApplyResources(Me.pan_Restriction, "pan_Restriction")
        Me.pan_Restriction.Name = "pan_Restriction"
        '
        'txt_AnneeMini
        '
        Me.txt_AnneeMini.Autoscaling = True
        Me.txt_AnneeMini.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_AnneeMini.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_AnneeMini.BoxWidth = 60
        Me.txt_AnneeMini.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_AnneeMini, "txt_AnneeMini")
        Me.txt_AnneeMini.MaxValue = 2079
        Me.txt_AnneeMini.MinValue = 1980
        Me.txt_AnneeMini.Name = "txt_AnneeMini"
        '
        'btn_AfficherRequete
        '
        Me.btn_AfficherRequete.Cursor = System.Windows.Forms.Cursors.Arrow
        resources.ApplyResources(Me.btn_AfficherRequete, "btn_AfficherRequete")
        Me.btn_AfficherRequete.Name = "btn_AfficherRequete"
        Me.btn_AfficherRequete.UseVisualStyleBackColor = True
        '
        'btn_TesterSyntaxe
        '
        Me.btn_TesterSyntaxe.Cursor = System.Windows.Forms.Cursors.Arrow
        resources.ApplyResources(Me.btn_TesterSyntaxe, "btn_TesterSyntaxe")
        Me.btn_TesterSyntaxe.Name = "btn_TesterSyntaxe"
        Me.btn_TesterSyntaxe.UseVisualStyleBackColor = True
        '
        'txt_ComplementSelect
        '
        Me.txt_ComplementSelect.Autoscaling = True
        Me.txt_ComplementSelect.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_ComplementSelect.BoxWidth = 342
        Me.txt_ComplementSelect.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_ComplementSelect, "txt_ComplementSelect")
        Me.txt_ComplementSelect.MaxLength = 32767
        Me.txt_ComplementSelect.MaxValue = 2079
        Me.txt_ComplementSelect.MinValue = 1980
        Me.txt_ComplementSelect.Multiline = True
        Me.txt_ComplementSelect.Name = "txt_ComplementSelect"
        '
        'cbo_TypeCube
        '
        Me.cbo_TypeCube.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_TypeCube, "cbo_TypeCube")
        Me.cbo_TypeCube.DropDownHeight = 106
        Me.cbo_TypeCube.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_TypeCube.DropDownWidth = 200
        Me.cbo_TypeCube.ImageList = Nothing
        Me.cbo_TypeCube.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_TypeCube.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_TypeCube.LbtnButtonEnabled = False
        Me.cbo_TypeCube.LineColor = System.Drawing.Color.Blue
        Me.cbo_TypeCube.Name = "cbo_TypeCube"
        Me.cbo_TypeCube.RbtnButtonEnabled = False
        Me.cbo_TypeCube.SelectedKey = Nothing
        '
        'Line_Restriction
        '
        Me.Line_Restriction.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.Line_Restriction, "Line_Restriction")
        Me.Line_Restriction.Name = "Line_Restriction"
        Me.Line_Restriction.Style = CalreVo.Controls.VSLine.VSLine_STYLE.ColorFlat
        Me.Line_Restriction.TabStop = False
        '
        'btn_TesterConnexion
        '
        resources.ApplyResources(Me.btn_TesterConnexion, "btn_TesterConnexion")
        Me.btn_TesterConnexion.Name = "btn_TesterConnexion"
        '
        'txt_lib_Env_Source_Distant
        '
        Me.txt_lib_Env_Source_Distant.Autoscaling = True
        Me.txt_lib_Env_Source_Distant.BoxLeft = 0
        Me.txt_lib_Env_Source_Distant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_lib_Env_Source_Distant.BoxWidth = 200
        Me.txt_lib_Env_Source_Distant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_lib_Env_Source_Distant.LabelUnderLine = False
        resources.ApplyResources(Me.txt_lib_Env_Source_Distant, "txt_lib_Env_Source_Distant")
        Me.txt_lib_Env_Source_Distant.MinValue = -2147483648
        Me.txt_lib_Env_Source_Distant.Name = "txt_lib_Env_Source_Distant"
        Me.txt_lib_Env_Source_Distant.ReadOnly = True
        '
        'txt_Datasourcename
        '
        Me.txt_Datasourcename.Autoscaling = True
        Me.txt_Datasourcename.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Datasourcename.BoxWidth = 235
        Me.txt_Datasourcename.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Datasourcename, "txt_Datasourcename")
        Me.txt_Datasourcename.MinValue = -2147483648
        Me.txt_Datasourcename.Name = "txt_Datasourcename"
        '
        'txt_Databasename
        '
        Me.txt_Databasename.Autoscaling = True
        Me.txt_Databasename.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Databasename.BoxWidth = 235
        Me.txt_Databasename.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Databasename, "txt_Databasename")
        Me.txt_Databasename.MinValue = -2147483648
        Me.txt_Databasename.Name = "txt_Databasename"
        '
        'txt_Id_Env_Source_Distant
        '
        Me.txt_Id_Env_Source_Distant.Autoscaling = True
        Me.txt_Id_Env_Source_Distant.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_Id_Env_Source_Distant.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Id_Env_Source_Distant.BoxWidth = 30
        Me.txt_Id_Env_Source_Distant.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Id_Env_Source_Distant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Id_Env_Source_Distant, "txt_Id_Env_Source_Distant")
        Me.txt_Id_Env_Source_Distant.MinValue = -2147483648
        Me.txt_Id_Env_Source_Distant.Name = "txt_Id_Env_Source_Distant"
        Me.txt_Id_Env_Source_Distant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Line_Configuration
        '
        Me.Line_Configuration.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.Line_Configuration, "Line_Configuration")
        Me.Line_Configuration.Name = "Line_Configuration"
        Me.Line_Configuration.Style = CalreVo.Controls.VSLine.VSLine_STYLE.ColorFlat
        Me.Line_Configuration.TabStop = False
        '
        'cbo_Env_Source
        '
        Me.cbo_Env_Source.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_Env_Source, "cbo_Env_Source")
        Me.cbo_Env_Source.DropDownHeight = 106
        Me.cbo_Env_Source.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Env_Source.DropDownWidth = 200
        Me.cbo_Env_Source.ImageList = Nothing
        Me.cbo_Env_Source.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Env_Source.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Env_Source.LbtnButtonEnabled = False
        Me.cbo_Env_Source.LineColor = System.Drawing.Color.Blue
        Me.cbo_Env_Source.Name = "cbo_Env_Source"
        Me.cbo_Env_Source.RbtnButtonEnabled = False
        Me.cbo_Env_Source.SelectedKey = Nothing
        '
        'lbl_Titre_Source
        '
        resources.ApplyResources(Me.lbl_Titre_Source, "lbl_Titre_Source")
        Me.lbl_Titre_Source.Name = "lbl_Titre_Source"
        '
        'ong_CubeParametre
        '
        Me.ong_CubeParametre.Controls.Add(Me.box_Parametres)
        resources.ApplyResources(Me.ong_CubeParametre, "ong_CubeParametre")
        Me.ong_CubeParametre.Name = "ong_CubeParametre"
        Me.ong_CubeParametre.UseVisualStyleBackColor = True
        '
        'box_Parametres
        '
        Me.box_Parametres.Controls.Add(Me.pan_Parametres)
        Me.box_Parametres.Controls.Add(Me.pan_Devise)
        Me.box_Parametres.Controls.Add(Me.btn_MajAutoParametres)
        resources.ApplyResources(Me.box_Parametres, "box_Parametres")
        Me.box_Parametres.Name = "box_Parametres"
        Me.box_Parametres.TabStop = False
        '
        'pan_Parametres
        '
        resources.ApplyResources(Me.pan_Parametres, "pan_Parametres")
        Me.pan_Parametres.Name = "pan_Parametres"
        '
        'pan_Devise
        '
        Me.pan_Devise.Controls.Add(Me.txt_Devise)
        resources.ApplyResources(Me.pan_Devise, "pan_Devise")
        Me.pan_Devise.Name = "pan_Devise"
        '
        'txt_Devise
        '
        Me.txt_Devise.Autoscaling = True
        Me.txt_Devise.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.txt_Devise.BoxWidth = 50
        Me.txt_Devise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        resources.ApplyResources(Me.txt_Devise, "txt_Devise")
        Me.txt_Devise.MaxValue = 2079
        Me.txt_Devise.MinValue = 1980
        Me.txt_Devise.Name = "txt_Devise"
        '
        'btn_MajAutoParametres
        '
        resources.ApplyResources(Me.btn_MajAutoParametres, "btn_MajAutoParametres")
        Me.btn_MajAutoParametres.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btn_MajAutoParametres.Name = "btn_MajAutoParametres"
        Me.btn_MajAutoParametres.UseVisualStyleBackColor = True
        '
        'ong_ImportExport
        '
        Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigConso)
        Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigMesures)
        Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigCube)
        Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigComp)
        resources.ApplyResources(Me.ong_ImportExport, "ong_ImportExport")
        Me.ong_ImportExport.Name = "ong_ImportExport"
        Me.ong_ImportExport.UseVisualStyleBackColor = True
        '
        'grp_ImportExport_ConfigConso
        '
        Me.grp_ImportExport_ConfigConso.Controls.Add(Me.btn_ImporterConfigConsoXML)
        Me.grp_ImportExport_ConfigConso.Controls.Add(Me.btn_ExporterConfigConsoXML)
        resources.ApplyResources(Me.grp_ImportExport_ConfigConso, "grp_ImportExport_ConfigConso")
        Me.grp_ImportExport_ConfigConso.Name = "grp_ImportExport_ConfigConso"
        Me.grp_ImportExport_ConfigConso.TabStop = False
        '
        'btn_ImporterConfigConsoXML
        '
        resources.ApplyResources(Me.btn_ImporterConfigConsoXML, "btn_ImporterConfigConsoXML")
        Me.btn_ImporterConfigConsoXML.Name = "btn_ImporterConfigConsoXML"
        '
        'btn_ExporterConfigConsoXML
        '
        resources.ApplyResources(Me.btn_ExporterConfigConsoXML, "btn_ExporterConfigConsoXML")
        Me.btn_ExporterConfigConsoXML.Name = "btn_ExporterConfigConsoXML"
        '
        'grp_ImportExport_ConfigMesures
        '
        Me.grp_ImportExport_ConfigMesures.Controls.Add(Me.btn_ImporterConfigMesures)
        Me.grp_ImportExport_ConfigMesures.Controls.Add(Me.btn_ExporterConfigMesures)
        resources.ApplyResources(Me.grp_ImportExport_ConfigMesures, "grp_ImportExport_ConfigMesures")
        Me.grp_ImportExport_ConfigMesures.Name = "grp_ImportExport_ConfigMesures"
        Me.grp_ImportExport_ConfigMesures.TabStop = False
        '
        'btn_ImporterConfigMesures
        '
        resources.ApplyResources(Me.btn_ImporterConfigMesures, "btn_ImporterConfigMesures")
        Me.btn_ImporterConfigMesures.Name = "btn_ImporterConfigMesures"
        '
        'btn_ExporterConfigMesures
        '
        resources.ApplyResources(Me.btn_ExporterConfigMesures, "btn_ExporterConfigMesures")
        Me.btn_ExporterConfigMesures.Name = "btn_ExporterConfigMesures"
        '
        'grp_ImportExport_ConfigCube
        '
        Me.grp_ImportExport_ConfigCube.Controls.Add(Me.cbo_ImportExport_TypeCube)
        Me.grp_ImportExport_ConfigCube.Controls.Add(Me.btn_ImporterConfigCube)
        Me.grp_ImportExport_ConfigCube.Controls.Add(Me.btn_ExporterConfigCube)
        resources.ApplyResources(Me.grp_ImportExport_ConfigCube, "grp_ImportExport_ConfigCube")
        Me.grp_ImportExport_ConfigCube.Name = "grp_ImportExport_ConfigCube"
        Me.grp_ImportExport_ConfigCube.TabStop = False
        '
        'cbo_ImportExport_TypeCube
        '
        Me.cbo_ImportExport_TypeCube.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_ImportExport_TypeCube, "cbo_ImportExport_TypeCube")
        Me.cbo_ImportExport_TypeCube.DropDownHeight = 106
        Me.cbo_ImportExport_TypeCube.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_ImportExport_TypeCube.DropDownWidth = 121
        Me.cbo_ImportExport_TypeCube.ImageList = Nothing
        Me.cbo_ImportExport_TypeCube.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_ImportExport_TypeCube.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_ImportExport_TypeCube.LbtnButtonEnabled = False
        Me.cbo_ImportExport_TypeCube.Name = "cbo_ImportExport_TypeCube"
        Me.cbo_ImportExport_TypeCube.RbtnButtonEnabled = False
        Me.cbo_ImportExport_TypeCube.SelectedKey = Nothing
        '
        'btn_ImporterConfigCube
        '
        resources.ApplyResources(Me.btn_ImporterConfigCube, "btn_ImporterConfigCube")
        Me.btn_ImporterConfigCube.Name = "btn_ImporterConfigCube"
        '
        'btn_ExporterConfigCube
        '
        resources.ApplyResources(Me.btn_ExporterConfigCube, "btn_ExporterConfigCube")
        Me.btn_ExporterConfigCube.Name = "btn_ExporterConfigCube"
        '
        'grp_ImportExport_ConfigComp
        '
        Me.grp_ImportExport_ConfigComp.Controls.Add(Me.btn_ImporterConfigXML)
        Me.grp_ImportExport_ConfigComp.Controls.Add(Me.btn_ExporterConfigXML)
        resources.ApplyResources(Me.grp_ImportExport_ConfigComp, "grp_ImportExport_ConfigComp")
        Me.grp_ImportExport_ConfigComp.Name = "grp_ImportExport_ConfigComp"
        Me.grp_ImportExport_ConfigComp.TabStop = False
        '
        'btn_ImporterConfigXML
        '
        resources.ApplyResources(Me.btn_ImporterConfigXML, "btn_ImporterConfigXML")
        Me.btn_ImporterConfigXML.Name = "btn_ImporterConfigXML"
        '
        'btn_ExporterConfigXML
        '
        resources.ApplyResources(Me.btn_ExporterConfigXML, "btn_ExporterConfigXML")
        Me.btn_ExporterConfigXML.Name = "btn_ExporterConfigXML"
        '
        'btn_SaveConfig
        '
        resources.ApplyResources(Me.btn_SaveConfig, "btn_SaveConfig")
        Me.btn_SaveConfig.Name = "btn_SaveConfig"
        '
        'btn_Fermer
        '
        resources.ApplyResources(Me.btn_Fermer, "btn_Fermer")
        Me.btn_Fermer.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Fermer.Name = "btn_Fermer"
        '
        'frmCubeConso
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btn_Fermer)
        Me.Controls.Add(Me.ongr_PrilezaMajCube)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCubeConso"
        Me.ShowInTaskbar = False
        Me.ongr_PrilezaMajCube.ResumeLayout(False)
        Me.ong_MAJCube.ResumeLayout(False)
        Me.grp_Consolidation_Codification.ResumeLayout(False)
        Me.grp_MAJ.ResumeLayout(False)
        Me.pan_Info.ResumeLayout(False)
        Me.pan_Info.PerformLayout()
        CType(Me.pic_Aide_DateFraicheur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_Progression.ResumeLayout(False)
        Me.grp_action_en_cours.ResumeLayout(False)
        Me.ong_ConfigCube.ResumeLayout(False)
        Me.ongr_SourcesEtCubes.ResumeLayout(False)
        Me.ong_ConfigConsolidation.ResumeLayout(False)
        Me.grp_Consolidation_Cubes.ResumeLayout(False)
        Me.ong_SourceConsolidation.ResumeLayout(False)
        Me.ong_SourceConsolidation.PerformLayout()
        Me.pan_Restriction.ResumeLayout(False)
        Me.ong_CubeParametre.ResumeLayout(False)
        Me.box_Parametres.ResumeLayout(False)
        Me.pan_Devise.ResumeLayout(False)
        Me.ong_ImportExport.ResumeLayout(False)
        Me.grp_ImportExport_ConfigConso.ResumeLayout(False)
        Me.grp_ImportExport_ConfigMesures.ResumeLayout(False)
        Me.grp_ImportExport_ConfigCube.ResumeLayout(False)
        Me.grp_ImportExport_ConfigComp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

#End Region

End Class
