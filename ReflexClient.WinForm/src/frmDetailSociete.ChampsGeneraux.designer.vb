Partial Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region "Fenêtres"
    Friend WithEvents bar_Statut As System.Windows.Forms.StatusBar
    Friend WithEvents ong_General As System.Windows.Forms.TabPage
    Friend WithEvents ong_Detail As System.Windows.Forms.TabPage
    Friend WithEvents ong_Notes As System.Windows.Forms.TabPage
#End Region


#Region "Ecran 1"

    Friend WithEvents txt_Societe As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Potentiel As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Ambiance As CalreVo.Controls.VSComboBox
    Friend WithEvents cbo_Categorie As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Memo_Sect_activite As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Sect_activite As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Memo_Groupe As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Teleph_princip As CalreVo.Controls.VSPhoneTextBox
    Friend WithEvents txt_Teleph_second As CalreVo.Controls.VSPhoneTextBox
    Friend WithEvents txt_site_web As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FAx As CalreVo.Controls.VSPhoneTextBox
    Friend WithEvents txt_email As CalreVo.Controls.VSEmailTextBox
#End Region

#Region "Ecran 2"
    Friend WithEvents txt_Annee_dern_CA As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Dern_CA_connu As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Cod_siren As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Forme_juridique As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Memo_Financier As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Score As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Annee_score As CalreVo.Controls.VSTextBox

    Friend WithEvents txt_Annee_dern_res As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_dern_res As CalreVo.Controls.VSTextBox
#End Region

#Region "Menu"
    Friend WithEvents bar_Statut_PanelUser As System.Windows.Forms.StatusBarPanel
    Friend WithEvents bar_Statut_PanelListe As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnur_Principal As System.Windows.Forms.MenuStrip
    Friend WithEvents mnut_Fichier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Apercu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Imprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Quitter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Edition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Couper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Copier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Coller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SelectionnerTout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Affichage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerOpportunites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerPartenaires As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerConcurrents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_BarreOutils As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Rdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_SupprimerRdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Partenaires As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Concurrents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ModifierConcurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Opportunites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NouveauOpportunite As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
