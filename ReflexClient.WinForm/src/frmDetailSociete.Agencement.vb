' Sets up how the company detail form looks and behaves: which controls are visible, localized
' captions, which menus, toolbar buttons and tabs are enabled, the image lists and the data
' bindings. Formulaire_Configurer is the public entry point. It builds the field-profile object on
' its first call and saves any pending input while the previous mode is still in effect. It then
' stores the new mode and relation type, loads the lists and the record, and resolves the relation
' type from the loaded row when the caller passed Undefined. Formulaire_Agencer reads the shared
' state (_ModeSaisie and the annule flag of Row_DetailSociete) to enable or disable controls.
' Formulaire_Plug_Champs binds the fields to ds_DetailSociete and Formulaire_Charger_Images fills
' the image lists those controls use.
Imports System.Xml

Imports CalreVo.DialogBoxes
Imports CalreVo.DialogBoxes.Validators
Imports System.Resources

Imports CalreVo.WinControls.Framework

Imports ReflexClient.Common
Imports ReflexClient.BusinessServer.Common
Imports ReflexCube

Imports ReflexClient.WinControls.Framework
Imports ReflexClient.WinControls.CCL
Imports ReflexClient.WinControls.AL

Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.OleDb
Imports ReflexClient.BusinessClients

Partial Public Class frmDetailSociete
	Inherits System.Windows.Forms.Form

