#Region "Imports"
Option Explicit On
Option Strict Off

Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexCube
Imports CalreVo.Kernel
#End Region

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region "[Cubes]"

#Region "[Trace des événements]"

    Private Sub Cube_Generer_boutons_menus()

        Dim b_NextIndex As Integer
        Dim lst_Metiers As System.Collections.Generic.SortedList(Of String, eTypeCube)
        Dim row_CubeInfo As dsCubeSchema.dtCubeInfoRow

        ' Suppression des anciens boutons dans menu principal.
        For b_NextIndex = 0 To ts_btn_Cube.GetUpperBound(0)
            ' Slots left empty by the previous generation are Nothing, so they are skipped.
            If Not (ts_btn_Cube(b_NextIndex) Is Nothing) Then
                ' The handler is detached before the button leaves the strip, so a regenerated
                ' menu leaves no old button wired to ts_btn_CubeListe_Click.
                RemoveHandler ts_btn_Cube(b_NextIndex).Click, AddressOf ts_btn_CubeListe_Click
                ts_Donnees.Items.Remove(ts_btn_Cube(b_NextIndex))
            End If
        Next

        ' Redimensionnement du tableau de boutons.
        b_NextIndex = System.Enum.GetNames(GetType(eTypeCube)).GetUpperBound(0)
        ' The array gets one slot per eTypeCube name, and each button is stored at the index of
        ' its enum value. Every cube value must therefore lie between 0 and the name count minus
        ' one. Slots for cube types the user does not have stay Nothing.
        ReDim ts_btn_Cube(b_NextIndex)

        ' Création des boutons utilisés pour les fonctionnalités utilisateurs.
        lst_Metiers = New System.Collections.Generic.SortedList(Of String, eTypeCube)
        For Each e_Metier As eTypeCube In _oUser.Liste_Cube_User
            row_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(e_Metier)
            ' Keyed by short name, so buttons are added in alphabetical order of that name. Two of
            ' the user's cubes sharing a short name make Add throw. Each cube of the user must
            ' have a row in the licence table.
            lst_Metiers.Add(row_CubeInfo.NomCourtCube, e_Metier)
        Next

        For Each mtr As KeyValuePair(Of String, eTypeCube) In lst_Metiers
            ts_btn_Cube(mtr.Value) = New ToolStripButton
            With ts_btn_Cube(mtr.Value)
                .Name = "ts_btn_Cube_" & mtr.Value.ToString

                .CheckOnClick = True
                .Image = My.Resources.resImages.cube
                .ImageAlign = ContentAlignment.MiddleLeft
                .ImageScaling = ToolStripItemImageScaling.None

                .Text = mtr.Key
                .Tag = mtr.Value

            End With
            AddHandler ts_btn_Cube(mtr.Value).Click, AddressOf ts_btn_CubeListe_Click
            ts_Donnees.Items.Add(ts_btn_Cube(mtr.Value))
        Next

        ' Valeur Initiale 
        rad_CubesPerso.Checked = True

    End Sub
#End Region

#Region "[Liste des données avec filtre local]"

    ''' <summary>
    ''' Cubes and cube lists need an ERP company code. A blank code hides both lists and their
    ''' buttons, disables the cube menu and shows the placeholder labels instead.
    ''' </summary>
    Private Sub Cube_Afficher_ou_Cacher()

        Dim l_Visible_Cube As Boolean

        ' Suivant la présence d'une société cube
        l_Visible_Cube = Not String.IsNullOrWhiteSpace(Row_DetailSociete.cod_societe_erp)

        ' Rendre visible ou non les deux listes cubes
        lst_Cubes.Visible = l_Visible_Cube
        lst_ListesCube.Visible = l_Visible_Cube

        btn_ts_Cubes_Voir.Visible = l_Visible_Cube
        btn_ts_ListesCube_Voir.Visible = l_Visible_Cube

        mnut_Cube.Enabled = l_Visible_Cube

        lbl_lst_Cubes_Invisible.Visible = Not l_Visible_Cube
        lbl_lst_ListesCubes_Invisible.Visible = Not l_Visible_Cube

    End Sub

#End Region

#Region "[Cube]"

    ''' <summary>
    ''' Loads the saved models of the current cube type into the Cubes tab, filtered by the
    ''' personal / reference / shared choice.
    ''' </summary>
    Private Sub Cube_Charger_Liste_Modeles()
        Dim l_Doc As New claAppXmldoc(_oBag, eDomaineDoc.Cubes, CByte(_Contexte_TypeCube))
        dv_Cubes = New DataView(l_Doc.Fill_Liste_Documents().dtDoc)
        Cube_Filtrer_Liste()
        lst_Cubes.DataSource = dv_Cubes
        lst_Cubes.DisplayMember = "libelle_doc"
        lst_Cubes.ValueMember = "id_doc"
    End Sub

    ''' <summary>
    ''' The person cube is addressed by company id, every other cube by ERP code, and only the
    ''' matching context field is set. When Formulaire_Configurer returns False, nothing is shown.
    ''' </summary>
    Private Sub Cube_Show_Formulaire(p_CalculerEtAfficher As Boolean _
                                    , p_Id_xmldoc As Integer _
                                    , p_Id_Societe_Cube As Integer _
                                    , p_Cod_Societe_Cube As String)

        Dim frmCubeNouveau As frmCube

        ' Passage des paramètres
        frmCubeNouveau = New frmCube
        frmCubeNouveau._Contexte_TypeCube = _Contexte_TypeCube
        frmCubeNouveau._Contexte_AppelDepuisFicheSociete = True
        frmCubeNouveau._Contexte_Id_xmldoc = p_Id_xmldoc

        ' Distinction entre cube individu (WL) et les autres (sur société)
        Select Case _Contexte_TypeCube
            Case eTypeCube.Personne
                frmCubeNouveau._Contexte_IdSociete = p_Id_Societe_Cube
            Case Else
                frmCubeNouveau._Contexte_CodeSociete = p_Cod_Societe_Cube
        End Select

        If frmCubeNouveau.Formulaire_Configurer(_oBag, _oUser, _oBaseCliente) Then
            If p_CalculerEtAfficher Then
                frmCubeNouveau.Formulaire_CalculerEtAfficher()
            Else
                frmCubeNouveau.Formulaire_Afficher(False)
            End If
        End If
        frmCubeNouveau = Nothing

    End Sub
#End Region

