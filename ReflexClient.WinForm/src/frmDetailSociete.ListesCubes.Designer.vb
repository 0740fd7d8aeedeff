Imports ReflexClient.CONTROLS.CONTROLS_WF
Imports CalreVo.Controls
Imports CalreVo.Toolbar
Imports CalreVo.Toolbar10.Code

Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    Friend WithEvents btn_ts_Filiale_Nouveau As System.Windows.Forms.ToolStripButton

    Friend WithEvents lbl_ts_Filiale_Titre As System.Windows.Forms.ToolStripLabel

    Friend WithEvents btn_ts_Filiale_Recentrer As System.Windows.Forms.ToolStripButton

    Friend WithEvents sep_ts_Filiale_1 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents lbl_ts_Annule As System.Windows.Forms.ToolStripLabel

    Friend WithEvents ts_sep1_Donnees As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents ong_Cubes As System.Windows.Forms.TabPage

    Friend WithEvents SplitContainer_Devis As System.Windows.Forms.SplitContainer

    Friend WithEvents lst_Cubes As System.Windows.Forms.ListBox

    Friend WithEvents ts_ListesCube As System.Windows.Forms.ToolStrip

    Friend WithEvents ts_ListesCube_Titre As System.Windows.Forms.ToolStripLabel

    Friend WithEvents btn_ts_ListesCube_Supprimer As System.Windows.Forms.ToolStripButton

    Friend WithEvents btn_ts_ListesCube_Modifier As System.Windows.Forms.ToolStripButton

    Friend WithEvents btn_ts_ListesCube_Nouveau As System.Windows.Forms.ToolStripButton

    Friend WithEvents ts_ListesCube_Sep1 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents btn_ts_ListesCube_Voir As System.Windows.Forms.ToolStripButton

    Friend WithEvents mnut_Cube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_VoirCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_NouveauCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_ModifierCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_SupprimerCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_Cube_Sep1 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents mnu_VoirListeCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_NouveauListeCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_ModifierListeCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnu_SupprimerListeCube As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents lnk_google_maps_adresse As System.Windows.Forms.LinkLabel

    Friend WithEvents lst_ListesCube As ListBox

    Friend WithEvents lnk_google_maps_entreprise As LinkLabel

    Friend WithEvents cbo_ts_Filiale_Filtre As ToolStripComboBox

    Friend WithEvents sep_ts_Filiale_2 As ToolStripSeparator

    Friend WithEvents lbl_ts_Filiale_Filtre As ToolStripLabel
    Friend WithEvents ts_Cubes As ToolStrip
    Friend WithEvents ts_Cubes_Titre As ToolStripLabel
    Friend WithEvents btn_ts_Cubes_Supprimer As ToolStripButton
    Friend WithEvents btn_ts_Cubes_Modifier As ToolStripButton
    Friend WithEvents btn_ts_Cubes_Nouveau As ToolStripButton
    Friend WithEvents ts_Cubes_Sep1 As ToolStripSeparator
    Friend WithEvents btn_ts_Cubes_Voir As ToolStripButton
    Friend WithEvents mnu_sep_Contacts_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_type_relation As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_societe_erp As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Effectif As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Validite As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Montant_Encours As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Plafond_Autorise As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Echeance As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Mode_Reglement As CalreVo.Controls.VSComboBox
    Friend WithEvents lvw_PJ As ListView
    Friend WithEvents cbo_UserCreationMemo As CalreVo.Controls.VSComboBox
    Friend WithEvents btn_ts_Outils_GeoLoc As ToolStripSplitButton
    Friend WithEvents btn_ts_Outils_GeoLoc_Soc As ToolStripMenuItem
    Friend WithEvents btn_ts_Outils_GeoLoc_SocEtab As ToolStripMenuItem
    Friend WithEvents txt_statut_geocod As CalreVo.Controls.VSTextBox
End Class
