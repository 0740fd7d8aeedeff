Partial Class frmDetailOpport

    Inherits System.Windows.Forms.Form

    Friend WithEvents mnu_NouveauMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerMemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_sep_Fichier_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Fichier_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Fichier_3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Edition_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Affichage_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Affichage_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Etape_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Contact_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Outils As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Outils_Enregistrer_Fermer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Enregistrer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Enregistrer_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Apercu As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Imprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Couper As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Copier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Coller As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_LivreBord_Precedent As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_LivreBord_Suivant As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Element_Premier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Precedent As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Suivant As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Dernier As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep_Action As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Pan_bar_Outlook As System.Windows.Forms.Panel
    Friend WithEvents ts_bar_Outlook As CalreVo.Controls.VSTabControl
    Friend WithEvents ts_cat_Donnees As System.Windows.Forms.TabPage
    Friend WithEvents ts_Donnees As System.Windows.Forms.ToolStrip
    Friend WithEvents ts_btn_General As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListeContact As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListePartenaires As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListeConcurrents As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Annule As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ts_btn_ListeRdv As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_btn_ListeTache As System.Windows.Forms.ToolStripButton
    Friend WithEvents miniToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ong_ListeRdv As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeAction As CalreVo.Controls.VSDataGrid
    Friend WithEvents ong_ListeConcurrents As System.Windows.Forms.TabPage
End Class
