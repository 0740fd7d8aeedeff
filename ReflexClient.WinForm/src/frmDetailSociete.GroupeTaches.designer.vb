Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    Friend WithEvents ts_Outils_Sep_Agenda As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_VisuMemo As CalreVo.Controls.VSRichTextBox
    Friend WithEvents pan_ListeContacts_1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_ListeContacts_Groupes As System.Windows.Forms.Label
    Friend WithEvents rad_ListeContacts_Groupe As System.Windows.Forms.RadioButton
    Friend WithEvents rad_ListeContacts_Societe As System.Windows.Forms.RadioButton
    Friend WithEvents ts_btn_Groupe As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnu_AllerGroupe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Groupe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierSocieteGroupe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ong_Groupe As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeSocietesGroupe As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_SocietesGroupe As ToolStrip
    Friend WithEvents btn_ts_Groupe_Modifier_Societe As ToolStripButton
    Friend WithEvents lbl_ts_Groupe_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents popr_ts_SocietesGroupe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_ModifierSocieteGroupe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ts_Groupe_Zoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_ts_Groupe_Nom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lbl_lst_Cubes_Invisible As System.Windows.Forms.Label
    Friend WithEvents lbl_lst_ListesCubes_Invisible As System.Windows.Forms.Label
    Friend WithEvents ts_btn_ListeTache As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnut_Taches As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ong_ListeTaches As System.Windows.Forms.TabPage
    Friend WithEvents gri_ListeTache As CalreVo.Controls.VSDataGrid
    Friend WithEvents ts_Tache As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Tache_Supprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Tache_Modifier As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Tache_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_ts_Tache_Titre As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pan_Tache As System.Windows.Forms.Panel
    Friend WithEvents chk_FiltreTache_Termine As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreTache_Attente As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreTache_EnCours As System.Windows.Forms.CheckBox
    Friend WithEvents chk_FiltreTache_NonCommence As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_RdvFamRdv As CalreVo.Controls.VSComboBox
    Friend WithEvents popr_ts_ListeTache As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_ts_NouveauTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_ts_ModifierTache As System.Windows.Forms.ToolStripMenuItem

End Class
