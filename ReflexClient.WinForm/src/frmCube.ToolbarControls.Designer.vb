Partial Class frmCube
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_FiltreCommerciauxAcheteurs As CalreVo.Controls.VSTextBox
    Friend WithEvents iml_Scorecards As System.Windows.Forms.ImageList
    Friend WithEvents lbl_Message_Cube As System.Windows.Forms.Label
    Friend WithEvents mnu_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Sep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_SepConstruction As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Sep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pan_Selection2 As System.Windows.Forms.Panel
    Friend WithEvents ts_ChoixPanelTableau As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_ChoixPanel_Construction As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_ChoixPanel_Selection As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_ChoixPanel_FiltresTemporels As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnu_PanSelection2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_TableauConfigurer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts_ChoixPanelGraphique As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_ChoixPanelGraphique_Construction As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Actions As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_ts_Actions_Nouveau As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Actions_Ouvrir As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Actions_Enregistrer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Actions_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Actions_Apercu As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Actions_Imprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Actions_Sep_Configurer As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts_Actions_Sep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Actions_Calculer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Actions_Graphique As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ts_Actions_Configurer As System.Windows.Forms.ToolStripButton
    Friend WithEvents bar_Status As System.Windows.Forms.StatusStrip
    Friend WithEvents bar_Status_Msg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btn_ts_Actions_EffacerSelection As System.Windows.Forms.ToolStripButton
End Class
