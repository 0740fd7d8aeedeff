Partial Class frmDetailGroupe
    Inherits System.Windows.Forms.Form

    Friend WithEvents gri_ListeSociete As CalreVo.Controls.VSDataGrid
    Friend WithEvents gri_ListeContact As CalreVo.Controls.VSDataGrid
    Friend WithEvents mnu_AllerContacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerSocietes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_RetirerFavorisSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AjouterFavorisSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AjouterFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_RetirerFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeSocietes As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_ListeSocietes_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_AjouterFavorisSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_RetirerFavorisSociete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Contacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Societes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerOpportunites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerPartenaires As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerConcurrents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierOpportunite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerOpportunite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ong_ListePartenaires As System.Windows.Forms.TabPage
    Friend WithEvents ong_ListeConcurrents As System.Windows.Forms.TabPage
    Friend WithEvents ong_ListeOpportunites As System.Windows.Forms.TabPage
    Friend WithEvents mnut_Opportunites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Partenaires As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Concurrents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents pop_ts_NouveauSociete As ToolStripMenuItem
    Friend WithEvents mnu_NouveauSociete As ToolStripMenuItem
    Friend WithEvents mnu_InclureSociete As ToolStripMenuItem
    Friend WithEvents mnu_ExclureSociete As ToolStripMenuItem
    Friend WithEvents pop_ts_InclureSociete As ToolStripMenuItem
    Friend WithEvents pop_ts_ExclureSociete As ToolStripMenuItem
    Friend WithEvents pop_ts_sep_ListeSocietes_3 As ToolStripSeparator
    Friend WithEvents mnu_BarreOutlook As ToolStripMenuItem
End Class
