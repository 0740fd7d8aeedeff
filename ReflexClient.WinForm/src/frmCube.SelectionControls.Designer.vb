Partial Class frmCube
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Filtre1 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents chk_Cde_Autre As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Cde_commerciale As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Cde_production As System.Windows.Forms.CheckBox
    Friend WithEvents btn_FiltreAvance As System.Windows.Forms.Button
    Friend WithEvents chk_Devis_accepte As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Devis_renouvellement As System.Windows.Forms.CheckBox
    Friend WithEvents mnu_Renommer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvw_Disponible As System.Windows.Forms.TreeView
    Friend WithEvents lbl_MoisFin As System.Windows.Forms.Label
    Friend WithEvents lbl_MoisDeb As System.Windows.Forms.Label
    Friend WithEvents lbl_Graphic_Message As System.Windows.Forms.Label
    Friend WithEvents chk_Cde_dossier_histo As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Cde_dossier_clos As System.Windows.Forms.CheckBox
    Friend WithEvents grp_PrixRevient As System.Windows.Forms.GroupBox
    Friend WithEvents btn_ts_Actions_Mesures As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnu_TableauMesures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grp_Opport As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Opport_Perdu As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Opport_Ouvert As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Opport_Gagne As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Opport_Abandon As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_Opport_Etape As CalreVo.Controls.VSComboBox
    Friend WithEvents grp_Opport_Probabilite As System.Windows.Forms.GroupBox
    Friend WithEvents trk_Opport_Probabilite As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_Opport_100 As System.Windows.Forms.Label
    Friend WithEvents lbl_Opport_50 As System.Windows.Forms.Label
    Friend WithEvents lbl_Opport_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Opport_Probabilite As System.Windows.Forms.Label
    Friend WithEvents flp_Graph_Options As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents chk_Graph_Etiquettes As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Graph_Interpol As System.Windows.Forms.CheckBox
    Friend WithEvents grp_Graph_Axes As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Graph_Mesure As System.Windows.Forms.Label
    Friend WithEvents cbo_Graph_Mesure1 As CalreVo.Controls.VSComboBox
    Friend WithEvents btn_ts_Actions_Recharger As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnu_Recharger As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_Graph_EtiquettesDetail As System.Windows.Forms.CheckBox
    Friend WithEvents VsLine1 As CalreVo.Controls.VSLine
    Friend WithEvents lbl_AideAnneeRef As System.Windows.Forms.Label
End Class
