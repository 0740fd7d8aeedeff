<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCubeMaj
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

    Friend WithEvents btn_TesterConnexion As System.Windows.Forms.Button
    Friend WithEvents ongr_Principal As System.Windows.Forms.TabControl
    Friend WithEvents ong_ConfigCube As System.Windows.Forms.TabPage
    Friend WithEvents ong_MAJCube As System.Windows.Forms.TabPage
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents btn_MAJ As System.Windows.Forms.Button
    Friend WithEvents lbl_Progression As System.Windows.Forms.Label
    Friend WithEvents bar_progress As System.Windows.Forms.ProgressBar
    Friend WithEvents txt_NbBlocsTotal As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_NumBlocCourant As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_CodeBloc As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_NbEnrBlocDistant As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_NbEnrBlocLocal As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_DeleteCube As System.Windows.Forms.Button
    Friend WithEvents lbl_ActionEnCours As System.Windows.Forms.Label
    Friend WithEvents grp_action_en_cours As System.Windows.Forms.GroupBox
    Friend WithEvents btn_SaveConfig As System.Windows.Forms.Button
    Friend WithEvents btn_ExporterCubeXML As System.Windows.Forms.Button
    Friend WithEvents ongr_SourcesEtCubes As System.Windows.Forms.TabControl
    Friend WithEvents ong_SourceDonnees As System.Windows.Forms.TabPage
    Friend WithEvents grp_SourceBase As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Datasourcename As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Databasename As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Login As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Password As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Moteur As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_CodSocieteERP As CalreVo.Controls.VSTextBox
    Friend WithEvents pan_Progression As System.Windows.Forms.Panel
    Friend WithEvents ong_CubeParametre As System.Windows.Forms.TabPage
    Friend WithEvents box_Parametres As System.Windows.Forms.GroupBox
    Friend WithEvents btn_MajAutoParametres As System.Windows.Forms.Button
    Friend WithEvents btn_ImporterCubeXML As System.Windows.Forms.Button
    Friend WithEvents lbl_AttenteImport As System.Windows.Forms.Label
    Friend WithEvents btn_ImporterConfigXML As System.Windows.Forms.Button
    Friend WithEvents btn_ExporterConfigXML As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cbo_SourceDonnees As CalreVo.Controls.VSComboBox
    Friend WithEvents pan_Devise As System.Windows.Forms.Panel
    Friend WithEvents txt_Devise As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_TempsEcoule As CalreVo.Controls.VSTextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txt_SourceDonnees_Passerelle As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_ImporterConfigPasserelle As System.Windows.Forms.Button
    Friend WithEvents ong_ImportExport As System.Windows.Forms.TabPage
    Friend WithEvents grp_ImportExport_Donnees As System.Windows.Forms.GroupBox
    Friend WithEvents grp_ImportExport_ConfigComp As System.Windows.Forms.GroupBox
    Friend WithEvents grp_ImportExport_ConfigCube As System.Windows.Forms.GroupBox
    Friend WithEvents cbo_ImportExport_TypeCube As CalreVo.Controls.VSComboBox
    Friend WithEvents btn_ImporterConfigCube As System.Windows.Forms.Button
    Friend WithEvents btn_ExporterConfigCube As System.Windows.Forms.Button
    Friend WithEvents grp_ImportExport_ConfigMesures As System.Windows.Forms.GroupBox
    Friend WithEvents btn_ImporterConfigMesures As System.Windows.Forms.Button
    Friend WithEvents btn_ExporterConfigMesures As System.Windows.Forms.Button
    Friend WithEvents chk_Forcer_Memorisation_n_r As System.Windows.Forms.CheckBox
    Friend WithEvents pan_Parametres As System.Windows.Forms.Panel
    Friend WithEvents pan_Oracle_Driver As System.Windows.Forms.Panel
    Friend WithEvents rad_Oracle_Driver_odp As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Oracle_Driver_omda As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Oracle_Driver As System.Windows.Forms.Label
    Friend WithEvents pan_Info As System.Windows.Forms.Panel
    Friend WithEvents lbl_DateSynchro As System.Windows.Forms.Label
    Friend WithEvents lbl_DateFraicheur As System.Windows.Forms.Label
    Friend WithEvents flp_Histo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pic_Aide_DateFraicheur As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_DateJour As System.Windows.Forms.Label
    Friend WithEvents lbl_Infos_Msg2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Infos_Msg1 As System.Windows.Forms.Label
    Friend WithEvents grp_SourceDonnees As System.Windows.Forms.GroupBox
    Friend WithEvents pan_Connexion_database As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents grp_SourceFichier As System.Windows.Forms.GroupBox
    Friend WithEvents cbo_TypeFichier As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_DossierSource As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_DossierSource As System.Windows.Forms.Label
    Friend WithEvents btn_SourceFichier_Journal As System.Windows.Forms.Button
    Friend WithEvents btn_SourceFichier_Verifier As System.Windows.Forms.Button
    Friend WithEvents ong_CubeConfig As System.Windows.Forms.TabPage
    Friend WithEvents grp_Synchro_Cubes As System.Windows.Forms.GroupBox
    Friend WithEvents flp_Synchro_Cubes As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txt_IdEnvERP As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib_Env_Consolide As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Env_Consolide As System.Windows.Forms.Label
    Friend WithEvents lbl_Message_Progression As System.Windows.Forms.Label
End Class
