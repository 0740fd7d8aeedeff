Partial Class frmDetailOpport
    Inherits System.Windows.Forms.Form

#Region " Code g閚closo Win Form Designer "

    Friend WithEvents mnut_Concurrents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnut_Etape As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_ProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeProduitService As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauProduitService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierEtape As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerEtape As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EtapeCourante As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeEtape As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierEtape As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerEtape As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_ListeEtape_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_EtapeCourante As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeConcurrent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents popr_ts_ListePartenaire As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_NouveauContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BarreOutlook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BarreStatut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bar_Statut_PanelMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnu_Supprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Reactiver As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeMemo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_nouveauMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Memo As System.Windows.Forms.ToolStripMenuItem

#End Region

End Class
