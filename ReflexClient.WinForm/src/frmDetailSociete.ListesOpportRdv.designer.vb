Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnu_BarreStatut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gri_ListeOpport As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_ListeOpport_1 As System.Windows.Forms.Panel
    Friend WithEvents chk_FiltreOpport_Societe As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreOpport_Cloture As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreOpport_Conc As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreOpport_Part As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents popr_ts_ListeOpport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauOpport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierOpport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerOpport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ong_ListePartenaires As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListePart As CalreVo.Controls.VSDataGrid
    Friend WithEvents ong_ListeConcurrents As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeConc As CalreVo.Controls.VSDataGrid
    Friend WithEvents popr_ts_ListeConcurrent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListePartenaire As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dat_date_creation As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents gri_ListeRdv As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_Rdv As System.Windows.Forms.Panel
    Friend WithEvents cbo_RdvOrganisateur As CalreVo.Controls.VSComboBox
    Friend WithEvents popr_ts_ListeRdv As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_FiltreRdv_Mes As System.Windows.Forms.CheckBox
    Friend WithEvents bar_Statut_PanelMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnu_Reactiver As ToolStripMenuItem
    Friend WithEvents gri_ListeMemo As CalreVo.Controls.VSDataGrid
    Friend WithEvents cbo_CategorieMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents popr_ts_ListeMemo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_nouveauMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauMemo As System.Windows.Forms.ToolStripMenuItem
End Class
