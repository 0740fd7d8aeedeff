Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbo_secteur_geo As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Dern_Etat As CalreVo.Controls.VSComboBox
    Friend WithEvents lin_General_1 As CalreVo.Controls.VSLine
    Friend WithEvents lin_General_2 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine1 As CalreVo.Controls.VSLine
    Friend WithEvents cbo_Sect_activite_2 As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Sect_activite_3 As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Departement As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Etat_Province As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Region As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Contact_Principal As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Lib_Naf As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_Naf As CalreVo.Controls.VSTextBox
    Friend WithEvents gri_ListeContact As CalreVo.Controls.VSDataGrid
    Friend WithEvents popr_ts_ListeContact As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_sep_ListeContact_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_ts_AjouterFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_RetirerFavorisContact As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gri_ListeEtablis As CalreVo.Controls.VSDataGrid
    Friend WithEvents ong_ListeEtablissements As System.Windows.Forms.TabPage
    Friend WithEvents popr_ts_ListeEtablis As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauEtablis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierEtablis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerEtablis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_Groupe As CalreVo.Controls.VSTextBox
    Friend WithEvents lis_Commune As System.Windows.Forms.ListBox
    Friend WithEvents pan_Filiales As System.Windows.Forms.Panel
    Friend WithEvents mnu_RecentrerFiliale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dia_Filiale As CalreVo.Controls.VSDiagram1
    Friend WithEvents popr_ts_DiagramFiliale As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauFiliale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierFiliale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_SupprimerFiliale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_RecentrerFiliale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents lnk_societe_com As System.Windows.Forms.LinkLabel
    Friend WithEvents mnu_BarreOutlook As System.Windows.Forms.ToolStripMenuItem
End Class
