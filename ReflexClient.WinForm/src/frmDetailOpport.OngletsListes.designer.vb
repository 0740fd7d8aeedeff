Partial Class frmDetailOpport
    Inherits System.Windows.Forms.Form

    Friend WithEvents gri_ListeOpportConc As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Concurrent As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Concurrent_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Concurrent_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Concurrent_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Concurrent_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ong_ListePartenaires As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeOpportPart As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Partenaire As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Partenaire_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Partenaire_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Partenaire_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Partenaire_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ong_ListeContacts As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeContact As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Contacts As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Contact_Favoris_Retirer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Contact_Favoris_Ajouter As System.Windows.Forms.ToolStripButton
    Friend WithEvents sep_ts_Contact_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Contact_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Contact_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Contact_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Contact_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ong_Notes As System.Windows.Forms.TabPage
    Friend WithEvents pan_ListeMemo_Bas As System.Windows.Forms.Panel
    Friend WithEvents txt_VisuMemo As CalreVo.Controls.VSRichTextBox
    Friend WithEvents lvw_PJ As System.Windows.Forms.ListView
    Friend WithEvents Split_Memo As System.Windows.Forms.Splitter
    Friend WithEvents pan_ListeMemo_Haut As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeMemo As CalreVo.Controls.VSDataGrid
    Friend WithEvents pan_ListeMemo_Entete As System.Windows.Forms.Panel
    Friend WithEvents cbo_UserCreationMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_CategorieMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Memo_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Memo_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Memo_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents ong_Detail As System.Windows.Forms.TabPage
    Friend WithEvents txt_User_modif As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_date_modif As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents txt_User_creation As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Motif_cloture As CalreVo.Controls.VSTextBox
End Class
