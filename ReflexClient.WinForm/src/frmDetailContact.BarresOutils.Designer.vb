Imports ReflexClient.WinForm.Custom
Imports ReflexClient.WinForm.Custom.uc
Imports CalreVo.Controls


Partial Class frmDetailContact
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnu_sep_Edition_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Affichage_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_sep_Affichage_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Outils As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Outils_Apercu As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Imprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Couper As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Copier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Coller As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Enregistrer_Fermer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Enregistrer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Enregistrer_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Outils_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Premier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Precedent As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Suivant As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_Element_Dernier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_LivreBord_Precedent As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Outils_LivreBord_Suivant As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Outils_Sep_Action As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Outils_Sep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pan_ListeMemo_Entete As Panel
    Friend WithEvents cbo_CategorieMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btn_ts_Memo_Supprimer As ToolStripButton
    Friend WithEvents btn_ts_Memo_Modifier As ToolStripButton
    Friend WithEvents btn_ts_Memo_Nouveau As ToolStripButton
    Friend WithEvents ts_Opport As ToolStrip
    Friend WithEvents btn_ts_Opport_Supprimer As ToolStripButton
    Friend WithEvents btn_ts_Opport_Modifier As ToolStripButton
    Friend WithEvents btn_ts_Opport_Nouveau As ToolStripButton
    Friend WithEvents lbl_ts_Opport_Titre As ToolStripLabel
    Friend WithEvents Pan_bar_Outlook As Panel
    Friend WithEvents ts_bar_Outlook As CalreVo.Controls.VSTabControl
    Friend WithEvents ts_cat_Donnees As TabPage
    Friend WithEvents ts_Donnees As ToolStrip
    Friend WithEvents ts_btn_General As ToolStripButton
    Friend WithEvents ts_btn_ListeOpportunites As ToolStripButton
    Friend WithEvents lbl_ts_Annule As ToolStripLabel
    Friend WithEvents txt_Memo_Titre As CalreVo.Controls.VSTextBox
    Friend WithEvents lvw_PJ As System.Windows.Forms.ListView
    Friend WithEvents cbo_UserCreationMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_VisuMemo As CalreVo.Controls.VSRichTextBox
End Class
