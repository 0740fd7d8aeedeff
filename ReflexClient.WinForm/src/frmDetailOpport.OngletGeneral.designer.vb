Partial Class frmDetailOpport
    Inherits System.Windows.Forms.Form

    Friend WithEvents dat_date_cloture As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dat_date_creation As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents txt_Memo_origine As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_origine As CalreVo.Controls.VSComboBox
    Friend WithEvents ong_General As System.Windows.Forms.TabPage
    Friend WithEvents txt_User_resp As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Fam_Opport As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Lib_Projet As CalreVo.Controls.VSTextBox
    Friend WithEvents pan_Produit As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeOpportProd As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Produit As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Produit_Descendre As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Produit_Monter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Produit_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Produit_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Produit_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Produit_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pan_EtapeVente As System.Windows.Forms.Panel
    Friend WithEvents gri_ListeOpportEtape As CalreVo.Controls.VSDataGrid
    Friend WithEvents txt_Etape_courante As CalreVo.Controls.VSTextBox
    Friend WithEvents ts_EtapeVente As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_EtapeVente_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_EtapeVente_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_EtapeVente_Courante As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_EtapeVente_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txt_Etat_Opport As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_scenario_vente As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Lib_Contact As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Priorite As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Lib_Groupe As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib_Etablis As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib_Societe As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Objet As CalreVo.Controls.VSTextBox
    Friend WithEvents ongr_Opport As System.Windows.Forms.TabControl
    Friend WithEvents ong_ListeTaches As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeRdv As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Rdv As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Rdv_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Rdv_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Rdv_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Rdv_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pan_Rdv As System.Windows.Forms.Panel
    Friend WithEvents cbo_RdvFamRdv As CalreVo.Controls.VSComboBox
End Class
