Partial Class frmDetailEtablis
    Inherits System.Windows.Forms.Form

    Friend WithEvents gri_ListeOpport As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_ListeOpport_1 As System.Windows.Forms.Panel
    Friend WithEvents chk_FiltreOpport_Cloture As System.Windows.Forms.CheckBox
    Friend WithEvents popr_ts_ListeOpport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauOpport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierOpport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerOpport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerOpportunites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gri_ListeAction As CalreVo.Controls.VSDataGrid
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btn_InitRechercherAction As System.Windows.Forms.Button
    Friend WithEvents btn_RechercherAction As System.Windows.Forms.Button
    Friend WithEvents txt_RechercherAction As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_DateAction As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents cbo_VoirAction As CalreVo.Controls.VSComboBox
    Friend WithEvents dat_DateEcheanceAction As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents popr_ts_ListeAction As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_FiltreAction_Retard As System.Windows.Forms.CheckBox
    Friend WithEvents bar_Statut_PanelMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pop_ts_sep_action_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_PrioriteAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_PrioriteAction_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_PrioriteAction_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_PrioriteAction_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ActionAfaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_EtatAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_EtatAction_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_EtatAction_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_EtatAction_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_EtatAction_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Reactiver As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeMemo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_nouveauMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Memo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pan_ListeMemo_Haut As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeMemo As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_ListeMemo_Entete As System.Windows.Forms.Panel

End Class
