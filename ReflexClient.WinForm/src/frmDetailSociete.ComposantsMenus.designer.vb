Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        'NOTE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailSociete))
        '
        'chk_FiltreTache_Mes
        '
        Me.chk_FiltreTache_Mes.Name = "chk_FiltreTache_Mes"
        '
        'cbo_TacheProprietaire
        '
        Me.cbo_TacheProprietaire.BoxRoBackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        resources.ApplyResources(Me.cbo_TacheProprietaire, "cbo_TacheProprietaire")
        Me.cbo_TacheProprietaire.DropDownHeight = 106
        Me.cbo_TacheProprietaire.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_TacheProprietaire.DropDownWidth = 121
        Me.cbo_TacheProprietaire.ImageList = Nothing
        Me.cbo_TacheProprietaire.Item0ForeColor = System.Drawing.Color.Blue
        Me.cbo_TacheProprietaire.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbo_TacheProprietaire.LbtnButtonEnabled = False
        Me.cbo_TacheProprietaire.Name = "cbo_TacheProprietaire"
        Me.cbo_TacheProprietaire.RbtnButtonEnabled = False
        Me.cbo_TacheProprietaire.SelectedKey = Nothing
        '
        'chk_FiltreTache_Termine
        '
        resources.ApplyResources(Me.chk_FiltreTache_Termine, "chk_FiltreTache_Termine")
        Me.chk_FiltreTache_Termine.Name = "chk_FiltreTache_Termine"
        '
        'chk_FiltreTache_Attente
        '
        resources.ApplyResources(Me.chk_FiltreTache_Attente, "chk_FiltreTache_Attente")
        Me.chk_FiltreTache_Attente.Name = "chk_FiltreTache_Attente"
        '
        'chk_FiltreTache_EnCours
        '
        resources.ApplyResources(Me.chk_FiltreTache_EnCours, "chk_FiltreTache_EnCours")
        Me.chk_FiltreTache_EnCours.Name = "chk_FiltreTache_EnCours"
        '
        'chk_FiltreTache_NonCommence
        '
        resources.ApplyResources(Me.chk_FiltreTache_NonCommence, "chk_FiltreTache_NonCommence")
        Me.chk_FiltreTache_NonCommence.Name = "chk_FiltreTache_NonCommence"
        '
        'ong_Cubes
        '
        Me.ong_Cubes.BackColor = System.Drawing.Color.Transparent
        Me.ong_Cubes.Controls.Add(Me.SplitContainer_Devis)
        Me.ong_Cubes.Controls.Add(Me.pan_ListesCubes)
        resources.ApplyResources(Me.ong_Cubes, "ong_Cubes")
        Me.ong_Cubes.Name = "ong_Cubes"
        Me.ong_Cubes.UseVisualStyleBackColor = True
        '
        'pan_ListesCubes
        '
        Me.pan_ListesCubes.BackColor = System.Drawing.Color.Transparent
        Me.pan_ListesCubes.Controls.Add(Me.rad_CubesPartage)
        Me.pan_ListesCubes.Controls.Add(Me.rad_CubesReference)
        Me.pan_ListesCubes.Controls.Add(Me.rad_CubesPerso)
        Me.pan_ListesCubes.Controls.Add(Me.lbl_ListeCubes)
        resources.ApplyResources(Me.pan_ListesCubes, "pan_ListesCubes")
        Me.pan_ListesCubes.Name = "pan_ListesCubes"
        '
        'rad_CubesPartage
        '
        resources.ApplyResources(Me.rad_CubesPartage, "rad_CubesPartage")
        Me.rad_CubesPartage.Name = "rad_CubesPartage"
        Me.rad_CubesPartage.TabStop = True
        Me.rad_CubesPartage.UseVisualStyleBackColor = True
        '
        'rad_CubesReference
        '
        resources.ApplyResources(Me.rad_CubesReference, "rad_CubesReference")
        Me.rad_CubesReference.Name = "rad_CubesReference"
        Me.rad_CubesReference.TabStop = True
        Me.rad_CubesReference.UseVisualStyleBackColor = True
        '
        'rad_CubesPerso
        '
        resources.ApplyResources(Me.rad_CubesPerso, "rad_CubesPerso")
        Me.rad_CubesPerso.Name = "rad_CubesPerso"
        Me.rad_CubesPerso.TabStop = True
        Me.rad_CubesPerso.UseVisualStyleBackColor = True
        '
        'lbl_ListeCubes
        '
        resources.ApplyResources(Me.lbl_ListeCubes, "lbl_ListeCubes")
        Me.lbl_ListeCubes.Name = "lbl_ListeCubes"
        '
        'mnur_Principal
        '
        Me.mnur_Principal.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnur_Principal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnut_Fichier, Me.mnut_Edition, Me.mnut_Affichage, Me.mnut_Groupe, Me.mnut_Etablis, Me.mnut_Filiales, Me.mnut_Contacts, Me.mnut_Rdv, Me.mnut_Taches, Me.mnut_Opportunites, Me.mnut_Partenaires, Me.mnut_Concurrents, Me.mnut_Memo, Me.mnut_Cube})
        resources.ApplyResources(Me.mnur_Principal, "mnur_Principal")
        Me.mnur_Principal.Name = "mnur_Principal"
        '
        'mnut_Fichier
        '
        Me.mnut_Fichier.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Enregistrer_Fermer, Me.mnu_Enregistrer, Me.mnu_Enregistrer_Nouveau, Me.mnu_sep_Fichier_1, Me.mnu_Supprimer, Me.mnu_Reactiver, Me.mnu_sep_Fichier_2, Me.mnu_Configurer_Impression, Me.mnu_Apercu, Me.mnu_Imprimer, Me.mnu_sep_Fichier_3, Me.mnu_Quitter})
        Me.mnut_Fichier.MergeIndex = 0
        Me.mnut_Fichier.Name = "mnut_Fichier"
        resources.ApplyResources(Me.mnut_Fichier, "mnut_Fichier")
        '
        'mnu_Enregistrer_Fermer
        '
        Me.mnu_Enregistrer_Fermer.MergeIndex = 0
        Me.mnu_Enregistrer_Fermer.Name = "mnu_Enregistrer_Fermer"
        resources.ApplyResources(Me.mnu_Enregistrer_Fermer, "mnu_Enregistrer_Fermer")
        '
        'mnu_Enregistrer
        '
        Me.mnu_Enregistrer.MergeIndex = 1
        Me.mnu_Enregistrer.Name = "mnu_Enregistrer"
        resources.ApplyResources(Me.mnu_Enregistrer, "mnu_Enregistrer")
        '
        'mnu_Enregistrer_Nouveau
        '
        Me.mnu_Enregistrer_Nouveau.MergeIndex = 2
        Me.mnu_Enregistrer_Nouveau.Name = "mnu_Enregistrer_Nouveau"
        resources.ApplyResources(Me.mnu_Enregistrer_Nouveau, "mnu_Enregistrer_Nouveau")
        '
        'mnu_sep_Fichier_1
        '
        Me.mnu_sep_Fichier_1.MergeIndex = 3
        Me.mnu_sep_Fichier_1.Name = "mnu_sep_Fichier_1"
        resources.ApplyResources(Me.mnu_sep_Fichier_1, "mnu_sep_Fichier_1")
        '
        'mnu_Supprimer
        '
        Me.mnu_Supprimer.MergeIndex = 4
        Me.mnu_Supprimer.Name = "mnu_Supprimer"
        resources.ApplyResources(Me.mnu_Supprimer, "mnu_Supprimer")
        '
        'mnu_Reactiver
        '
        Me.mnu_Reactiver.MergeIndex = 5
        Me.mnu_Reactiver.Name = "mnu_Reactiver"
        resources.ApplyResources(Me.mnu_Reactiver, "mnu_Reactiver")
        '
        'mnu_sep_Fichier_2
        '
        Me.mnu_sep_Fichier_2.MergeIndex = 6
        Me.mnu_sep_Fichier_2.Name = "mnu_sep_Fichier_2"
        resources.ApplyResources(Me.mnu_sep_Fichier_2, "mnu_sep_Fichier_2")
        '
        'mnu_Configurer_Impression
        '
        Me.mnu_Configurer_Impression.MergeIndex = 7
        Me.mnu_Configurer_Impression.Name = "mnu_Configurer_Impression"
        resources.ApplyResources(Me.mnu_Configurer_Impression, "mnu_Configurer_Impression")
        '
        'mnu_Apercu
        '
        Me.mnu_Apercu.MergeIndex = 8
        Me.mnu_Apercu.Name = "mnu_Apercu"
        resources.ApplyResources(Me.mnu_Apercu, "mnu_Apercu")
        '
        'mnu_Imprimer
        '
        Me.mnu_Imprimer.MergeIndex = 9
        Me.mnu_Imprimer.Name = "mnu_Imprimer"
        resources.ApplyResources(Me.mnu_Imprimer, "mnu_Imprimer")
        '
        'mnu_sep_Fichier_3
        '
        Me.mnu_sep_Fichier_3.MergeIndex = 10
        Me.mnu_sep_Fichier_3.Name = "mnu_sep_Fichier_3"
        resources.ApplyResources(Me.mnu_sep_Fichier_3, "mnu_sep_Fichier_3")
        '
        'mnu_Quitter
        '
        Me.mnu_Quitter.MergeIndex = 11
        Me.mnu_Quitter.Name = "mnu_Quitter"
        resources.ApplyResources(Me.mnu_Quitter, "mnu_Quitter")
        '
        'mnut_Edition
        '
        Me.mnut_Edition.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Couper, Me.mnu_Copier, Me.mnu_Coller, Me.mnu_sep_Edition_1, Me.mnu_SelectionnerTout})
        Me.mnut_Edition.MergeIndex = 1
        Me.mnut_Edition.Name = "mnut_Edition"
        resources.ApplyResources(Me.mnut_Edition, "mnut_Edition")
        '
        'mnu_Couper
        '
        Me.mnu_Couper.MergeIndex = 0
        Me.mnu_Couper.Name = "mnu_Couper"
        resources.ApplyResources(Me.mnu_Couper, "mnu_Couper")
        '
        'mnu_Copier
        '
        Me.mnu_Copier.MergeIndex = 1
        Me.mnu_Copier.Name = "mnu_Copier"
        resources.ApplyResources(Me.mnu_Copier, "mnu_Copier")
        '
        'mnu_Coller
        '
        Me.mnu_Coller.MergeIndex = 2
        Me.mnu_Coller.Name = "mnu_Coller"
        resources.ApplyResources(Me.mnu_Coller, "mnu_Coller")
        '
        'mnu_sep_Edition_1
        '
        Me.mnu_sep_Edition_1.MergeIndex = 3
        Me.mnu_sep_Edition_1.Name = "mnu_sep_Edition_1"
        resources.ApplyResources(Me.mnu_sep_Edition_1, "mnu_sep_Edition_1")
        '
        'mnu_SelectionnerTout
        '
        Me.mnu_SelectionnerTout.MergeIndex = 4
        Me.mnu_SelectionnerTout.Name = "mnu_SelectionnerTout"
        resources.ApplyResources(Me.mnu_SelectionnerTout, "mnu_SelectionnerTout")
        '
        'mnut_Affichage
        '
        Me.mnut_Affichage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerA, Me.mnu_sep_Affichage_1, Me.mnu_Precedent, Me.mnu_Suivant, Me.mnu_sep_Affichage_2, Me.mnu_BarreOutlook, Me.mnu_BarreOutils, Me.mnu_BarreStatut})
        Me.mnut_Affichage.MergeIndex = 2
        Me.mnut_Affichage.Name = "mnut_Affichage"
        resources.ApplyResources(Me.mnut_Affichage, "mnut_Affichage")
        '
        'mnu_AllerA
        '
        Me.mnu_AllerA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AllerGeneral, Me.mnu_AllerGroupe, Me.mnu_AllerEtablis, Me.mnu_AllerFiliales, Me.mnu_AllerContacts, Me.mnu_AllerOpportunites, Me.mnu_AllerRdv, Me.mnu_AllerTache, Me.mnu_AllerPartenaires, Me.mnu_AllerConcurrents})
        Me.mnu_AllerA.MergeIndex = 0
        Me.mnu_AllerA.Name = "mnu_AllerA"
        resources.ApplyResources(Me.mnu_AllerA, "mnu_AllerA")
        '
        'mnu_AllerGeneral
        '
        Me.mnu_AllerGeneral.MergeIndex = 0
        Me.mnu_AllerGeneral.Name = "mnu_AllerGeneral"
        resources.ApplyResources(Me.mnu_AllerGeneral, "mnu_AllerGeneral")
        '
        'mnu_AllerGroupe
        '
        Me.mnu_AllerGroupe.Name = "mnu_AllerGroupe"
        resources.ApplyResources(Me.mnu_AllerGroupe, "mnu_AllerGroupe")
        '
        'mnu_AllerEtablis
        '
        Me.mnu_AllerEtablis.MergeIndex = 1
        Me.mnu_AllerEtablis.Name = "mnu_AllerEtablis"
        resources.ApplyResources(Me.mnu_AllerEtablis, "mnu_AllerEtablis")
        '
        'mnu_AllerFiliales
        '
        Me.mnu_AllerFiliales.MergeIndex = 2
        Me.mnu_AllerFiliales.Name = "mnu_AllerFiliales"
        resources.ApplyResources(Me.mnu_AllerFiliales, "mnu_AllerFiliales")
        '
        'mnu_AllerContacts
        '
        Me.mnu_AllerContacts.MergeIndex = 3
        Me.mnu_AllerContacts.Name = "mnu_AllerContacts"
        resources.ApplyResources(Me.mnu_AllerContacts, "mnu_AllerContacts")
        '
        'mnu_AllerOpportunites
        '
        Me.mnu_AllerOpportunites.MergeIndex = 4
        Me.mnu_AllerOpportunites.Name = "mnu_AllerOpportunites"
        resources.ApplyResources(Me.mnu_AllerOpportunites, "mnu_AllerOpportunites")
        '
        'mnu_AllerRdv
        '
        Me.mnu_AllerRdv.MergeIndex = 5
        Me.mnu_AllerRdv.Name = "mnu_AllerRdv"
        resources.ApplyResources(Me.mnu_AllerRdv, "mnu_AllerRdv")
        '
        'mnu_AllerTache
        '
        Me.mnu_AllerTache.Name = "mnu_AllerTache"
        resources.ApplyResources(Me.mnu_AllerTache, "mnu_AllerTache")
        '
        'mnu_AllerPartenaires
        '
        Me.mnu_AllerPartenaires.MergeIndex = 6
        Me.mnu_AllerPartenaires.Name = "mnu_AllerPartenaires"
        resources.ApplyResources(Me.mnu_AllerPartenaires, "mnu_AllerPartenaires")
        '
        'mnu_AllerConcurrents
        '
        Me.mnu_AllerConcurrents.MergeIndex = 7
        Me.mnu_AllerConcurrents.Name = "mnu_AllerConcurrents"
        resources.ApplyResources(Me.mnu_AllerConcurrents, "mnu_AllerConcurrents")
        '
        'mnu_sep_Affichage_1
        '
        Me.mnu_sep_Affichage_1.MergeIndex = 1
        Me.mnu_sep_Affichage_1.Name = "mnu_sep_Affichage_1"
        resources.ApplyResources(Me.mnu_sep_Affichage_1, "mnu_sep_Affichage_1")
        '
        'mnu_Precedent
        '
        Me.mnu_Precedent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Element_Precedent, Me.mnu_Element_Premier})
        Me.mnu_Precedent.MergeIndex = 2
        Me.mnu_Precedent.Name = "mnu_Precedent"
        resources.ApplyResources(Me.mnu_Precedent, "mnu_Precedent")
        '
        'mnu_Element_Precedent
        '
        Me.mnu_Element_Precedent.MergeIndex = 0
        Me.mnu_Element_Precedent.Name = "mnu_Element_Precedent"
        resources.ApplyResources(Me.mnu_Element_Precedent, "mnu_Element_Precedent")
        '
        'mnu_Element_Premier
        '
        Me.mnu_Element_Premier.MergeIndex = 1
        Me.mnu_Element_Premier.Name = "mnu_Element_Premier"
        resources.ApplyResources(Me.mnu_Element_Premier, "mnu_Element_Premier")
        '
        'mnu_Suivant
        '
        Me.mnu_Suivant.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Element_Suivant, Me.mnu_Element_Dernier})
        Me.mnu_Suivant.MergeIndex = 3
        Me.mnu_Suivant.Name = "mnu_Suivant"
        resources.ApplyResources(Me.mnu_Suivant, "mnu_Suivant")
        '
        'mnu_Element_Suivant
        '
        Me.mnu_Element_Suivant.MergeIndex = 0
        Me.mnu_Element_Suivant.Name = "mnu_Element_Suivant"
        resources.ApplyResources(Me.mnu_Element_Suivant, "mnu_Element_Suivant")
        '
        'mnu_Element_Dernier
        '
        Me.mnu_Element_Dernier.MergeIndex = 1
        Me.mnu_Element_Dernier.Name = "mnu_Element_Dernier"
        resources.ApplyResources(Me.mnu_Element_Dernier, "mnu_Element_Dernier")
        '
        'mnu_sep_Affichage_2
        '
        Me.mnu_sep_Affichage_2.MergeIndex = 4
        Me.mnu_sep_Affichage_2.Name = "mnu_sep_Affichage_2"
        resources.ApplyResources(Me.mnu_sep_Affichage_2, "mnu_sep_Affichage_2")
        '
        'mnu_BarreOutlook
        '
        Me.mnu_BarreOutlook.MergeIndex = 5
        Me.mnu_BarreOutlook.Name = "mnu_BarreOutlook"
        resources.ApplyResources(Me.mnu_BarreOutlook, "mnu_BarreOutlook")
        '
        'mnu_BarreOutils
        '
        Me.mnu_BarreOutils.MergeIndex = 6
        Me.mnu_BarreOutils.Name = "mnu_BarreOutils"
        resources.ApplyResources(Me.mnu_BarreOutils, "mnu_BarreOutils")
        '
        'mnu_BarreStatut
        '
        Me.mnu_BarreStatut.MergeIndex = 7
        Me.mnu_BarreStatut.Name = "mnu_BarreStatut"
        resources.ApplyResources(Me.mnu_BarreStatut, "mnu_BarreStatut")
        '
        'mnut_Groupe
        '
        Me.mnut_Groupe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ModifierSocieteGroupe})
        Me.mnut_Groupe.Name = "mnut_Groupe"
        resources.ApplyResources(Me.mnut_Groupe, "mnut_Groupe")
        '
        'mnu_ModifierSocieteGroupe
        '
        Me.mnu_ModifierSocieteGroupe.MergeIndex = 1
        Me.mnu_ModifierSocieteGroupe.Name = "mnu_ModifierSocieteGroupe"
        resources.ApplyResources(Me.mnu_ModifierSocieteGroupe, "mnu_ModifierSocieteGroupe")
        '
        'mnut_Etablis
        '
        Me.mnut_Etablis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauEtablis, Me.mnu_ModifierEtablis, Me.mnu_SupprimerEtablis})
        Me.mnut_Etablis.MergeIndex = 3
        Me.mnut_Etablis.Name = "mnut_Etablis"
        resources.ApplyResources(Me.mnut_Etablis, "mnut_Etablis")
        '
        'mnu_NouveauEtablis
        '
        Me.mnu_NouveauEtablis.MergeIndex = 0
        Me.mnu_NouveauEtablis.Name = "mnu_NouveauEtablis"
        resources.ApplyResources(Me.mnu_NouveauEtablis, "mnu_NouveauEtablis")
        '
        'mnu_ModifierEtablis
        '
        Me.mnu_ModifierEtablis.MergeIndex = 1
        Me.mnu_ModifierEtablis.Name = "mnu_ModifierEtablis"
        resources.ApplyResources(Me.mnu_ModifierEtablis, "mnu_ModifierEtablis")
        '
        'mnu_SupprimerEtablis
        '
        Me.mnu_SupprimerEtablis.MergeIndex = 2
        Me.mnu_SupprimerEtablis.Name = "mnu_SupprimerEtablis"
        resources.ApplyResources(Me.mnu_SupprimerEtablis, "mnu_SupprimerEtablis")
        '
        'mnut_Filiales
        '
        Me.mnut_Filiales.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauFiliale, Me.mnu_ModifierFiliale, Me.mnu_SupprimerFiliale, Me.mnu_sep_Filiales_1, Me.mnu_RecentrerFiliale})
        Me.mnut_Filiales.MergeIndex = 4
        Me.mnut_Filiales.Name = "mnut_Filiales"
        resources.ApplyResources(Me.mnut_Filiales, "mnut_Filiales")
        '
        'mnu_NouveauFiliale
        '
        Me.mnu_NouveauFiliale.MergeIndex = 0
        Me.mnu_NouveauFiliale.Name = "mnu_NouveauFiliale"
        resources.ApplyResources(Me.mnu_NouveauFiliale, "mnu_NouveauFiliale")
        '
        'mnu_ModifierFiliale
        '
        Me.mnu_ModifierFiliale.MergeIndex = 1
        Me.mnu_ModifierFiliale.Name = "mnu_ModifierFiliale"
        resources.ApplyResources(Me.mnu_ModifierFiliale, "mnu_ModifierFiliale")
        '
        'mnu_SupprimerFiliale
        '
        Me.mnu_SupprimerFiliale.MergeIndex = 2
        Me.mnu_SupprimerFiliale.Name = "mnu_SupprimerFiliale"
        resources.ApplyResources(Me.mnu_SupprimerFiliale, "mnu_SupprimerFiliale")
        '
        'mnu_sep_Filiales_1
        '
        Me.mnu_sep_Filiales_1.MergeIndex = 3
        Me.mnu_sep_Filiales_1.Name = "mnu_sep_Filiales_1"
        resources.ApplyResources(Me.mnu_sep_Filiales_1, "mnu_sep_Filiales_1")
        '
        'mnu_RecentrerFiliale
        '
        Me.mnu_RecentrerFiliale.MergeIndex = 4
        Me.mnu_RecentrerFiliale.Name = "mnu_RecentrerFiliale"
        resources.ApplyResources(Me.mnu_RecentrerFiliale, "mnu_RecentrerFiliale")
        '
        'mnut_Contacts
        '
        Me.mnut_Contacts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauContact, Me.mnu_ModifierContact, Me.mnu_SupprimerContact, Me.mnu_sep_Contacts_1, Me.mnu_AjouterFavorisContacts, Me.mnu_RetirerFavorisContact})
        Me.mnut_Contacts.MergeIndex = 5
        Me.mnut_Contacts.Name = "mnut_Contacts"
        resources.ApplyResources(Me.mnut_Contacts, "mnut_Contacts")
        '
        'mnu_NouveauContact
        '
        Me.mnu_NouveauContact.MergeIndex = 0
        Me.mnu_NouveauContact.Name = "mnu_NouveauContact"
        resources.ApplyResources(Me.mnu_NouveauContact, "mnu_NouveauContact")
        '
        'mnu_ModifierContact
        '
        Me.mnu_ModifierContact.MergeIndex = 1
        Me.mnu_ModifierContact.Name = "mnu_ModifierContact"
        resources.ApplyResources(Me.mnu_ModifierContact, "mnu_ModifierContact")
        '
        'mnu_SupprimerContact
        '
        Me.mnu_SupprimerContact.MergeIndex = 2
        Me.mnu_SupprimerContact.Name = "mnu_SupprimerContact"
        resources.ApplyResources(Me.mnu_SupprimerContact, "mnu_SupprimerContact")
        '
        'mnu_sep_Contacts_1
        '
        Me.mnu_sep_Contacts_1.MergeIndex = 3
        Me.mnu_sep_Contacts_1.Name = "mnu_sep_Contacts_1"
        resources.ApplyResources(Me.mnu_sep_Contacts_1, "mnu_sep_Contacts_1")
        '
        'mnu_AjouterFavorisContacts
        '
        Me.mnu_AjouterFavorisContacts.MergeIndex = 4
        Me.mnu_AjouterFavorisContacts.Name = "mnu_AjouterFavorisContacts"
        resources.ApplyResources(Me.mnu_AjouterFavorisContacts, "mnu_AjouterFavorisContacts")
        '
        'mnu_RetirerFavorisContact
        '
        Me.mnu_RetirerFavorisContact.MergeIndex = 5
        Me.mnu_RetirerFavorisContact.Name = "mnu_RetirerFavorisContact"
        resources.ApplyResources(Me.mnu_RetirerFavorisContact, "mnu_RetirerFavorisContact")
        '
        'mnut_Rdv
        '
        Me.mnut_Rdv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauRdv, Me.mnu_ModifierRdv, Me.mnu_SupprimerRdv})
        Me.mnut_Rdv.MergeIndex = 6
        Me.mnut_Rdv.Name = "mnut_Rdv"
        resources.ApplyResources(Me.mnut_Rdv, "mnut_Rdv")
        '
        'mnu_NouveauRdv
        '
        Me.mnu_NouveauRdv.MergeIndex = 0
        Me.mnu_NouveauRdv.Name = "mnu_NouveauRdv"
        resources.ApplyResources(Me.mnu_NouveauRdv, "mnu_NouveauRdv")
        '
        'mnu_ModifierRdv
        '
        Me.mnu_ModifierRdv.MergeIndex = 1
        Me.mnu_ModifierRdv.Name = "mnu_ModifierRdv"
        resources.ApplyResources(Me.mnu_ModifierRdv, "mnu_ModifierRdv")
        '
        'mnu_SupprimerRdv
        '
        Me.mnu_SupprimerRdv.MergeIndex = 2
        Me.mnu_SupprimerRdv.Name = "mnu_SupprimerRdv"
        resources.ApplyResources(Me.mnu_SupprimerRdv, "mnu_SupprimerRdv")
        '
        'mnut_Taches
        '
        Me.mnut_Taches.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauTache, Me.mnu_ModifierTache, Me.mnu_SupprimerTache})
        Me.mnut_Taches.Name = "mnut_Taches"
        resources.ApplyResources(Me.mnut_Taches, "mnut_Taches")
        '
        'mnu_NouveauTache
        '
        Me.mnu_NouveauTache.Name = "mnu_NouveauTache"
        resources.ApplyResources(Me.mnu_NouveauTache, "mnu_NouveauTache")
        '
        'mnu_ModifierTache
        '
        Me.mnu_ModifierTache.Name = "mnu_ModifierTache"
        resources.ApplyResources(Me.mnu_ModifierTache, "mnu_ModifierTache")
        '
        'mnu_SupprimerTache
        '
        Me.mnu_SupprimerTache.Name = "mnu_SupprimerTache"
        resources.ApplyResources(Me.mnu_SupprimerTache, "mnu_SupprimerTache")
        '
        'mnut_Opportunites
        '
        Me.mnut_Opportunites.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauOpportunite, Me.mnu_ModifierOpportunite, Me.mnu_SupprimerOpportunite})
        Me.mnut_Opportunites.MergeIndex = 7
        Me.mnut_Opportunites.Name = "mnut_Opportunites"
        resources.ApplyResources(Me.mnut_Opportunites, "mnut_Opportunites")
        '
        'mnu_NouveauOpportunite
        '
        Me.mnu_NouveauOpportunite.MergeIndex = 0
        Me.mnu_NouveauOpportunite.Name = "mnu_NouveauOpportunite"
        resources.ApplyResources(Me.mnu_NouveauOpportunite, "mnu_NouveauOpportunite")
        '
        'mnu_ModifierOpportunite
        '
        Me.mnu_ModifierOpportunite.MergeIndex = 1
        Me.mnu_ModifierOpportunite.Name = "mnu_ModifierOpportunite"
        resources.ApplyResources(Me.mnu_ModifierOpportunite, "mnu_ModifierOpportunite")
        '
        'mnu_SupprimerOpportunite
        '
        Me.mnu_SupprimerOpportunite.MergeIndex = 2
        Me.mnu_SupprimerOpportunite.Name = "mnu_SupprimerOpportunite"
        resources.ApplyResources(Me.mnu_SupprimerOpportunite, "mnu_SupprimerOpportunite")
        '
        'mnut_Partenaires
        '
        Me.mnut_Partenaires.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ModifierPartenaire})
        Me.mnut_Partenaires.MergeIndex = 8
        Me.mnut_Partenaires.Name = "mnut_Partenaires"
        resources.ApplyResources(Me.mnut_Partenaires, "mnut_Partenaires")
        '
        'mnu_ModifierPartenaire
        '
        Me.mnu_ModifierPartenaire.MergeIndex = 0
        Me.mnu_ModifierPartenaire.Name = "mnu_ModifierPartenaire"
        resources.ApplyResources(Me.mnu_ModifierPartenaire, "mnu_ModifierPartenaire")
        '
        'mnut_Concurrents
        '
        Me.mnut_Concurrents.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_ModifierConcurrent})
        Me.mnut_Concurrents.MergeIndex = 9
        Me.mnut_Concurrents.Name = "mnut_Concurrents"
        resources.ApplyResources(Me.mnut_Concurrents, "mnut_Concurrents")
        '
        'mnu_ModifierConcurrent
        '
        Me.mnu_ModifierConcurrent.MergeIndex = 0
        Me.mnu_ModifierConcurrent.Name = "mnu_ModifierConcurrent"
        resources.ApplyResources(Me.mnu_ModifierConcurrent, "mnu_ModifierConcurrent")
        '
        'mnut_Memo
        '
        Me.mnut_Memo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_NouveauMemo, Me.mnu_ModifierMemo, Me.mnu_SupprimerMemo})
        Me.mnut_Memo.MergeIndex = 10
        Me.mnut_Memo.Name = "mnut_Memo"
        resources.ApplyResources(Me.mnut_Memo, "mnut_Memo")
        '
        'mnu_NouveauMemo
        '
        Me.mnu_NouveauMemo.MergeIndex = 0
        Me.mnu_NouveauMemo.Name = "mnu_NouveauMemo"
        resources.ApplyResources(Me.mnu_NouveauMemo, "mnu_NouveauMemo")
        '
        'mnu_ModifierMemo
        '
        Me.mnu_ModifierMemo.MergeIndex = 1
        Me.mnu_ModifierMemo.Name = "mnu_ModifierMemo"
        resources.ApplyResources(Me.mnu_ModifierMemo, "mnu_ModifierMemo")
        '
        'mnu_SupprimerMemo
        '
        Me.mnu_SupprimerMemo.MergeIndex = 2
        Me.mnu_SupprimerMemo.Name = "mnu_SupprimerMemo"
        resources.ApplyResources(Me.mnu_SupprimerMemo, "mnu_SupprimerMemo")
        '
        'mnut_Cube
        '
        Me.mnut_Cube.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_VoirCube, Me.mnu_NouveauCube, Me.mnu_ModifierCube, Me.mnu_SupprimerCube, Me.mnu_Cube_Sep1, Me.mnu_VoirListeCube, Me.mnu_NouveauListeCube, Me.mnu_ModifierListeCube, Me.mnu_SupprimerListeCube})
        Me.mnut_Cube.Name = "mnut_Cube"
        resources.ApplyResources(Me.mnut_Cube, "mnut_Cube")
        '
        'mnu_VoirCube
        '
        Me.mnu_VoirCube.Image = My.Resources.resImages.cube
        Me.mnu_VoirCube.Name = "mnu_VoirCube"
        resources.ApplyResources(Me.mnu_VoirCube, "mnu_VoirCube")
        '
        'mnu_NouveauCube
        '
        Me.mnu_NouveauCube.Image = My.Resources.resImages.creer
        Me.mnu_NouveauCube.Name = "mnu_NouveauCube"
        resources.ApplyResources(Me.mnu_NouveauCube, "mnu_NouveauCube")
        '
        'mnu_ModifierCube
        '
        Me.mnu_ModifierCube.Image = My.Resources.resImages.modifier
        Me.mnu_ModifierCube.Name = "mnu_ModifierCube"
        resources.ApplyResources(Me.mnu_ModifierCube, "mnu_ModifierCube")
        '
        'mnu_SupprimerCube
        '
        Me.mnu_SupprimerCube.Image = My.Resources.resImages.supprimer
        Me.mnu_SupprimerCube.Name = "mnu_SupprimerCube"
        resources.ApplyResources(Me.mnu_SupprimerCube, "mnu_SupprimerCube")
        '
        'mnu_Cube_Sep1
        '
        Me.mnu_Cube_Sep1.Name = "mnu_Cube_Sep1"
        resources.ApplyResources(Me.mnu_Cube_Sep1, "mnu_Cube_Sep1")
        '
        'mnu_VoirListeCube
        '
        Me.mnu_VoirListeCube.Image = My.Resources.resImages.Liste
        Me.mnu_VoirListeCube.Name = "mnu_VoirListeCube"
        resources.ApplyResources(Me.mnu_VoirListeCube, "mnu_VoirListeCube")
        '
        'mnu_NouveauListeCube
        '
        Me.mnu_NouveauListeCube.Image = My.Resources.resImages.creer
        Me.mnu_NouveauListeCube.Name = "mnu_NouveauListeCube"
        resources.ApplyResources(Me.mnu_NouveauListeCube, "mnu_NouveauListeCube")
        '
        'mnu_ModifierListeCube
        '
        Me.mnu_ModifierListeCube.Image = My.Resources.resImages.modifier
        Me.mnu_ModifierListeCube.Name = "mnu_ModifierListeCube"
        resources.ApplyResources(Me.mnu_ModifierListeCube, "mnu_ModifierListeCube")
        '
        'mnu_SupprimerListeCube
        '
        Me.mnu_SupprimerListeCube.Image = My.Resources.resImages.supprimer
        Me.mnu_SupprimerListeCube.Name = "mnu_SupprimerListeCube"
        resources.ApplyResources(Me.mnu_SupprimerListeCube, "mnu_SupprimerListeCube")
        '
        'popr_ts_DiagramFiliale
        '
        Me.popr_ts_DiagramFiliale.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popr_ts_DiagramFiliale.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pop_ts_NouveauFiliale, Me.pop_ts_ModifierFiliale, Me.pop_ts_SupprimerFiliale, Me.pop_ts_RecentrerFiliale})
        Me.popr_ts_DiagramFiliale.Name = "popr_ts_DiagramFiliale"
        resources.ApplyResources(Me.popr_ts_DiagramFiliale, "popr_ts_DiagramFiliale")
        '
        'pop_ts_NouveauFiliale
        '
        Me.pop_ts_NouveauFiliale.Name = "pop_ts_NouveauFiliale"
        resources.ApplyResources(Me.pop_ts_NouveauFiliale, "pop_ts_NouveauFiliale")
        '
        'pop_ts_ModifierFiliale
        '
        Me.pop_ts_ModifierFiliale.Name = "pop_ts_ModifierFiliale"
        resources.ApplyResources(Me.pop_ts_ModifierFiliale, "pop_ts_ModifierFiliale")
        '
        'pop_ts_SupprimerFiliale
        '
        Me.pop_ts_SupprimerFiliale.Name = "pop_ts_SupprimerFiliale"
        resources.ApplyResources(Me.pop_ts_SupprimerFiliale, "pop_ts_SupprimerFiliale")
        '
        'pop_ts_RecentrerFiliale
        '
        Me.pop_ts_RecentrerFiliale.Name = "pop_ts_RecentrerFiliale"
        resources.ApplyResources(Me.pop_ts_RecentrerFiliale, "pop_ts_RecentrerFiliale")
        '
        'ts_Outils
        '
        Me.ts_Outils.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Outils_Enregistrer_Fermer, Me.btn_ts_Outils_Enregistrer, Me.btn_ts_Outils_Enregistrer_Nouveau, Me.ts_Outils_Sep2, Me.btn_ts_Outils_Supprimer, Me.ts_Outils_Sep3, Me.btn_ts_Outils_Apercu, Me.btn_ts_Outils_Imprimer, Me.ts_Outils_Sep1, Me.btn_ts_Outils_Couper, Me.btn_ts_Outils_Copier, Me.btn_ts_Outils_Coller, Me.ts_Outils_Sep5, Me.btn_ts_Outils_LivreBord_Precedent, Me.btn_ts_Outils_LivreBord_Suivant, Me.ts_Outils_Sep6, Me.btn_ts_Outils_Element_Premier, Me.btn_ts_Outils_Element_Precedent, Me.btn_ts_Outils_Element_Suivant, Me.btn_ts_Outils_Element_Dernier, Me.ts_Outils_Sep_Action, Me.btn_ts_Outils_Rdv_Nouveau_Rapide, Me.btn_ts_Outils_Tache_Nouveau_Rapide, Me.ts_Outils_Sep_Agenda, Me.btn_ts_Outils_GeoLoc, Me.lbl_ts_Annule})
        resources.ApplyResources(Me.ts_Outils, "ts_Outils")
        Me.ts_Outils.Name = "ts_Outils"
        '
        'btn_ts_Outils_Enregistrer_Fermer
        '
        Me.btn_ts_Outils_Enregistrer_Fermer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
        resources.ApplyResources(Me.btn_ts_Outils_Enregistrer_Fermer, "btn_ts_Outils_Enregistrer_Fermer")
        Me.btn_ts_Outils_Enregistrer_Fermer.Name = "btn_ts_Outils_Enregistrer_Fermer"
        '
        'btn_ts_Outils_Enregistrer
        '
        Me.btn_ts_Outils_Enregistrer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Enregistrer.Image = My.Resources.resImages.enregistrer
        resources.ApplyResources(Me.btn_ts_Outils_Enregistrer, "btn_ts_Outils_Enregistrer")
        Me.btn_ts_Outils_Enregistrer.Name = "btn_ts_Outils_Enregistrer"
        '
        'btn_ts_Outils_Enregistrer_Nouveau
        '
        Me.btn_ts_Outils_Enregistrer_Nouveau.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau
        resources.ApplyResources(Me.btn_ts_Outils_Enregistrer_Nouveau, "btn_ts_Outils_Enregistrer_Nouveau")
        Me.btn_ts_Outils_Enregistrer_Nouveau.Name = "btn_ts_Outils_Enregistrer_Nouveau"
        '
        'ts_Outils_Sep2
        '
        Me.ts_Outils_Sep2.Name = "ts_Outils_Sep2"
        resources.ApplyResources(Me.ts_Outils_Sep2, "ts_Outils_Sep2")
        '
        'btn_ts_Outils_Supprimer
        '
        Me.btn_ts_Outils_Supprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Supprimer.Image = My.Resources.resImages.supprimer
        resources.ApplyResources(Me.btn_ts_Outils_Supprimer, "btn_ts_Outils_Supprimer")
        Me.btn_ts_Outils_Supprimer.Name = "btn_ts_Outils_Supprimer"
        '
        'ts_Outils_Sep3
        '
        Me.ts_Outils_Sep3.Name = "ts_Outils_Sep3"
        resources.ApplyResources(Me.ts_Outils_Sep3, "ts_Outils_Sep3")
        '
        'btn_ts_Outils_Apercu
        '
        Me.btn_ts_Outils_Apercu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Apercu.Image = My.Resources.resImages.apercu
        resources.ApplyResources(Me.btn_ts_Outils_Apercu, "btn_ts_Outils_Apercu")
        Me.btn_ts_Outils_Apercu.Name = "btn_ts_Outils_Apercu"
        '
        'btn_ts_Outils_Imprimer
        '
        Me.btn_ts_Outils_Imprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Imprimer.Image = My.Resources.resImages.imprimer
        resources.ApplyResources(Me.btn_ts_Outils_Imprimer, "btn_ts_Outils_Imprimer")
        Me.btn_ts_Outils_Imprimer.Name = "btn_ts_Outils_Imprimer"
        '
        'ts_Outils_Sep1
        '
        Me.ts_Outils_Sep1.Name = "ts_Outils_Sep1"
        resources.ApplyResources(Me.ts_Outils_Sep1, "ts_Outils_Sep1")
        '
        'btn_ts_Outils_Couper
        '
        Me.btn_ts_Outils_Couper.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Couper.Image = My.Resources.resImages.couper
        resources.ApplyResources(Me.btn_ts_Outils_Couper, "btn_ts_Outils_Couper")
        Me.btn_ts_Outils_Couper.Name = "btn_ts_Outils_Couper"
        '
        'btn_ts_Outils_Copier
        '
        Me.btn_ts_Outils_Copier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Copier.Image = My.Resources.resImages.copier
        resources.ApplyResources(Me.btn_ts_Outils_Copier, "btn_ts_Outils_Copier")
        Me.btn_ts_Outils_Copier.Name = "btn_ts_Outils_Copier"
        '
        'btn_ts_Outils_Coller
        '
        Me.btn_ts_Outils_Coller.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Coller.Image = My.Resources.resImages.coller
        resources.ApplyResources(Me.btn_ts_Outils_Coller, "btn_ts_Outils_Coller")
        Me.btn_ts_Outils_Coller.Name = "btn_ts_Outils_Coller"
        '
        'ts_Outils_Sep5
        '
        Me.ts_Outils_Sep5.Name = "ts_Outils_Sep5"
        resources.ApplyResources(Me.ts_Outils_Sep5, "ts_Outils_Sep5")
        '
        'btn_ts_Outils_LivreBord_Precedent
        '
        Me.btn_ts_Outils_LivreBord_Precedent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_LivreBord_Precedent.Image = My.Resources.resImages.flecheGauche
        resources.ApplyResources(Me.btn_ts_Outils_LivreBord_Precedent, "btn_ts_Outils_LivreBord_Precedent")
        Me.btn_ts_Outils_LivreBord_Precedent.Name = "btn_ts_Outils_LivreBord_Precedent"
        '
        'btn_ts_Outils_LivreBord_Suivant
        '
        Me.btn_ts_Outils_LivreBord_Suivant.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_LivreBord_Suivant.Image = My.Resources.resImages.flecheDroite
        resources.ApplyResources(Me.btn_ts_Outils_LivreBord_Suivant, "btn_ts_Outils_LivreBord_Suivant")
        Me.btn_ts_Outils_LivreBord_Suivant.Name = "btn_ts_Outils_LivreBord_Suivant"
        '
        'ts_Outils_Sep6
        '
        Me.ts_Outils_Sep6.Name = "ts_Outils_Sep6"
        resources.ApplyResources(Me.ts_Outils_Sep6, "ts_Outils_Sep6")
        '
        'btn_ts_Outils_Element_Premier
        '
        Me.btn_ts_Outils_Element_Premier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Premier.Image = My.Resources.resImages.flechePremier
        resources.ApplyResources(Me.btn_ts_Outils_Element_Premier, "btn_ts_Outils_Element_Premier")
        Me.btn_ts_Outils_Element_Premier.Name = "btn_ts_Outils_Element_Premier"
        '
        'btn_ts_Outils_Element_Precedent
        '
        Me.btn_ts_Outils_Element_Precedent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Precedent.Image = My.Resources.resImages.flechePrec
        resources.ApplyResources(Me.btn_ts_Outils_Element_Precedent, "btn_ts_Outils_Element_Precedent")
        Me.btn_ts_Outils_Element_Precedent.Name = "btn_ts_Outils_Element_Precedent"
        '
        'btn_ts_Outils_Element_Suivant
        '
        Me.btn_ts_Outils_Element_Suivant.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
        resources.ApplyResources(Me.btn_ts_Outils_Element_Suivant, "btn_ts_Outils_Element_Suivant")
        Me.btn_ts_Outils_Element_Suivant.Name = "btn_ts_Outils_Element_Suivant"
        '
        'btn_ts_Outils_Element_Dernier
        '
        Me.btn_ts_Outils_Element_Dernier.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Element_Dernier.Image = My.Resources.resImages.flecheDernier
        resources.ApplyResources(Me.btn_ts_Outils_Element_Dernier, "btn_ts_Outils_Element_Dernier")
        Me.btn_ts_Outils_Element_Dernier.Name = "btn_ts_Outils_Element_Dernier"
        '
        'ts_Outils_Sep_Action
        '
        Me.ts_Outils_Sep_Action.Name = "ts_Outils_Sep_Action"
        resources.ApplyResources(Me.ts_Outils_Sep_Action, "ts_Outils_Sep_Action")
        '
        'btn_ts_Outils_Rdv_Nouveau_Rapide
        '
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Image = My.Resources.resImages.rdv
        resources.ApplyResources(Me.btn_ts_Outils_Rdv_Nouveau_Rapide, "btn_ts_Outils_Rdv_Nouveau_Rapide")
        Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Name = "btn_ts_Outils_Rdv_Nouveau_Rapide"
        '
        'btn_ts_Outils_Tache_Nouveau_Rapide
        '
        Me.btn_ts_Outils_Tache_Nouveau_Rapide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ts_Outils_Tache_Nouveau_Rapide.Image = My.Resources.resImages.tache
        resources.ApplyResources(Me.btn_ts_Outils_Tache_Nouveau_Rapide, "btn_ts_Outils_Tache_Nouveau_Rapide")
        Me.btn_ts_Outils_Tache_Nouveau_Rapide.Name = "btn_ts_Outils_Tache_Nouveau_Rapide"
        '
        'ts_Outils_Sep_Agenda
        '
        Me.ts_Outils_Sep_Agenda.Name = "ts_Outils_Sep_Agenda"
        resources.ApplyResources(Me.ts_Outils_Sep_Agenda, "ts_Outils_Sep_Agenda")
        '
        'btn_ts_Outils_GeoLoc
        '
        Me.btn_ts_Outils_GeoLoc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ts_Outils_GeoLoc_SocEtab, Me.btn_ts_Outils_GeoLoc_Soc})
        Me.btn_ts_Outils_GeoLoc.Image = My.Resources.resImages.ico_gmaps
        resources.ApplyResources(Me.btn_ts_Outils_GeoLoc, "btn_ts_Outils_GeoLoc")
        Me.btn_ts_Outils_GeoLoc.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.btn_ts_Outils_GeoLoc.Name = "btn_ts_Outils_GeoLoc"
        '
        'btn_ts_Outils_GeoLoc_SocEtab
        '
        Me.btn_ts_Outils_GeoLoc_SocEtab.Name = "btn_ts_Outils_GeoLoc_SocEtab"
        resources.ApplyResources(Me.btn_ts_Outils_GeoLoc_SocEtab, "btn_ts_Outils_GeoLoc_SocEtab")
        '
        'btn_ts_Outils_GeoLoc_Soc
        '
        Me.btn_ts_Outils_GeoLoc_Soc.Name = "btn_ts_Outils_GeoLoc_Soc"
        resources.ApplyResources(Me.btn_ts_Outils_GeoLoc_Soc, "btn_ts_Outils_GeoLoc_Soc")
        '
        'lbl_ts_Annule
        '
        Me.lbl_ts_Annule.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.lbl_ts_Annule, "lbl_ts_Annule")
        Me.lbl_ts_Annule.ForeColor = System.Drawing.Color.Red
        Me.lbl_ts_Annule.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lbl_ts_Annule.Name = "lbl_ts_Annule"
        '
        'Pan_bar_Outlook
        '
        Me.Pan_bar_Outlook.Controls.Add(Me.ts_bar_Outlook)
        resources.ApplyResources(Me.Pan_bar_Outlook, "Pan_bar_Outlook")
        Me.Pan_bar_Outlook.Name = "Pan_bar_Outlook"
        '
        'ts_bar_Outlook
        '
        Me.ts_bar_Outlook.Controls.Add(Me.ts_cat_Donnees)
        resources.ApplyResources(Me.ts_bar_Outlook, "ts_bar_Outlook")
        Me.ts_bar_Outlook.HotTrack = True
        Me.ts_bar_Outlook.Multiline = True
        Me.ts_bar_Outlook.Name = "ts_bar_Outlook"
        Me.ts_bar_Outlook.SelectedIndex = 0
        Me.ts_bar_Outlook.Style = CalreVo.Controls.VSTabControlStyle.VisualStudio
        '
        'ts_cat_Donnees
        '
        Me.ts_cat_Donnees.BackColor = System.Drawing.SystemColors.Window
        Me.ts_cat_Donnees.Controls.Add(Me.ts_Donnees)
        resources.ApplyResources(Me.ts_cat_Donnees, "ts_cat_Donnees")
        Me.ts_cat_Donnees.Name = "ts_cat_Donnees"
        '
        'ts_Donnees
        '
        Me.ts_Donnees.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ts_Donnees, "ts_Donnees")
        Me.ts_Donnees.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts_Donnees.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_btn_General, Me.ts_btn_Groupe, Me.ts_btn_ListeEtablissements, Me.ts_btn_ListeFiliales, Me.ts_btn_ListeContact, Me.ts_btn_ListeOpportunites, Me.ts_btn_ListeRdv, Me.ts_btn_ListeTache, Me.ts_btn_ListePartenaires, Me.ts_btn_ListeConcurrents, Me.ts_sep1_Donnees})
        Me.ts_Donnees.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ts_Donnees.Name = "ts_Donnees"
        '
        'ts_btn_General
        '
        Me.ts_btn_General.CheckOnClick = True
        Me.ts_btn_General.Image = My.Resources.resImages.crm_accueil
        resources.ApplyResources(Me.ts_btn_General, "ts_btn_General")
        Me.ts_btn_General.Name = "ts_btn_General"
        '
        'ts_btn_Groupe
        '
        Me.ts_btn_Groupe.Image = My.Resources.resImages.crm_groupe
        resources.ApplyResources(Me.ts_btn_Groupe, "ts_btn_Groupe")
        Me.ts_btn_Groupe.Name = "ts_btn_Groupe"
        '
        'ts_btn_ListeEtablissements
        '
        Me.ts_btn_ListeEtablissements.Image = My.Resources.resImages.crm_etablis
        resources.ApplyResources(Me.ts_btn_ListeEtablissements, "ts_btn_ListeEtablissements")
        Me.ts_btn_ListeEtablissements.Name = "ts_btn_ListeEtablissements"
        '
        'ts_btn_ListeFiliales
        '
        Me.ts_btn_ListeFiliales.Image = My.Resources.resImages.crm_filiale
        resources.ApplyResources(Me.ts_btn_ListeFiliales, "ts_btn_ListeFiliales")
        Me.ts_btn_ListeFiliales.Name = "ts_btn_ListeFiliales"
        '
        'ts_btn_ListeContact
        '
        Me.ts_btn_ListeContact.CheckOnClick = True
        Me.ts_btn_ListeContact.Image = My.Resources.resImages.crm_contact
        resources.ApplyResources(Me.ts_btn_ListeContact, "ts_btn_ListeContact")
        Me.ts_btn_ListeContact.Name = "ts_btn_ListeContact"
        '
        'ts_btn_ListeOpportunites
        '
        Me.ts_btn_ListeOpportunites.CheckOnClick = True
        Me.ts_btn_ListeOpportunites.Image = My.Resources.resImages.crm_opportunite
        resources.ApplyResources(Me.ts_btn_ListeOpportunites, "ts_btn_ListeOpportunites")
        Me.ts_btn_ListeOpportunites.Name = "ts_btn_ListeOpportunites"
        '
        'ts_btn_ListeRdv
        '
        Me.ts_btn_ListeRdv.CheckOnClick = True
        Me.ts_btn_ListeRdv.Image = My.Resources.resImages.rdv
        resources.ApplyResources(Me.ts_btn_ListeRdv, "ts_btn_ListeRdv")
        Me.ts_btn_ListeRdv.Name = "ts_btn_ListeRdv"
        '
        'ts_btn_ListeTache
        '
        Me.ts_btn_ListeTache.CheckOnClick = True
        Me.ts_btn_ListeTache.Image = My.Resources.resImages.tache
        resources.ApplyResources(Me.ts_btn_ListeTache, "ts_btn_ListeTache")
        Me.ts_btn_ListeTache.Name = "ts_btn_ListeTache"
        '
        'ts_btn_ListePartenaires
        '
        Me.ts_btn_ListePartenaires.Image = My.Resources.resImages.crm_partenaire
        resources.ApplyResources(Me.ts_btn_ListePartenaires, "ts_btn_ListePartenaires")
        Me.ts_btn_ListePartenaires.Name = "ts_btn_ListePartenaires"
        '
        'ts_btn_ListeConcurrents
        '
        Me.ts_btn_ListeConcurrents.CheckOnClick = True
        Me.ts_btn_ListeConcurrents.Image = My.Resources.resImages.crm_concurrent
        resources.ApplyResources(Me.ts_btn_ListeConcurrents, "ts_btn_ListeConcurrents")
        Me.ts_btn_ListeConcurrents.Name = "ts_btn_ListeConcurrents"
        '
        'ts_sep1_Donnees
        '
        Me.ts_sep1_Donnees.Name = "ts_sep1_Donnees"
        resources.ApplyResources(Me.ts_sep1_Donnees, "ts_sep1_Donnees")
        '
        'frmDetailSociete
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.ongr_Societe)
        Me.Controls.Add(Me.Pan_bar_Outlook)
        Me.Controls.Add(Me.ts_Outils)
        Me.Controls.Add(Me.bar_Statut)
        Me.Controls.Add(Me.mnur_Principal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnur_Principal
        Me.MaximizeBox = False
        Me.Name = "frmDetailSociete"
        Me.SplitContainer_Devis.Panel1.ResumeLayout(False)
        Me.SplitContainer_Devis.Panel1.PerformLayout()
        Me.SplitContainer_Devis.Panel2.ResumeLayout(False)
        Me.SplitContainer_Devis.Panel2.PerformLayout()
        CType(Me.SplitContainer_Devis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_Devis.ResumeLayout(False)
        Me.ts_Cubes.ResumeLayout(False)
        Me.ts_Cubes.PerformLayout()
        Me.ts_ListesCube.ResumeLayout(False)
        Me.ts_ListesCube.PerformLayout()
        CType(Me.bar_Statut_PanelUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_Statut_PanelListe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_Statut_PanelMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ongr_Societe.ResumeLayout(False)
        Me.ong_General.ResumeLayout(False)
        Me.ong_Detail.ResumeLayout(False)
        Me.ong_ListePartenaires.ResumeLayout(False)
        Me.ong_ListePartenaires.PerformLayout()
        CType(Me.gri_ListePart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListePartenaire.ResumeLayout(False)
        Me.ts_Partenaire.ResumeLayout(False)
        Me.ts_Partenaire.PerformLayout()
        Me.ong_ListeConcurrents.ResumeLayout(False)
        Me.ong_ListeConcurrents.PerformLayout()
        CType(Me.gri_ListeConc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeConcurrent.ResumeLayout(False)
        Me.ts_Concurrent.ResumeLayout(False)
        Me.ts_Concurrent.PerformLayout()
        Me.ong_Notes.ResumeLayout(False)
        Me.pan_ListeMemo_Bas.ResumeLayout(False)
        Me.popr_ts_ListeMemo.ResumeLayout(False)
        Me.pan_ListeMemo_Haut.ResumeLayout(False)
        Me.pan_ListeMemo_Haut.PerformLayout()
        CType(Me.gri_ListeMemo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pan_ListeMemo_Entete.ResumeLayout(False)
        Me.ts_Notes.ResumeLayout(False)
        Me.ts_Notes.PerformLayout()
        Me.ong_Groupe.ResumeLayout(False)
        Me.ong_Groupe.PerformLayout()
        CType(Me.gri_ListeSocietesGroupe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_SocietesGroupe.ResumeLayout(False)
        Me.ts_SocietesGroupe.ResumeLayout(False)
        Me.ts_SocietesGroupe.PerformLayout()
        Me.ong_ListeEtablissements.ResumeLayout(False)
        Me.ong_ListeEtablissements.PerformLayout()
        CType(Me.gri_ListeEtablis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeEtablis.ResumeLayout(False)
        Me.ts_Etablis.ResumeLayout(False)
        Me.ts_Etablis.PerformLayout()
        Me.ong_ListeFiliales.ResumeLayout(False)
        Me.ong_ListeFiliales.PerformLayout()
        Me.pan_Filiales.ResumeLayout(False)
        Me.ts_Filiale.ResumeLayout(False)
        Me.ts_Filiale.PerformLayout()
        Me.ong_ListeContacts.ResumeLayout(False)
        Me.ong_ListeContacts.PerformLayout()
        CType(Me.gri_ListeContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeContact.ResumeLayout(False)
        Me.ts_Contacts.ResumeLayout(False)
        Me.ts_Contacts.PerformLayout()
        Me.pan_ListeContacts_1.ResumeLayout(False)
        Me.pan_ListeContacts_1.PerformLayout()
        Me.ong_ListeOpportunites.ResumeLayout(False)
        Me.ong_ListeOpportunites.PerformLayout()
        CType(Me.gri_ListeOpport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeOpport.ResumeLayout(False)
        Me.ts_Opport.ResumeLayout(False)
        Me.ts_Opport.PerformLayout()
        Me.pan_ListeOpport_1.ResumeLayout(False)
        Me.ong_ListeRdv.ResumeLayout(False)
        Me.ong_ListeRdv.PerformLayout()
        CType(Me.gri_ListeRdv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeRdv.ResumeLayout(False)
        Me.ts_Rdv.ResumeLayout(False)
        Me.ts_Rdv.PerformLayout()
        Me.pan_Rdv.ResumeLayout(False)
        Me.ong_ListeTaches.ResumeLayout(False)
        Me.ong_ListeTaches.PerformLayout()
        CType(Me.gri_ListeTache, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popr_ts_ListeTache.ResumeLayout(False)
        Me.ts_Tache.ResumeLayout(False)
        Me.ts_Tache.PerformLayout()
        Me.pan_Tache.ResumeLayout(False)
        Me.pan_Tache.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ong_Cubes.ResumeLayout(False)
        Me.pan_ListesCubes.ResumeLayout(False)
        Me.pan_ListesCubes.PerformLayout()
        Me.mnur_Principal.ResumeLayout(False)
        Me.mnur_Principal.PerformLayout()
        Me.popr_ts_DiagramFiliale.ResumeLayout(False)
        Me.ts_Outils.ResumeLayout(False)
        Me.ts_Outils.PerformLayout()
        Me.Pan_bar_Outlook.ResumeLayout(False)
        Me.ts_bar_Outlook.ResumeLayout(False)
        Me.ts_cat_Donnees.ResumeLayout(False)
        Me.ts_cat_Donnees.PerformLayout()
        Me.ts_Donnees.ResumeLayout(False)
        Me.ts_Donnees.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
