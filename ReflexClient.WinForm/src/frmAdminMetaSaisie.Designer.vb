<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdminMetaSaisie
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdminMetaSaisie))
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Annuler = New System.Windows.Forms.Button()
        Me.pad_Couleur = New CalreVo.Controls.VSColorPad()
        Me.txt_Memo = New CalreVo.Controls.VSTextBox()
        Me.cbo_Onglet = New CalreVo.Controls.VSComboBox()
        Me.txt_nb_decimale = New CalreVo.Controls.VSTextBox()
        Me.chk_Actif = New CalreVo.Controls.VSCheckBox()
        Me.txt_Table = New CalreVo.Controls.VSTextBox()
        Me.cbo_Type_champ = New CalreVo.Controls.VSComboBox()
        Me.txt_lib_champ = New CalreVo.Controls.VSTextBox()
        Me.txt_num_champ = New CalreVo.Controls.VSTextBox()
        Me.cbo_Meta_list = New CalreVo.Controls.VSComboBox()
        Me.txt_ecran_num_colonne = New CalreVo.Controls.VSTextBox()
        Me.txt_ecran_num_ligne = New CalreVo.Controls.VSTextBox()
        Me.cbo_nb_lignes = New CalreVo.Controls.VSComboBox()
        Me.SuspendLayout()
        '
        'btn_OK
        '
        Me.btn_OK.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btn_OK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_OK.Location = New System.Drawing.Point(508, 205)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 12
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = False
        '
        'btn_Annuler
        '
        Me.btn_Annuler.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btn_Annuler.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Annuler.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Annuler.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btn_Annuler.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Annuler.Location = New System.Drawing.Point(589, 205)
        Me.btn_Annuler.Name = "btn_Annuler"
        Me.btn_Annuler.Size = New System.Drawing.Size(75, 23)
        Me.btn_Annuler.TabIndex = 13
        Me.btn_Annuler.Text = "Annuler"
        Me.btn_Annuler.UseVisualStyleBackColor = False
        '
        'pad_Couleur
        '
        Me.pad_Couleur.Colors = CType(resources.GetObject("pad_Couleur.Colors"), System.Collections.Generic.List(Of System.Drawing.Color))
        Me.pad_Couleur.ColumnCount = 4
        Me.pad_Couleur.Location = New System.Drawing.Point(344, 108)
        Me.pad_Couleur.Name = "pad_Couleur"
        Me.pad_Couleur.RowCount = 3
        Me.pad_Couleur.SelectedColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pad_Couleur.SelectedColorARGB = -1
        Me.pad_Couleur.Size = New System.Drawing.Size(166, 27)
        Me.pad_Couleur.TabIndex = 8
        '
        'txt_Memo
        '
        Me.txt_Memo.Autoscaling = True
        Me.txt_Memo.BackColor = System.Drawing.Color.Transparent
        Me.txt_Memo.BoxWidth = 164
        Me.txt_Memo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Memo.LabelText = "Description"
        Me.txt_Memo.Location = New System.Drawing.Point(20, 140)
        Me.txt_Memo.MaxLength = 200
        Me.txt_Memo.MinValue = -2147483648.0R
        Me.txt_Memo.Multiline = True
        Me.txt_Memo.Name = "txt_Memo"
        Me.txt_Memo.Size = New System.Drawing.Size(300, 44)
        Me.txt_Memo.TabIndex = 4
        '
        'cbo_Onglet
        '
        Me.cbo_Onglet.BoxWidth = 164
        Me.cbo_Onglet.DropDownHeight = 106
        Me.cbo_Onglet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Onglet.DropDownWidth = 164
        Me.cbo_Onglet.ImageList = Nothing
        Me.cbo_Onglet.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Onglet.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Onglet.LabelText = "Onglet"
        Me.cbo_Onglet.LbtnButtonEnabled = False
        Me.cbo_Onglet.Location = New System.Drawing.Point(344, 8)
        Me.cbo_Onglet.Name = "cbo_Onglet"
        Me.cbo_Onglet.RbtnButtonEnabled = False
        Me.cbo_Onglet.SelectedKey = Nothing
        Me.cbo_Onglet.Size = New System.Drawing.Size(304, 21)
        Me.cbo_Onglet.TabIndex = 5
        '
        'txt_nb_decimale
        '
        Me.txt_nb_decimale.Autoscaling = True
        Me.txt_nb_decimale.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_nb_decimale.BoxWidth = 84
        Me.txt_nb_decimale.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_nb_decimale.LabelText = "Nombre de décimales"
        Me.txt_nb_decimale.Location = New System.Drawing.Point(344, 140)
        Me.txt_nb_decimale.MaxLength = 32767
        Me.txt_nb_decimale.MaxValue = 10.0R
        Me.txt_nb_decimale.Name = "txt_nb_decimale"
        Me.txt_nb_decimale.Size = New System.Drawing.Size(227, 20)
        Me.txt_nb_decimale.TabIndex = 10
        Me.txt_nb_decimale.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroYes
        '
        'chk_Actif
        '
        Me.chk_Actif.ImageList = Nothing
        Me.chk_Actif.LabelText = "Champ actif"
        Me.chk_Actif.Location = New System.Drawing.Point(16, 56)
        Me.chk_Actif.Name = "chk_Actif"
        Me.chk_Actif.RbtnButtonEnabled = False
        Me.chk_Actif.Size = New System.Drawing.Size(184, 16)
        Me.chk_Actif.TabIndex = 2
        '
        'txt_Table
        '
        Me.txt_Table.Autoscaling = True
        Me.txt_Table.BackColor = System.Drawing.Color.Cornsilk
        Me.txt_Table.BoxWidth = 164
        Me.txt_Table.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Table.LabelText = "Table"
        Me.txt_Table.Location = New System.Drawing.Point(16, 8)
        Me.txt_Table.MaxLength = 32767
        Me.txt_Table.MinValue = -2147483648.0R
        Me.txt_Table.Name = "txt_Table"
        Me.txt_Table.ReadOnly = True
        Me.txt_Table.Size = New System.Drawing.Size(304, 20)
        Me.txt_Table.TabIndex = 0
        '
        'cbo_Type_champ
        '
        Me.cbo_Type_champ.BoxWidth = 164
        Me.cbo_Type_champ.DropDownHeight = 106
        Me.cbo_Type_champ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Type_champ.DropDownWidth = 164
        Me.cbo_Type_champ.ImageList = Nothing
        Me.cbo_Type_champ.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Type_champ.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Type_champ.LabelText = "Type de champ"
        Me.cbo_Type_champ.LbtnButtonEnabled = False
        Me.cbo_Type_champ.Location = New System.Drawing.Point(344, 113)
        Me.cbo_Type_champ.Name = "cbo_Type_champ"
        Me.cbo_Type_champ.RbtnButtonEnabled = False
        Me.cbo_Type_champ.SelectedKey = Nothing
        Me.cbo_Type_champ.Size = New System.Drawing.Size(304, 21)
        Me.cbo_Type_champ.TabIndex = 9
        '
        'txt_lib_champ
        '
        Me.txt_lib_champ.Autoscaling = True
        Me.txt_lib_champ.BoxWidth = 164
        Me.txt_lib_champ.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_lib_champ.Location = New System.Drawing.Point(20, 113)
        Me.txt_lib_champ.MaxLength = 50
        Me.txt_lib_champ.MinValue = -2147483648.0R
        Me.txt_lib_champ.Name = "txt_lib_champ"
        Me.txt_lib_champ.Size = New System.Drawing.Size(300, 20)
        Me.txt_lib_champ.TabIndex = 3
        '
        'txt_num_champ
        '
        Me.txt_num_champ.Autoscaling = True
        Me.txt_num_champ.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_num_champ.BoxWidth = 164
        Me.txt_num_champ.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_num_champ.LabelText = "Numéro du  champ"
        Me.txt_num_champ.Location = New System.Drawing.Point(16, 32)
        Me.txt_num_champ.MaxLength = 32767
        Me.txt_num_champ.MinValue = -2147483648.0R
        Me.txt_num_champ.Name = "txt_num_champ"
        Me.txt_num_champ.ReadOnly = True
        Me.txt_num_champ.Size = New System.Drawing.Size(304, 20)
        Me.txt_num_champ.TabIndex = 1
        '
        'cbo_Meta_list
        '
        Me.cbo_Meta_list.BoxWidth = 164
        Me.cbo_Meta_list.DropDownHeight = 106
        Me.cbo_Meta_list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Meta_list.DropDownWidth = 164
        Me.cbo_Meta_list.ImageList = Nothing
        Me.cbo_Meta_list.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_Meta_list.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_Meta_list.LabelText = "Liste associée"
        Me.cbo_Meta_list.LbtnButtonEnabled = False
        Me.cbo_Meta_list.Location = New System.Drawing.Point(344, 140)
        Me.cbo_Meta_list.Name = "cbo_Meta_list"
        Me.cbo_Meta_list.RbtnButtonEnabled = False
        Me.cbo_Meta_list.SelectedKey = Nothing
        Me.cbo_Meta_list.Size = New System.Drawing.Size(304, 21)
        Me.cbo_Meta_list.TabIndex = 11
        '
        'txt_ecran_num_colonne
        '
        Me.txt_ecran_num_colonne.Autoscaling = True
        Me.txt_ecran_num_colonne.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_ecran_num_colonne.BoxWidth = 84
        Me.txt_ecran_num_colonne.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ecran_num_colonne.LabelText = "Colonne à l'écran"
        Me.txt_ecran_num_colonne.Location = New System.Drawing.Point(344, 35)
        Me.txt_ecran_num_colonne.MaxLength = 32767
        Me.txt_ecran_num_colonne.MinValue = -2147483648.0R
        Me.txt_ecran_num_colonne.Name = "txt_ecran_num_colonne"
        Me.txt_ecran_num_colonne.ReadOnly = True
        Me.txt_ecran_num_colonne.Size = New System.Drawing.Size(227, 20)
        Me.txt_ecran_num_colonne.TabIndex = 6
        Me.txt_ecran_num_colonne.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_ecran_num_ligne
        '
        Me.txt_ecran_num_ligne.Autoscaling = True
        Me.txt_ecran_num_ligne.BoxDataType = CalreVo.Controls.eTextBoxDataType.[Integer]
        Me.txt_ecran_num_ligne.BoxWidth = 84
        Me.txt_ecran_num_ligne.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ecran_num_ligne.LabelText = "Ligne à l'écran"
        Me.txt_ecran_num_ligne.Location = New System.Drawing.Point(344, 61)
        Me.txt_ecran_num_ligne.MaxLength = 32767
        Me.txt_ecran_num_ligne.MinValue = -2147483648.0R
        Me.txt_ecran_num_ligne.Name = "txt_ecran_num_ligne"
        Me.txt_ecran_num_ligne.ReadOnly = True
        Me.txt_ecran_num_ligne.Size = New System.Drawing.Size(227, 20)
        Me.txt_ecran_num_ligne.TabIndex = 7
        Me.txt_ecran_num_ligne.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbo_nb_lignes
        '
        Me.cbo_nb_lignes.BoxWidth = 180
        Me.cbo_nb_lignes.DropDownHeight = 106
        Me.cbo_nb_lignes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_nb_lignes.DropDownWidth = 164
        Me.cbo_nb_lignes.ImageList = Nothing
        Me.cbo_nb_lignes.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_nb_lignes.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_nb_lignes.LabelText = "Nb lignes"
        Me.cbo_nb_lignes.LbtnButtonEnabled = False
        Me.cbo_nb_lignes.Location = New System.Drawing.Point(344, 140)
        Me.cbo_nb_lignes.Name = "cbo_nb_lignes"
        Me.cbo_nb_lignes.RbtnButtonEnabled = False
        Me.cbo_nb_lignes.SelectedKey = Nothing
        Me.cbo_nb_lignes.Size = New System.Drawing.Size(320, 21)
        Me.cbo_nb_lignes.TabIndex = 14
        '
        'frmAdminMetaSaisie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Cornsilk
        Me.ClientSize = New System.Drawing.Size(676, 237)
        Me.Controls.Add(Me.cbo_nb_lignes)
        Me.Controls.Add(Me.txt_Memo)
        Me.Controls.Add(Me.cbo_Onglet)
        Me.Controls.Add(Me.btn_Annuler)
        Me.Controls.Add(Me.txt_nb_decimale)
        Me.Controls.Add(Me.chk_Actif)
        Me.Controls.Add(Me.txt_Table)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.txt_lib_champ)
        Me.Controls.Add(Me.txt_num_champ)
        Me.Controls.Add(Me.cbo_Meta_list)
        Me.Controls.Add(Me.txt_ecran_num_colonne)
        Me.Controls.Add(Me.txt_ecran_num_ligne)
        Me.Controls.Add(Me.pad_Couleur)
        Me.Controls.Add(Me.cbo_Type_champ)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdminMetaSaisie"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents txt_num_champ As CalreVo.Controls.VSTextBox
    Friend WithEvents cbo_Type_champ As CalreVo.Controls.VSComboBox
    Friend WithEvents chk_Actif As CalreVo.Controls.VSCheckBox
    Friend WithEvents cbo_Meta_list As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_ecran_num_colonne As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_ecran_num_ligne As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_lib_champ As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_nb_decimale As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Table As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_Annuler As System.Windows.Forms.Button
    Friend WithEvents cbo_Onglet As CalreVo.Controls.VSComboBox
    Friend WithEvents txt_Memo As CalreVo.Controls.VSTextBox
    Friend WithEvents pad_Couleur As CalreVo.Controls.VSColorPad
    Friend WithEvents cbo_nb_lignes As CalreVo.Controls.VSComboBox
End Class