#Region "[Déclenchement Cube]"

    ''' <summary>
    ''' Radio buttons map to id_groupe_liste: personal 0, reference 1, any other choice 2.
    ''' ListeCube_Filtrer_Liste reads the same buttons, so both lists always show the same group.
    ''' </summary>
    Private Sub Cube_Filtrer_Liste()

        ' Affichage en fonction des choix utilisateur
        If rad_CubesPerso.Checked Then
            dv_Cubes.RowFilter = "id_groupe_liste = 0"
        ElseIf rad_CubesReference.Checked Then
            dv_Cubes.RowFilter = "id_groupe_liste = 1"
        Else
            dv_Cubes.RowFilter = "id_groupe_liste = 2"
        End If

    End Sub

    Private Sub btn_ts_Cubes_Voir_Click(ByVal sender As Object _
                                        , ByVal e As System.EventArgs) Handles btn_ts_Cubes_Voir.Click _
                                                                                                   , lst_Cubes.DoubleClick _
                                                                                                   , mnu_VoirCube.Click
        Dim l_Id_Xmldoc As String

        If lst_Cubes.SelectedValue IsNot Nothing Then
            ' SelectedValue is held as a string and converted with CType, which Option Strict Off
            ' allows. A non-numeric value throws.
            l_Id_Xmldoc = lst_Cubes.SelectedValue
            Cube_Show_Formulaire(True, CType(l_Id_Xmldoc, Integer), Row_DetailSociete.id_societe, Row_DetailSociete.cod_societe_erp)
        End If

    End Sub
#End Region

#End Region

#Region "[Liste Cube]"

    ''' <summary>
    ''' Loads the saved lists of the current cube type, with the same filter as the cube models.
    ''' </summary>
    Private Sub ListeCube_Charger_Liste_Modeles()
        Dim l_Doc As New claAppXmldoc(_oBag, eDomaineDoc.Listes_Cubes, CByte(_Contexte_TypeCube))
        dv_Listes_Cubes = New DataView(l_Doc.Fill_Liste_Documents().dtDoc)
        ListeCube_Filtrer_Liste()
        lst_ListesCube.DataSource = dv_Listes_Cubes
        lst_ListesCube.DisplayMember = "libelle_doc"
        lst_ListesCube.ValueMember = "id_doc"
    End Sub

    ''' <summary>
    ''' Same split as the cube form: company id for the person cube, ERP code for the others. The
    ''' list window also takes this form's icon.
    ''' </summary>
    Private Sub ListeCube_Show_Formulaire(p_CalculerEtAfficher As Boolean _
                                        , p_Id_xmldoc As Integer _
                                        , p_Id_Societe As Integer _
                                        , p_Cod_Societe_Cube As String)

        Dim frmListeNouveau As frmListe

        ' Passage des paramètres
        frmListeNouveau = New frmListe
        frmListeNouveau.Contexte_TableListe = _Contexte_TableListe
        frmListeNouveau.Contexte_TypeCube = _Contexte_TypeCube
        frmListeNouveau.Contexte_AppelDepuisFicheSociete = True
        frmListeNouveau.Contexte_Id_xmldoc = p_Id_xmldoc

        ' Distinction entre cube individu (WL) et les autres (sur société)
        Select Case _Contexte_TypeCube
            Case eTypeCube.Personne
                frmListeNouveau.Contexte_IdSociete = p_Id_Societe
            Case Else
                frmListeNouveau.Contexte_CodeSociete = p_Cod_Societe_Cube
        End Select

        frmListeNouveau.Icon = Me.Icon

        If frmListeNouveau.Formulaire_Configurer(_oBag, _oUser, _oBaseCliente) Then
            If p_CalculerEtAfficher Then
                frmListeNouveau.Formulaire_CalculerEtAfficher()
            Else
                frmListeNouveau.Formulaire_Afficher()
            End If
        End If
        frmListeNouveau = Nothing

    End Sub
#End Region

#Region "[Déclenchement Liste avec filtre local]"

    Private Sub ListeCube_Filtrer_Liste()

        ' Affichage en fonction des choix utilisateur
        If rad_CubesPerso.Checked Then
            dv_Listes_Cubes.RowFilter = "id_groupe_liste = 0"
        ElseIf rad_CubesReference.Checked Then
            dv_Listes_Cubes.RowFilter = "id_groupe_liste = 1"
        Else
            dv_Listes_Cubes.RowFilter = "id_groupe_liste = 2"
        End If

    End Sub

    Private Sub btn_ts_ListesCube_Voir_Click(ByVal sender As Object _
                                        , ByVal e As System.EventArgs) Handles btn_ts_ListesCube_Voir.Click _
                                                                             , lst_ListesCube.DoubleClick _
                                                                             , mnu_VoirListeCube.Click

        Dim l_id_xmldoc As Integer

        If lst_ListesCube.SelectedValue IsNot Nothing Then
            ' The Object to Integer conversion is implicit, allowed by Option Strict Off.
            l_id_xmldoc = lst_ListesCube.SelectedValue
            ListeCube_Show_Formulaire(True, l_id_xmldoc, Row_DetailSociete.id_societe, Row_DetailSociete.cod_societe_erp)
        End If

    End Sub
#End Region

#Region "[Doublons]"

    ''' <summary>
    ''' Runs only while creating and only for a non-empty name. The name turns red when at least one
    ''' likely duplicate is found, and back to the normal colour otherwise.
    ''' </summary>
    Private Sub txt_Societe_Validated(ByVal sender As Object _
                                      , ByVal e As System.EventArgs) Handles txt_Societe.Validated

        If _ModeSaisie = eModeSaisie.Creation Then
            If txt_Societe.BoxText.Length > 0 Then
                Societe_Chercher_doublons()
                If dv_ListeDoublon.Count = 0 Then
                    txt_Societe.BoxForeColor = System.Drawing.SystemColors.WindowText
                Else
                    txt_Societe.BoxForeColor = Color.Red
                End If
            End If
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As Object _
                              , ByVal e As System.EventArgs) Handles btn_Doublons.Click

        Dim l_Ereur As String
        Dim l_Titre As String
        Dim l_Reponse As DialogResult
        Dim l_Id_societe_choisie As Integer

        If _ModeSaisie = eModeSaisie.Creation Then
            If txt_Societe.BoxText.Length > 0 Then

                Dim frmSaisieNouvelleSociete As New frmDialogSocieteDoublon
                frmSaisieNouvelleSociete.Formulaire_Initialiser(_oBag)

                With frmSaisieNouvelleSociete
                    ._Lib_societe_ref = txt_Societe.BoxText
                    .ds_ListeSociete = ds_ListeSociete

                    If .Formulaire_Configurer() Then
                        l_Reponse = .ShowDialog
                        ' The chosen id is read before Dispose releases the dialog.
                        l_Id_societe_choisie = ._Id_societe_retour
                        .Dispose()

                        Select Case l_Reponse
                            ' Abort drops the new entry and hides the form. Ignore drops it and
                            ' reloads the form on the chosen existing company. Any other result
                            ' keeps the entry as typed.
                            Case Windows.Forms.DialogResult.Abort
                                ' Abandon de la création.
                                Societe_Saisie_Abandonner()
                                Me.Hide()

                            Case Windows.Forms.DialogResult.Ignore
                                ' On choisit une société existante.
                                Societe_Saisie_Abandonner()
                                ' Suppression de la société créée par Client_wf
                                _oNavigation.Reset(0)
                                _oNavigation.Add(l_Id_societe_choisie)
                                Societe_Saisie_Charger(False)

                        End Select
                    Else
                        ' Sans liste doublon très probable
                        .Dispose()
                        ' #2168 : passer en premier plan
                        Me.BringToFront()
                        l_Titre = _oLocal.GetText(Asy.IdRes, "_#0364", "Recherche d'une raison sociale phonétiquement approchante")
                        l_Ereur = _oLocal.GetText(Asy.IdRes, "_#0365", "Aucune société n'a été trouvée,%/ou vous n'êtes pas autorisé à consulter ces sociétés.")
                        _WinBox.AffMsg(l_Ereur, l_Titre, MessageBoxIcon.Information)
                    End If
                End With
            End If
        End If

    End Sub
#End Region

#Region "[Onglet Général]"

    ''' <summary>
    ''' Index 0 holds the code and index 1 the label. Only the code is trimmed.
    ''' </summary>
    Private Sub Champs_Charger_Naf()

        Dim l_Tabl_Naf(1) As String

        ' Code Naf
        l_Tabl_Naf = _oCache.Get_Cod_Lib_Naf(Row_DetailSociete.id_naf)

        ' Affichage Raison sociale du NAF.
        txt_Cod_Naf.BoxText = l_Tabl_Naf(0).Trim
        txt_Lib_Naf.BoxText = l_Tabl_Naf(1)

    End Sub

    Private Sub Champs_Charger_Type_Relation()

        ' Type de relation
        txt_type_relation.BoxText = _oCache.LibFix_TypeRelation(Row_DetailSociete.id_type_relation)

    End Sub

    Private Sub Champs_Charger_DepartementRegion(ByVal p_Chargement_Societe As Boolean)

        ' Donnée géo suivant raison soc & code pays
        With _App_Geo

            ' A null or non-French country clears department and region. Only a French country
            ' gets a lookup from the postal code.
            If Not IsDBNull(Row_DetailSociete.cod_pays) Then
                If claAppGeo.EstUnPaysFrancais(Row_DetailSociete.cod_pays) Then
                    ' garder en cache le code postal : accélère la 2e opération 
                    .Get_DepartementRegion(Row_DetailSociete.code_postal)
                    ' Propage aux Voisins pour la proximité
                    ' Vérifier la valeur du type de proximité (plus tard au chargement de la liste)
                    .Get_DepartementsVoisins(Row_DetailSociete.code_postal)
                Else
                    .Clear_DepartementRegion()
                End If
            Else
                .Clear_DepartementRegion()
            End If
            '
            ' #947 la propagation utilisateur peut entraîner une rupture douce
            ' Effacement des champs dépendants, déclenchement cbo_Validating, alerte
            ' Contrôle de cohérence
            If Row_DetailSociete.code_departem_fr <> .Cod_departem_fr Then
                Row_DetailSociete.code_departem_fr = .Cod_departem_fr
            End If
            If Row_DetailSociete.code_region_fr <> .Cod_region_fr Then
                Row_DetailSociete.code_region_fr = .Cod_region_fr
            End If

            If txt_Departement.BoxText <> .Lib_departem_fr Then
                txt_Departement.BoxText = .Lib_departem_fr
            End If

            If txt_Region.BoxText <> .Lib_region_fr Then
                txt_Region.BoxText = .Lib_region_fr
            End If

        End With

        ' Verrouillers
        Champs_Verrouiller_Picker()

    End Sub

