' Drives the establishment detail form through its lifecycle: one-time setup, switching between
' creating and editing a record, enabling controls, and closing. Formulaire_Initialiser must run
' before Formulaire_Configurer, because it sets _oBag, the per-instance datasets, the memo
' component and the control bindings that later calls rely on. Formulaire_Configurer can be called
' again for another record. It first saves any edit in progress, then either starts a new record
' or loads one. Formulaire_Agencer reads _ModeSaisie and the loaded row's annule flag to decide
' which menus, tabs and buttons are enabled. Closing normally saves and hides the form; only the
' forced path, set through the shared default instance, really closes it.
Imports ReflexClient.Common
Imports System.Data.SqlClient
Imports System.Windows.Forms.ListView
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports System.Drawing.Printing
Imports ClosedXML.Excel

Partial Public Class frmDetailEtablis

  ' //########################################################################################################
  '  Méthodes et Fonctions générales pour le comportement du formulaire
  ' //########################################################################################################

  Public Shared Sub UnloadDefInstance()
    ' Every step is inside a Try with an empty Catch, so an exception while detaching, closing or
    ' disposing is swallowed. If an earlier step throws, s_DefInstance keeps its value.
    Try
      If s_DefInstance IsNot Nothing Then
        ' Contact and opportunity handlers are detached before Close and Dispose run on the
        ' instance.
        s_DefInstance.Formulaire_Deconnecter_Evenements()
        ' The forced-close flag is set before Close, so it is already in place when FormClosing
        ' runs.
        s_DefInstance.Fermeture_Forcee = True
        s_DefInstance.Close()
        s_DefInstance.Dispose()
        s_DefInstance = Nothing
      End If
    Catch
    End Try
  End Sub


  ''' <summary>
  ''' There are two paths. On the forced path, the record is saved and the close goes ahead whatever
  ''' the save returns. Otherwise the close is always cancelled and the form is only hidden, so the
  ''' instance survives. If the save returns False, the form stays visible with its data.
  ''' </summary>
  Private Sub frmDetailEtablis_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If _Formulaire_Fermeture_Forcee = True Then
      Me.Etablis_Saisie_Enregistrer(True)
    Else
      e.Cancel = True
      If Me.Etablis_Saisie_Enregistrer(True) Then
        Me.Hide()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Detaches event handlers through the contact and opportunity helpers only; UnloadDefInstance
  ''' calls this before closing.
  ''' </summary>
  Public Sub Formulaire_Deconnecter_Evenements()
    Me.Contact_Deconnecter_Evenements()
    Me.Opport_Deconnecter_Evenements()
  End Sub

  ''' <summary>
  ''' One-time wiring of the form. The bag, local text source and cache come first, because the
  ''' business objects and the memo component are built from them. The datasets are created before
  ''' Formulaire_Plug_Champs binds controls to them. The mode starts as NonDefini, so the first
  ''' Formulaire_Configurer call does not try to save.
  ''' </summary>
  Public Sub Formulaire_Initialiser(p_Bag As claBag, _
                                    p_oUser As claWinUser, _
                                    p_oBaseCliente As ReflexClient.AppLayer.ClaAppLayer)

    _oBag = p_Bag
    _oLocal = _oBag.Local
    _oBaseCliente = p_oBaseCliente
    _oCache = p_oBaseCliente.Cache

    Me._oUser = p_oUser
    Me._WinBox = New claWinBox(Me)

    Me._ToolTip.AutomaticDelay = 300
    Me._ToolTip.ShowAlways = True
    ' With NonDefini, the save step in Formulaire_Configurer is skipped, because that step only
    ' runs in Creation or Modification.
    Me._ModeSaisie = eModeSaisie.NonDefini

    Me.Option_Afficher()

    ' Application - Objet métier
    Me._App_Etablis = New ReflexClient.AppLayer.claAppEtablis(_oBag)
    Me._App_Contact = New ReflexClient.AppLayer.claAppContact(_oBag)
    Me._App_Opport = New ReflexClient.AppLayer.claAppOpport(_oBag)
    ' The geographic layer is built from the user's environment id rather than from the bag.
    Me._App_Geo = New ReflexClient.AppLayer.claAppGeo(Me._oUser.Id_Env)
    Me._App_Societe = Nothing

    ' Dataset propre à l'instance de la fiche
    Me.ds_DetailEtablis = New ReflexClient.Common.dsEtablissement0
    ' Each form instance owns its own datasets, so two open instances do not share rows.
    Me.ds_ListeCommune = New ReflexClient.Common.dsCommuneFr1

    Me.ds_DetailEtablis.crmd_etablissement.IdentifyColumns()

    ' Navigation
    Me._oNavigation = New claNavigation

    ' Initialiser bag d'impression
    Me._WinPrint = New claWinPrint(Me.PrintDocument1)

    ' Composant graphique : Mémo
    Me._WinMemo = New claWinMemo(_oBag, _oBaseCliente, Me.gri_ListeMemo, eSchemaTable.Etablis, Me)

    ' User and cache are assigned before Initialiser is called on the memo component.
    Me._WinMemo._oUser = Me._oUser
    Me._WinMemo._oCache = Me._oCache
    Me._WinMemo.Initialiser()
    Me._WinMemo.Init_Combobox_Categorie(Me.cbo_CategorieMemo)
    Me._WinMemo.Init_RichTextBox_Visu(Me.txt_VisuMemo)
    Me._WinMemo.Init_Combobox_UserCreation(Me.cbo_UserCreationMemo)
    Me._WinMemo.Init_ListView_PJ(Me.lvw_PJ)

    ' This hands over whatever ds_ListeContact holds at this point. Formulaire_Configurer assigns
    ' it again after loading a record.
    Me._WinMemo.ds_ListeContact = Me.ds_ListeContact

    Me.Contact_Init_Grille()
    Me.Opport_Init_Grille()

    Me.Formulaire_Initialiser_Menus()
    Me.Formulaire_Charger_Images()
    Me.Formulaire_Charger_ComboBox()
    Me.Formulaire_Plug_Champs()
    ' Keeps the list returned by Formulaire_Plug_Habilitation for later use by the form.
    Me._lstHabilitations = Me.Formulaire_Plug_Habilitation

    ' Starts with no relation type. Formulaire_Agencer passes this value to the profile's
    ' deletion-right test.
    Me._Formulaire_Type_Relation = eSchemaTypeRelation.Aucun
    Me._blnChercheTypeRelation = False

    Me.Formulaire_Init_Droits()

    ' Default filters: closed opportunities are hidden, action states 0 and 1 are shown while 2
    ' and 3 are hidden, all six action families are shown, and the overdue filter is off.
    Me.chk_FiltreOpport_Cloture.Checked = False

    Me.chk_FiltreAction_Etat0.Checked = True
    Me.chk_FiltreAction_Etat1.Checked = True
    Me.chk_FiltreAction_Etat2.Checked = False
    Me.chk_FiltreAction_Etat3.Checked = False
    Me.chk_FiltreAction_Famille1.Checked = True
    Me.chk_FiltreAction_Famille2.Checked = True
    Me.chk_FiltreAction_Famille3.Checked = True
    Me.chk_FiltreAction_Famille4.Checked = True
    Me.chk_FiltreAction_Famille5.Checked = True
    Me.chk_FiltreAction_Famille6.Checked = True
    Me.chk_FiltreAction_Retard.Checked = False

    Me.lnk_google_maps_adresse.Visible = True
    Me.lnk_google_maps_entreprise.Visible = True

    ' Runs after the defaults above are set, so EtatCheckBoxesAction_Memoriser is called for
    ' indices 0 and 1 with the checkboxes already in their starting state.
    For IdEtat As Integer = 0 To 1
      Call Me.EtatCheckBoxesAction_Memoriser(IdEtat)
    Next

  End Sub

  ''' <summary>
  ''' Assigns icons from the shared image resource. The creer, modifier and supprimer icons are
  ''' reused for contacts, memos, actions and opportunities.
  ''' </summary>
  Private Sub Formulaire_Initialiser_Menus()
    Me.mnu_Enregistrer_Fermer.Image = My.Resources.resImages.enregistrerQuitter
    Me.mnu_Enregistrer.Image = My.Resources.resImages.enregistrer
    Me.mnu_Enregistrer_Nouveau.Image = My.Resources.resImages.enregistrerNouveau

    Me.mnu_Supprimer.Image = My.Resources.resImages.supprimer

    Me.mnu_Apercu.Image = My.Resources.resImages.apercu
    Me.mnu_Imprimer.Image = My.Resources.resImages.imprimer

    Me.mnu_Couper.Image = My.Resources.resImages.couper
    Me.mnu_Copier.Image = My.Resources.resImages.copier
    Me.mnu_Coller.Image = My.Resources.resImages.coller

    Me.mnu_NouveauContact.Image = My.Resources.resImages.creer
    Me.mnu_ModifierContact.Image = My.Resources.resImages.modifier
    Me.mnu_SupprimerContact.Image = My.Resources.resImages.supprimer

    Me.mnu_AjouterFavorisContacts.Image = My.Resources.resImages.ajouterFavori
    Me.mnu_RetirerFavorisContact.Image = My.Resources.resImages.supprimerFavori

    Me.mnu_NouveauMemo.Image = My.Resources.resImages.creer
    Me.mnu_ModifierMemo.Image = My.Resources.resImages.modifier
    Me.mnu_SupprimerMemo.Image = My.Resources.resImages.supprimer

    Me.mnu_NouveauAction.Image = My.Resources.resImages.creer
    Me.mnu_ModifierAction.Image = My.Resources.resImages.modifier
    Me.mnu_SupprimerAction.Image = My.Resources.resImages.supprimer

    Me.mnu_NouveauOpportunite.Image = My.Resources.resImages.creer
    Me.mnu_ModifierOpportunite.Image = My.Resources.resImages.modifier
    Me.mnu_SupprimerOpportunite.Image = My.Resources.resImages.supprimer

    Me.mnu_AllerGeneral.Image = My.Resources.resImages.crm_etablis
    Me.mnu_AllerActions.Image = My.Resources.resImages.crm_action
    Me.mnu_AllerOpportunites.Image = My.Resources.resImages.crm_opportunite
    Me.mnu_AllerContacts.Image = My.Resources.resImages.crm_contact

    Me.mnu_Element_Premier.Image = My.Resources.resImages.flechePremier
    Me.mnu_Element_Precedent.Image = My.Resources.resImages.flechePrec
    Me.mnu_Element_Suivant.Image = My.Resources.resImages.flecheSuiv
    Me.mnu_Element_Dernier.Image = My.Resources.resImages.flecheDernier
    Me.mnu_Quitter.Image = My.Resources.resImages.quitter

    Me.pop_ts_NouveauOpport.Image = My.Resources.resImages.creer
    Me.pop_ts_ModifierOpport.Image = My.Resources.resImages.modifier
    Me.pop_ts_SupprimerOpport.Image = My.Resources.resImages.supprimer

    Me.pop_ts_NouveauAction.Image = My.Resources.resImages.creer
    Me.pop_ts_ModifierAction.Image = My.Resources.resImages.modifier
    Me.pop_ts_SupprimerAction.Image = My.Resources.resImages.supprimer

    Me.pop_ts_nouveauMemo.Image = My.Resources.resImages.creer
    Me.pop_ts_ModifierMemo.Image = My.Resources.resImages.modifier
    Me.pop_ts_SupprimerMemo.Image = My.Resources.resImages.supprimer

    ' Only the low and high priority entries get icons here.
    Me.pop_ts_PrioriteAction_0.Image = My.Resources.resImages.priBasse
    Me.pop_ts_PrioriteAction_2.Image = My.Resources.resImages.priHaute
    Me.pop_ts_ActionAfaire.Image = My.Resources.resImages.calendrier

    Me.pop_ts_EtatAction_0.Image = My.Resources.resImages.etat_a_faire
    Me.pop_ts_EtatAction_1.Image = My.Resources.resImages.etat_en_cours
    Me.pop_ts_EtatAction_2.Image = My.Resources.resImages.etat_abandonne
    Me.pop_ts_EtatAction_3.Image = My.Resources.resImages.etat_termine

  End Sub

  ''' <summary>
  ''' Opportunity entries follow the profile's access to the Opportunite module. Geolocation
  ''' controls are hidden only when the user lacks that profile flag; otherwise their visibility is
  ''' left as it was.
  ''' </summary>
  Private Sub Formulaire_Init_Droits()

    ' Au chargement du formulaire initialisé avec Etablissement ou Contact
    If _oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Opportunite) Then
      Me.ts_btn_ListeOpportunites.Visible = True
      Me.mnu_AllerOpportunites.Visible = True
      Me.mnut_Opportunites.Visible = True
    Else
      Me.ts_btn_ListeOpportunites.Visible = False
      Me.mnu_AllerOpportunites.Visible = False
      Me.mnut_Opportunites.Visible = False
    End If

    ' Action lists, their menus and the quick-action button are hidden whatever the profile
    ' allows.
    Me.ts_btn_ListeActions.Visible = False
    Me.mnu_AllerActions.Visible = False
    Me.mnut_Actions.Visible = False

    Me.ts_Outils_Sep_Action.Visible = False
    Me.btn_ts_Outils_Action_Nouveau_Rapide.Visible = False

    If Me._oUser.Profil_Geolocalisation = False Then
      Me.btn_ts_Outils_GeoLoc.Visible = False
      Me.txt_statut_geocod.Visible = False
    End If


  End Sub

  ''' <summary>
  ''' Derives three flags from the mode and the loaded row, then sets each control from them.
  ''' Despite its name, blnModeSaisie_CreationModification is True only in Modification. Example: in
  ''' Modification with annule True, save and delete are off, reactivation depends on the privilege,
  ''' and the General and Notes tabs are off. The list buttons stay on, because contactabilite is
  ''' True, but the list tabs are off.
  ''' </summary>
  Private Sub Formulaire_Agencer()

    Dim blnEtablisSupprime As Boolean
    Dim blnContactabilite As Boolean
    Dim blnModeSaisie_CreationModification As Boolean

    ' Valorisation des états
    ' ----------------------
    blnEtablisSupprime = Me.row_DetailEtablis.annule
    blnModeSaisie_CreationModification = (Me._ModeSaisie = eModeSaisie.Modification)

    ' In Creation, saving is allowed, but list buttons, Notes and the quick-action button stay
    ' disabled. Sub-item creation is also off, because the Modification-only flag is False.
    If Me._ModeSaisie = eModeSaisie.Creation Then
      blnContactabilite = False
      ' Enregistrement
      Me.mnu_Enregistrer.Enabled = True
      ' Supprimer
      Me.mnu_Supprimer.Enabled = False
      ' Réactiver
      Me.mnu_Reactiver.Enabled = False
      ' Annulé
      Me.lbl_ts_Annule.Visible = False

      Me.ong_General.Enabled = True

      Me.ong_Notes.Enabled = False

      Me.btn_ts_Outils_Action_Nouveau_Rapide.Enabled = False
    ElseIf Me._ModeSaisie = eModeSaisie.Modification Then
      blnContactabilite = True
      ' Enregistrement
      Me.mnu_Enregistrer.Enabled = Not blnEtablisSupprime
      ' Supprimer
      If blnEtablisSupprime Then
        Me.mnu_Supprimer.Enabled = False
      Else
        ' For a live establishment, delete depends on the profile's registry test for the current
        ' relation type.
        Me.mnu_Supprimer.Enabled = Me._oUser.Profil.TestRegistre_Suppression_Societe(Me._Formulaire_Type_Relation)
      End If
      ' Réactiver
      Me.mnu_Reactiver.Enabled = blnEtablisSupprime And Me._oBag.UserInfo.Privilege.Get(ePrivilege.Reactivation_etablissement_autorisee)
      ' Annulé
      Me.lbl_ts_Annule.Visible = blnEtablisSupprime

      Me.ong_General.Enabled = Not blnEtablisSupprime

      Me.ong_Notes.Enabled = Not blnEtablisSupprime

      Me.btn_ts_Outils_Action_Nouveau_Rapide.Enabled = Not blnEtablisSupprime
    Else
      ' Any other mode, such as NonDefini, disables save, delete and reactivation but still shows
      ' the cancelled label.
      blnContactabilite = True
      ' Enregistrement
      Me.mnu_Enregistrer.Enabled = False
      ' Supprimer
      Me.mnu_Supprimer.Enabled = False
      ' Réactiver
      Me.mnu_Reactiver.Enabled = False
      ' Annulé
      Me.lbl_ts_Annule.Visible = blnEtablisSupprime

      Me.ong_General.Enabled = Not blnEtablisSupprime

      Me.ong_Notes.Enabled = Not blnEtablisSupprime

      Me.btn_ts_Outils_Action_Nouveau_Rapide.Enabled = False
    End If

    ' Valorisation des états globaux des menus
    ' ----------------------------------------

    ' Listes
    Me.ts_btn_ListeActions.Enabled = blnContactabilite
    Me.ts_btn_ListeContact.Enabled = blnContactabilite
    Me.ts_btn_ListeOpportunites.Enabled = blnContactabilite

    ' The save-new and save-close entries follow save, and the toolbar buttons copy the menus.
    ' Each branch therefore only needs to set mnu_Enregistrer and mnu_Supprimer.
    Me.mnu_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer.Enabled
    Me.mnu_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer.Enabled

    Me.btn_ts_Outils_Enregistrer.Enabled = Me.mnu_Enregistrer.Enabled
    Me.btn_ts_Outils_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer_Nouveau.Enabled
    Me.btn_ts_Outils_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer_Fermer.Enabled
    Me.btn_ts_Outils_Supprimer.Enabled = Me.mnu_Supprimer.Enabled

    ' The memo menu follows the Notes tab, which each branch set above.
    Me.mnut_Memo.Enabled = Me.ong_Notes.Enabled
    ' List tabs and their menus depend only on the cancelled flag, not on the mode.
    Me.ong_ListeContacts.Enabled = Not blnEtablisSupprime
    Me.ong_ListeOpportunites.Enabled = Not blnEtablisSupprime
    Me.ong_ListeActions.Enabled = Not blnEtablisSupprime

    Me.mnut_Contacts.Enabled = Not blnEtablisSupprime
    Me.mnut_Opportunites.Enabled = Not blnEtablisSupprime
    Me.mnut_Actions.Enabled = Not blnEtablisSupprime

    ' Contact
    ' Nouveau
    Me.mnu_NouveauContact.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_NouveauContact.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Contact_Nouveau.Enabled = blnModeSaisie_CreationModification
    ' Modifier
    Me.mnu_ModifierContact.Text = IIf(blnModeSaisie_CreationModification, _
                                       _oLocal.GetText(Asy.IdRes, "_#0265", "Modifier un contact"), _
                                       _oLocal.GetText(Asy.IdRes, "_#0266", "Consulter un contact"))
    Me.pop_ts_ModifierContact.Text = Me.mnu_ModifierContact.Text
    Me.btn_ts_Contact_Modifier.ToolTipText = Me.mnu_ModifierContact.Text
    ' Supprimer
    Me.mnu_SupprimerContact.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_SupprimerContact.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Contact_Supprimer.Enabled = blnModeSaisie_CreationModification

    ' Action
    ' Nouveau
    Me.mnu_NouveauAction.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_NouveauAction.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Action_Nouveau.Enabled = blnModeSaisie_CreationModification
    ' Modifier
    Me.mnu_ModifierAction.Text = IIf(blnModeSaisie_CreationModification, _
                                     _oLocal.GetText(Asy.IdRes, "_#0346", "Modifier un rendez-vous"), _
                                     _oLocal.GetText(Asy.IdRes, "_#0347", "Consulter un rendez-vous"))
    Me.pop_ts_ModifierAction.Text = Me.mnu_ModifierAction.Text
    Me.btn_ts_Action_Modifier.ToolTipText = Me.mnu_ModifierAction.Text
    ' Supprimer
    Me.mnu_SupprimerAction.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_SupprimerAction.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Action_Supprimer.Enabled = blnModeSaisie_CreationModification
    ' Mise à jour de l'état de l'action
    Me.pop_ts_EtatAction.Enabled = blnModeSaisie_CreationModification
    ' Mise à jour de la priorité de l'action
    Me.pop_ts_PrioriteAction.Enabled = blnModeSaisie_CreationModification
    ' Action à faire
    Me.pop_ts_ActionAfaire.Enabled = blnModeSaisie_CreationModification

    ' Opportunité
    ' Nouveau
    Me.mnu_NouveauOpportunite.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_NouveauOpport.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Opport_Nouveau.Enabled = blnModeSaisie_CreationModification
    ' Modifier
    Me.mnu_ModifierOpportunite.Text = IIf(blnModeSaisie_CreationModification, _
                                          _oLocal.GetText(Asy.IdRes, "_#0348", "Modifier une opportunité"), _
                                          _oLocal.GetText(Asy.IdRes, "_#0349", "Consulter une opportunité"))
    Me.pop_ts_ModifierOpport.Text = Me.mnu_ModifierOpportunite.Text
    Me.btn_ts_Opport_Modifier.ToolTipText = Me.mnu_ModifierOpportunite.Text
    ' Supprimer
    Me.mnu_SupprimerOpportunite.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_SupprimerOpport.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Opport_Supprimer.Enabled = blnModeSaisie_CreationModification

    ' Mémo
    ' Nouveau
    Me.mnu_NouveauMemo.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_nouveauMemo.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Memo_Nouveau.Enabled = blnModeSaisie_CreationModification
    ' Modifier
    Me.mnu_ModifierMemo.Text = IIf(blnModeSaisie_CreationModification, _
                                   _oLocal.GetText(Asy.IdRes, "_#0267", "Modifier une note"), _
                                   _oLocal.GetText(Asy.IdRes, "_#0268", "Consulter une note"))
    Me.pop_ts_ModifierMemo.Text = Me.mnu_ModifierMemo.Text
    Me.btn_ts_Memo_Modifier.ToolTipText = Me.mnu_ModifierMemo.Text
    ' Supprimer
    Me.mnu_SupprimerMemo.Enabled = blnModeSaisie_CreationModification
    Me.pop_ts_SupprimerMemo.Enabled = blnModeSaisie_CreationModification
    Me.btn_ts_Memo_Supprimer.Enabled = blnModeSaisie_CreationModification


  End Sub


  ''' <summary>
  ''' Loads images by key from the named resource set in the form's own assembly. Each list is
  ''' cleared first, so repeated calls rebuild the same index order instead of appending.
  ''' </summary>
  Private Sub Formulaire_Charger_Images()
    Dim objResources As New System.Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)

    Me.ima_Boutons.ImageSize = New Size(16, 16)
    With Me.ima_Boutons.Images
      .Clear()
      .Add(objResources.GetObject("crm_proximite"))
    End With
    Me.cbo_Sect_geo.ImageList = ima_Boutons
    ' Index 0, the proximity icon, serves as the side-button image for the sector, department and
    ' region fields.
    Me.cbo_Sect_geo.LbtnImage = Me.ima_Boutons.Images(0)

    Me.txt_Departement.LbtnImage = ima_Boutons.Images(0)
    Me.txt_Region.LbtnImage = ima_Boutons.Images(0)

    ' Builds 11 images of 52x16. The loop adds the keys for 0 to 9 at matching indices (i=3 gives
    ' "led03sur10" at index 3), and "led10sur10" goes last at index 10.
    Me.ima_Led.ImageSize = New Size(52, 16)
    With Me.ima_Led.Images
      .Clear()
      For i As Integer = 0 To 9
        .Add(objResources.GetObject("led0" & i.ToString & "sur10"))
      Next
      .Add(objResources.GetObject("led10sur10"))
    End With

    Me.ima_priorite.ImageSize = New Size(16, 16)
    With Me.ima_priorite.Images
      .Clear()
      ' Index order is 0 low, 1 normal, 2 high.
      .Add(objResources.GetObject("priBasse"))
      .Add(objResources.GetObject("priNormale"))
      .Add(objResources.GetObject("priHaute"))
    End With

    Me.ima_FamilleAction.ImageSize = New Size(16, 16)
    With Me.ima_FamilleAction.Images
      .Clear()
      ' Families action1 to action6 sit at indices 0 to 5.
      .Add(objResources.GetObject("action1"))
      .Add(objResources.GetObject("action2"))
      .Add(objResources.GetObject("action3"))
      .Add(objResources.GetObject("action4"))
      .Add(objResources.GetObject("action5"))
      .Add(objResources.GetObject("action6"))
    End With

    Me.ima_SensAction.ImageSize = New Size(16, 16)
    With Me.ima_SensAction.Images
      .Clear()
      ' Index 0 is incoming and 1 is outgoing.
      .Add(objResources.GetObject("actionEntrant"))
      .Add(objResources.GetObject("actionSortant"))
    End With

    Me.ima_EtatAction.ImageSize = New Size(16, 16)
    With Me.ima_EtatAction.Images
      .Clear()
      ' Index order is 0 to do, 1 in progress, 2 abandoned, 3 finished, the same order as the
      ' state popup icons.
      .Add(objResources.GetObject("etat_a_faire"))
      .Add(objResources.GetObject("etat_en_cours"))
      .Add(objResources.GetObject("etat_abandonne"))
      .Add(objResources.GetObject("etat_termine"))
    End With

  End Sub

  ''' <summary>
  ''' Returns False if profile restrictions fail or the pending save fails. Otherwise it returns the
  ''' result of starting or loading the record.
  ''' </summary>
  Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean

    Dim blnRes As Boolean

    ' The profile object is created on the first call only. It is stored before
    ' Initialise_Restrictions is checked, so after a False return, later calls skip this block.
    If Me._WinProfil Is Nothing Then
      ' Dicos champs/onglets
      Me._WinProfil = New claWinProfilChampEtablissement(_oBag, _oBag.UserInfo.Id_Profil, Me)
      If Me._WinProfil.Initialise_Restrictions = False Then
        Return False
      End If

      Me._WinProfil.AppProfil = Me._oProfil

    End If

    ' When a record is already being created or edited, focus is moved with Select, then the
    ' record is saved. A False save stops the call here, leaving the current record and mode
    ' unchanged.
    If Me._ModeSaisie = eModeSaisie.Creation Or Me._ModeSaisie = eModeSaisie.Modification Then
      Me.Select(True, True)
      If Me.Etablis_Saisie_Enregistrer(True) = False Then
        Return False
      End If
    End If

    ' Création des menus pour les contacts
    Me.Contact_Plug_Liste()

    ' Mode lecture de l'etablis
    If p_Mode = eModeSaisie.Creation Then
      ' Creation starts a new record. Other modes load with False and then refresh the display.
      blnRes = Me.Etablis_Saisie_Initialiser
    Else
      blnRes = Me.Etablis_Saisie_Charger(False)
      Me.ChangementAffichage_general()
    End If

    '  Positionner split position Memo
    If Me.WindowState <> FormWindowState.Minimized Then
      ' The saved split position is applied only when the window is not minimized.
      Me.Split_Memo.SplitPosition = _oUser.App_Notes_SplitPosition
    End If

    ' Passer le datasource à la classe des mémo
    Me._WinMemo.ds_ListeContact = Me.ds_ListeContact

    ' Both view combos go back to their first entry on each configure. Setting SelectedIndex to 0
    ' throws ArgumentOutOfRangeException if a combo has no items.
    Me.cbo_VoirOpport.SelectedIndex = 0
    Me.cbo_VoirAction.SelectedIndex = 0

    Return blnRes

  End Function

  ''' <summary>
  ''' Binds each field control to a column path in ds_DetailEtablis, which is why the dataset must
  ''' exist first. It then caps text lengths from the column schema and attaches the phone country
  ''' table.
  ''' </summary>
  Private Sub Formulaire_Plug_Champs()

    ' -----------------------------------------
    ' Formulaire principal - Données principales
    ' - Champs
    ' -----------------------------------------

    txt_Lib_Etablis.BindData(Me.ds_DetailEtablis, "crmd_etablissement.lib_etablis")

    cbo_Type_Etablis.BindData(Me.ds_DetailEtablis, "crmd_etablissement.id_type_etablis")

    txt_Adresse_1.BindData(Me.ds_DetailEtablis, "crmd_etablissement.adresse_1")
    txt_Adresse_2.BindData(Me.ds_DetailEtablis, "crmd_etablissement.adresse_2")
    txt_Adresse_3.BindData(Me.ds_DetailEtablis, "crmd_etablissement.adresse_3")

    txt_Code_postal.BindData(Me.ds_DetailEtablis, "crmd_etablissement.code_postal")
    txt_Ville.BindData(Me.ds_DetailEtablis, "crmd_etablissement.ville")

    txt_Teleph_princip.BindData(Me.ds_DetailEtablis, "crmd_etablissement.teleph_princip")
    txt_Teleph_second.BindData(Me.ds_DetailEtablis, "crmd_etablissement.teleph_second")
    txt_FAx.BindData(Me.ds_DetailEtablis, "crmd_etablissement.fax")

    txt_email.BindData(Me.ds_DetailEtablis, "crmd_etablissement.email")

    txt_Etat_Province.BindData(Me.ds_DetailEtablis, "crmd_etablissement.etat_province")
    cbo_Pays.BindData(Me.ds_DetailEtablis, "crmd_etablissement.cod_pays")

    cbo_Sect_geo.BindData(Me.ds_DetailEtablis, "crmd_etablissement.id_sect_geo")
    cbo_Ambiance.BindData(Me.ds_DetailEtablis, "crmd_etablissement.id_ambiance")

    txt_Effectif.BindData(Me.ds_DetailEtablis, "crmd_etablissement.effectif")

    txt_Cod_fin_siret.BindData(Me.ds_DetailEtablis, "crmd_etablissement.cod_fin_siret")
    txt_Cod_Etablis_ERP.BindData(Me.ds_DetailEtablis, "crmd_etablissement.cod_etablis_erp")

    cbo_Mode_Reglement.BindData(Me.ds_DetailEtablis, "crmd_etablissement.id_mode_reglem")
    cbo_Echeance.BindData(Me.ds_DetailEtablis, "crmd_etablissement.id_echeance")

    ' Company and main-contact fields are bound to the complement table of the same dataset, not
    ' to crmd_etablissement.
    txt_Lib_Societe.BindData(Me.ds_DetailEtablis, "complement.lib_societe")
    txt_Cod_siren.BindData(Me.ds_DetailEtablis, "complement.cod_siren")
    txt_Cod_societe_erp.BindData(Me.ds_DetailEtablis, "complement.cod_societe_erp")

    txt_Contact_Principal_Societe.BindData(Me.ds_DetailEtablis, "complement.nom_prenom_contact_societe")
    txt_Contact_Principal_Etablis.BindData(Me.ds_DetailEtablis, "complement.nom_prenom_contact_etablis")

    ' Limiter la saisie
    Me.txt_Lib_Etablis.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.lib_etablisColumn.MaxLength
    ' Only these eight text fields take their length limit from the dataset column's MaxLength.
    ' The other bound fields are not capped here.
    Me.txt_Adresse_1.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.adresse_1Column.MaxLength
    Me.txt_Adresse_2.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.adresse_2Column.MaxLength
    Me.txt_Adresse_3.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.adresse_3Column.MaxLength
    Me.txt_Code_postal.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.code_postalColumn.MaxLength
    Me.txt_Ville.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.villeColumn.MaxLength
    Me.txt_email.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.emailColumn.MaxLength
    Me.txt_Etat_Province.MaxLength = Me.ds_DetailEtablis.crmd_etablissement.etat_provinceColumn.MaxLength

    ' Pour les contacts principaux
    Me.txt_Contact_Principal_Societe.ToolTip = Me._ToolTip
    Me.txt_Contact_Principal_Etablis.ToolTip = Me._ToolTip

    ' Chargement des informations de la table des codes téléphoniques
    dt_Telephone = VSPhoneTextBox.LoadCountryTable(Application.StartupPath & "\xml\phone.xml")
    If dt_Telephone IsNot Nothing Then
      Me.txt_Teleph_princip.CountryTable = dt_Telephone
      Me.txt_Teleph_second.CountryTable = dt_Telephone
      Me.txt_FAx.CountryTable = dt_Telephone
    End If

  End Sub

End Class
