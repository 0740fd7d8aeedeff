Partial Class frmAdminServeur
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    Friend WithEvents Ongr_AdminServeur As System.Windows.Forms.TabControl
    Friend WithEvents gri_ListeBases As CalreVo.Controls.VSDataGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ong_Bases As System.Windows.Forms.TabPage
    Friend WithEvents ong_Sessions As System.Windows.Forms.TabPage
    Friend WithEvents ong_Histo As System.Windows.Forms.TabPage
    Friend WithEvents ong_Maintenance As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeSession As CalreVo.Controls.VSDataGrid
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeModifHisto As CalreVo.Controls.VSDataGrid
    Friend WithEvents dat_FiltreSessionFin As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dat_FiltreSessionDebut As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents cbo_FiltreModifHistoTable As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_FiltreModifHistoColonne As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_FiltreModifHistoSession As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreModifHistoCleTable As CalreVo.Controls.VSTextBox
    Friend WithEvents ListImage_boutons As System.Windows.Forms.ImageList
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents chk_FiltreBaseInactive As System.Windows.Forms.CheckBox
    Friend WithEvents txt_FiltreBaseMachine As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_InitRechercherMachine As System.Windows.Forms.Button
    Friend WithEvents btn_RechercherMachine As System.Windows.Forms.Button
    Friend WithEvents txt_FiltreSessionId As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreSessionBase As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_FiltreSessionErreur As System.Windows.Forms.CheckBox
    Friend WithEvents btn_InitRechercherSession As System.Windows.Forms.Button
    Friend WithEvents btn_RechercherSession As System.Windows.Forms.Button
    Friend WithEvents bar_Statut As System.Windows.Forms.StatusBar
    Friend WithEvents bar_Session As System.Windows.Forms.ToolBar
    Friend WithEvents btn_bar_Session_zoomer As System.Windows.Forms.ToolBarButton
    Friend WithEvents txt_FiltreModifHistoBase As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_RechercherModifHisto As System.Windows.Forms.Button
    Friend WithEvents btn_InitRechercherModifHisto As System.Windows.Forms.Button
    Friend WithEvents btn_RechercherModifHistoCle As System.Windows.Forms.Button
    Friend WithEvents btn_InitRechercherModifHistoCle As System.Windows.Forms.Button
    Friend WithEvents ong_General As System.Windows.Forms.TabPage
    Friend WithEvents txt_SrvBaseDescription As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_SrvHost As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_SrvBase As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_ModifierSrvBaseDescription As System.Windows.Forms.Button
    Friend WithEvents btn_BasculerMaintenance As System.Windows.Forms.Button
    Friend WithEvents lbl_Maintenance As System.Windows.Forms.Label
    Friend WithEvents lbl_ComMaintenance As System.Windows.Forms.Label
    Friend WithEvents lbl_ModeEmploi As System.Windows.Forms.Label
    Friend WithEvents lbl_Warning As System.Windows.Forms.Label

#End Region
End Class
