Partial Class frmCube
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents mnu_Ouvrir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nouveau As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Enregistrer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EnregistrerSous As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Apercu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Imprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Quitter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerTableau As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_AllerGraphique As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_PanSelection1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_PanConstruction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ExportTableur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ongr_Principal As System.Windows.Forms.TabControl
    Friend WithEvents ong_Tableau As System.Windows.Forms.TabPage
    Friend WithEvents ong_Graphique As System.Windows.Forms.TabPage
    Friend WithEvents mnu_Main As System.Windows.Forms.MenuStrip
    Friend WithEvents pan_Cube As System.Windows.Forms.Panel
    Friend WithEvents pan_Construction As System.Windows.Forms.Panel
    Friend WithEvents btn_Construction_Calculer As System.Windows.Forms.Button
    Friend WithEvents pan_Selection1 As System.Windows.Forms.Panel
    Friend WithEvents pan_Graph As System.Windows.Forms.Panel
    Friend WithEvents pan_Chart As System.Windows.Forms.Panel
    Friend WithEvents chk_Graph_Total As System.Windows.Forms.CheckBox
    Friend WithEvents txt_FiltreAnneeDeb As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreAnneeFin As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreTrimestreFin As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreTrimestreDeb As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreMoisFin As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreMoisDeb As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_AnneeACeJour As System.Windows.Forms.CheckBox
    Friend WithEvents dat_AnneeACeJour As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents mnut_Fichier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Affichage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_PanGraphique As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ConfigImpression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Tableau As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnut_Graphique As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_TableauCalculer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_TableauRAZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_GraphiqueActualiser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents iml_Treeview As System.Windows.Forms.ImageList
    Friend WithEvents grp_Graph_Options As System.Windows.Forms.GroupBox
End Class
