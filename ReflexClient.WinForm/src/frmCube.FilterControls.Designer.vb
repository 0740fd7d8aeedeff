Imports CalreVo.Controls
Partial Class frmCube

    Inherits System.Windows.Forms.Form

    Friend WithEvents cms_Cube As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents chk_AnneeACeJourAuto As System.Windows.Forms.CheckBox
    Friend WithEvents dat_FiltreDateAu As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dat_FiltreDateDu As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents chk_FiltreNbPeriodes As System.Windows.Forms.CheckBox
    Friend WithEvents upd_FiltreNbPeriodes As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_FiltreNbPeriodes As System.Windows.Forms.Label
    Friend WithEvents cbo_FiltreNbPeriodes As VSComboBox
    Friend WithEvents chk_FiltrePeriodeEnCours As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_FiltrePeriodeComplet As System.Windows.Forms.Label
    Friend WithEvents rad_AnneeRef_Encours As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_AnneeRef As System.Windows.Forms.Label
    Friend WithEvents txt_AnneeRef As CalreVo.Controls.VSTextBox
    Friend WithEvents rad_AnneeRef_Forcee As System.Windows.Forms.RadioButton
    Friend WithEvents iml_Textbox As System.Windows.Forms.ImageList
    Friend WithEvents txt_FiltreJourFin As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreJourDeb As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreSemFin As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreSemDeb As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_AideFiltreJour As System.Windows.Forms.Label
    Friend WithEvents txt_Filtre0 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents grp_Filtres As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Filtre9 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre8 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre7 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre6 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre5 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre4 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre3 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre2 As CalreVo.Controls.VSFilterTextBox

End Class