#Region " Fonctions et sous-routines GENERALES pour Form "

	''' <summary>
	''' Visibility comes from the user's profile. Opportunity entry points follow the module access
	''' check. The appointment and task toolbar buttons and tab menus are always shown, while their
	''' "Aller" menu items are always hidden.
	''' </summary>
	Private Sub Formulaire_Init_Droits()
		' Definir le droit d'acceder au Onglets Opportunite proprement dit
		' Initialiser la visibilité dans le cas ou il est CACHE
		' suivant le Privilege du profil utilisateur
		If (_oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Opportunite)) Then
			' The toolbar button, the menu entry and the tab menu are switched together, so no
			' route to the opportunity list stays open when the profile lacks the module.
			Me.ts_btn_ListeOpportunites.Visible = True
			Me.mnu_AllerOpportunites.Visible = True
			Me.mnut_Opportunites.Visible = True
		Else
			Me.ts_btn_ListeOpportunites.Visible = False
			Me.mnu_AllerOpportunites.Visible = False
			Me.mnut_Opportunites.Visible = False
		End If

		' These values are fixed and do not depend on the profile.
		Me.ts_btn_ListeRdv.Visible = True
		Me.mnu_AllerRdv.Visible = False
		Me.mnut_Rdv.Visible = True

		Me.ts_btn_ListeTache.Visible = True
		Me.mnu_AllerTache.Visible = False
		Me.mnut_Taches.Visible = True

		' Affichage Selectif du type relation GEOLOCALISE ou NON
		If Not _oUser.Profil_Geolocalisation Then
			' This only hides the controls. When the profile allows geolocation, they keep the
			' visibility they already had.
			Me.btn_ts_Outils_GeoLoc.Visible = False
			Me.txt_statut_geocod.Visible = False
		End If

	End Sub
	Private Sub Formulaire_Localiser()
		' GetText returns the resource text for the key, with the French string as its default.
		' The list label reuses the same text so both "no ERP code" messages stay identical.
		Me.lbl_lst_Cubes_Invisible.Text = _oLocal.GetText(Asy.IdRes, "_#0621", "Cette fiche n'est associée à aucun 'code société ERP'.")
		Me.lbl_lst_ListesCubes_Invisible.Text = Me.lbl_lst_Cubes_Invisible.Text
	End Sub

	Private Sub Formulaire_Localiser_Cubes_Listes()
		Dim dRow_CubeInfo As dsCubeSchema.dtCubeInfoRow
		' The cube info row is used without a check, so the form's cube type must exist in the
		' licence table before this method runs.
		dRow_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(Me._Contexte_TypeCube)
		Me.mnut_Cube.Text = dRow_CubeInfo.NomCube
		' The %1 marker in each localized text receives the cube name, so the tab, both toolbar
		' titles and both popup items all show the licensed cube's name.
		Me.ong_Cubes.Text = _oLocal.GetText(Asy.IdRes, "_#0623", "Cubes et Listes %1", dRow_CubeInfo.NomCube)

		Me.ts_Cubes_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0799", "Cubes des %1", dRow_CubeInfo.NomCube)
		Me.ts_ListesCube_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0800", "Listes des %1", dRow_CubeInfo.NomCube)

		' Menu Contextuel, Popup
		Me.mnu_VoirCube.Text = _oLocal.GetText(Asy.IdRes, "_#0597", "Voir un cube %1", dRow_CubeInfo.NomCube) & "..."
		' The ellipsis is appended outside the localized text, so translations do not have to
		' include it.
		Me.mnu_VoirListeCube.Text = _oLocal.GetText(Asy.IdRes, "_#0601", "Voir une liste de %1", dRow_CubeInfo.NomCube) & "..."
	End Sub
	''' <summary>
	''' Enabling rules depend on two inputs: the entry mode (Creation, Modification or any other
	''' mode) and the record's annule flag. Controls that are set late in the method copy the state
	''' of menu items set earlier, so the order of the assignments matters.
	''' </summary>
	Private Sub Formulaire_Agencer()
		' --------------------------------------------------------------------------
		' Agence-ment des éléments du formulaire suivant le mode saisie/Visu
		' --------------------------------------------------------------------------

		' --------------------------------------------------------------------------
		' Declarations des variables LOCALES 
		' --------------------------------------------------------------------------
		Dim l_ModeSaisieModif2 As Boolean
		' l_ModeSaisieModif is False only in Creation and only gates the navigation buttons.
		' l_ModeSaisieModif2 is True only in Modification and gates the create and delete items of
		' each sub-list, as well as the choice between "Modifier" and "Consulter" captions.
		Dim l_ModeSaisieModif As Boolean
		Dim l_etat_isoler As Boolean

		' The flag is read before any branch, and it is used again after the branches in every
		' mode. So Row_DetailSociete must already exist, even for a record being created.
		l_etat_isoler = Me.Row_DetailSociete.annule

		l_ModeSaisieModif2 = (Me._ModeSaisie = eModeSaisie.Modification)


		' --------------------------------------------------------------------------
		' Initialisations
		' --------------------------------------------------------------------------
		If Me._ModeSaisie = eModeSaisie.Creation Then

			' Creation: the record is new, so saving is allowed. Delete, reactivate, the Notes tab
			' and quick appointment or task creation stay disabled.
			l_ModeSaisieModif = False
			'-------------------------------------------------
			' Menu Contextuel
			'-------------------------------------------------
			' prise en compte du flag annule
			Me.mnu_Enregistrer.Enabled = True
			Me.mnu_Supprimer.Enabled = False
			Me.mnu_Reactiver.Enabled = False
			Me.lbl_ts_Annule.Visible = False
			' prise en compte du flag annule en ecrasant le flag readonly_
			Me.ong_General.Enabled = True
			Me.ong_Notes.Enabled = False

			' Table : CrmtRdv
			' contient les informations sur les Rendez-vous
			Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = False

			' Table : CrmtTache
			' contient les informations sur les taches associés à une fiche
			Me.btn_ts_Outils_Tache_Nouveau_Rapide.Enabled = False

		ElseIf Me._ModeSaisie = eModeSaisie.Modification Then

			' Modification: everything follows the annule flag. A cancelled record cannot be saved
			' or deleted, and its General and Notes tabs are disabled.
			l_ModeSaisieModif = True
			'-------------------------------------------------
			' Menu Contextuel
			'-------------------------------------------------
			' prise en compte du flag annule
			Me.mnu_Enregistrer.Enabled = Not l_etat_isoler

			If l_etat_isoler Then
				Me.mnu_Supprimer.Enabled = False
			Else
				' Permission to delete depends on the relation type the form was configured with.
				Me.mnu_Supprimer.Enabled = _oUser.Profil.TestRegistre_Suppression_Societe(Me._Formulaire_Type_Relation)
			End If

			' Reactivation needs both conditions. Example: annule True and modif_fiche_inactive
			' granted gives Reactiver enabled, Enregistrer and Supprimer disabled, and the
			' cancelled label shown. With annule False, Reactiver is disabled whatever the
			' privilege.
			Me.mnu_Reactiver.Enabled = l_etat_isoler And _oBag.UserInfo.Privilege.Get(ePrivilege.modif_fiche_inactive)
			Me.lbl_ts_Annule.Visible = l_etat_isoler
			' prise en compte du flag annule en ecrasant la readonly_
			Me.ong_General.Enabled = Not l_etat_isoler
			Me.ong_Notes.Enabled = Not l_etat_isoler

			'-------------------------------------------------
			' Barre d'outil 
			'-------------------------------------------------
			' Table : CrmtRdv
			' contient les informations sur les Rendez-vous
			Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = Not l_etat_isoler

			' Table : CrmtTache
			' contient les informations sur les tâche associés à une fiche
			Me.btn_ts_Outils_Tache_Nouveau_Rapide.Enabled = Not l_etat_isoler

		Else
			' Any other mode is treated as view only: no save, delete, reactivate or quick
			' creation. Navigation stays enabled, and the tabs still follow the annule flag.
			l_ModeSaisieModif = True
			Me.mnu_Enregistrer.Enabled = False
			Me.mnu_Supprimer.Enabled = False
			Me.mnu_Reactiver.Enabled = False
			Me.lbl_ts_Annule.Visible = l_etat_isoler
			' prise en compte du flag annule en ecrasant la readonly_
			Me.ong_General.Enabled = Not l_etat_isoler
			Me.ong_Notes.Enabled = Not l_etat_isoler

			' Table : CrmtRdv
			' contient les informations sur les Rendez-vous
			Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = False

			' Table : CrmtTache
			' contient les informations sur les tâche associés à une fiche
			Me.btn_ts_Outils_Tache_Nouveau_Rapide.Enabled = False

		End If

		'-------------------------------------------------
		' Barre déplacement 
		'-------------------------------------------------
		' permettre l'initialisation des objets
		Me.ts_btn_Groupe.Enabled = l_ModeSaisieModif
		' In Creation, all nine related-list navigation buttons are disabled. In every other mode
		' they are enabled, whatever the annule flag.
		Me.ts_btn_ListeConcurrents.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListeContact.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListeEtablissements.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListeFiliales.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListeOpportunites.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListePartenaires.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListeRdv.Enabled = l_ModeSaisieModif
		Me.ts_btn_ListeTache.Enabled = l_ModeSaisieModif

		'-------------------------------------------------
		' Group des Boutons 
		'-------------------------------------------------
		' permettre de désactiver l'onglet sans prendre en compte les
		' saisies-pas-saisies
		Me.mnu_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer.Enabled
		' The "save and new" and "save and close" variants and the toolbar buttons mirror
		' mnu_Enregistrer. This is why every branch above must set mnu_Enregistrer before this
		' point.
		Me.mnu_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer.Enabled
		Me.btn_ts_Outils_Enregistrer.Enabled = Me.mnu_Enregistrer.Enabled
		Me.btn_ts_Outils_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer_Nouveau.Enabled
		Me.btn_ts_Outils_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer_Fermer.Enabled

		' The toolbar delete button mirrors the menu item, so it inherits the per-relation
		' permission and the annule check.
		Me.btn_ts_Outils_Supprimer.Enabled = Me.mnu_Supprimer.Enabled

		'-------------------------------------------------
		' Onglets 
		'-------------------------------------------------
		Me.ong_Detail.Enabled = Me.ong_General.Enabled
		'Parcours tous les widget pour les mettre en visu ou saisie suivant le mode de l'onglet
		Me._WinMeta.Enable_Controls(Me.ong_General.Enabled)

		' The memo menu follows the Notes tab, so it is disabled in Creation and for a cancelled
		' record.
		Me.mnut_Memo.Enabled = Me.ong_Notes.Enabled
		' regroupement
		Me.ong_Groupe.Enabled = Not l_etat_isoler
		'-------------------------------------------------
		' Listes des onglets 
		'-------------------------------------------------
		' Acces des boutons 
		Me.ong_ListeOpportunites.Enabled = Not l_etat_isoler
		' The list tabs and their tab menus depend only on the annule flag, not on the mode. In
		' Creation they are enabled, because a new record's flag is read as not cancelled.
		Me.ong_ListeRdv.Enabled = Not l_etat_isoler
		Me.ong_ListeTaches.Enabled = Not l_etat_isoler
		Me.ong_ListeConcurrents.Enabled = Not l_etat_isoler
		Me.ong_ListePartenaires.Enabled = Not l_etat_isoler
		Me.ong_ListeContacts.Enabled = Not l_etat_isoler
		Me.ong_ListeEtablissements.Enabled = Not l_etat_isoler
		Me.ong_ListeFiliales.Enabled = Not l_etat_isoler

		Me.mnut_Opportunites.Enabled = Not l_etat_isoler
		Me.mnut_Rdv.Enabled = Not l_etat_isoler
		Me.mnut_Taches.Enabled = Not l_etat_isoler

		Me.mnut_Concurrents.Enabled = Not l_etat_isoler
		Me.mnut_Partenaires.Enabled = Not l_etat_isoler
		Me.mnut_Contacts.Enabled = Not l_etat_isoler
		Me.mnut_Etablis.Enabled = Not l_etat_isoler
		Me.mnut_Filiales.Enabled = Not l_etat_isoler

		'-------------------------------------------------
		' Listes des boutons
		'-------------------------------------------------
		' Acces des boutons 
		Me.mnu_NouveauEtablis.Enabled = l_ModeSaisieModif2
		' Creating a sub-record is allowed only in Modification mode. In Creation and in view
		' mode, the menu, popup and toolbar entries are all disabled.
		Me.pop_ts_NouveauEtablis.Enabled = l_ModeSaisieModif2
		Me.btn_ts_Etablis_Nouveau.Enabled = l_ModeSaisieModif2
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierEtablis.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0353", "Modifier un établissement"), _
			_oLocal.GetText(Asy.IdRes, "_#0354", "Consulter un établissement"))

		' The popup item and the toolbar tooltip copy the menu caption, so one localized lookup
		' serves all three controls.
		Me.pop_ts_ModifierEtablis.Text = Me.mnu_ModifierEtablis.Text
		Me.btn_ts_Etablis_Modifier.ToolTipText = Me.mnu_ModifierEtablis.Text

		'-------------------------------------------------
		Me.mnu_SupprimerEtablis.Enabled = Me.mnu_Supprimer.Enabled
		' Deleting an establishment follows the company's own delete state, including the
		' per-relation permission and the annule check. Contacts, appointments, tasks,
		' opportunities and notes depend only on the mode.
		Me.btn_ts_Etablis_Supprimer.Enabled = Me.mnu_Supprimer.Enabled
		Me.pop_ts_SupprimerEtablis.Enabled = Me.mnu_Supprimer.Enabled

		'-------------------------------------------------
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierSocieteGroupe.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#2027", "Modifier une société"), _
			_oLocal.GetText(Asy.IdRes, "_#2028", "Consulter une société"))

		' The group company entries only get a caption here. Their enabled state is not set in
		' this method.
		Me.pop_ts_ModifierSocieteGroupe.Text = Me.mnu_ModifierSocieteGroupe.Text
		Me.btn_ts_Groupe_Modifier_Societe.ToolTipText = Me.mnu_ModifierSocieteGroupe.Text

		'-------------------------------------------------
		Me.mnu_NouveauContact.Enabled = l_ModeSaisieModif2
		' Contact creation and deletion are enabled only when the record is in Modification mode.
		Me.pop_ts_NouveauContact.Enabled = l_ModeSaisieModif2
		Me.btn_ts_Contact_Nouveau.Enabled = l_ModeSaisieModif2

		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierContact.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0265", "Modifier un contact"), _
			_oLocal.GetText(Asy.IdRes, "_#0266", "Consulter un contact"))

		Me.pop_ts_ModifierContact.Text = Me.mnu_ModifierContact.Text
		Me.btn_ts_Contact_Modifier.ToolTipText = Me.mnu_ModifierContact.Text

		'-------------------------------------------------
		Me.mnu_SupprimerContact.Enabled = l_ModeSaisieModif2
		Me.pop_ts_SupprimerContact.Enabled = l_ModeSaisieModif2
		Me.btn_ts_Contact_Supprimer.Enabled = l_ModeSaisieModif2

		Me.mnu_NouveauRdv.Enabled = l_ModeSaisieModif2
		Me.pop_ts_NouveauRdv.Enabled = l_ModeSaisieModif2
		' Appointments follow the same pattern as contacts: create and delete are allowed only in
		' Modification, and the caption reflects whether the appointment is edited or only viewed.
		Me.btn_ts_Rdv_Nouveau.Enabled = l_ModeSaisieModif2
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierRdv.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0346", "Modifier un rendez-vous"), _
			_oLocal.GetText(Asy.IdRes, "_#0347", "Consulter un rendez-vous"))

		Me.pop_ts_ModifierRdv.Text = Me.mnu_ModifierRdv.Text
		Me.btn_ts_Rdv_Modifier.ToolTipText = Me.mnu_ModifierRdv.Text

		Me.mnu_SupprimerRdv.Enabled = l_ModeSaisieModif2
		Me.pop_ts_SupprimerRdv.Enabled = l_ModeSaisieModif2
		Me.btn_ts_Rdv_Supprimer.Enabled = l_ModeSaisieModif2


		'-------------------------------------------------
		Me.mnu_NouveauTache.Enabled = l_ModeSaisieModif2
		Me.pop_ts_NouveauTache.Enabled = l_ModeSaisieModif2
		' Tasks use the same Modification-only rule for their new and delete entries.
		Me.btn_ts_Tache_Nouveau.Enabled = l_ModeSaisieModif2
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierTache.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#2112", "Modifier une tâche"), _
			_oLocal.GetText(Asy.IdRes, "_#2113", "Consulter une tâche"))

		Me.pop_ts_ModifierTache.Text = Me.mnu_ModifierTache.Text
		Me.btn_ts_Tache_Modifier.ToolTipText = Me.mnu_ModifierTache.Text

		Me.mnu_SupprimerTache.Enabled = l_ModeSaisieModif2
		Me.pop_ts_SupprimerTache.Enabled = l_ModeSaisieModif2
		Me.btn_ts_Tache_Supprimer.Enabled = l_ModeSaisieModif2

		'-------------------------------------------------
		' Opportunities List 
		'-------------------------------------------------
		Me.mnu_NouveauOpportunite.Enabled = l_ModeSaisieModif2
		Me.pop_ts_NouveauOpport.Enabled = l_ModeSaisieModif2
		' Opportunity new and delete entries are gated by Modification mode only. Their list tab
		' was gated by the annule flag above.
		Me.btn_ts_Opport_Nouveau.Enabled = l_ModeSaisieModif2
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierOpportunite.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0348", "Modifier une opportunité"), _
			_oLocal.GetText(Asy.IdRes, "_#0349", "Consulter une opportunité"))

		Me.pop_ts_ModifierOpport.Text = Me.mnu_ModifierOpportunite.Text
		Me.btn_ts_Opport_Modifier.ToolTipText = Me.mnu_ModifierOpportunite.Text

		Me.mnu_SupprimerOpportunite.Enabled = l_ModeSaisieModif2
		Me.pop_ts_SupprimerOpport.Enabled = l_ModeSaisieModif2
		Me.btn_ts_Opport_Supprimer.Enabled = l_ModeSaisieModif2

		'-------------------------------------------------
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierConcurrent.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0356", "Modifier un concurrent"), _
			_oLocal.GetText(Asy.IdRes, "_#0357", "Consulter un concurrent"))

		' Competitor entries receive only their caption here. No enabled state is assigned to them
		' in this method.
		Me.pop_ts_ModifierConcurrent.Text = Me.mnu_ModifierConcurrent.Text
		Me.btn_ts_Concurrent_Modifier.ToolTipText = Me.mnu_ModifierConcurrent.Text

		'-------------------------------------------------
		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierPartenaire.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0358", "Modifier un partenaire"), _
			_oLocal.GetText(Asy.IdRes, "_#0359", "Consulter un partenaire"))

		' Partner entries likewise receive only captions in this method.
		Me.pop_ts_ModifierPartenaire.Text = Me.mnu_ModifierPartenaire.Text
		Me.btn_ts_Concurrent_Modifier.ToolTipText = Me.mnu_ModifierPartenaire.Text

		'-------------------------------------------------
		Me.mnu_NouveauMemo.Enabled = l_ModeSaisieModif2
		Me.pop_ts_nouveauMemo.Enabled = l_ModeSaisieModif2
		' Note creation is allowed only in Modification, independently of the Notes tab state set
		' earlier.
		Me.btn_ts_Memo_Nouveau.Enabled = l_ModeSaisieModif2

		' Change le libelle de l'element de Menu
		' Lecture seul ou de modification
		Me.mnu_ModifierMemo.Text = IIf(l_ModeSaisieModif2 = True, _
			_oLocal.GetText(Asy.IdRes, "_#0267", "Modifier une note"), _
			_oLocal.GetText(Asy.IdRes, "_#0268", "Consulter une note"))

		Me.pop_ts_ModifierMemo.Text = Me.mnu_ModifierMemo.Text
		Me.btn_ts_Memo_Modifier.ToolTipText = Me.mnu_ModifierMemo.Text

		' Supprimer
		Me.mnu_SupprimerMemo.Enabled = l_ModeSaisieModif2
		Me.pop_ts_SupprimerMemo.Enabled = l_ModeSaisieModif2
		' Note deletion follows the same Modification-only rule as creation.
		Me.btn_ts_Memo_Supprimer.Enabled = l_ModeSaisieModif2

	End Sub

	''' <summary>
	''' Images come from the embedded resource set "ReflexClient.WinForm.resImages" in this form's
	''' assembly. Each image list is cleared before it is filled, so calling this again does not
	''' duplicate entries. The order of the Add calls fixes the index of each image.
	''' </summary>
	Private Sub Formulaire_Charger_Images()
		' ----------------------------------------------------------------------------
		' Déclaration des variables locales
		' ----------------------------------------------------------------------------
		Dim l_resxml As System.Resources.ResourceManager

		' ----------------------------------------------------------------------------
		' Récupération du gestionnaire de ressources
		' ----------------------------------------------------------------------------
		l_resxml = New System.Resources.ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)

		' ----------------------------------------------------------------------------
		' Initialiser les images de la barre distance
		' ----------------------------------------------------------------------------
		Me.ima_Boutons.ImageSize = New System.Drawing.Size(16, 16)
		Me.ima_Boutons.Images.Clear()
		' This single image sits at index 0 and serves as the side-button image for the geographic
		' sector combo and the department and region fields.
		Me.ima_Boutons.Images.Add(l_resxml.GetObject("crm_proximite"))

		' ----------------------------------------------------------------------------
		Me.cbo_secteur_geo.ImageList = Me.ima_Boutons
		Me.cbo_secteur_geo.LbtnImage = Me.ima_Boutons.Images(0)

		Me.txt_Departement.LbtnImage = Me.ima_Boutons.Images(0)
		Me.txt_Region.LbtnImage = Me.ima_Boutons.Images(0)

		' ----------------------------------------------------------------------------
		' Initialiser les images de la barre 'Statut'
		' ----------------------------------------------------------------------------
		Me.ima_Potentiel.ImageSize = New System.Drawing.Size(44, 16)
		Me.ima_Potentiel.Images.Clear()
		' Positions matter: index 0 is "inconnu" and indices 1 to 5 hold "etoiles0" to "etoiles4",
		' giving six 44×16 images for the potential combo.
		Me.ima_Potentiel.Images.Add(l_resxml.GetObject("inconnu"))
		Me.ima_Potentiel.Images.Add(l_resxml.GetObject("etoiles0"))
		Me.ima_Potentiel.Images.Add(l_resxml.GetObject("etoiles1"))
		Me.ima_Potentiel.Images.Add(l_resxml.GetObject("etoiles2"))
		Me.ima_Potentiel.Images.Add(l_resxml.GetObject("etoiles3"))
		Me.ima_Potentiel.Images.Add(l_resxml.GetObject("etoiles4"))

		' ----------------------------------------------------------------------------
		Me.cbo_Potentiel.ImageList = Me.ima_Potentiel
		' This lets the potential combo draw the image that matches each item.
		Me.cbo_Potentiel.ImageItemVisible = True

		' ----------------------------------------------------------------------------
		Me.ima_Led.ImageSize = New System.Drawing.Size(52, 16)
		Me.ima_Led.Images.Clear()
		Dim l_Progression As Integer
		For l_Progression = 0 To 9
			' The loop builds the names "led00sur10" to "led09sur10" (for example, l_Progression 3
			' gives "led03sur10"). The two-digit "led10sur10" is added separately, giving 11
			' images at indices 0 to 10.
			Me.ima_Led.Images.Add(l_resxml.GetObject("led0" & l_Progression.ToString & "sur10"))
		Next

		Me.ima_Led.Images.Add(l_resxml.GetObject("led10sur10"))

		' ----------------------------------------------------------------------------
		Me.ima_priorite.ImageSize = New System.Drawing.Size(16, 16)
		Me.ima_priorite.Images.Clear()
		' Three priority images at indices 0, 1 and 2, in the order low, normal, high.
		Me.ima_priorite.Images.Add(l_resxml.GetObject("priBasse"))
		Me.ima_priorite.Images.Add(l_resxml.GetObject("priNormale"))
		Me.ima_priorite.Images.Add(l_resxml.GetObject("priHaute"))

		Me.ima_Type_Relation.ImageSize = New System.Drawing.Size(16, 16)
		Me.ima_Type_Relation.Images.Clear()
		' Positions 0 to 2 share the company image, and positions 3 to 6 hold the opportunity,
		' supplier, partner and competitor images, for seven entries in all.
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_societe"))
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_societe"))
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_societe"))
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_opportunite"))
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_fournisseur"))
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_partenaire"))
		Me.ima_Type_Relation.Images.Add(l_resxml.GetObject("crm_concurrent"))

	End Sub

	''' <summary>
	''' Returns False if the profile restrictions cannot be initialised or the pending save fails.
	''' Otherwise it returns the result of initialising or loading the record. The pending save runs
	''' before _ModeSaisie is overwritten, so it uses the previous mode.
	''' </summary>
	Public Function Formulaire_Configurer( _
		ByVal p_Mode As eModeSaisie, _
		ByVal p_Type_Relation As eSchemaTypeRelation, _
		ByVal p_Groupe_Force As Boolean) As Boolean

		If Me._WinProfil Is Nothing Then
			' The field-profile object is created only on the first call and reused afterwards.
			' AppProfil is assigned only after Initialise_Restrictions succeeds.
			Me._WinProfil = New claWinProfilChampSociete(Me._oBag, Me._oBag.UserInfo.Id_Profil, Me)
			If Not Me._WinProfil.Initialise_Restrictions Then
				Return False
			End If

			Me._WinProfil.AppProfil = Me._oUser.Profil
		End If

		' Only a form already in Creation or Modification mode has input to save. Selecting the
		' form first, then a failed save, returns False and leaves the mode, relation type and
		' group flag unchanged.
		If Me._ModeSaisie = eModeSaisie.Creation Or Me._ModeSaisie = eModeSaisie.Modification Then
			Me.Select(True, True)
			If Not Me.Societe_Saisie_Enregistrer(True) Then
				' Relancer la saisie, force
				Return False
			End If
		End If

		' The group flag and the relation type are stored before the mode changes, so later steps
		' (for example the delete permission in Formulaire_Agencer) see the new values.
		Me._Formulaire_Groupe_Force = p_Groupe_Force

		Me._Formulaire_Type_Relation = p_Type_Relation

		' Nouveau mode -------------------------------------------------

		Me._ModeSaisie = p_Mode

		' Type relation à gerer 
		If p_Type_Relation <> eSchemaTypeRelation.Undefined Then
			' When the caller gives a relation type, its table is loaded now. For Undefined,
			' loading waits until the record is read further down.
			Me.Formulaire_Charger_Table_Type_Relation(p_Type_Relation)
		End If

		' Chargement des données ---------------------------------------

		Me.Contact_Plug_Liste()
		' The contact and group-company lists are plugged in before the record is initialised or
		' loaded.
		Me.Groupe_Plug_Liste_Societes()

		' Traiter les infos de la societes (Creation ou après saisie)
		Dim l_Ok As Boolean

		If p_Mode = eModeSaisie.Creation Then

			' Creation initialises a new record. Every other mode loads the existing record and
			' then refreshes the general display.
			l_Ok = Me.Societe_Saisie_Initialiser()

		Else

			l_Ok = Me.Societe_Saisie_Charger(False)
			Me.ChangementAffichage_general(False)

		End If

		' Cas succursale 
		If p_Type_Relation = eSchemaTypeRelation.Undefined Then
			' Undefined means the relation type is taken from the loaded row. Example: a call with
			' Undefined on a row whose id_type_relation is a supplier ends with
			' _Formulaire_Type_Relation set to that supplier value.
			Me._Formulaire_Type_Relation = Me.Row_DetailSociete.id_type_relation
			Me.Formulaire_Charger_Table_Type_Relation(Me._Formulaire_Type_Relation)
		End If

		' Rustine !entre l'initialisation et le chargement des donnees 
		' Affiche de l'image et des annotations perdue
		If Me.WindowState <> FormWindowState.Minimized Then
			' The split position is restored from the user's preference only when the window is
			' not minimized.
			Me.Split_Memo.SplitPosition = _oUser.App_Notes_SplitPosition
		End If

		' passage de la liste de contact de la fiche principale en champ possible de frappe intuitive
		Me._WinMemo.ds_ListeContact = Me.ds_ListeContact

		' Each filter combo is reset to its first entry on every configuration, which requires
		' each combo to already hold at least one item.
		Me.cbo_VoirOpport.SelectedIndex = 0

		Me.cbo_RdvOrganisateur.SelectedIndex = 0
		Me.cbo_RdvFamRdv.SelectedIndex = 0

		Me.cbo_TacheProprietaire.SelectedIndex = 0
		Me.cbo_TacheTypeTache.SelectedIndex = 0

		' l_Ok reflects only the initialisation or loading step. The steps after it still ran even
		' when it is False.
		Return l_Ok

	End Function

	''' <summary>
	''' Affectation des Datasources de la feuille
	''' </summary>
	Private Sub Formulaire_Plug_Champs()

		'-------------------------------------------------
		' initialisations
		Me.cbo_Sect_activite.BindData(Me.ds_DetailSociete, "crmd_societe.id_sect_activite")

		' Each binding path is "table.column" in ds_DetailSociete. Almost all fields bind to
		' crmd_societe, so they edit the same company row.
		Me.cbo_Sect_activite_2.BindData(Me.ds_DetailSociete, "crmd_societe.id_sect_activite_2")
		Me.cbo_Sect_activite_3.BindData(Me.ds_DetailSociete, "crmd_societe.id_sect_activite_3")
		Me.cbo_Dern_Etat.BindData(Me.ds_DetailSociete, "crmd_societe.id_dern_etat")
		Me.cbo_Validite.BindData(Me.ds_DetailSociete, "crmd_societe.id_validite")

		Me.txt_Montant_Encours.BindData(Me.ds_DetailSociete, "crmd_societe.montant_encours")
		Me.txt_Plafond_Autorise.BindData(Me.ds_DetailSociete, "crmd_societe.montant_plafond")

		Me.cbo_Mode_Reglement.BindData(Me.ds_DetailSociete, "crmd_societe.id_mode_reglem")
		Me.cbo_Echeance.BindData(Me.ds_DetailSociete, "crmd_societe.id_echeance")

		' This combo also uses the lookup-button image loaded by Formulaire_Charger_Images.
		Me.cbo_secteur_geo.BindData(Me.ds_DetailSociete, "crmd_societe.id_sect_geo")
		Me.cbo_Commercial.BindData(Me.ds_DetailSociete, "crmd_societe.id_commercial")
		Me.cbo_Commercial_2.BindData(Me.ds_DetailSociete, "crmd_societe.id_commercial_2")
		Me.cbo_Commercial_3.BindData(Me.ds_DetailSociete, "crmd_societe.id_commercial_3")

		Me.cbo_Pays.BindData(Me.ds_DetailSociete, "crmd_societe.cod_pays")

		Me.txt_Adresse_1.BindData(Me.ds_DetailSociete, "crmd_societe.adresse_1")
		Me.txt_Adresse_2.BindData(Me.ds_DetailSociete, "crmd_societe.adresse_2")
		Me.txt_Adresse_3.BindData(Me.ds_DetailSociete, "crmd_societe.adresse_3")

		Me.txt_Code_postal.BindData(Me.ds_DetailSociete, "crmd_societe.code_postal")
		Me.txt_Ville.BindData(Me.ds_DetailSociete, "crmd_societe.ville")

		' The potential combo shows the star images from ima_Potentiel, which must already be
		' loaded for the images to appear.
		Me.cbo_Potentiel.BindData(Me.ds_DetailSociete, "crmd_societe.id_potentiel")
		Me.cbo_Ambiance.BindData(Me.ds_DetailSociete, "crmd_societe.id_ambiance")
		Me.cbo_Categorie.BindData(Me.ds_DetailSociete, "crmd_societe.id_categorie")

		Me.txt_Memo_Sect_activite.BindData(Me.ds_DetailSociete, "crmd_societe.mem_sect_activite")
		Me.txt_Memo_Groupe.BindData(Me.ds_DetailSociete, "crmd_societe.memo_groupe")

		Me.txt_Teleph_princip.BindData(Me.ds_DetailSociete, "crmd_societe.teleph_princip")
		Me.txt_Teleph_second.BindData(Me.ds_DetailSociete, "crmd_societe.teleph_second")
		Me.txt_site_web.BindData(Me.ds_DetailSociete, "crmd_societe.site_web")
		Me.txt_FAx.BindData(Me.ds_DetailSociete, "crmd_societe.fax")
		Me.txt_email.BindData(Me.ds_DetailSociete, "crmd_societe.email")
		Me.txt_Societe.BindData(Me.ds_DetailSociete, "crmd_societe.lib_societe")

		Me.txt_Etat_Province.BindData(Me.ds_DetailSociete, "crmd_societe.etat_province")
		Me.txt_Memo_Origin_contact.BindData(Me.ds_DetailSociete, "crmd_societe.mem_origin_contact")
		Me.cbo_origine.BindData(Me.ds_DetailSociete, "crmd_societe.id_origine")
		Me.cbo_Suivi_affaire.BindData(Me.ds_DetailSociete, "crmd_societe.id_suivi_affaire")

		Me.txt_Memo_Financier.BindData(Me.ds_DetailSociete, "crmd_societe.memo_financier")
		Me.cbo_Score.BindData(Me.ds_DetailSociete, "crmd_societe.id_score")
		Me.txt_Annee_score.BindData(Me.ds_DetailSociete, "crmd_societe.annee_score")
		Me.txt_Annee_dern_res.BindData(Me.ds_DetailSociete, "crmd_societe.annee_dern_res")
		Me.txt_dern_res.BindData(Me.ds_DetailSociete, "crmd_societe.dern_res_net_connu")
		Me.txt_Annee_dern_CA.BindData(Me.ds_DetailSociete, "crmd_societe.annee_dern_ca")
		Me.txt_Dern_CA_connu.BindData(Me.ds_DetailSociete, "crmd_societe.dern_ca_connu")
		Me.txt_Cod_siren.BindData(Me.ds_DetailSociete, "crmd_societe.cod_siren")
		Me.txt_Cod_fin_siret.BindData(Me.ds_DetailSociete, "crmd_societe.cod_fin_siret")

		Me.cbo_Forme_juridique.BindData(Me.ds_DetailSociete, "crmd_societe.id_forme_juridique")
		Me.dat_date_creation.BindData(Me.ds_DetailSociete, "crmd_societe.date_creation")
		Me.txt_Cod_societe_erp.BindData(Me.ds_DetailSociete, "crmd_societe.cod_societe_erp")
		Me.txt_Effectif.BindData(Me.ds_DetailSociete, "crmd_societe.effectif")

		' This is the only field bound to the complement table rather than crmd_societe.
		Me.txt_Contact_Principal.BindData(Me.ds_DetailSociete, "complement.nom_prenom_contact")

		' ---------------------------------------------------------------------------
		' Taille des champs
		' ---------------------------------------------------------------------------
		' Récupère l'ensemble des informations sur la longueur des champs 
		Me.txt_Societe.MaxLength = Me.ds_DetailSociete.crmd_societe.lib_societeColumn.MaxLength
		' Text limits come from the typed dataset's column definitions, so typed text cannot
		' exceed the stored column size.
		Me.txt_Adresse_1.MaxLength = Me.ds_DetailSociete.crmd_societe.adresse_1Column.MaxLength
		Me.txt_Adresse_2.MaxLength = Me.ds_DetailSociete.crmd_societe.adresse_2Column.MaxLength
		Me.txt_Adresse_3.MaxLength = Me.ds_DetailSociete.crmd_societe.adresse_3Column.MaxLength
		Me.txt_Code_postal.MaxLength = Me.ds_DetailSociete.crmd_societe.code_postalColumn.MaxLength
		Me.txt_Ville.MaxLength = Me.ds_DetailSociete.crmd_societe.villeColumn.MaxLength
		Me.txt_Etat_Province.MaxLength = Me.ds_DetailSociete.crmd_societe.etat_provinceColumn.MaxLength

		Me.txt_site_web.MaxLength = Me.ds_DetailSociete.crmd_societe.site_webColumn.MaxLength
		Me.txt_email.MaxLength = Me.ds_DetailSociete.crmd_societe.emailColumn.MaxLength

		Me.txt_Memo_Groupe.MaxLength = Me.ds_DetailSociete.crmd_societe.memo_groupeColumn.MaxLength
		Me.txt_Memo_Origin_contact.MaxLength = Me.ds_DetailSociete.crmd_societe.mem_origin_contactColumn.MaxLength

		Me.txt_Memo_Sect_activite.MaxLength = Me.ds_DetailSociete.crmd_societe.mem_sect_activiteColumn.MaxLength

		Me.txt_Memo_Financier.MaxLength = Me.ds_DetailSociete.crmd_societe.memo_financierColumn.MaxLength

		'----------------------------------------------------------------------
		Me.txt_Dern_CA_connu.RightUnit = "K" & Me._oBaseCliente.Pref_Serveur.Symb_Devise

		'----------------------------------------------------------------------
		Me.txt_dern_res.RightUnit = "K" & Me._oBaseCliente.Pref_Serveur.Symb_Devise

		'----------------------------------------------------------------------
		Me.txt_Montant_Encours.RightUnit = Me._oBaseCliente.Pref_Serveur.Symb_Devise
		' The outstanding amount and the credit ceiling show the bare currency symbol, while the
		' turnover and net result fields carry "K" plus the symbol, meaning thousands.
		Me.txt_Plafond_Autorise.RightUnit = Me._oBaseCliente.Pref_Serveur.Symb_Devise

		' Les champs utilise pour la recherche
		Me.txt_Lib_Naf.ToolTip = Me._ToolTip
		' The phone country table is read from xml\phone.xml under the application's startup
		' folder.
		Me.dt_Telephone = CalreVo.Controls.VSPhoneTextBox.LoadCountryTable(Application.StartupPath & "\xml\phone.xml")

		' When no table was loaded, the three phone fields keep whatever CountryTable they had
		' before.
		If (Not dt_Telephone Is Nothing) Then
			Me.txt_Teleph_princip.CountryTable = Me.dt_Telephone
			Me.txt_Teleph_second.CountryTable = Me.dt_Telephone
			Me.txt_FAx.CountryTable = Me.dt_Telephone
		End If

	End Sub

#End Region

End Class
