Partial Class frmCubeMaj
  Inherits System.Windows.Forms.Form

  'REMARQUE : la procédure suivante est requise par Windows Form Designer
  'Elle peut être modifiée à l'aide de Windows Form Designer.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCubeMaj))
    Me.ongr_Principal = New System.Windows.Forms.TabControl()
    Me.ong_MAJCube = New System.Windows.Forms.TabPage()
    Me.pan_Progression = New System.Windows.Forms.Panel()
    Me.lbl_Message_Progression = New System.Windows.Forms.Label()
    Me.lbl_AttenteImport = New System.Windows.Forms.Label()
    Me.txt_TempsEcoule = New CalreVo.Controls.VSTextBox()
    Me.bar_progress = New System.Windows.Forms.ProgressBar()
    Me.lbl_ActionEnCours = New System.Windows.Forms.Label()
    Me.grp_action_en_cours = New System.Windows.Forms.GroupBox()
    Me.txt_NbEnrBlocLocal = New CalreVo.Controls.VSTextBox()
    Me.txt_NbEnrBlocDistant = New CalreVo.Controls.VSTextBox()
    Me.txt_CodeBloc = New CalreVo.Controls.VSTextBox()
    Me.txt_NbBlocsTotal = New CalreVo.Controls.VSTextBox()
    Me.txt_NumBlocCourant = New CalreVo.Controls.VSTextBox()
    Me.pan_Info = New System.Windows.Forms.Panel()
    Me.lbl_Infos_Msg2 = New System.Windows.Forms.Label()
    Me.lbl_Infos_Msg1 = New System.Windows.Forms.Label()
    Me.lbl_DateJour = New System.Windows.Forms.Label()
    Me.pic_Aide_DateFraicheur = New System.Windows.Forms.PictureBox()
    Me.flp_Histo = New System.Windows.Forms.FlowLayoutPanel()
    Me.lbl_DateSynchro = New System.Windows.Forms.Label()
    Me.lbl_DateFraicheur = New System.Windows.Forms.Label()
    Me.chk_Forcer_Memorisation_n_r = New System.Windows.Forms.CheckBox()
    Me.lbl_Progression = New System.Windows.Forms.Label()
    Me.btn_DeleteCube = New System.Windows.Forms.Button()
    Me.btn_MAJ = New System.Windows.Forms.Button()
    Me.ong_ConfigCube = New System.Windows.Forms.TabPage()
    Me.ongr_SourcesEtCubes = New System.Windows.Forms.TabControl()
    Me.ong_SourceDonnees = New System.Windows.Forms.TabPage()
    Me.grp_SourceBase = New System.Windows.Forms.GroupBox()
    Me.txt_Lib_Env_Consolide = New CalreVo.Controls.VSTextBox()
    Me.lbl_Env_Consolide = New System.Windows.Forms.Label()
    Me.txt_IdEnvERP = New CalreVo.Controls.VSTextBox()
    Me.pan_Oracle_Driver = New System.Windows.Forms.Panel()
    Me.rad_Oracle_Driver_odp = New System.Windows.Forms.RadioButton()
    Me.rad_Oracle_Driver_omda = New System.Windows.Forms.RadioButton()
    Me.lbl_Oracle_Driver = New System.Windows.Forms.Label()
    Me.pan_Connexion_database = New System.Windows.Forms.FlowLayoutPanel()
    Me.txt_Databasename = New CalreVo.Controls.VSTextBox()
    Me.txt_Login = New CalreVo.Controls.VSTextBox()
    Me.txt_Password = New CalreVo.Controls.VSTextBox()
    Me.btn_ImporterConfigPasserelle = New System.Windows.Forms.Button()
    Me.txt_Datasourcename = New CalreVo.Controls.VSTextBox()
    Me.btn_TesterConnexion = New System.Windows.Forms.Button()
    Me.cbo_Moteur = New CalreVo.Controls.VSComboBox()
    Me.txt_CodSocieteERP = New CalreVo.Controls.VSTextBox()
    Me.grp_SourceFichier = New System.Windows.Forms.GroupBox()
    Me.btn_SourceFichier_Verifier = New System.Windows.Forms.Button()
    Me.btn_SourceFichier_Journal = New System.Windows.Forms.Button()
    Me.lbl_DossierSource = New System.Windows.Forms.Label()
    Me.txt_DossierSource = New CalreVo.Controls.VSTextBox()
    Me.cbo_TypeFichier = New CalreVo.Controls.VSComboBox()
    Me.grp_SourceDonnees = New System.Windows.Forms.GroupBox()
    Me.cbo_SourceDonnees = New CalreVo.Controls.VSComboBox()
    Me.txt_SourceDonnees_Passerelle = New CalreVo.Controls.VSTextBox()
    Me.ong_CubeParametre = New System.Windows.Forms.TabPage()
    Me.box_Parametres = New System.Windows.Forms.GroupBox()
    Me.pan_Parametres = New System.Windows.Forms.Panel()
    Me.pan_Devise = New System.Windows.Forms.Panel()
    Me.txt_Devise = New CalreVo.Controls.VSTextBox()
    Me.btn_MajAutoParametres = New System.Windows.Forms.Button()
    Me.ong_CubeConfig = New System.Windows.Forms.TabPage()
    Me.grp_Synchro_Cubes = New System.Windows.Forms.GroupBox()
    Me.flp_Synchro_Cubes = New System.Windows.Forms.FlowLayoutPanel()
    Me.ong_ImportExport = New System.Windows.Forms.TabPage()
    Me.grp_ImportExport_ConfigMesures = New System.Windows.Forms.GroupBox()
    Me.btn_ImporterConfigMesures = New System.Windows.Forms.Button()
    Me.btn_ExporterConfigMesures = New System.Windows.Forms.Button()
    Me.grp_ImportExport_ConfigCube = New System.Windows.Forms.GroupBox()
    Me.cbo_ImportExport_TypeCube = New CalreVo.Controls.VSComboBox()
    Me.btn_ImporterConfigCube = New System.Windows.Forms.Button()
    Me.btn_ExporterConfigCube = New System.Windows.Forms.Button()
    Me.grp_ImportExport_ConfigComp = New System.Windows.Forms.GroupBox()
    Me.btn_ImporterConfigXML = New System.Windows.Forms.Button()
    Me.btn_ExporterConfigXML = New System.Windows.Forms.Button()
    Me.grp_ImportExport_Donnees = New System.Windows.Forms.GroupBox()
    Me.btn_ExporterCubeXML = New System.Windows.Forms.Button()
    Me.btn_ImporterCubeXML = New System.Windows.Forms.Button()
    Me.btn_SaveConfig = New System.Windows.Forms.Button()
    Me.btn_Fermer = New System.Windows.Forms.Button()
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
    Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
    Me.ongr_Principal.SuspendLayout()
    Me.ong_MAJCube.SuspendLayout()
    Me.pan_Progression.SuspendLayout()
    Me.grp_action_en_cours.SuspendLayout()
    Me.pan_Info.SuspendLayout()
    CType(Me.pic_Aide_DateFraicheur, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ong_ConfigCube.SuspendLayout()
    Me.ongr_SourcesEtCubes.SuspendLayout()
    Me.ong_SourceDonnees.SuspendLayout()
    Me.grp_SourceBase.SuspendLayout()
    Me.pan_Oracle_Driver.SuspendLayout()
    Me.pan_Connexion_database.SuspendLayout()
    Me.grp_SourceFichier.SuspendLayout()
    Me.grp_SourceDonnees.SuspendLayout()
    Me.ong_CubeParametre.SuspendLayout()
    Me.box_Parametres.SuspendLayout()
    Me.pan_Devise.SuspendLayout()
    Me.ong_CubeConfig.SuspendLayout()
    Me.grp_Synchro_Cubes.SuspendLayout()
    Me.ong_ImportExport.SuspendLayout()
    Me.grp_ImportExport_ConfigMesures.SuspendLayout()
    Me.grp_ImportExport_ConfigCube.SuspendLayout()
    Me.grp_ImportExport_ConfigComp.SuspendLayout()
    Me.grp_ImportExport_Donnees.SuspendLayout()
    Me.SuspendLayout()
    '
    'ongr_Principal
    '
    Me.ongr_Principal.Controls.Add(Me.ong_MAJCube)
    Me.ongr_Principal.Controls.Add(Me.ong_ConfigCube)
    Me.ongr_Principal.HotTrack = True
    resources.ApplyResources(Me.ongr_Principal, "ongr_Principal")
    Me.ongr_Principal.Name = "ongr_Principal"
    Me.ongr_Principal.SelectedIndex = 0
    '
    'ong_MAJCube
    '
    Me.ong_MAJCube.Controls.Add(Me.pan_Progression)
    Me.ong_MAJCube.Controls.Add(Me.pan_Info)
    Me.ong_MAJCube.Controls.Add(Me.chk_Forcer_Memorisation_n_r)
    Me.ong_MAJCube.Controls.Add(Me.lbl_Progression)
    Me.ong_MAJCube.Controls.Add(Me.btn_DeleteCube)
    Me.ong_MAJCube.Controls.Add(Me.btn_MAJ)
    resources.ApplyResources(Me.ong_MAJCube, "ong_MAJCube")
    Me.ong_MAJCube.Name = "ong_MAJCube"
    Me.ong_MAJCube.UseVisualStyleBackColor = True
    '
    'pan_Progression
    '
    Me.pan_Progression.Controls.Add(Me.lbl_Message_Progression)
    Me.pan_Progression.Controls.Add(Me.lbl_AttenteImport)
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
    'lbl_AttenteImport
    '
    resources.ApplyResources(Me.lbl_AttenteImport, "lbl_AttenteImport")
    Me.lbl_AttenteImport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lbl_AttenteImport.ForeColor = System.Drawing.Color.Red
    Me.lbl_AttenteImport.Name = "lbl_AttenteImport"
    '
    'txt_TempsEcoule
    '
    Me.txt_TempsEcoule.Autoscaling = True
    Me.txt_TempsEcoule.BoxBackColor = System.Drawing.Color.LemonChiffon
    Me.txt_TempsEcoule.BoxText = "00:00:00  "
    Me.txt_TempsEcoule.BoxWidth = 60
    Me.txt_TempsEcoule.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_TempsEcoule, "txt_TempsEcoule")
    Me.txt_TempsEcoule.MaxLength = 32767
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
    Me.txt_NbEnrBlocLocal.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_NbEnrBlocLocal, "txt_NbEnrBlocLocal")
    Me.txt_NbEnrBlocLocal.MaxLength = 32767
    Me.txt_NbEnrBlocLocal.MinValue = -2147483648
    Me.txt_NbEnrBlocLocal.Name = "txt_NbEnrBlocLocal"
    Me.txt_NbEnrBlocLocal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txt_NbEnrBlocDistant
    '
    Me.txt_NbEnrBlocDistant.Autoscaling = True
    Me.txt_NbEnrBlocDistant.BoxBackColor = System.Drawing.Color.LemonChiffon
    Me.txt_NbEnrBlocDistant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_NbEnrBlocDistant, "txt_NbEnrBlocDistant")
    Me.txt_NbEnrBlocDistant.MaxLength = 32767
    Me.txt_NbEnrBlocDistant.MinValue = -2147483648
    Me.txt_NbEnrBlocDistant.Name = "txt_NbEnrBlocDistant"
    Me.txt_NbEnrBlocDistant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txt_CodeBloc
    '
    Me.txt_CodeBloc.Autoscaling = True
    Me.txt_CodeBloc.BoxBackColor = System.Drawing.Color.LemonChiffon
    Me.txt_CodeBloc.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_CodeBloc, "txt_CodeBloc")
    Me.txt_CodeBloc.MaxLength = 32767
    Me.txt_CodeBloc.MinValue = -2147483648
    Me.txt_CodeBloc.Name = "txt_CodeBloc"
    Me.txt_CodeBloc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txt_NbBlocsTotal
    '
    Me.txt_NbBlocsTotal.Autoscaling = True
    Me.txt_NbBlocsTotal.BoxBackColor = System.Drawing.Color.LemonChiffon
    Me.txt_NbBlocsTotal.BoxDataType = CalreVo.Controls.eTextBoxDataType.Integer
    Me.txt_NbBlocsTotal.BoxText = "0"
    Me.txt_NbBlocsTotal.BoxWidth = 70
    Me.txt_NbBlocsTotal.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_NbBlocsTotal, "txt_NbBlocsTotal")
    Me.txt_NbBlocsTotal.MaxLength = 32767
    Me.txt_NbBlocsTotal.MinValue = -2147483648
    Me.txt_NbBlocsTotal.Name = "txt_NbBlocsTotal"
    Me.txt_NbBlocsTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txt_NumBlocCourant
    '
    Me.txt_NumBlocCourant.Autoscaling = True
    Me.txt_NumBlocCourant.BoxBackColor = System.Drawing.Color.LemonChiffon
    Me.txt_NumBlocCourant.BoxDataType = CalreVo.Controls.eTextBoxDataType.Integer
    Me.txt_NumBlocCourant.BoxText = "0"
    Me.txt_NumBlocCourant.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_NumBlocCourant, "txt_NumBlocCourant")
    Me.txt_NumBlocCourant.MaxLength = 32767
    Me.txt_NumBlocCourant.MinValue = -2147483648
    Me.txt_NumBlocCourant.Name = "txt_NumBlocCourant"
    Me.txt_NumBlocCourant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
    Me.pic_Aide_DateFraicheur.Image = My.Resources.resImages.Help_16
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
    'chk_Forcer_Memorisation_n_r
    '
    resources.ApplyResources(Me.chk_Forcer_Memorisation_n_r, "chk_Forcer_Memorisation_n_r")
    Me.chk_Forcer_Memorisation_n_r.Name = "chk_Forcer_Memorisation_n_r"
    '
    'lbl_Progression
    '
    resources.ApplyResources(Me.lbl_Progression, "lbl_Progression")
    Me.lbl_Progression.Name = "lbl_Progression"
    '
    'btn_DeleteCube
    '
    resources.ApplyResources(Me.btn_DeleteCube, "btn_DeleteCube")
    Me.btn_DeleteCube.Name = "btn_DeleteCube"
    '
    'btn_MAJ
    '
    resources.ApplyResources(Me.btn_MAJ, "btn_MAJ")
    Me.btn_MAJ.Name = "btn_MAJ"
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
    Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_SourceDonnees)
    Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_CubeParametre)
    Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_CubeConfig)
    Me.ongr_SourcesEtCubes.Controls.Add(Me.ong_ImportExport)
    Me.ongr_SourcesEtCubes.HotTrack = True
    resources.ApplyResources(Me.ongr_SourcesEtCubes, "ongr_SourcesEtCubes")
    Me.ongr_SourcesEtCubes.Multiline = True
    Me.ongr_SourcesEtCubes.Name = "ongr_SourcesEtCubes"
    Me.ongr_SourcesEtCubes.SelectedIndex = 0
    '
    'ong_SourceDonnees
    '
    Me.ong_SourceDonnees.Controls.Add(Me.grp_SourceBase)
    Me.ong_SourceDonnees.Controls.Add(Me.grp_SourceFichier)
    Me.ong_SourceDonnees.Controls.Add(Me.grp_SourceDonnees)
    resources.ApplyResources(Me.ong_SourceDonnees, "ong_SourceDonnees")
    Me.ong_SourceDonnees.Name = "ong_SourceDonnees"
    Me.ong_SourceDonnees.UseVisualStyleBackColor = True
    '
    'grp_SourceBase
    '
    Me.grp_SourceBase.Controls.Add(Me.txt_Lib_Env_Consolide)
    Me.grp_SourceBase.Controls.Add(Me.lbl_Env_Consolide)
    Me.grp_SourceBase.Controls.Add(Me.txt_IdEnvERP)
    Me.grp_SourceBase.Controls.Add(Me.pan_Oracle_Driver)
    Me.grp_SourceBase.Controls.Add(Me.pan_Connexion_database)
    Me.grp_SourceBase.Controls.Add(Me.btn_ImporterConfigPasserelle)
    Me.grp_SourceBase.Controls.Add(Me.txt_Datasourcename)
    Me.grp_SourceBase.Controls.Add(Me.btn_TesterConnexion)
    Me.grp_SourceBase.Controls.Add(Me.cbo_Moteur)
    Me.grp_SourceBase.Controls.Add(Me.txt_CodSocieteERP)
    resources.ApplyResources(Me.grp_SourceBase, "grp_SourceBase")
    Me.grp_SourceBase.Name = "grp_SourceBase"
    Me.grp_SourceBase.TabStop = False
    '
    'txt_Lib_Env_Consolide
    '
    Me.txt_Lib_Env_Consolide.Autoscaling = True
    Me.txt_Lib_Env_Consolide.BoxLeft = 0
    Me.txt_Lib_Env_Consolide.BoxWidth = 264
    resources.ApplyResources(Me.txt_Lib_Env_Consolide, "txt_Lib_Env_Consolide")
    Me.txt_Lib_Env_Consolide.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txt_Lib_Env_Consolide.MaxLength = 32767
    Me.txt_Lib_Env_Consolide.MinValue = -2147483648
    Me.txt_Lib_Env_Consolide.Name = "txt_Lib_Env_Consolide"
    '
    'lbl_Env_Consolide
    '
    resources.ApplyResources(Me.lbl_Env_Consolide, "lbl_Env_Consolide")
    Me.lbl_Env_Consolide.Name = "lbl_Env_Consolide"
    '
    'txt_IdEnvERP
    '
    Me.txt_IdEnvERP.Autoscaling = True
    Me.txt_IdEnvERP.BoxWidth = 60
    Me.txt_IdEnvERP.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.txt_IdEnvERP.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_IdEnvERP, "txt_IdEnvERP")
    Me.txt_IdEnvERP.MinValue = -2147483648
    Me.txt_IdEnvERP.Name = "txt_IdEnvERP"
    Me.txt_IdEnvERP.ReadOnly = True
    '
    'pan_Oracle_Driver
    '
    Me.pan_Oracle_Driver.Controls.Add(Me.rad_Oracle_Driver_odp)
    Me.pan_Oracle_Driver.Controls.Add(Me.rad_Oracle_Driver_omda)
    Me.pan_Oracle_Driver.Controls.Add(Me.lbl_Oracle_Driver)
    resources.ApplyResources(Me.pan_Oracle_Driver, "pan_Oracle_Driver")
    Me.pan_Oracle_Driver.Name = "pan_Oracle_Driver"
    '
    'rad_Oracle_Driver_odp
    '
    resources.ApplyResources(Me.rad_Oracle_Driver_odp, "rad_Oracle_Driver_odp")
    Me.rad_Oracle_Driver_odp.Name = "rad_Oracle_Driver_odp"
    Me.rad_Oracle_Driver_odp.TabStop = True
    Me.rad_Oracle_Driver_odp.UseVisualStyleBackColor = True
    '
    'rad_Oracle_Driver_omda
    '
    resources.ApplyResources(Me.rad_Oracle_Driver_omda, "rad_Oracle_Driver_omda")
    Me.rad_Oracle_Driver_omda.Name = "rad_Oracle_Driver_omda"
    Me.rad_Oracle_Driver_omda.TabStop = True
    Me.rad_Oracle_Driver_omda.UseVisualStyleBackColor = True
    '
    'lbl_Oracle_Driver
    '
    resources.ApplyResources(Me.lbl_Oracle_Driver, "lbl_Oracle_Driver")
    Me.lbl_Oracle_Driver.Name = "lbl_Oracle_Driver"
    '
    'pan_Connexion_database
    '
    Me.pan_Connexion_database.Controls.Add(Me.txt_Databasename)
    Me.pan_Connexion_database.Controls.Add(Me.txt_Login)
    Me.pan_Connexion_database.Controls.Add(Me.txt_Password)
    resources.ApplyResources(Me.pan_Connexion_database, "pan_Connexion_database")
    Me.pan_Connexion_database.Name = "pan_Connexion_database"
    '
    'txt_Databasename
    '
    Me.txt_Databasename.Autoscaling = True
    Me.txt_Databasename.BoxWidth = 160
    Me.txt_Databasename.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_Databasename, "txt_Databasename")
    Me.txt_Databasename.MaxLength = 32767
    Me.txt_Databasename.MinValue = -2147483648
    Me.txt_Databasename.Name = "txt_Databasename"
    '
    'txt_Login
    '
    Me.txt_Login.Autoscaling = True
    Me.txt_Login.BoxWidth = 160
    Me.txt_Login.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_Login, "txt_Login")
    Me.txt_Login.MaxLength = 32767
    Me.txt_Login.MinValue = -2147483648
    Me.txt_Login.Name = "txt_Login"
    '
    'txt_Password
    '
    Me.txt_Password.Autoscaling = True
    Me.txt_Password.BoxWidth = 160
    resources.ApplyResources(Me.txt_Password, "txt_Password")
    Me.txt_Password.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txt_Password.MaxLength = 32767
    Me.txt_Password.MinValue = -2147483648
    Me.txt_Password.Name = "txt_Password"
    Me.txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    '
    'btn_ImporterConfigPasserelle
    '
    resources.ApplyResources(Me.btn_ImporterConfigPasserelle, "btn_ImporterConfigPasserelle")
    Me.btn_ImporterConfigPasserelle.Name = "btn_ImporterConfigPasserelle"
    '
    'txt_Datasourcename
    '
    Me.txt_Datasourcename.Autoscaling = True
    Me.txt_Datasourcename.BoxWidth = 160
    Me.txt_Datasourcename.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_Datasourcename, "txt_Datasourcename")
    Me.txt_Datasourcename.MaxLength = 32767
    Me.txt_Datasourcename.MinValue = -2147483648
    Me.txt_Datasourcename.Name = "txt_Datasourcename"
    '
    'btn_TesterConnexion
    '
    resources.ApplyResources(Me.btn_TesterConnexion, "btn_TesterConnexion")
    Me.btn_TesterConnexion.Name = "btn_TesterConnexion"
    '
    'cbo_Moteur
    '
    resources.ApplyResources(Me.cbo_Moteur, "cbo_Moteur")
    Me.cbo_Moteur.DropDownHeight = 106
    Me.cbo_Moteur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbo_Moteur.DropDownWidth = 160
    Me.cbo_Moteur.ImageList = Nothing
    Me.cbo_Moteur.Item0ForeColor = System.Drawing.Color.Blue
    Me.cbo_Moteur.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbo_Moteur.LbtnButtonEnabled = False
    Me.cbo_Moteur.Name = "cbo_Moteur"
    Me.cbo_Moteur.RbtnButtonEnabled = False
    Me.cbo_Moteur.SelectedKey = Nothing
    '
    'txt_CodSocieteERP
    '
    Me.txt_CodSocieteERP.Autoscaling = True
    Me.txt_CodSocieteERP.BoxWidth = 60
    Me.txt_CodSocieteERP.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.txt_CodSocieteERP.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_CodSocieteERP, "txt_CodSocieteERP")
    Me.txt_CodSocieteERP.MinValue = -2147483648
    Me.txt_CodSocieteERP.Name = "txt_CodSocieteERP"
    '
    'grp_SourceFichier
    '
    Me.grp_SourceFichier.Controls.Add(Me.btn_SourceFichier_Verifier)
    Me.grp_SourceFichier.Controls.Add(Me.btn_SourceFichier_Journal)
    Me.grp_SourceFichier.Controls.Add(Me.lbl_DossierSource)
    Me.grp_SourceFichier.Controls.Add(Me.txt_DossierSource)
    Me.grp_SourceFichier.Controls.Add(Me.cbo_TypeFichier)
    resources.ApplyResources(Me.grp_SourceFichier, "grp_SourceFichier")
    Me.grp_SourceFichier.Name = "grp_SourceFichier"
    Me.grp_SourceFichier.TabStop = False
    '
    'btn_SourceFichier_Verifier
    '
    resources.ApplyResources(Me.btn_SourceFichier_Verifier, "btn_SourceFichier_Verifier")
    Me.btn_SourceFichier_Verifier.Name = "btn_SourceFichier_Verifier"
    '
    'btn_SourceFichier_Journal
    '
    resources.ApplyResources(Me.btn_SourceFichier_Journal, "btn_SourceFichier_Journal")
    Me.btn_SourceFichier_Journal.Name = "btn_SourceFichier_Journal"
    '
    'lbl_DossierSource
    '
    resources.ApplyResources(Me.lbl_DossierSource, "lbl_DossierSource")
    Me.lbl_DossierSource.Name = "lbl_DossierSource"
    '
    'txt_DossierSource
    '
    Me.txt_DossierSource.Autoscaling = True
    Me.txt_DossierSource.BoxLeft = 24
    Me.txt_DossierSource.BoxWidth = 782
    Me.txt_DossierSource.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txt_DossierSource.LabelUnderLine = False
    Me.txt_DossierSource.LbtnImage = (CType(resources.GetObject("txt_DossierSource.LbtnImage"), System.Drawing.Image))
    Me.txt_DossierSource.LbtnVisible = True
    resources.ApplyResources(Me.txt_DossierSource, "txt_DossierSource")
    Me.txt_DossierSource.MinValue = -2147483648
    Me.txt_DossierSource.Name = "txt_DossierSource"
    Me.txt_DossierSource.RbtnImage = (CType(resources.GetObject("txt_DossierSource.RbtnImage"), System.Drawing.Image))
    Me.txt_DossierSource.RbtnVisible = True
    '
    'cbo_TypeFichier
    '
    Me.cbo_TypeFichier.BoxLeft = 133
    resources.ApplyResources(Me.cbo_TypeFichier, "cbo_TypeFichier")
    Me.cbo_TypeFichier.DropDownHeight = 106
    Me.cbo_TypeFichier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbo_TypeFichier.DropDownWidth = 160
    Me.cbo_TypeFichier.ImageList = Nothing
    Me.cbo_TypeFichier.Item0ForeColor = System.Drawing.Color.Blue
    Me.cbo_TypeFichier.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbo_TypeFichier.LbtnButtonEnabled = False
    Me.cbo_TypeFichier.Name = "cbo_TypeFichier"
    Me.cbo_TypeFichier.RbtnButtonEnabled = False
    Me.cbo_TypeFichier.SelectedKey = Nothing
    '
    'grp_SourceDonnees
    '
    Me.grp_SourceDonnees.Controls.Add(Me.cbo_SourceDonnees)
    Me.grp_SourceDonnees.Controls.Add(Me.txt_SourceDonnees_Passerelle)
    resources.ApplyResources(Me.grp_SourceDonnees, "grp_SourceDonnees")
    Me.grp_SourceDonnees.Name = "grp_SourceDonnees"
    Me.grp_SourceDonnees.TabStop = False
    '
    'cbo_SourceDonnees
    '
    resources.ApplyResources(Me.cbo_SourceDonnees, "cbo_SourceDonnees")
    Me.cbo_SourceDonnees.DropDownHeight = 106
    Me.cbo_SourceDonnees.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbo_SourceDonnees.DropDownWidth = 160
    Me.cbo_SourceDonnees.ImageList = Nothing
    Me.cbo_SourceDonnees.Item0ForeColor = System.Drawing.Color.Blue
    Me.cbo_SourceDonnees.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbo_SourceDonnees.LbtnButtonEnabled = False
    Me.cbo_SourceDonnees.Name = "cbo_SourceDonnees"
    Me.cbo_SourceDonnees.RbtnButtonEnabled = False
    Me.cbo_SourceDonnees.SelectedKey = Nothing
    '
    'txt_SourceDonnees_Passerelle
    '
    Me.txt_SourceDonnees_Passerelle.Autoscaling = True
    Me.txt_SourceDonnees_Passerelle.BoxWidth = 160
    resources.ApplyResources(Me.txt_SourceDonnees_Passerelle, "txt_SourceDonnees_Passerelle")
    Me.txt_SourceDonnees_Passerelle.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txt_SourceDonnees_Passerelle.MaxLength = 32767
    Me.txt_SourceDonnees_Passerelle.MinValue = -2147483648
    Me.txt_SourceDonnees_Passerelle.Name = "txt_SourceDonnees_Passerelle"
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
    Me.txt_Devise.BoxWidth = 50
    Me.txt_Devise.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    resources.ApplyResources(Me.txt_Devise, "txt_Devise")
    Me.txt_Devise.MaxLength = 32767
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
    'ong_CubeConfig
    '
    Me.ong_CubeConfig.Controls.Add(Me.grp_Synchro_Cubes)
    resources.ApplyResources(Me.ong_CubeConfig, "ong_CubeConfig")
    Me.ong_CubeConfig.Name = "ong_CubeConfig"
    Me.ong_CubeConfig.UseVisualStyleBackColor = True
    '
    'grp_Synchro_Cubes
    '
    Me.grp_Synchro_Cubes.Controls.Add(Me.flp_Synchro_Cubes)
    resources.ApplyResources(Me.grp_Synchro_Cubes, "grp_Synchro_Cubes")
    Me.grp_Synchro_Cubes.Name = "grp_Synchro_Cubes"
    Me.grp_Synchro_Cubes.TabStop = False
    '
    'flp_Synchro_Cubes
    '
    resources.ApplyResources(Me.flp_Synchro_Cubes, "flp_Synchro_Cubes")
    Me.flp_Synchro_Cubes.Name = "flp_Synchro_Cubes"
    '
    'ong_ImportExport
    '
    Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigMesures)
    Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigCube)
    Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_ConfigComp)
    Me.ong_ImportExport.Controls.Add(Me.grp_ImportExport_Donnees)
    resources.ApplyResources(Me.ong_ImportExport, "ong_ImportExport")
    Me.ong_ImportExport.Name = "ong_ImportExport"
    Me.ong_ImportExport.UseVisualStyleBackColor = True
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
    'grp_ImportExport_Donnees
    '
    Me.grp_ImportExport_Donnees.Controls.Add(Me.btn_ExporterCubeXML)
    Me.grp_ImportExport_Donnees.Controls.Add(Me.btn_ImporterCubeXML)
    resources.ApplyResources(Me.grp_ImportExport_Donnees, "grp_ImportExport_Donnees")
    Me.grp_ImportExport_Donnees.Name = "grp_ImportExport_Donnees"
    Me.grp_ImportExport_Donnees.TabStop = False
    '
    'btn_ExporterCubeXML
    '
    resources.ApplyResources(Me.btn_ExporterCubeXML, "btn_ExporterCubeXML")
    Me.btn_ExporterCubeXML.Name = "btn_ExporterCubeXML"
    '
    'btn_ImporterCubeXML
    '
    resources.ApplyResources(Me.btn_ImporterCubeXML, "btn_ImporterCubeXML")
    Me.btn_ImporterCubeXML.Name = "btn_ImporterCubeXML"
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
    'frmCubeMaj
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.btn_Fermer)
    Me.Controls.Add(Me.ongr_Principal)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmCubeMaj"
    Me.ShowInTaskbar = False
    Me.ongr_Principal.ResumeLayout(False)
    Me.ong_MAJCube.ResumeLayout(False)
    Me.pan_Progression.ResumeLayout(False)
    Me.pan_Progression.PerformLayout()
    Me.grp_action_en_cours.ResumeLayout(False)
    Me.pan_Info.ResumeLayout(False)
    Me.pan_Info.PerformLayout()
    CType(Me.pic_Aide_DateFraicheur, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ong_ConfigCube.ResumeLayout(False)
    Me.ongr_SourcesEtCubes.ResumeLayout(False)
    Me.ong_SourceDonnees.ResumeLayout(False)
    Me.grp_SourceBase.ResumeLayout(False)
    Me.grp_SourceBase.PerformLayout()
    Me.pan_Oracle_Driver.ResumeLayout(False)
    Me.pan_Oracle_Driver.PerformLayout()
    Me.pan_Connexion_database.ResumeLayout(False)
    Me.grp_SourceFichier.ResumeLayout(False)
    Me.grp_SourceFichier.PerformLayout()
    Me.grp_SourceDonnees.ResumeLayout(False)
    Me.ong_CubeParametre.ResumeLayout(False)
    Me.box_Parametres.ResumeLayout(False)
    Me.pan_Devise.ResumeLayout(False)
    Me.ong_CubeConfig.ResumeLayout(False)
    Me.grp_Synchro_Cubes.ResumeLayout(False)
    Me.ong_ImportExport.ResumeLayout(False)
    Me.grp_ImportExport_ConfigMesures.ResumeLayout(False)
    Me.grp_ImportExport_ConfigCube.ResumeLayout(False)
    Me.grp_ImportExport_ConfigComp.ResumeLayout(False)
    Me.grp_ImportExport_Donnees.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
End Class