#End Region

#Region "Agencement liste avec filtre local"

    ''' <summary>
    ''' Runs only once the form is loaded. The layout follows the new country before department and
    ''' region are reloaded from it.
    ''' </summary>
    Private Sub cbo_Pays_Changed(ByVal sender As Object _
                                 , ByVal e As System.EventArgs) Handles cbo_Pays.Validated

        If _FormulaireCharge Then

            ' #423 maintenance précédente : Prendre en compte le champ pays pour l'affichage du champ Code Postal & Ville
            Formulaire_Agencer_Pays()

            ' Rechargement des champs dépendants du code pays
            Champs_Charger_DepartementRegion(False)

        End If


    End Sub

#End Region

#Region "[Picker]"

#Region "Roulette des vélos"

    Private Sub txt_Contact_Principal_LeftButtonClick(ByVal sender As Object _
                                  , ByVal e As System.EventArgs) Handles txt_Contact_Principal.LeftButtonClick

        ' The zoom needs a main contact id above 0.
        If _FormulaireCharge AndAlso Row_ComplementSociete.id_contact > 0 Then

            ' Empilage du détail historique
            Contact_plug_formulaire_detail()

            ' MDI : Instanciation et configuration de la fiche détail principal
            With frmDetailContact.DefInstance

                ' Chargement de l'élément choisi en roulette.
                ._oNavigation.Reset(0)
                ._oNavigation.Add(Row_ComplementSociete.id_contact)

                ' Affichage de la fiche de détail
                If .Formulaire_Configurer(eModeSaisie.Detail, False) Then
                    Contact_show_formulaire_detail()
                End If
            End With

        End If

    End Sub

    Private Sub txt_Groupe_LeftButtonClick(ByVal sender As Object _
                                           , ByVal e As System.EventArgs) _
                                                Handles txt_Groupe.LeftButtonClick _
                                                        , btn_ts_Groupe_Zoom.Click

        ' The zoom needs a group id above 0.
        If _FormulaireCharge AndAlso Row_DetailSociete.id_groupe > 0 Then

            ' Empilage du détail historique.
            Groupe_plug_formulaire_detail()

            ' Instanciation et configuration de la fiche détail principal
            With frmDetailGroupe.DefInstance

                ' Chargement de l'élément choisi en roulette.
                ._oNavigation.Reset(0)
                ._oNavigation.Add(Row_DetailSociete.id_groupe)

                ' Affichage de la fiche de détail
                If .Formulaire_Configurer(eModeSaisie.Detail) Then
                    Groupe_show_formulaire_detail()
                End If
            End With

        End If

    End Sub

    Private Sub txt_groupe_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txt_Groupe.RightButtonClick

        Dim Lfrm_Picker As frmPickerStandard
        Dim ds_ListeGroupe As dsGroupe1

        ' The group list is refilled on every click and disposed once the picker closes, whatever
        ' the dialog result.
        If _FormulaireCharge Then
            ' Chargement des listes
            ds_ListeGroupe = New dsGroupe1
            _App_Groupe.Fill_Liste_Groupe(ds_ListeGroupe)

            ' Traitement
            Lfrm_Picker = New frmPickerStandard
            With Lfrm_Picker
                .ds_ListeGroupe = ds_ListeGroupe
                ._Id_Choisi = Row_DetailSociete.id_groupe

                'HACK Spécifique car Les schemas de DS_LISTEGROUPE et de
                ' Dodule_SharedData.ds_Annuaire.crmd_group sont incompatibles
                .Formulaire_Configurer(_oBag, eSchemaTable.crmd_group)
                .StartPosition = FormStartPosition.CenterParent
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' 3669 : après chgt groupe, la société reste en modif
                    If _ModeSaisie = eModeSaisie.Modification Then
                        ' The comparison must run before the chosen id overwrites id_groupe on the
                        ' next assignment, or a real change would never raise the flag. Only
                        ' modification mode raises it.
                        If ._Id_Choisi <> Row_DetailSociete.id_groupe Then
                            _Flag_groupe_modifie = True
                        End If
                    End If

                    Row_DetailSociete.id_groupe = ._Id_Choisi
                    txt_Groupe.BoxText = ._Lib_Choisi

                    Champs_Verrouiller_Picker()

                    Me.Select(True, True)

                End If
                ' The picker is disposed before the dataset it was given.
                .Dispose()
                Lfrm_Picker = Nothing
            End With
            '
            ' Libération
            ds_ListeGroupe.Dispose()
            ds_ListeGroupe = Nothing
        End If

    End Sub

