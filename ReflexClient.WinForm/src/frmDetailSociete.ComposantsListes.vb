Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailSociete))
        resources.ApplyResources(gri_ListeMemo, "gri_ListeMemo")
        gri_ListeMemo.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeMemo.CaptionVisible = False
        gri_ListeMemo.ContextMenuStrip = popr_ts_ListeMemo
        gri_ListeMemo.DataMember = ""
        gri_ListeMemo.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeMemo.ExportColumnHeaders = True
        gri_ListeMemo.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeMemo.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeMemo.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeMemo.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeMemo.Name = "gri_ListeMemo"
        gri_ListeMemo.PreferredColumnWidth = 50
        gri_ListeMemo.PreferredRowHeight = 15
        gri_ListeMemo.ReadOnly = True
        gri_ListeMemo.RowHeaderWidth = 30
        gri_ListeMemo.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeMemo.RowSelectionEnabled = False
        gri_ListeMemo.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeMemo.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeMemo.SelectionForeColor = System.Drawing.Color.White
        pan_ListeMemo_Entete.BackColor = System.Drawing.SystemColors.Control
        pan_ListeMemo_Entete.Controls.Add(cbo_UserCreationMemo)
        pan_ListeMemo_Entete.Controls.Add(cbo_CategorieMemo)
        resources.ApplyResources(pan_ListeMemo_Entete, "pan_ListeMemo_Entete")
        pan_ListeMemo_Entete.Name = "pan_ListeMemo_Entete"
        cbo_UserCreationMemo.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(cbo_UserCreationMemo, "cbo_UserCreationMemo")
        cbo_UserCreationMemo.DropDownHeight = 106
        cbo_UserCreationMemo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo_UserCreationMemo.DropDownWidth = 121
        cbo_UserCreationMemo.ImageList = Nothing
        cbo_UserCreationMemo.Item0ForeColor = System.Drawing.Color.Blue
        cbo_UserCreationMemo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cbo_UserCreationMemo.LabelUnderLine = False
        cbo_UserCreationMemo.LbtnButtonEnabled = False
        cbo_UserCreationMemo.Name = "cbo_UserCreationMemo"
        cbo_UserCreationMemo.RbtnButtonEnabled = False
        cbo_UserCreationMemo.SelectedKey = Nothing
        cbo_CategorieMemo.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(cbo_CategorieMemo, "cbo_CategorieMemo")
        cbo_CategorieMemo.DropDownHeight = 106
        cbo_CategorieMemo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo_CategorieMemo.DropDownWidth = 121
        cbo_CategorieMemo.ImageList = Nothing
        cbo_CategorieMemo.Item0ForeColor = System.Drawing.Color.Blue
        cbo_CategorieMemo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cbo_CategorieMemo.LabelUnderLine = False
        cbo_CategorieMemo.LbtnButtonEnabled = False
        cbo_CategorieMemo.Name = "cbo_CategorieMemo"
        cbo_CategorieMemo.RbtnButtonEnabled = False
        cbo_CategorieMemo.SelectedKey = Nothing
        ts_Notes.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Notes.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Notes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Memo_Supprimer, Me.btn_ts_Memo_Modifier, Me.btn_ts_Memo_Nouveau})
        resources.ApplyResources(ts_Notes, "ts_Notes")
        ts_Notes.Name = "ts_Notes"
        btn_ts_Memo_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Memo_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Memo_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Memo_Supprimer, "btn_ts_Memo_Supprimer")
        btn_ts_Memo_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Memo_Supprimer.Name = "btn_ts_Memo_Supprimer"
        btn_ts_Memo_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Memo_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Memo_Modifier, "btn_ts_Memo_Modifier")
        btn_ts_Memo_Modifier.Name = "btn_ts_Memo_Modifier"
        btn_ts_Memo_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Memo_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Memo_Nouveau, "btn_ts_Memo_Nouveau")
        btn_ts_Memo_Nouveau.Name = "btn_ts_Memo_Nouveau"
        ong_Groupe.Controls.Add(gri_ListeSocietesGroupe)
        ong_Groupe.Controls.Add(ts_SocietesGroupe)
        resources.ApplyResources(ong_Groupe, "ong_Groupe")
        ong_Groupe.Name = "ong_Groupe"
        ong_Groupe.UseVisualStyleBackColor = True
        gri_ListeSocietesGroupe.AlternatingBackColor = System.Drawing.Color.Lavender
        gri_ListeSocietesGroupe.BackColor = System.Drawing.Color.White
        gri_ListeSocietesGroupe.BackgroundColor = System.Drawing.Color.White
        gri_ListeSocietesGroupe.BorderStyle = System.Windows.Forms.BorderStyle.None
        gri_ListeSocietesGroupe.CaptionBackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(gri_ListeSocietesGroupe, "gri_ListeSocietesGroupe")
        gri_ListeSocietesGroupe.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeSocietesGroupe.CaptionVisible = False
        gri_ListeSocietesGroupe.ContextMenuStrip = popr_ts_SocietesGroupe
        gri_ListeSocietesGroupe.DataMember = ""
        gri_ListeSocietesGroupe.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeSocietesGroupe.ExportColumnHeaders = True
        gri_ListeSocietesGroupe.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeSocietesGroupe.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeSocietesGroupe.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeSocietesGroupe.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        gri_ListeSocietesGroupe.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeSocietesGroupe.Name = "gri_ListeSocietesGroupe"
        gri_ListeSocietesGroupe.PreferredColumnWidth = 50
        gri_ListeSocietesGroupe.PreferredRowHeight = 15
        gri_ListeSocietesGroupe.ReadOnly = True
        gri_ListeSocietesGroupe.RowHeaderWidth = 30
        gri_ListeSocietesGroupe.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeSocietesGroupe.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeSocietesGroupe.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeSocietesGroupe.SelectionForeColor = System.Drawing.Color.White
        popr_ts_SocietesGroupe.ImageScalingSize = New System.Drawing.Size(20, 20)
        popr_ts_SocietesGroupe.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_ModifierSocieteGroupe})
        popr_ts_SocietesGroupe.Name = "popr_ts_ListeConcurrent"
        resources.ApplyResources(popr_ts_SocietesGroupe, "popr_ts_SocietesGroupe")
        pop_ts_ModifierSocieteGroupe.Name = "pop_ts_ModifierSocieteGroupe"
        resources.ApplyResources(pop_ts_ModifierSocieteGroupe, "pop_ts_ModifierSocieteGroupe")
        ts_SocietesGroupe.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_SocietesGroupe.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_SocietesGroupe.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Groupe_Modifier_Societe, Me.lbl_ts_Groupe_Titre, Me.btn_ts_Groupe_Zoom, Me.txt_ts_Groupe_Nom})
        resources.ApplyResources(ts_SocietesGroupe, "ts_SocietesGroupe")
        ts_SocietesGroupe.Name = "ts_SocietesGroupe"
        btn_ts_Groupe_Modifier_Societe.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Groupe_Modifier_Societe.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Groupe_Modifier_Societe, "btn_ts_Groupe_Modifier_Societe")
        btn_ts_Groupe_Modifier_Societe.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Groupe_Modifier_Societe.Name = "btn_ts_Groupe_Modifier_Societe"
        lbl_ts_Groupe_Titre.Name = "lbl_ts_Groupe_Titre"
        resources.ApplyResources(lbl_ts_Groupe_Titre, "lbl_ts_Groupe_Titre")
        btn_ts_Groupe_Zoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Groupe_Zoom.Image = My.Resources.resImages.zoom16
        resources.ApplyResources(btn_ts_Groupe_Zoom, "btn_ts_Groupe_Zoom")
        btn_ts_Groupe_Zoom.Name = "btn_ts_Groupe_Zoom"
        txt_ts_Groupe_Nom.BackColor = System.Drawing.Color.Gainsboro
        txt_ts_Groupe_Nom.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(txt_ts_Groupe_Nom, "txt_ts_Groupe_Nom")
        txt_ts_Groupe_Nom.Name = "txt_ts_Groupe_Nom"
        txt_ts_Groupe_Nom.ReadOnly = True
        ong_ListeEtablissements.BackColor = System.Drawing.Color.Transparent
        ong_ListeEtablissements.Controls.Add(gri_ListeEtablis)
        ong_ListeEtablissements.Controls.Add(ts_Etablis)
        resources.ApplyResources(ong_ListeEtablissements, "ong_ListeEtablissements")
        ong_ListeEtablissements.Name = "ong_ListeEtablissements"
        ong_ListeEtablissements.UseVisualStyleBackColor = True
        gri_ListeEtablis.AllowDrop = True
        gri_ListeEtablis.AlternatingBackColor = System.Drawing.Color.Lavender
        gri_ListeEtablis.BackColor = System.Drawing.Color.White
        gri_ListeEtablis.BackgroundColor = System.Drawing.Color.White
        gri_ListeEtablis.BorderStyle = System.Windows.Forms.BorderStyle.None
        gri_ListeEtablis.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(gri_ListeEtablis, "gri_ListeEtablis")
        gri_ListeEtablis.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeEtablis.CaptionVisible = False
        gri_ListeEtablis.ContextMenuStrip = popr_ts_ListeEtablis
        gri_ListeEtablis.DataMember = ""
        gri_ListeEtablis.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeEtablis.ExportColumnHeaders = True
        gri_ListeEtablis.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeEtablis.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeEtablis.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeEtablis.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        gri_ListeEtablis.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeEtablis.Name = "gri_ListeEtablis"
        gri_ListeEtablis.PreferredColumnWidth = 50
        gri_ListeEtablis.PreferredRowHeight = 15
        gri_ListeEtablis.ReadOnly = True
        gri_ListeEtablis.RowHeadersVisible = False
        gri_ListeEtablis.RowHeaderWidth = 30
        gri_ListeEtablis.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeEtablis.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeEtablis.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeEtablis.SelectionForeColor = System.Drawing.Color.White
        popr_ts_ListeEtablis.ImageScalingSize = New System.Drawing.Size(20, 20)
        popr_ts_ListeEtablis.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauEtablis, Me.pop_ts_ModifierEtablis, Me.pop_ts_SupprimerEtablis})
        popr_ts_ListeEtablis.Name = "popr_ts_ListeEtablis"
        resources.ApplyResources(popr_ts_ListeEtablis, "popr_ts_ListeEtablis")
        pop_ts_NouveauEtablis.Name = "pop_ts_NouveauEtablis"
        resources.ApplyResources(pop_ts_NouveauEtablis, "pop_ts_NouveauEtablis")
        pop_ts_ModifierEtablis.Name = "pop_ts_ModifierEtablis"
        resources.ApplyResources(pop_ts_ModifierEtablis, "pop_ts_ModifierEtablis")
        pop_ts_SupprimerEtablis.Name = "pop_ts_SupprimerEtablis"
        resources.ApplyResources(pop_ts_SupprimerEtablis, "pop_ts_SupprimerEtablis")
        ts_Etablis.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Etablis.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Etablis.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Etablis_Supprimer, Me.btn_ts_Etablis_Modifier, Me.btn_ts_Etablis_Nouveau, Me.lbl_ts_Etablis_Titre})
        resources.ApplyResources(ts_Etablis, "ts_Etablis")
        ts_Etablis.Name = "ts_Etablis"
        btn_ts_Etablis_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Etablis_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Etablis_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Etablis_Supprimer, "btn_ts_Etablis_Supprimer")
        btn_ts_Etablis_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Etablis_Supprimer.Name = "btn_ts_Etablis_Supprimer"
        btn_ts_Etablis_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Etablis_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Etablis_Modifier, "btn_ts_Etablis_Modifier")
        btn_ts_Etablis_Modifier.Name = "btn_ts_Etablis_Modifier"
        btn_ts_Etablis_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Etablis_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Etablis_Nouveau, "btn_ts_Etablis_Nouveau")
        btn_ts_Etablis_Nouveau.Name = "btn_ts_Etablis_Nouveau"
        lbl_ts_Etablis_Titre.Name = "lbl_ts_Etablis_Titre"
        resources.ApplyResources(lbl_ts_Etablis_Titre, "lbl_ts_Etablis_Titre")
        ong_ListeFiliales.BackColor = System.Drawing.Color.Transparent
        ong_ListeFiliales.Controls.Add(pan_Filiales)
        ong_ListeFiliales.Controls.Add(ts_Filiale)
        resources.ApplyResources(ong_ListeFiliales, "ong_ListeFiliales")
        ong_ListeFiliales.Name = "ong_ListeFiliales"
        ong_ListeFiliales.UseVisualStyleBackColor = True
        resources.ApplyResources(pan_Filiales, "pan_Filiales")
        pan_Filiales.BackColor = System.Drawing.Color.White
        pan_Filiales.Controls.Add(dia_Filiale)
        pan_Filiales.Name = "pan_Filiales"
        dia_Filiale.ArrowHeight = 35
        dia_Filiale.BackColor = System.Drawing.Color.White
        dia_Filiale.BoxBackColor = System.Drawing.Color.LightGoldenrodYellow
        dia_Filiale.BoxLines = 1
        dia_Filiale.BoxTextAlignment = System.Drawing.StringAlignment.Center
        dia_Filiale.BoxWidth = 140
        dia_Filiale.CentralBoxLines = 2
        dia_Filiale.HorizontalMargin = 20
        dia_Filiale.ImageList = Me.ima_Relation
        dia_Filiale.LevelSpacing = 60
        dia_Filiale.LinkLabelBackColor = System.Drawing.Color.LightBlue
        dia_Filiale.LinkLabelBorderColor = System.Drawing.Color.LightBlue
        dia_Filiale.LinkLabelOnArrow = True
        dia_Filiale.LinkLabelWidth = 38
        resources.ApplyResources(dia_Filiale, "dia_Filiale")
        dia_Filiale.Name = "dia_Filiale"
        dia_Filiale.StackSpacing = 3
        dia_Filiale.VerticalMargin = 20
        ima_Relation.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(ima_Relation, "ima_Relation")
        ima_Relation.TransparentColor = System.Drawing.Color.Transparent
        ts_Filiale.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Filiale.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Filiale.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Filiale_Recentrer, Me.sep_ts_Filiale_1, Me.btn_ts_Filiale_Supprimer, Me.btn_ts_Filiale_Modifier, Me.btn_ts_Filiale_Nouveau, Me.sep_ts_Filiale_2, Me.cbo_ts_Filiale_Filtre, Me.lbl_ts_Filiale_Filtre, Me.lbl_ts_Filiale_Titre})
        resources.ApplyResources(ts_Filiale, "ts_Filiale")
        ts_Filiale.Name = "ts_Filiale"
        btn_ts_Filiale_Recentrer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Filiale_Recentrer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Filiale_Recentrer.Image = My.Resources.resImages.centrerFiliale
        resources.ApplyResources(btn_ts_Filiale_Recentrer, "btn_ts_Filiale_Recentrer")
        btn_ts_Filiale_Recentrer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Filiale_Recentrer.Name = "btn_ts_Filiale_Recentrer"
        sep_ts_Filiale_1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        sep_ts_Filiale_1.Name = "sep_ts_Filiale_1"
        resources.ApplyResources(sep_ts_Filiale_1, "sep_ts_Filiale_1")
        btn_ts_Filiale_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Filiale_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Filiale_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Filiale_Supprimer, "btn_ts_Filiale_Supprimer")
        btn_ts_Filiale_Supprimer.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        btn_ts_Filiale_Supprimer.Name = "btn_ts_Filiale_Supprimer"
        btn_ts_Filiale_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Filiale_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Filiale_Modifier, "btn_ts_Filiale_Modifier")
        btn_ts_Filiale_Modifier.Name = "btn_ts_Filiale_Modifier"
        btn_ts_Filiale_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Filiale_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Filiale_Nouveau, "btn_ts_Filiale_Nouveau")
        btn_ts_Filiale_Nouveau.Name = "btn_ts_Filiale_Nouveau"
        sep_ts_Filiale_2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        sep_ts_Filiale_2.Name = "sep_ts_Filiale_2"
        resources.ApplyResources(sep_ts_Filiale_2, "sep_ts_Filiale_2")
        cbo_ts_Filiale_Filtre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        cbo_ts_Filiale_Filtre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(cbo_ts_Filiale_Filtre, "cbo_ts_Filiale_Filtre")
        cbo_ts_Filiale_Filtre.Name = "cbo_ts_Filiale_Filtre"
        lbl_ts_Filiale_Filtre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        lbl_ts_Filiale_Filtre.Name = "lbl_ts_Filiale_Filtre"
        resources.ApplyResources(lbl_ts_Filiale_Filtre, "lbl_ts_Filiale_Filtre")
        lbl_ts_Filiale_Titre.Name = "lbl_ts_Filiale_Titre"
        resources.ApplyResources(lbl_ts_Filiale_Titre, "lbl_ts_Filiale_Titre")
        ong_ListeContacts.BackColor = System.Drawing.Color.Transparent
        ong_ListeContacts.Controls.Add(gri_ListeContact)
        ong_ListeContacts.Controls.Add(ts_Contacts)
        ong_ListeContacts.Controls.Add(pan_ListeContacts_1)
        resources.ApplyResources(ong_ListeContacts, "ong_ListeContacts")
        ong_ListeContacts.Name = "ong_ListeContacts"
        ong_ListeContacts.UseVisualStyleBackColor = True
        gri_ListeContact.AllowDrop = True
        gri_ListeContact.AlternatingBackColor = System.Drawing.Color.Lavender
        gri_ListeContact.BackColor = System.Drawing.Color.White
        gri_ListeContact.BackgroundColor = System.Drawing.Color.White
        gri_ListeContact.BorderStyle = System.Windows.Forms.BorderStyle.None
        gri_ListeContact.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(gri_ListeContact, "gri_ListeContact")
        gri_ListeContact.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeContact.CaptionVisible = False
        gri_ListeContact.ContextMenuStrip = popr_ts_ListeContact
        gri_ListeContact.DataMember = ""
        gri_ListeContact.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeContact.ExportColumnHeaders = True
        gri_ListeContact.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeContact.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeContact.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeContact.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        gri_ListeContact.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeContact.Name = "gri_ListeContact"
        gri_ListeContact.PreferredColumnWidth = 50
        gri_ListeContact.PreferredRowHeight = 15
        gri_ListeContact.ReadOnly = True
        gri_ListeContact.RowHeadersVisible = False
        gri_ListeContact.RowHeaderWidth = 30
        gri_ListeContact.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeContact.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeContact.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeContact.SelectionForeColor = System.Drawing.Color.White
        popr_ts_ListeContact.ImageScalingSize = New System.Drawing.Size(20, 20)
        popr_ts_ListeContact.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauContact, Me.pop_ts_ModifierContact, Me.pop_ts_SupprimerContact, Me.pop_ts_sep_ListeContact_1, Me.pop_ts_AjouterFavorisContact, Me.pop_ts_RetirerFavorisContact})
        popr_ts_ListeContact.Name = "popr_ts_ListeContact"
        resources.ApplyResources(popr_ts_ListeContact, "popr_ts_ListeContact")
        pop_ts_NouveauContact.Name = "pop_ts_NouveauContact"
        resources.ApplyResources(pop_ts_NouveauContact, "pop_ts_NouveauContact")
        pop_ts_ModifierContact.Name = "pop_ts_ModifierContact"
        resources.ApplyResources(pop_ts_ModifierContact, "pop_ts_ModifierContact")
        pop_ts_SupprimerContact.Name = "pop_ts_SupprimerContact"
        resources.ApplyResources(pop_ts_SupprimerContact, "pop_ts_SupprimerContact")
        pop_ts_sep_ListeContact_1.Name = "pop_ts_sep_ListeContact_1"
        resources.ApplyResources(pop_ts_sep_ListeContact_1, "pop_ts_sep_ListeContact_1")
        pop_ts_AjouterFavorisContact.Name = "pop_ts_AjouterFavorisContact"
        resources.ApplyResources(pop_ts_AjouterFavorisContact, "pop_ts_AjouterFavorisContact")
        pop_ts_RetirerFavorisContact.Name = "pop_ts_RetirerFavorisContact"
        resources.ApplyResources(pop_ts_RetirerFavorisContact, "pop_ts_RetirerFavorisContact")
        ts_Contacts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Contacts.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Contacts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Contact_Favoris_Retirer, Me.btn_ts_Contact_Favoris_Ajouter, Me.sep_ts_Contact_1, Me.btn_ts_Contact_Supprimer, Me.btn_ts_Contact_Modifier, Me.btn_ts_Contact_Nouveau, Me.lbl_ts_Contact_Titre})
        resources.ApplyResources(ts_Contacts, "ts_Contacts")
        ts_Contacts.Name = "ts_Contacts"
        btn_ts_Contact_Favoris_Retirer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Contact_Favoris_Retirer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Contact_Favoris_Retirer.Image = My.Resources.resImages.supprimerFavori
        resources.ApplyResources(btn_ts_Contact_Favoris_Retirer, "btn_ts_Contact_Favoris_Retirer")
        btn_ts_Contact_Favoris_Retirer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Contact_Favoris_Retirer.Name = "btn_ts_Contact_Favoris_Retirer"
        btn_ts_Contact_Favoris_Ajouter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Contact_Favoris_Ajouter.Image = My.Resources.resImages.ajouterFavori
        resources.ApplyResources(btn_ts_Contact_Favoris_Ajouter, "btn_ts_Contact_Favoris_Ajouter")
        btn_ts_Contact_Favoris_Ajouter.Name = "btn_ts_Contact_Favoris_Ajouter"
        sep_ts_Contact_1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        sep_ts_Contact_1.Name = "sep_ts_Contact_1"
        resources.ApplyResources(sep_ts_Contact_1, "sep_ts_Contact_1")
        btn_ts_Contact_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Contact_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Contact_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Contact_Supprimer, "btn_ts_Contact_Supprimer")
        btn_ts_Contact_Supprimer.Margin = New System.Windows.Forms.Padding(0)
        btn_ts_Contact_Supprimer.Name = "btn_ts_Contact_Supprimer"
        btn_ts_Contact_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Contact_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Contact_Modifier, "btn_ts_Contact_Modifier")
        btn_ts_Contact_Modifier.Name = "btn_ts_Contact_Modifier"
        btn_ts_Contact_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Contact_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Contact_Nouveau, "btn_ts_Contact_Nouveau")
        btn_ts_Contact_Nouveau.Name = "btn_ts_Contact_Nouveau"
        lbl_ts_Contact_Titre.Name = "lbl_ts_Contact_Titre"
        resources.ApplyResources(lbl_ts_Contact_Titre, "lbl_ts_Contact_Titre")
        pan_ListeContacts_1.BackColor = System.Drawing.Color.Transparent
        pan_ListeContacts_1.Controls.Add(rad_ListeContacts_Groupe)
        pan_ListeContacts_1.Controls.Add(rad_ListeContacts_Societe)
        pan_ListeContacts_1.Controls.Add(lbl_ListeContacts_Groupes)
        resources.ApplyResources(pan_ListeContacts_1, "pan_ListeContacts_1")
        pan_ListeContacts_1.Name = "pan_ListeContacts_1"
        resources.ApplyResources(rad_ListeContacts_Groupe, "rad_ListeContacts_Groupe")
        rad_ListeContacts_Groupe.Name = "rad_ListeContacts_Groupe"
        rad_ListeContacts_Groupe.TabStop = True
        rad_ListeContacts_Groupe.UseVisualStyleBackColor = True
        resources.ApplyResources(rad_ListeContacts_Societe, "rad_ListeContacts_Societe")
        rad_ListeContacts_Societe.Name = "rad_ListeContacts_Societe"
        rad_ListeContacts_Societe.TabStop = True
        rad_ListeContacts_Societe.UseVisualStyleBackColor = True
        resources.ApplyResources(lbl_ListeContacts_Groupes, "lbl_ListeContacts_Groupes")
        lbl_ListeContacts_Groupes.Name = "lbl_ListeContacts_Groupes"
        ong_ListeOpportunites.BackColor = System.Drawing.Color.Transparent
        ong_ListeOpportunites.Controls.Add(gri_ListeOpport)
        ong_ListeOpportunites.Controls.Add(ts_Opport)
        ong_ListeOpportunites.Controls.Add(pan_ListeOpport_1)
        resources.ApplyResources(ong_ListeOpportunites, "ong_ListeOpportunites")
        ong_ListeOpportunites.Name = "ong_ListeOpportunites"
        ong_ListeOpportunites.UseVisualStyleBackColor = True
        gri_ListeOpport.AlternatingBackColor = System.Drawing.Color.Lavender
        gri_ListeOpport.BackColor = System.Drawing.Color.White
        gri_ListeOpport.BackgroundColor = System.Drawing.Color.White
        gri_ListeOpport.BorderStyle = System.Windows.Forms.BorderStyle.None
        gri_ListeOpport.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(gri_ListeOpport, "gri_ListeOpport")
        gri_ListeOpport.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeOpport.CaptionVisible = False
        gri_ListeOpport.ContextMenuStrip = popr_ts_ListeOpport
        gri_ListeOpport.DataMember = ""
        gri_ListeOpport.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeOpport.ExportColumnHeaders = True
        gri_ListeOpport.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeOpport.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeOpport.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeOpport.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        gri_ListeOpport.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeOpport.Name = "gri_ListeOpport"
        gri_ListeOpport.PreferredColumnWidth = 50
        gri_ListeOpport.PreferredRowHeight = 15
        gri_ListeOpport.ReadOnly = True
        gri_ListeOpport.RowHeaderWidth = 30
        gri_ListeOpport.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeOpport.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeOpport.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeOpport.SelectionForeColor = System.Drawing.Color.White
        popr_ts_ListeOpport.ImageScalingSize = New System.Drawing.Size(20, 20)
        popr_ts_ListeOpport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauOpport, Me.pop_ts_ModifierOpport, Me.pop_ts_SupprimerOpport})
        popr_ts_ListeOpport.Name = "popr_ts_ListeOpport"
        resources.ApplyResources(popr_ts_ListeOpport, "popr_ts_ListeOpport")
        pop_ts_NouveauOpport.Name = "pop_ts_NouveauOpport"
        resources.ApplyResources(pop_ts_NouveauOpport, "pop_ts_NouveauOpport")
        pop_ts_ModifierOpport.Name = "pop_ts_ModifierOpport"
        resources.ApplyResources(pop_ts_ModifierOpport, "pop_ts_ModifierOpport")
        pop_ts_SupprimerOpport.Name = "pop_ts_SupprimerOpport"
        resources.ApplyResources(pop_ts_SupprimerOpport, "pop_ts_SupprimerOpport")
        ts_Opport.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Opport.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Opport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Opport_Supprimer, Me.btn_ts_Opport_Modifier, Me.btn_ts_Opport_Nouveau, Me.lbl_ts_Opport_Titre})
        resources.ApplyResources(ts_Opport, "ts_Opport")
        ts_Opport.Name = "ts_Opport"
        btn_ts_Opport_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Opport_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Opport_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Opport_Supprimer, "btn_ts_Opport_Supprimer")
        btn_ts_Opport_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Opport_Supprimer.Name = "btn_ts_Opport_Supprimer"
        btn_ts_Opport_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Opport_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Opport_Modifier, "btn_ts_Opport_Modifier")
        btn_ts_Opport_Modifier.Name = "btn_ts_Opport_Modifier"
        btn_ts_Opport_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Opport_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Opport_Nouveau, "btn_ts_Opport_Nouveau")
        btn_ts_Opport_Nouveau.Name = "btn_ts_Opport_Nouveau"
        lbl_ts_Opport_Titre.Name = "lbl_ts_Opport_Titre"
        resources.ApplyResources(lbl_ts_Opport_Titre, "lbl_ts_Opport_Titre")
        pan_ListeOpport_1.BackColor = System.Drawing.Color.Transparent
        pan_ListeOpport_1.Controls.Add(cbo_VoirOpport)
        pan_ListeOpport_1.Controls.Add(chk_FiltreOpport_Societe)
        pan_ListeOpport_1.Controls.Add(Label1)
        pan_ListeOpport_1.Controls.Add(chk_FiltreOpport_Cloture)
        pan_ListeOpport_1.Controls.Add(chk_FiltreOpport_Conc)
        pan_ListeOpport_1.Controls.Add(chk_FiltreOpport_Part)
        resources.ApplyResources(pan_ListeOpport_1, "pan_ListeOpport_1")
        pan_ListeOpport_1.Name = "pan_ListeOpport_1"
        cbo_VoirOpport.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(cbo_VoirOpport, "cbo_VoirOpport")
        cbo_VoirOpport.DropDownHeight = 106
        cbo_VoirOpport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo_VoirOpport.DropDownWidth = 121
        cbo_VoirOpport.ImageList = Nothing
        cbo_VoirOpport.Item0ForeColor = System.Drawing.Color.Blue
        cbo_VoirOpport.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cbo_VoirOpport.LbtnButtonEnabled = False
        cbo_VoirOpport.Name = "cbo_VoirOpport"
        cbo_VoirOpport.RbtnButtonEnabled = False
        cbo_VoirOpport.SelectedKey = Nothing
        resources.ApplyResources(chk_FiltreOpport_Societe, "chk_FiltreOpport_Societe")
        chk_FiltreOpport_Societe.Name = "chk_FiltreOpport_Societe"
        resources.ApplyResources(Label1, "Label1")
        Label1.Name = "Label1"
        resources.ApplyResources(chk_FiltreOpport_Cloture, "chk_FiltreOpport_Cloture")
        chk_FiltreOpport_Cloture.Name = "chk_FiltreOpport_Cloture"
        resources.ApplyResources(chk_FiltreOpport_Conc, "chk_FiltreOpport_Conc")
        chk_FiltreOpport_Conc.Name = "chk_FiltreOpport_Conc"
        resources.ApplyResources(chk_FiltreOpport_Part, "chk_FiltreOpport_Part")
        chk_FiltreOpport_Part.Name = "chk_FiltreOpport_Part"
        ong_ListeRdv.BackColor = System.Drawing.Color.Transparent
        ong_ListeRdv.Controls.Add(gri_ListeRdv)
        ong_ListeRdv.Controls.Add(ts_Rdv)
        ong_ListeRdv.Controls.Add(pan_Rdv)
        resources.ApplyResources(ong_ListeRdv, "ong_ListeRdv")
        ong_ListeRdv.Name = "ong_ListeRdv"
        ong_ListeRdv.UseVisualStyleBackColor = True
        gri_ListeRdv.AlternatingBackColor = System.Drawing.Color.Lavender
        gri_ListeRdv.BackColor = System.Drawing.Color.White
        gri_ListeRdv.BackgroundColor = System.Drawing.Color.White
        gri_ListeRdv.BorderStyle = System.Windows.Forms.BorderStyle.None
        gri_ListeRdv.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(gri_ListeRdv, "gri_ListeRdv")
        gri_ListeRdv.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeRdv.CaptionVisible = False
        gri_ListeRdv.ContextMenuStrip = popr_ts_ListeRdv
        gri_ListeRdv.DataMember = ""
        gri_ListeRdv.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeRdv.ExportColumnHeaders = True
        gri_ListeRdv.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeRdv.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeRdv.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeRdv.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        gri_ListeRdv.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeRdv.Name = "gri_ListeRdv"
        gri_ListeRdv.PreferredColumnWidth = 50
        gri_ListeRdv.PreferredRowHeight = 15
        gri_ListeRdv.ReadOnly = True
        gri_ListeRdv.RowHeaderWidth = 30
        gri_ListeRdv.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeRdv.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeRdv.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeRdv.SelectionForeColor = System.Drawing.Color.White
        popr_ts_ListeRdv.ImageScalingSize = New System.Drawing.Size(20, 20)
        popr_ts_ListeRdv.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauRdv, Me.pop_ts_ModifierRdv, Me.pop_ts_SupprimerRdv})
        popr_ts_ListeRdv.Name = "popr_ts_ListeAction"
        resources.ApplyResources(popr_ts_ListeRdv, "popr_ts_ListeRdv")
        pop_ts_NouveauRdv.Name = "pop_ts_NouveauRdv"
        resources.ApplyResources(pop_ts_NouveauRdv, "pop_ts_NouveauRdv")
        pop_ts_ModifierRdv.Name = "pop_ts_ModifierRdv"
        resources.ApplyResources(pop_ts_ModifierRdv, "pop_ts_ModifierRdv")
        pop_ts_SupprimerRdv.Name = "pop_ts_SupprimerRdv"
        resources.ApplyResources(pop_ts_SupprimerRdv, "pop_ts_SupprimerRdv")
        ts_Rdv.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Rdv.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Rdv.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Rdv_Supprimer, Me.btn_ts_Rdv_Modifier, Me.btn_ts_Rdv_Nouveau, Me.lbl_ts_Rdv_Titre})
        resources.ApplyResources(ts_Rdv, "ts_Rdv")
        ts_Rdv.Name = "ts_Rdv"
        btn_ts_Rdv_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Rdv_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Rdv_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Rdv_Supprimer, "btn_ts_Rdv_Supprimer")
        btn_ts_Rdv_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Rdv_Supprimer.Name = "btn_ts_Rdv_Supprimer"
        btn_ts_Rdv_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Rdv_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Rdv_Modifier, "btn_ts_Rdv_Modifier")
        btn_ts_Rdv_Modifier.Name = "btn_ts_Rdv_Modifier"
        btn_ts_Rdv_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Rdv_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Rdv_Nouveau, "btn_ts_Rdv_Nouveau")
        btn_ts_Rdv_Nouveau.Name = "btn_ts_Rdv_Nouveau"
        lbl_ts_Rdv_Titre.Name = "lbl_ts_Rdv_Titre"
        resources.ApplyResources(lbl_ts_Rdv_Titre, "lbl_ts_Rdv_Titre")
        pan_Rdv.BackColor = System.Drawing.Color.Transparent
        pan_Rdv.Controls.Add(cbo_RdvFamRdv)
        pan_Rdv.Controls.Add(chk_FiltreRdv_Passe)
        pan_Rdv.Controls.Add(chk_FiltreRdv_Mes)
        pan_Rdv.Controls.Add(cbo_RdvOrganisateur)
        resources.ApplyResources(pan_Rdv, "pan_Rdv")
        pan_Rdv.Name = "pan_Rdv"
        cbo_RdvFamRdv.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(cbo_RdvFamRdv, "cbo_RdvFamRdv")
        cbo_RdvFamRdv.DropDownHeight = 106
        cbo_RdvFamRdv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo_RdvFamRdv.DropDownWidth = 121
        cbo_RdvFamRdv.ImageList = Nothing
        cbo_RdvFamRdv.Item0ForeColor = System.Drawing.Color.Blue
        cbo_RdvFamRdv.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cbo_RdvFamRdv.LbtnButtonEnabled = False
        cbo_RdvFamRdv.Name = "cbo_RdvFamRdv"
        cbo_RdvFamRdv.RbtnButtonEnabled = False
        cbo_RdvFamRdv.SelectedKey = Nothing
        resources.ApplyResources(chk_FiltreRdv_Passe, "chk_FiltreRdv_Passe")
        chk_FiltreRdv_Passe.Name = "chk_FiltreRdv_Passe"
        resources.ApplyResources(chk_FiltreRdv_Mes, "chk_FiltreRdv_Mes")
        chk_FiltreRdv_Mes.Name = "chk_FiltreRdv_Mes"
        cbo_RdvOrganisateur.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(cbo_RdvOrganisateur, "cbo_RdvOrganisateur")
        cbo_RdvOrganisateur.DropDownHeight = 106
        cbo_RdvOrganisateur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo_RdvOrganisateur.DropDownWidth = 121
        cbo_RdvOrganisateur.ImageList = Nothing
        cbo_RdvOrganisateur.Item0ForeColor = System.Drawing.Color.Blue
        cbo_RdvOrganisateur.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cbo_RdvOrganisateur.LbtnButtonEnabled = False
        cbo_RdvOrganisateur.Name = "cbo_RdvOrganisateur"
        cbo_RdvOrganisateur.RbtnButtonEnabled = False
        cbo_RdvOrganisateur.SelectedKey = Nothing
        ong_ListeTaches.Controls.Add(gri_ListeTache)
        ong_ListeTaches.Controls.Add(ts_Tache)
        ong_ListeTaches.Controls.Add(pan_Tache)
        resources.ApplyResources(ong_ListeTaches, "ong_ListeTaches")
        ong_ListeTaches.Name = "ong_ListeTaches"
        ong_ListeTaches.UseVisualStyleBackColor = True
        gri_ListeTache.AlternatingBackColor = System.Drawing.Color.Lavender
        gri_ListeTache.BackColor = System.Drawing.Color.White
        gri_ListeTache.BackgroundColor = System.Drawing.Color.White
        gri_ListeTache.BorderStyle = System.Windows.Forms.BorderStyle.None
        gri_ListeTache.CaptionBackColor = System.Drawing.Color.Khaki
        resources.ApplyResources(gri_ListeTache, "gri_ListeTache")
        gri_ListeTache.CaptionForeColor = System.Drawing.SystemColors.WindowText
        gri_ListeTache.CaptionVisible = False
        gri_ListeTache.ContextMenuStrip = popr_ts_ListeTache
        gri_ListeTache.DataMember = ""
        gri_ListeTache.ExportBusyMessage = "Excel is busy. Please try later after closing Excel application."
        gri_ListeTache.ExportColumnHeaders = True
        gri_ListeTache.ExportLinesStepMessage = "Transfert des lignes #1 à #2"
        gri_ListeTache.ExportStartStepMessage = "Ouverture du tableur"
        gri_ListeTache.ExportWriteStepMessage = "Enregistrement du fichier sur disque dur"
        gri_ListeTache.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        gri_ListeTache.HeaderForeColor = System.Drawing.SystemColors.ControlText
        gri_ListeTache.Name = "gri_ListeTache"
        gri_ListeTache.PreferredColumnWidth = 50
        gri_ListeTache.PreferredRowHeight = 15
        gri_ListeTache.ReadOnly = True
        gri_ListeTache.RowHeaderWidth = 30
        gri_ListeTache.RowSelectionBackColor = System.Drawing.Color.LightBlue
        gri_ListeTache.RowSelectionForeColor = System.Drawing.Color.Black
        gri_ListeTache.SelectionBackColor = System.Drawing.Color.SteelBlue
        gri_ListeTache.SelectionForeColor = System.Drawing.Color.White
        popr_ts_ListeTache.ImageScalingSize = New System.Drawing.Size(20, 20)
        popr_ts_ListeTache.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauTache, Me.pop_ts_ModifierTache, Me.pop_ts_SupprimerTache})
        popr_ts_ListeTache.Name = "popr_ts_ListeAction"
        resources.ApplyResources(popr_ts_ListeTache, "popr_ts_ListeTache")
        pop_ts_NouveauTache.Name = "pop_ts_NouveauTache"
        resources.ApplyResources(pop_ts_NouveauTache, "pop_ts_NouveauTache")
        pop_ts_ModifierTache.Name = "pop_ts_ModifierTache"
        resources.ApplyResources(pop_ts_ModifierTache, "pop_ts_ModifierTache")
        pop_ts_SupprimerTache.Name = "pop_ts_SupprimerTache"
        resources.ApplyResources(pop_ts_SupprimerTache, "pop_ts_SupprimerTache")
        ts_Tache.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts_Tache.ImageScalingSize = New System.Drawing.Size(20, 20)
        ts_Tache.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Tache_Supprimer, Me.btn_ts_Tache_Modifier, Me.btn_ts_Tache_Nouveau, Me.lbl_ts_Tache_Titre})
        resources.ApplyResources(ts_Tache, "ts_Tache")
        ts_Tache.Name = "ts_Tache"
        btn_ts_Tache_Supprimer.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Tache_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        btn_ts_Tache_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(btn_ts_Tache_Supprimer, "btn_ts_Tache_Supprimer")
        btn_ts_Tache_Supprimer.Margin = New System.Windows.Forms.Padding(0, 1, 12, 2)
        btn_ts_Tache_Supprimer.Name = "btn_ts_Tache_Supprimer"
        btn_ts_Tache_Modifier.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Tache_Modifier.Image = My.Resources.resImages.modifier
        resources.ApplyResources(btn_ts_Tache_Modifier, "btn_ts_Tache_Modifier")
        btn_ts_Tache_Modifier.Name = "btn_ts_Tache_Modifier"
        btn_ts_Tache_Nouveau.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btn_ts_Tache_Nouveau.Image = My.Resources.resImages.creer
        resources.ApplyResources(btn_ts_Tache_Nouveau, "btn_ts_Tache_Nouveau")
        btn_ts_Tache_Nouveau.Name = "btn_ts_Tache_Nouveau"
        lbl_ts_Tache_Titre.Name = "lbl_ts_Tache_Titre"
        resources.ApplyResources(lbl_ts_Tache_Titre, "lbl_ts_Tache_Titre")
        pan_Tache.BackColor = System.Drawing.Color.Transparent
        pan_Tache.Controls.Add(PictureBox10)
        pan_Tache.Controls.Add(PictureBox9)
        pan_Tache.Controls.Add(PictureBox8)
        pan_Tache.Controls.Add(PictureBox7)
        pan_Tache.Controls.Add(PictureBox6)
        pan_Tache.Controls.Add(chk_FiltreTache_Abandonne)
        pan_Tache.Controls.Add(cbo_TacheTypeTache)
        pan_Tache.Controls.Add(chk_FiltreTache_Mes)
        pan_Tache.Controls.Add(cbo_TacheProprietaire)
        pan_Tache.Controls.Add(chk_FiltreTache_Termine)
        pan_Tache.Controls.Add(chk_FiltreTache_Attente)
        pan_Tache.Controls.Add(chk_FiltreTache_EnCours)
        pan_Tache.Controls.Add(chk_FiltreTache_NonCommence)
        resources.ApplyResources(pan_Tache, "pan_Tache")
        pan_Tache.Name = "pan_Tache"
        resources.ApplyResources(PictureBox10, "PictureBox10")
        PictureBox10.Name = "PictureBox10"
        PictureBox10.TabStop = False
        resources.ApplyResources(PictureBox9, "PictureBox9")
        PictureBox9.Name = "PictureBox9"
        PictureBox9.TabStop = False
        resources.ApplyResources(PictureBox8, "PictureBox8")
        PictureBox8.Name = "PictureBox8"
        PictureBox8.TabStop = False
        resources.ApplyResources(PictureBox7, "PictureBox7")
        PictureBox7.Name = "PictureBox7"
        PictureBox7.TabStop = False
        resources.ApplyResources(PictureBox6, "PictureBox6")
        PictureBox6.Name = "PictureBox6"
        PictureBox6.TabStop = False
        resources.ApplyResources(chk_FiltreTache_Abandonne, "chk_FiltreTache_Abandonne")
        chk_FiltreTache_Abandonne.Name = "chk_FiltreTache_Abandonne"
        cbo_TacheTypeTache.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(cbo_TacheTypeTache, "cbo_TacheTypeTache")
        cbo_TacheTypeTache.DropDownHeight = 106
        cbo_TacheTypeTache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo_TacheTypeTache.DropDownWidth = 121
        cbo_TacheTypeTache.ImageList = Nothing
        cbo_TacheTypeTache.Item0ForeColor = System.Drawing.Color.Blue
        cbo_TacheTypeTache.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cbo_TacheTypeTache.LbtnButtonEnabled = False
        cbo_TacheTypeTache.Name = "cbo_TacheTypeTache"
        cbo_TacheTypeTache.RbtnButtonEnabled = False
        cbo_TacheTypeTache.SelectedKey = Nothing
        resources.ApplyResources(chk_FiltreTache_Mes, "chk_FiltreTache_Mes")
    End Sub

End Class
