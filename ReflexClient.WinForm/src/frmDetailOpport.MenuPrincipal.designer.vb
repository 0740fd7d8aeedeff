Partial Class frmDetailOpport
    Inherits System.Windows.Forms.Form

    Friend WithEvents bar_Statut As System.Windows.Forms.StatusBar
    Friend WithEvents ima_Outlook As System.Windows.Forms.ImageList
    Friend WithEvents bar_Statut_PanelUser As System.Windows.Forms.StatusBarPanel
    Friend WithEvents bar_Statut_PanelListe As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnur_Principal As System.Windows.Forms.MenuStrip
    Friend WithEvents mnut_Fichier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Apercu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Imprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Quitter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Edition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Couper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Copier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Coller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SelectionnerTout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Affichage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BarreOutils As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerGeneral As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Enregistrer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Enregistrer_Fermer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Enregistrer_Nouveau As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Configurer_Impression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Precedent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Element_Precedent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Element_Premier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Suivant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Element_Suivant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Element_Dernier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popr_ts_ListeContact As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_ListeContact_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_AjouterFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_RetirerFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerContacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AjouterFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_RetirerFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Contacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerPartenaires As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerConcurrents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerPartenaire As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Partenaires As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauPartenaire As System.Windows.Forms.ToolStripMenuItem

End Class