#End Region

#Region "[Roulette NAF]"

    Private Sub txt_Cod_NAF_ValidatingValue(ByVal sender As Object _
                                            , ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles txt_Cod_Naf.ValidatingValue


        If _FormulaireCharge Then

            ' Les valeurs de Cod_Naf et Lib_Naf proviennent de la célule de référence NAF.
            ' Le code et le libellé ne peuvent donc pas être modifiés par l'utilisateur dans la fiche.
            ' C'est forcément l'action de la roulette qui les changera. 

            Me.txt_Cod_Naf.BoxText = Me.txt_Cod_Naf.BoxText.Trim

            Dim row_Naf As dsNaf0.crmp_nafRow

            ' Remarque : Si le champ n'est pas renseigné, alors la Société aura pour NAF "Non référencé"
            ' Tout se déroule ici comme si l'utilisateur choisissait le NAF "Non référencé" à la roulette. 

            ' On garde la main jusqu'au Click Valider. Pas d'autres attaches.

            ' #1773 [MEV] Code pour repositionner la fiche de Société sur le NAF non-référencé
            ' Suivant ce nouvel algo, que l'on choisisse de laisser le champ vide, d'écrire 0 ou de choisir 
            ' "Non Référencé" dans la roulette NAF : on obtient le même résultat.

            If String.IsNullOrWhiteSpace(e.Value) OrElse Me.txt_Cod_Naf.BoxText = "0" Then
                ' Blank input and "0" both resolve to the NAF row with id 0, the same as picking
                ' that entry in the picker. The blank test reads e.Value, while the "0" test reads
                ' the trimmed box text.
                row_Naf = _oCache.ds_Naf.crmp_naf.FindByid_naf(0)
                Me.txt_Cod_Naf.BoxText = row_Naf.cod_naf
            Else
                ' Rajoute manquant "." si non présent
                If Me.txt_Cod_Naf.BoxText.Length > 2 AndAlso Me.txt_Cod_Naf.BoxText.Substring(2, 1) <> "." Then
                    ' Adds the dot after the second character, so "6201Z" becomes "62.01Z". Input
                    ' of two characters or fewer, or already dotted there, is looked up as it
                    ' stands.
                    Me.txt_Cod_Naf.BoxText = Me.txt_Cod_Naf.BoxText.Insert(2, ".")
                End If
                row_Naf = _oCache.ds_Naf.crmp_naf.FindByCodNAF(Me.txt_Cod_Naf.BoxText)
            End If

            ' Pas de resynchro dans l'autre sens, ça oblige à déclencher un changement LibNAf, pour effacer
            ' ce champ... Donc on efface les champs dépendants s'il n'y a pas de ligne.
            If row_Naf Is Nothing Then
                Dim l_Titre As String
                Dim l_Erreur As String
                ' Afficher un message 
                l_Titre = _oLocal.GetText(Asy.IdRes, "_#0487", "Code NAF")
                l_Erreur = _oLocal.GetText(Asy.IdRes, "_#1983", "Le code NAF %1 n'existe pas.", Me.txt_Cod_Naf.BoxText)
                _WinBox.AffMsg_Erreur(l_Erreur, l_Titre)
                Champs_Charger_Naf()
                ' For an unknown code, id_naf is left as it was and both boxes are reloaded from
                ' it. Cancelling keeps the focus in the field.
                e.Cancel = True
            Else
                ' id_naf is written only for a code found in the cached NAF table.
                Row_DetailSociete.id_naf = row_Naf.id_naf
                Me.txt_Cod_Naf.BoxText = row_Naf.cod_naf.Trim
                Me.txt_Lib_Naf.BoxText = row_Naf.lib_naf

            End If

        End If

    End Sub

    Private Sub txt_lib_naf_RightButtonClick(ByVal sender As Object _
                                             , ByVal e As System.EventArgs) Handles txt_Lib_Naf.RightButtonClick

        If _FormulaireCharge Then

            With New frmPickerNaf
                .ds_ListeNaf = _oCache.ds_Naf
                ._Id_Choisi = Row_DetailSociete.id_naf
                .Formulaire_Configurer()
                .StartPosition = FormStartPosition.CenterParent
                If .ShowDialog() = DialogResult.OK Then
                    ' CShort throws for an id outside the Short range.
                    Row_DetailSociete.id_naf = CShort(._Id_Choisi)
                    txt_Cod_Naf.BoxText = ._Cod_Choisi.Trim
                    txt_Lib_Naf.BoxText = ._Lib_Choisi

                    Me.Select(True, True)

                End If
                .Dispose()
            End With
        End If

    End Sub

#End Region

#End Region

#Region "[Hyperlink]"

    Private Sub txt_email_LeftButtonClick(ByVal sender As Object _
                                          , ByVal e As System.EventArgs) Handles txt_email.LeftButtonClick

        If _FormulaireCharge AndAlso txt_email.BoxText.Length > 0 Then
            claMailService.Nouveau_Message(txt_email.BoxText)
        End If

    End Sub
    Private Sub txt_site_web_LeftButtonClick(ByVal sender As Object _
                                             , ByVal e As System.EventArgs) Handles txt_site_web.LeftButtonClick

        If _FormulaireCharge AndAlso txt_site_web.BoxText.Length > 0 Then
            claWebClient.Atteindre_URL(txt_site_web.BoxText)
        End If

    End Sub

#End Region

#Region "[Picker - Relation]"

    Private Sub txt_type_relation_RightButtonClick(ByVal sender As Object _
                                                   , ByVal e As System.EventArgs) Handles txt_type_relation.RightButtonClick

        If _FormulaireCharge Then

            ' Taking the focus here makes the field being edited validate before the relation type
            ' changes.
            Me.Select(True, True)    ' Pour déclencher controle avant validation

            If _ModeSaisie = eModeSaisie.Creation Then
                Societe_Changer_Type_Relation_Creation()
            ElseIf _ModeSaisie = eModeSaisie.Modification Then
                ' In modification mode the record is saved first. When the save returns False, the
                ' relation type change is not started.
                If Societe_Saisie_Enregistrer(False, True) Then
                    Societe_Changer_Type_Relation_Modification()
                End If
            End If
        End If

    End Sub

#End Region

#Region "[Picker - Siren]"

    Private Sub txt_Cod_siren_KeyDown(ByVal sender As Object _
                                      , ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cod_siren.KeyDown

        ' Traitement des cas de figures ou le SIRET (9 chiffres + 5 chiffres) est collé par l'utilsateur.
        ' Description : Lorsque l'utilisateur colle du SIRET (9 chiffres et 5 chiffres), cette méthode
        ' prend en charge le placement des 9 premiers dans SIREN et 5 derniers dans fin_SIRET.
        ' Etabli une separation du SIREN et de la fin_Siret suivant les caractérisques du SIRET.
        ' Ne s'occupe que du premier caractère si du texte est selectionné.
        ' #2516 MEP 84a
        Dim l_Valeur_Convertie As String

        ' Only Ctrl+V with text on the clipboard takes this path. Every other key is
        ' left to the box.
        If e.Control AndAlso (e.KeyCode = Keys.V) AndAlso My.Computer.Clipboard.ContainsText Then

            ' Récupération de la valeur du clipboard
            l_Valeur_Convertie = My.Computer.Clipboard.GetText
            ' Only spaces are removed. Dots, dashes or tabs inside the text stay and count toward
            ' the nine characters.
            l_Valeur_Convertie = l_Valeur_Convertie.Trim.Replace(" ", "")

            ' Example: a paste of "123 456 789 00012" becomes "12345678900012". "123456789" goes
            ' to SIREN and "00012" to fin_siret. Anything after the ninth character goes to
            ' fin_siret, whatever its length. Nine characters or fewer fill SIREN alone and clear
            ' fin_siret.
            If l_Valeur_Convertie.Length > 9 Then

                ' Assignation des chiffres segmentés du SIRET aux caractéristiques du SIREN et du champ "fin_Siret"
                Me.txt_Cod_siren.Text = l_Valeur_Convertie.Substring(0, 9)
                Me.txt_Cod_fin_siret.Text = l_Valeur_Convertie.Substring(9)

            Else

                ' Assignations du SIREN
                Me.txt_Cod_siren.Text = l_Valeur_Convertie
                Me.txt_Cod_fin_siret.Text = ""

            End If

            ' Validation de la saisie
            e.Handled = True

        End If

    End Sub

    Private Sub txt_Cod_siren_Validated(ByVal sender As Object _
                                         , ByVal e As System.EventArgs) Handles txt_Cod_siren.Validated

        If _FormulaireCharge Then
            Formulaire_Agencer_Siret()
        End If


    End Sub

    Private Sub txt_Cod_fin_siret_Validated(ByVal sender As Object _
     , ByVal e As System.EventArgs) Handles txt_Cod_fin_siret.Validated

        If _FormulaireCharge Then
            Formulaire_Agencer_Siret()
        End If

    End Sub

#End Region

#Region "Verrouillage des champs avec roulette"

    ''' <summary>
    ''' Enables each zoom button only when its target exists: an id above 0, a non-empty text, or a
    ''' department or region code other than "0". Call it again after any of these values changes.
    ''' </summary>
    Private Sub Champs_Verrouiller_Picker()

        ' The duplicate button shows only in creation mode.
        Dim l_Row_Societe As dsSociete0.crmd_societeRow = Row_DetailSociete

        ' #1969 Pas de saisie doublon en modif
        btn_Doublons.Visible = (_ModeSaisie = eModeSaisie.Creation)

        ' Verrouiller Contact principal
        txt_Contact_Principal.LbtnEnabled = Row_ComplementSociete.id_contact > 0

        ' Verrouiller Groupe
        txt_Groupe.LbtnEnabled = l_Row_Societe.id_groupe > 0

        ' Verrouiller courriel
        txt_email.LbtnEnabled = Not l_Row_Societe.IsemailNull AndAlso _
                                      l_Row_Societe.email.Length > 0

        ' Verrouiller Site Web
        txt_site_web.LbtnEnabled = Not l_Row_Societe.Issite_webNull AndAlso _
                                      l_Row_Societe.site_web.Length > 0

        ' Verrouiller département
        txt_Departement.LbtnEnabled = Not l_Row_Societe.Iscode_departem_frNull AndAlso _
                                      l_Row_Societe.code_departem_fr <> "0"

        ' Verrouiller région
        txt_Region.LbtnEnabled = Not l_Row_Societe.Iscode_region_frNull AndAlso _
                                      l_Row_Societe.code_region_fr <> "0"

        ' Unification Proximité : zoom sur proximités + fiche
        cbo_secteur_geo.LbtnButtonEnabled = l_Row_Societe.id_sect_geo > 0

    End Sub

#End Region

#Region "[Proximite]"

    Public Sub Geo_plug_formulaire()

        ' The proximity window is created only when none exists yet. Later calls reuse it.
        If frmGeoProxi.DefInstance Is Nothing Then
            ' Création du formulaire
            With New frmGeoProxi
                .Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
            End With
        End If

        ' Affectation des listes gérées du panel de sélection des sociétés
        With frmGeoProxi.DefInstance
            .ds_ListeSociete = ds_ListeSociete
            .ds_ListeContact = ds_ListeContact
        End With

    End Sub

    Public Sub Geo_show_formulaire()

        With frmGeoProxi.DefInstance
            ' A minimized window is only restored, while any other is shown. Either way it is
            ' brought to the front.
            If .WindowState = FormWindowState.Minimized Then
                .WindowState = FormWindowState.Normal
            Else
                .Show()
            End If
            .BringToFront()
        End With

    End Sub

    Private Sub Geo_Zoom_Proximite(ByVal p_proximite As String)

        ' Atteindre le formulaire de proximité
        Geo_plug_formulaire()

        ' This is the shared instance, so its ids and geo context are overwritten on each zoom.
        Dim frm As frmGeoProxi = frmGeoProxi.DefInstance
        '
        ' Le cod_pays peut être NULL, la proximité renverra alors les codes postaux français
        If IsDBNull(Row_DetailSociete.cod_pays) Then

            ' #500 Le cod_pays doit effectivement être renseigné, sinon, le code postal
            ' est refusé à la saisie
            _App_Geo.Cod_pays = ""
        Else
            _App_Geo.Cod_pays = Row_DetailSociete.cod_pays
        End If
        ' Country and sector go into this form's _App_Geo, which is then handed to the proximity
        ' window.
        _App_Geo.Id_Sect_Geo = Row_DetailSociete.id_sect_geo

        ' configurer frmGeoProxi
        frm._App_Geo = _App_Geo

        frm._id_societe = Row_DetailSociete.id_societe
        frm._id_etablissement = 0

        ' p_proximite names the column to zoom on: department code, region code or sector id.
        If frm.Formulaire_Configurer(p_proximite) Then
            Geo_show_formulaire()
        End If

    End Sub

#Region "[Proximite]"

    Private Sub txt_departement_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles txt_Departement.LeftButtonClick
        If _FormulaireCharge Then
            Geo_Zoom_Proximite("code_departem_fr")
        End If
    End Sub

    Private Sub txt_region_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txt_Region.LeftButtonClick
        If _FormulaireCharge Then
            Geo_Zoom_Proximite("code_region_fr")
        End If
    End Sub

    Private Sub txt_statut_geocod_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txt_statut_geocod.RightButtonClick
        If _FormulaireCharge Then
            Map_Ouvrir_Formulaire_Geocodage()
        End If
    End Sub

    Private Sub cbo_secteur_geo_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbo_secteur_geo.LeftButtonClick
        If _FormulaireCharge Then
            Geo_Zoom_Proximite("id_sect_geo")
        End If
    End Sub

#End Region

#End Region

#Region "[Roulette - Texte]"

    ''' <summary>
    ''' After an edit to email, web site or sector, the zoom buttons are re-evaluated.
    ''' </summary>
    Private Sub txt_xxx_Validated(ByVal sender As Object _
                                         , ByVal e As System.EventArgs) Handles txt_email.Validated _
                                                                                , txt_site_web.Validated _
                                                                                , cbo_secteur_geo.Validated

        If _FormulaireCharge Then
            ' Verrouillers
            Champs_Verrouiller_Picker()
        End If

    End Sub

#End Region

#Region "[Liens extérieurs]"

    Private Sub lnk_societe_com_Click(ByVal sender As System.Object _
                                      , ByVal e As System.EventArgs) Handles lnk_societe_com.Click
        If _FormulaireCharge Then
            Acces_fiche_societe_com()
        End If
    End Sub

    ''' <summary>
    ''' A SIREN of exactly nine characters after trimming opens the company page directly and stops.
    ''' Any other SIREN falls back to a name search, and nothing opens when the company name is
    ''' empty.
    ''' </summary>
    Private Sub Acces_fiche_societe_com()

        Dim l_Socorama As String
        Dim l_RaisonSociale As String
        Dim l_Departement As String

        ' Si Siren géré, accès direct
        If Not Row_DetailSociete.Iscod_sirenNull Then
            Dim l_Siren As String = Row_DetailSociete.cod_siren.Trim
            If l_Siren.Length = 9 Then
                claWebClient.Atteindre_URL("http://www.societe.com/cgi-bin/recherche?rncs=" & l_Siren)
                Exit Sub
            End If
        End If

        ' Sans Siren:
        l_RaisonSociale = txt_Societe.BoxText.Trim
        ' Le champ code postal peut être vide, mais doit contenir au moins le département.
        l_Departement = txt_Code_postal.BoxText.Trim

        If l_RaisonSociale.Length > 0 Then
            l_Socorama = "http://www.societe.com/cgi-bin/liste?nom=" & l_RaisonSociale
            ' The department filter is the first two characters of the postal code: "69003" sends
            ' "dep=69". Shorter codes send no filter.
            If l_Departement.Length >= 2 Then
                l_Socorama += "&dep=" & l_Departement.Substring(0, 2)
            End If
            claWebClient.Atteindre_URL(l_Socorama)
        End If

    End Sub

    Private Sub lnk_google_maps_adresse_Click(ByVal sender As System.Object _
                                              , ByVal e As System.EventArgs) Handles lnk_google_maps_adresse.Click

        If _FormulaireCharge Then
            Acces_Google_Maps_Adresses(False, False)
        End If

    End Sub

    Private Sub lnk_google_maps_entreprise_Click(ByVal sender As System.Object _
                                                 , ByVal e As System.EventArgs) Handles lnk_google_maps_entreprise.Click

        If _FormulaireCharge Then
            Acces_Google_Maps_Entreprises()
        End If

    End Sub

#Region "Google Maps"

    ''' <summary>
    ''' Needs a postal code or a city. Example: address "12 Rue de la Paix", city "Paris Cedex 02"
    ''' and postal code "75002" give the query "12+rue+de+la+paix+,+paris,75002". p_VilleOnly leaves
    ''' the street out, and p_VueSatellite adds the satellite view.
    ''' </summary>
    Private Sub Acces_Google_Maps_Adresses(Optional ByVal p_VilleOnly As Boolean = False _
                                           , Optional ByVal p_VueSatellite As Boolean = False)

        Dim URL_adresse As String
        Dim String_adresse As String = ""
        Dim adresse_et_ville As String

        If txt_Code_postal.BoxText.Length > 0 OrElse txt_Ville.BoxText.Length > 0 Then
            If Not p_VilleOnly Then
                String_adresse = ValideAdresse(txt_Adresse_1.BoxText) & " " & _
                                    ValideAdresse(txt_Adresse_2.BoxText)
                If String_adresse.Length > 0 Then
                    String_adresse &= ", "
                End If
            End If

            ' *** Article Saisie Adresse request 
            ' La syntaxe avec l'utilisation de "byUrl" créé une erreur
            '
            adresse_et_ville = FormatUrl(String_adresse & _
                                         ValideVille(txt_Ville.BoxText) & _
                                         "," & txt_Code_postal.BoxText)

            URL_adresse = "http://maps.google.fr/maps?f=q&hl=fr&q=" & adresse_et_ville & "&om=1"

            If p_VueSatellite Then
                URL_adresse = URL_adresse & "&t=h"
            End If

            claWebClient.Atteindre_URL(URL_adresse)

        End If

    End Sub

    ''' <summary>
    ''' Needs a company name plus a postal code or a city. The query sends the company first, then
    ''' the place in "near".
    ''' </summary>
    Private Sub Acces_Google_Maps_Entreprises()

        Dim URL_entreprise_ville As String
        Dim String_ville As String
        Dim Lib_soc As String = txt_Societe.BoxText

        If txt_Societe.BoxText.Length > 0 AndAlso _
           (txt_Code_postal.BoxText.Length > 0 OrElse txt_Ville.BoxText.Length > 0) Then

            ' Suppression du libellé de l'activité
            If Lib_soc.Contains("(") Then
                ' Everything from the first "(" is dropped, so "Durand SA (Négoce)" is searched as
                ' "Durand+SA".
                Lib_soc = Lib_soc.Substring(0, Lib_soc.IndexOf("("))
            End If

            ' *** Article Saisie Entreprises request
            ' La syntaxe avec l'utilisation de "byUrl" créé une erreur
            ' #564 : Remise en cohérence avec le menu Doc dans vdo_core : 
            ' Transmission adresse puis entreprise 

            String_ville = FormatUrl(ValideVille(txt_Ville.BoxText) & "," & txt_Code_postal.BoxText)
            URL_entreprise_ville = "http://maps.google.fr/maps?f=l&hl=fr&q=" & FormatUrl(Lib_soc) & _
                                   "&near=" & String_ville & "&om=1"
            claWebClient.Atteindre_URL(URL_entreprise_ville)

        End If

    End Sub

    Private Sub Acces_Google_Maps_Category(ByVal p_category As String, _
                                           Optional ByVal p_VilleOnly As Boolean = False)

        Dim URL_entreprise_ville As String
        Dim String_ville As String
        Dim String_adresse As String = ""

        If txt_Code_postal.BoxText.Length > 0 OrElse txt_Ville.BoxText.Length > 0 Then
            Dim categorie As String = "category:+" & p_category

            If Not p_VilleOnly Then
                String_adresse = ValideAdresse(txt_Adresse_1.BoxText) & " " & _
                                    ValideAdresse(txt_Adresse_2.BoxText)
                If String_adresse.Length > 0 Then
                    String_adresse &= ", "
                End If
            End If

            ' *** Article Saisie Entreprises request
            ' La syntaxe avec l'utilisation de "byUrl" créé une erreur
            String_ville = FormatUrl(String_adresse & _
                                     ValideVille(txt_Ville.BoxText) & _
                                     "," & txt_Code_postal.BoxText)

            URL_entreprise_ville = "http://maps.google.fr/maps?f=l&hl=fr&q=" & categorie & _
                                   "&near=" & String_ville & "&om=1"
            claWebClient.Atteindre_URL(URL_entreprise_ville)

        End If

    End Sub

    ' FormatUrl remplace les espaces par des "+", pour le format d'URL destiné au fournisseur Google Maps
    Private Function FormatUrl(ByVal p_chaine As String) As String

        ' Trims, then turns each space into "+", so " saint malo " gives "saint+malo". No other
        ' character is changed.
        FormatUrl = p_chaine.Trim.Replace(" ", "+")

    End Function

    ' ValideAdresse supprime tout ce qui est compris après les codes "bp" et "route de"
    Private Function ValideAdresse(ByVal p_Adresse As String) As String

        ' The result is lower case with every dot removed. The whole text is dropped when it
        ' starts with "bp" or "zi". Otherwise it is cut before " bp", "route de" or " zi ".
        ' Examples: "Z.I. Nord" gives "", "3 rue Haute BP 12" gives "3 rue haute", "8 route de
        ' Lyon" gives "8".
        Dim l_Index As Integer

        ' Validation du contenu : avec ou sans sigle ou tout abbr pourvant être utilisées par Google Maps Web Site.
        p_Adresse = p_Adresse.TrimStart().ToLower()
        p_Adresse = p_Adresse.TrimEnd()
        p_Adresse = p_Adresse.Replace(".", "")

        If p_Adresse.StartsWith("bp") OrElse p_Adresse.StartsWith("zi") Then
            p_Adresse = ""
        End If
        l_Index = p_Adresse.IndexOf(" bp")
        If l_Index > -1 Then
            If l_Index > 0 Then
                p_Adresse = p_Adresse.Substring(0, l_Index).TrimEnd()
            Else
                p_Adresse = ""
            End If
        End If
        l_Index = p_Adresse.IndexOf("route de")
        If l_Index > -1 Then
            p_Adresse = p_Adresse.Substring(0, l_Index).TrimEnd()
        End If
        l_Index = p_Adresse.IndexOf(" zi ")
        If l_Index > -1 Then
            p_Adresse = p_Adresse.Substring(0, l_Index).TrimEnd()
        End If

        ValideAdresse = p_Adresse

    End Function

    ' ValideVille remplace les chiffres et la mention "cedex" par des espaces
    Private Function ValideVille(ByVal p_ville As String) As String

        ' Validation du contenu : avec ou sans sigle ou tout abbreviation pourvant être utilisés par
        ' Google Maps Web Site.
        p_ville = p_ville.TrimStart().ToLower()
        ' Each digit becomes a space, then "cedex" does too. Only the outer spaces are trimmed, so
        ' inner runs remain: "Lyon Cedex 03" gives "lyon", while "Saint 2 Ville" gives "saint
        ' ville".
        p_ville = p_ville.TrimEnd()
        p_ville = p_ville.Replace("0", " ")
        p_ville = p_ville.Replace("1", " ")
        p_ville = p_ville.Replace("2", " ")
        p_ville = p_ville.Replace("3", " ")
        p_ville = p_ville.Replace("4", " ")
        p_ville = p_ville.Replace("5", " ")
        p_ville = p_ville.Replace("6", " ")
        p_ville = p_ville.Replace("7", " ")
        p_ville = p_ville.Replace("8", " ")
        p_ville = p_ville.Replace("9", " ")
        p_ville = p_ville.Replace("cedex", " ")
        p_ville = p_ville.TrimStart()
        ValideVille = p_ville.TrimEnd()

    End Function

#End Region

#Region "Map Entreprise"

    ''' <summary>
    ''' Exactly one of the two geolocation buttons is checked afterwards.
    ''' </summary>
    Private Sub Map_Switch_Avec_ou_Sans_Etablissements(ByVal p_avec_etablissements As Boolean)

        If p_avec_etablissements Then
            btn_ts_Outils_GeoLoc_Soc.Checked = False
            btn_ts_Outils_GeoLoc_SocEtab.Checked = True
        Else
            btn_ts_Outils_GeoLoc_Soc.Checked = True
            btn_ts_Outils_GeoLoc_SocEtab.Checked = False
        End If

    End Sub

#End Region

#Region "Map Géocodage"

    Private Sub Map_Ouvrir_Formulaire_Geocodage()

    End Sub

    Private Sub Map_Calculer_Geocodage_Automatique()

    End Sub

    Private Sub Map_Charger_Geocodage()

    End Sub

    Private Function Map_Data_Modifier_Geocodage() As Boolean

        Return True

    End Function

#End Region

#End Region

#Region "[Edition-Clipboard]"

    Private Sub Edition_Couper()

        ' VSTextBox is tested first. Any other type of active control is left untouched.
        If TypeOf Me.ActiveControl Is CalreVo.Controls.VSTextBox Then
            CType(Me.ActiveControl, CalreVo.Controls.VSTextBox).Cut()
        ElseIf TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
            CType(Me.ActiveControl, System.Windows.Forms.TextBox).Cut()
        End If

    End Sub

    Private Sub Edition_Copier()

        If TypeOf Me.ActiveControl Is CalreVo.Controls.VSTextBox Then
            CType(Me.ActiveControl, CalreVo.Controls.VSTextBox).Copy()
        ElseIf TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
            CType(Me.ActiveControl, System.Windows.Forms.TextBox).Copy()
        End If

    End Sub

    Private Sub Edition_Coller()

        If TypeOf Me.ActiveControl Is CalreVo.Controls.VSTextBox Then
            CType(Me.ActiveControl, CalreVo.Controls.VSTextBox).Paste()
        ElseIf TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
            CType(Me.ActiveControl, System.Windows.Forms.TextBox).Paste()
        End If

    End Sub

    Private Sub Edition_SelectionnerTout()

        If TypeOf Me.ActiveControl Is CalreVo.Controls.VSTextBox Then
            CType(Me.ActiveControl, CalreVo.Controls.VSTextBox).SelectAll()
        ElseIf TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
            CType(Me.ActiveControl, System.Windows.Forms.TextBox).SelectAll()
        End If

    End Sub

#End Region

#Region "[ChangementAffichage]"

    ''' <summary>
    ''' Unchecks every menu entry and toolbar button, cube buttons included, and hides every context
    ''' menu.
    ''' </summary>
    Private Sub ChangementAffichage_Init()

        ' Uncheck menu.
        Me.mnu_AllerGeneral.Checked = False
        Me.mnu_AllerGroupe.Checked = False
        Me.mnu_AllerContacts.Checked = False
        Me.mnu_AllerEtablis.Checked = False
        Me.mnu_AllerFiliales.Checked = False
        Me.mnu_AllerOpportunites.Checked = False
        Me.mnu_AllerRdv.Checked = False
        Me.mnu_AllerTache.Checked = False
        Me.mnu_AllerPartenaires.Checked = False
        Me.mnu_AllerConcurrents.Checked = False

        ' Uncheck menu.
        Me.ts_btn_General.Checked = False
        Me.ts_btn_Groupe.Checked = False
        Me.ts_btn_ListeEtablissements.Checked = False
        Me.ts_btn_ListeFiliales.Checked = False
        Me.ts_btn_ListeContact.Checked = False
        Me.ts_btn_ListeOpportunites.Checked = False
        Me.ts_btn_ListeRdv.Checked = False
        Me.ts_btn_ListeTache.Checked = False
        Me.ts_btn_ListePartenaires.Checked = False
        Me.ts_btn_ListeConcurrents.Checked = False

        ' Uncheck specifiques.
        For b_NbBtn As Integer = 0 To ts_btn_Cube.Length - 1
            ' Slots for cube types missing from the user's list are Nothing, because the array is
            ' sized on the whole enum and not on the user's cubes.
            If Not (ts_btn_Cube(b_NbBtn) Is Nothing) Then
                ts_btn_Cube(b_NbBtn).Checked = False
            End If
        Next

        ' Flag visible
        Me.mnut_Groupe.Visible = False
        Me.mnut_Contacts.Visible = False
        Me.mnut_Etablis.Visible = False
        Me.mnut_Filiales.Visible = False
        Me.mnut_Opportunites.Visible = False
        Me.mnut_Rdv.Visible = False

        Me.mnut_Taches.Visible = False
        Me.mnut_Partenaires.Visible = False
        Me.mnut_Concurrents.Visible = False

        Me.mnut_Memo.Visible = False
        Me.mnut_Cube.Visible = False

    End Sub

#End Region

End Class
