Partial Class frmDetailEtablis
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnu_Element_Suivant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Element_Dernier As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents cbo_Pays As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Adresse_3 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Adresse_1 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Adresse_2 As CalreVo.Controls.VSTextBox

    Friend WithEvents txt_Ville As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Code_postal As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Sect_geo As CalreVo.Controls.VSComboBox
    Friend WithEvents lin_General_1 As CalreVo.Controls.VSLine
    Friend WithEvents lin_General_2 As CalreVo.Controls.VSLine
    Friend WithEvents txt_Departement As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Etat_Province As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Region As CalreVo.Controls.VSTextBox
    Friend WithEvents gri_ListeContact As CalreVo.Controls.VSDataGrid
    Friend WithEvents popr_ts_ListeContact As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_ListeContact_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_AjouterFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_RetirerFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_Effectif As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Type_Etablis As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Lib_Etablis As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_siren As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_societe_erp As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_Etablis_ERP As CalreVo.Controls.VSTextBox
    Friend WithEvents ongr_Etablis As System.Windows.Forms.TabControl
    Friend WithEvents txt_Cod_fin_siret As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Contact_Principal_Etablis As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib_Societe As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Contact_Principal_Societe As CalreVo.Controls.VSTextBox
    Friend WithEvents lis_Commune As System.Windows.Forms.ListBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnu_BarreOutlook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BarreStatut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ong_ListeOpportunites As System.Windows.Forms.TabPage
    Friend WithEvents mnut_Opportunites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauOpportunite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierOpportunite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerOpportunite As System.Windows.Forms.ToolStripMenuItem
End Class
