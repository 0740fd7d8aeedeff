Partial Class frmMainAdmin
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents btn_CreerBase As System.Windows.Forms.Button
    Friend WithEvents lst_BasesLocales As System.Windows.Forms.ListBox
    Friend WithEvents btn_DeclarerBase As System.Windows.Forms.Button

    Friend WithEvents Pan_InfoBase As System.Windows.Forms.Panel
    Friend WithEvents grp_InfoServeur As System.Windows.Forms.GroupBox


    Friend WithEvents txt_IdBase As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_SrvBase As CalreVo.Controls.VSTextBox
    Friend WithEvents grp_InfoBase As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Owner As CalreVo.Controls.VSTextBox
    Friend WithEvents Lbl_ListBases As System.Windows.Forms.Label
    Friend WithEvents lbl_DeclarerBase As System.Windows.Forms.Label

    Friend WithEvents txt_SrvBaseDescription As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_TesterConnexionServeur As System.Windows.Forms.Button
    Friend WithEvents txt_VersionBase As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_MajBaseClient As System.Windows.Forms.Button
    Friend WithEvents lbl_MajBaseClient As System.Windows.Forms.Label
    Friend WithEvents btn_AdminServeur As System.Windows.Forms.Button
    Friend WithEvents txt_NomBase As CalreVo.Controls.VSTextBox
    Friend WithEvents ong_AdminBaseClient As System.Windows.Forms.TabPage
    Friend WithEvents ong_AdminBaseServeur As System.Windows.Forms.TabPage
    Friend WithEvents lbl_BaseInstalleeAvecSucces As System.Windows.Forms.Label
    Friend WithEvents txt_SrvHost As CalreVo.Controls.VSTextBox

    Friend WithEvents btn_Serveur_CreerBase As System.Windows.Forms.Button
    Friend WithEvents Lbl_Serveur_ListBases As System.Windows.Forms.Label
    Friend WithEvents lst_Serveur_BasesLocales As System.Windows.Forms.ListBox
    Friend WithEvents btn_Serveur_MajBase As System.Windows.Forms.Button
    Friend WithEvents grp_Serveur_InfoServeur As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Serveur_NomBase As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Serveur_VersionBase As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Serveur_Host As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_Serveur_AdminServeur As System.Windows.Forms.Button
    Friend WithEvents lbl_Serveur_BaseInstalleeAvecSucces As System.Windows.Forms.Label
    Friend WithEvents lbl_Serveur_MajBase As System.Windows.Forms.Label
    Friend WithEvents Lbl_Serveur_InitialiserBase As System.Windows.Forms.Label
    Friend WithEvents btn_Serveur_InitialiserBase As System.Windows.Forms.Button
    Friend WithEvents txt_Serveur_BaseDescription As CalreVo.Controls.VSTextBox
    Friend WithEvents ongr_Admin As System.Windows.Forms.TabControl
    Friend WithEvents Pan_Serveur_InfoBase As System.Windows.Forms.Panel
    Friend WithEvents btn_Serveur_EnregistrerInfoBase As System.Windows.Forms.Button
    Friend WithEvents lbl_Serveur_EnregistrerInfoBase As System.Windows.Forms.Label
    Friend WithEvents btn_AdminClient As System.Windows.Forms.Button
    Friend WithEvents cbo_Serveur_Modeles As System.Windows.Forms.ComboBox
    Friend WithEvents txt_SrvOrganisation As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Serveur_Organisation As CalreVo.Controls.VSTextBox
    Friend WithEvents pic_Logo_Provisoire As System.Windows.Forms.PictureBox
    Friend WithEvents chk_Serveur_OptionCRM As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Client_OptionCRM As System.Windows.Forms.CheckBox
    Friend WithEvents btn_APropos As System.Windows.Forms.Button
    Friend WithEvents txt_VersionBaseCube As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_AnnulerCreationBase As Button
    Friend WithEvents btn_Serveur_AnnulerCreationBase As Button
    Friend WithEvents btn_CreerBaseDemo As Button
    Friend WithEvents chk_OwnerOnly As CheckBox
#End Region

End Class
