' Sets up the contact detail form and keeps its commands in step with the current entry mode. It
' loads the icon image lists, configures the form for creating or loading a contact, binds the
' edit fields and fills the combo boxes. It also lays out which menus and toolbar buttons are
' enabled, refreshes the status bar and lists, and handles record navigation and clipboard
' commands. Most methods read the shared `_ModeSaisie` state and the
' `row_DetailContact`/`ds_DetailContact` contact row. Configuring and every navigation step call
' `Contact_Saisie_Enregistrer(True)` first, so the current contact is saved before another one is
' loaded, and they stop if the save is refused.
#Region "Imports"
Imports System.Guid
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports System.Data
Imports System.Drawing.Printing
Imports ReflexClient.Business
Imports ReflexClient.Common
Imports System.Drawing
Imports System.Resources
Imports System.Text.RegularExpressions
#End Region

Partial Public Class frmDetailContact
    Inherits Form

#Region "Méthodes Standard de l'interface FormulaireX"

#Region "Ouverture de formulaire"
    ''' <summary>
    ''' Fills three image lists from the resource set named "ReflexClient.WinForm.resImages" in the
    ''' form's own assembly. In each list, the order of the `Add` calls decides which index each
    ''' image gets.
    ''' </summary>
    Private Sub Formulaire_Charger_Images()
        Dim wImageRessource As ResourceManager
        wImageRessource = New ResourceManager("ReflexClient.WinForm.resImages", Me.GetType().Assembly)
        With Me.ima_Led
            .ImageSize = New Size(52, 16)
            With .Images
                ' Clearing first means a second call rebuilds the list instead of appending a
                ' duplicate set after the existing images.
                .Clear()
                'Ajoute les images du contrôle, de l'index 0 à 9
                Dim i As Integer = 0
                Do
                    ' Builds the key from the loop counter, for example "led00sur10" when i is 0
                    ' and "led09sur10" when i is 9. The image for ten cannot come from this
                    ' pattern, because "led0" + "10" would give "led010sur10", so it is added by
                    ' hand after the loop.
                    .Add(wImageRessource.GetObject("led0" + i.ToString() + "sur10"))
                    i = i + 1
                Loop Until i > 9
                'Ajoute l'image du contrôle d'index 10
                .Add(wImageRessource.GetObject("led10sur10"))
            End With
        End With
        ' Holds the priority icons at 16 by 16 pixels. Their positions 0, 1 and 2 follow the order
        ' of the three `Add` calls below.
        With Me.ima_priorite
            'Fixe la taille de l'imagelist et cree un tableau d'image
            .ImageSize = New Size(16, 16)
            With .Images
                .Clear()
                'Ajoute les images INDEX 0 BASSE, 1 NORMALE, 2 URGENTE
                .Add(wImageRessource.GetObject("priBasse"))
                .Add(wImageRessource.GetObject("priNormale"))
                .Add(wImageRessource.GetObject("priHaute"))
            End With
        End With
        With Me.ima_Type_Relation
            'Fixe la taille de l'imagelist et cree un tableau d'image
            .ImageSize = New Size(16, 16)
            With .Images
                .Clear()
                'Ajoute les images
                .Add(wImageRessource.GetObject("crm_societe"))           'Societe
                .Add(wImageRessource.GetObject("crm_societe"))           'Acquisition
                .Add(wImageRessource.GetObject("crm_societe"))           'Clientele
                .Add(wImageRessource.GetObject("crm_opportunite"))       'Prospect
                .Add(wImageRessource.GetObject("crm_fournisseur"))       'Fournisseur
                .Add(wImageRessource.GetObject("crm_partenaire"))        'Partenaire
                .Add(wImageRessource.GetObject("crm_concurrent"))        'Concurrent
            End With
        End With
    End Sub

    ''' <summary>
    ''' Returns whether the contact could be initialised or loaded. The save check tests the form's
    ''' current `_ModeSaisie`, not `p_Mode`. A form already showing a contact in creation or
    ''' modification saves it first, and returns False without reloading if that save fails.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_Societe_Forcee As Boolean) As Boolean
        Dim wR As Boolean

        'Sauvegarde du contact avant l'onglet
        If _ModeSaisie = eModeSaisie.Creation_Initialisation Or _ModeSaisie = eModeSaisie.Modification_Agenda Then
            ' Moves focus through the form so the field being edited is left before the contact is
            ' saved.
            Me.Select(True, True)
            If Not Me.Contact_Saisie_Enregistrer(True) Then
                wR = False : Exit Function
            End If
        End If

        ' Stored before the contact is initialised or loaded below, so the new value is already in
        ' place during that work.
        _FormulaireSocieteForcee = p_Societe_Forcee

        'Active le formulaire ==> Charge les données
        If p_Mode = eModeSaisie.Creation_Initialisation Then
            ' A creation starts from a newly initialised contact. Only the load branch refreshes
            ' the general display afterwards.
            wR = Me.Contact_Saisie_Initialiser()
        Else
            wR = Me.Contact_Saisie_Charger(False)
            Me.ChangementAffichage_general()
        End If

        Me.Champs_Verrouiller_Principal()
        ' The saved splitter position is applied only when the window is not minimized. A
        ' minimized window keeps its current splitter position.
        If Me.WindowState <> FormWindowState.Minimized Then
            Me.Split_Memo.SplitPosition = _oUser.App_Notes_SplitPosition
        End If
        ' The memo window is given the same contact list dataset that this form holds, rather than
        ' one of its own.
        _WinMemo.ds_ListeContact = Me.ds_ListeContact

        'InitCombo: libellés emplacement des opportunités en cours & rendez-vous à venir
        'Cbo_VoirOpport
        cbo_VoirOpport.SelectedIndex = 0
        'Cbo_RdvOrganisateur
        cbo_RdvOrganisateur.SelectedIndex = 0
        'Cbo_RdvFamRdv
        cbo_RdvFamRdv.SelectedIndex = 0

        ' The three list combos are reset to their first entry whatever the load returned. The
        ' caller therefore only learns from this value whether the contact data was ready.
        Return wR
    End Function
#End Region

#Region "Personnalisation des libellés"

#Region "Pré-remplir le contact à partir de l'agenda Outlook"
    ''' <summary>
    ''' Prefills a new contact from an email address. It expects `crmd_contact` to already hold a
    ''' row at index 0. The email is always stored. The name parts and the company link are filled
    ''' only when `f_DecouperEmail` can split the address.
    ''' </summary>
    Public Sub Formulaire_Pre_Renseigner_Par_Email(ByVal p_email As String)
        Dim erreur As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim l_id_societe As Integer = -1
        With CType(Me.ds_DetailContact.crmd_contact.Rows(0), dsContact0.crmd_contactRow)
            'Déja affecté avant l'appel de Formulaire_Initialiser
            .email_pro = p_email
            If f_DecouperEmail(p_email, erreur) Then
                ' After a successful split, the dictionary always has "nom", "prenom" and "domain"
                ' keys, so these lookups do not throw. An empty part leaves the existing field
                ' untouched.
                If Not String.IsNullOrEmpty(erreur.Item("nom")) Then .nom = StringTools.FirstLetterToUpper(erreur.Item("nom"))
                If Not String.IsNullOrEmpty(erreur.Item("prenom")) Then .prenom = StringTools.FirstLetterToUpper(erreur.Item("prenom"))
                ' `ContainsValue` compares the domain against the values of the cached
                ' generic-domain dictionary, not its keys. A match there means the domain cannot
                ' identify a company, so no lookup is made.
                If Not _oBaseCliente.Cache.LibFix_NomDomaineGenerique.ContainsValue(erreur.Item("domain")) Then
                    ' -1 is the "no company found" result, which leaves `id_societe` and the
                    ' company label unchanged.
                    l_id_societe = _App_Societe.Get_Id_Societe_By_Nom_Domaine(erreur.Item("domain"))
                    If l_id_societe <> -1 Then
                        .id_societe = l_id_societe

                        'Société existante ==> Charge le libellé de la société
                        Me._ElementSociete = Me._App_Societe.Get_Element_Societe(Me.row_DetailContact.id_societe)
                        Me.txt_Lib_Societe.BoxText = Me._ElementSociete.Libelle
                    End If
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Tries two patterns in turn and fills `p_retDict` with the matched parts, returning True on a
    ''' match. On no match it returns False and leaves the dictionary untouched. Because
    ''' `Dictionary.Add` throws on a duplicate key, the caller must pass a dictionary without these
    ''' keys.
    ''' </summary>
    Private Function f_DecouperEmail(p_email As String, ByRef p_retDict As Dictionary(Of String, String)) As Boolean
        Dim ok As Boolean = False
        Dim avec_prenom As Boolean = False
        Dim sans_prenom As Boolean = False

        ' Neither pattern is anchored, so a match may cover only part of the input. For a local
        ' part "a.b.c", this pattern matches from "b", giving prenom "b" and nom "c". The domain
        ' group needs at least one dot after the @.
        Dim motif As String = "(?<prenom>[a-zA-Z]+)\.(?<nom>[a-zA-Z]+)@(?<domain>.+\..+)"
        Dim regex_AP As Regex = New Regex(motif, RegexOptions.None)
        ' This fallback pattern accepts any local part, including digits or several dots, as the
        ' whole "nom". It still needs a dot in the domain, so an address without one fails both
        ' patterns.
        Dim motif_SP As String = "(?<nom>.+)@(?<domain>.+\..+)"
        Dim regex_SP As Regex = New Regex(motif_SP, RegexOptions.None)
        Dim _regex As Regex = Nothing
        Dim _match As Match = Nothing


        Dim match_AP As Match = regex_AP.Match(p_email)
        ' A successful match of this pattern has four groups: the whole match plus the three named
        ' ones.
        If match_AP.Success AndAlso match_AP.Groups.Count = 4 Then
            avec_prenom = True
            _regex = regex_AP
            _match = match_AP
        End If

        If Not avec_prenom Then
            'essai avec domain qui n'a pas de prenom
            Dim match_SP As Match = regex_SP.Match(p_email)
            ' Three groups here: the whole match plus "nom" and "domain".
            If match_SP.Success AndAlso match_SP.Groups.Count = 3 Then
                sans_prenom = True
                _regex = regex_SP
                _match = match_SP
            End If
        End If

        If avec_prenom OrElse sans_prenom Then
            ' `GetGroupNames` also returns "0", the whole-match group. The dictionary therefore
            ' receives a "0" key holding the matched text, next to the named parts.
            Dim groupNames() As String = _regex.GetGroupNames()
            For Each groupName As String In groupNames
                p_retDict.Add(groupName, _match.Groups(groupName).Value)
            Next

            If sans_prenom Then
                ' An empty "prenom" is added so callers can read that key in both cases without
                ' checking that it exists.
                p_retDict.Add("prenom", "")
            End If

            ok = True
        End If

        Return ok
    End Function
#End Region

#End Region

#Region "Initialisation des champs"
    ''' <summary>
    ''' Binds each edit control to its column in `ds_DetailContact.crmd_contact`. Text boxes then
    ''' take their maximum length from the bound column. The two company and site label boxes share
    ''' `_ToolTip`, and the phone boxes share one country table.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()

        'Plugin des champs avec le dataset de saisie
        With Me
            .txt_Nom.BindData(.ds_DetailContact, "crmd_contact.nom")
            .txt_Prenom.BindData(.ds_DetailContact, "crmd_contact.prenom")
            .cbo_Civilite.BindData(.ds_DetailContact, "crmd_contact.id_civilite")
            .cbo_Nationalite.BindData(.ds_DetailContact, "crmd_contact.id_nationalite")
            .dat_date_naissance.BindData(.ds_DetailContact, "crmd_contact.date_naissance")
            .txt_Telephone_1.BindData(.ds_DetailContact, "crmd_contact.telephone_1")
            .txt_Telephone_2.BindData(.ds_DetailContact, "crmd_contact.telephone_2")
            .txt_Fax.BindData(.ds_DetailContact, "crmd_contact.fax")
            .txt_email_pro.BindData(.ds_DetailContact, "crmd_contact.email_pro")
            .txt_email_perso.BindData(.ds_DetailContact, "crmd_contact.email_perso")
            .txt_Portable_perso.BindData(.ds_DetailContact, "crmd_contact.portable_perso")
            .txt_Telephone_perso.BindData(.ds_DetailContact, "crmd_contact.telephone_perso")
            .txt_Pager.BindData(.ds_DetailContact, "crmd_contact.pager")
            .txt_Portable_pro.BindData(.ds_DetailContact, "crmd_contact.portable_pro")
            .txt_Nom_assistant.BindData(.ds_DetailContact, "crmd_contact.nom_assistant")
            .txt_Prenom_assistant.BindData(.ds_DetailContact, "crmd_contact.prenom_assistant")
            .cbo_Service.BindData(.ds_DetailContact, "crmd_contact.id_service")
            .cbo_Titre.BindData(.ds_DetailContact, "crmd_contact.id_titre")
            .txt_Memo_Titre.BindData(.ds_DetailContact, "crmd_contact.memo_titre")
            .chk_Principal.BindData(.ds_DetailContact, "crmd_contact.principal")
            .chk_Principal_Etablis.BindData(.ds_DetailContact, "crmd_contact.principal_etablis")
            .chk_Decideur.BindData(.ds_DetailContact, "crmd_contact.decideur")
            .chk_Signataire.BindData(.ds_DetailContact, "crmd_contact.signataire")


            'Adapte la longueur MAX des champs
            Me.txt_Nom.MaxLength = Me.ds_DetailContact.crmd_contact.nomColumn.MaxLength
            Me.txt_Prenom.MaxLength = Me.ds_DetailContact.crmd_contact.prenomColumn.MaxLength
            Me.txt_email_pro.MaxLength = Me.ds_DetailContact.crmd_contact.email_proColumn.MaxLength
            Me.txt_email_perso.MaxLength = Me.ds_DetailContact.crmd_contact.email_persoColumn.MaxLength
            Me.txt_Nom_assistant.MaxLength = Me.ds_DetailContact.crmd_contact.nom_assistantColumn.MaxLength
            Me.txt_Prenom_assistant.MaxLength = Me.ds_DetailContact.crmd_contact.prenom_assistantColumn.MaxLength
            Me.txt_Memo_Titre.MaxLength = Me.ds_DetailContact.crmd_contact.memo_titreColumn.MaxLength

            ' Le tooltip de la Librairie du Formulaire de saisie de la Société Contactera fera alors la navigation Hiérarchique :
            '    -> Mode Création sur Etablissement : Retour au Niveau Etablissement
            '    -> Mode Modif depuis tous les Modes : Lien vers la fiche de la Société associée
            .txt_Lib_Societe.ToolTip = _ToolTip
            .txt_Lib_Etablis.ToolTip = _ToolTip
        End With


        'Chargement de la table du fichier .xml des libellés téléphoniques
        Me.dt_Telephone = VSPhoneTextBox.LoadCountryTable(Application.StartupPath + "\xml\phone.xml")
        If Not Me.dt_Telephone Is Nothing Then
            With Me
                .txt_Telephone_1.CountryTable = Me.dt_Telephone
                .txt_Telephone_2.CountryTable = Me.dt_Telephone
                .txt_Telephone_perso.CountryTable = Me.dt_Telephone
                .txt_Portable_pro.CountryTable = Me.dt_Telephone
                .txt_Portable_perso.CountryTable = Me.dt_Telephone
                .txt_Fax.CountryTable = Me.dt_Telephone
                .txt_Pager.CountryTable = Me.dt_Telephone
            End With
        End If

    End Sub

    ''' <summary>
    ''' Points the reference combos at cached tables and builds three list-filter combos. Each of
    ''' those three starts on its first entry. A combo is enabled only when it offers more than one
    ''' choice.
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()
        '-----------------------------------------------------
        'ComboBox: Liste déroulante
        '-----------------------------------------------------
        With Me.cbo_Civilite
            .DataSource = _oCache.ds_Civilite.crmp_civilite
            .DisplayMember = "lib_civilite"
            .ValueMember = "id_civilite"
        End With

        With Me.cbo_Titre
            .DataSource = _oCache.ds_Titre.crmp_titre
            .DisplayMember = "lib_titre"
            .ValueMember = "id_titre"
        End With

        With Me.cbo_Service
            .DataSource = _oCache.ds_Service.crmp_service
            .DisplayMember = "lib_service"
            .ValueMember = "id_service"
        End With

        With Me.cbo_Nationalite
            .DataSource = _oCache.ds_Nationalite.crmp_nationalite
            .DisplayMember = "lib_nationalite"
            .ValueMember = "id_nationalite"
        End With

        '-----------------------------------------------------
        'Construction de la combo Voir les opportunités
        '-----------------------------------------------------
        _LibelleVoirOpport(_iVoirOpport_Tous) = _oLocal.GetText(Asy.IdRes, "_#0139", "Toutes les opportunités")
        ' The `GetText` calls take a resource key and a fallback text.
        _LibelleVoirOpport(_iVoirOpport_Mes) = _oLocal.GetText(Asy.IdRes, "_#0140", "Mes opportunités")

        'Creation de la table associée
        _dt_VoirOpport = New DataTable
        ' The id column is typed as Byte to hold the two filter codes. The display column holds
        ' their translated labels.
        _dt_VoirOpport.Columns.Add("id", System.Type.GetType("System.Byte"))
        _dt_VoirOpport.Columns.Add("libelle", System.Type.GetType("System.String"))

        'Si l'utilisateur a le droit de voir des opportunités autres que les siennes
        'Ajout de la ligne voission de toutes les opportunités
        Dim wRow As DataRow
        ' The "all opportunities" row is added only when the user shares opportunities with
        ' someone or may see them all. Without it, the table holds only the "mine" row.
        If _oBag.UserInfo.Liste_Users_Partage_Opport.Count > 0 OrElse _oBag.UserInfo.Voir_Toutes_les_Opportunites Then
            wRow = _dt_VoirOpport.NewRow
            wRow("id") = _iVoirOpport_Tous
            wRow("libelle") = _LibelleVoirOpport(_iVoirOpport_Tous)
            _dt_VoirOpport.Rows.Add(wRow)
        End If

        'Ajouter la ligne voir les siennes
        wRow = _dt_VoirOpport.NewRow
        wRow("id") = _iVoirOpport_Mes
        wRow("libelle") = _LibelleVoirOpport(_iVoirOpport_Mes)
        _dt_VoirOpport.Rows.Add(wRow)

        With cbo_VoirOpport
            .Items.Clear()
            .DataSource = _dt_VoirOpport
            .DisplayMember = "libelle"
            .ValueMember = "id"
            .Item0ForeColor = Color.Black
            ' With both rows, index 0 is "all" and the combo is enabled. With only "mine", the
            ' combo stays disabled on that single row.
            .Enabled = _dt_VoirOpport.Rows.Count > 1
            .SelectedIndex = 0
        End With

        '-----------------------------------------------------
        'Combo Ressource / Organisateur
        '-----------------------------------------------------
        Dim dv_Personne As New DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne)
        Dim wFiltre As String
        'Mode Fiche Contact : Personnes Physiques
        wFiltre = String.Format("id_table = {0}", 42)

        If Not (_oBag.UserInfo.Voir_Tous_les_Agendas) Then
            'Filtre Rdv Externes
            wFiltre += String.Format(" AND (id_enreg = -1 OR id_enreg = {0}", _oBag.UserInfo.Id_User)
            Dim wFiltreUserPartage As String = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda()
            If Not String.IsNullOrWhiteSpace(wFiltreUserPartage) Then
                wFiltre += String.Format(" OR id_enreg {0}", wFiltreUserPartage)
            End If
            wFiltre += ")"
        End If

        dv_Personne.RowFilter = wFiltre

        With Me.cbo_RdvOrganisateur
            .Items.Clear()
            ' `ToTable` gives the combo a separate table holding only the filtered rows. Later
            ' changes to the view's filter therefore do not change the list.
            .DataSource = dv_Personne.ToTable
            .DisplayMember = "nom_prenom"
            .ValueMember = "id_enreg"
            ' Enabled only when the filter leaves more than one person to choose from.
            .Enabled = dv_Personne.Count > 1
            .SelectedIndex = 0
        End With

        ' Combo Famille de RDV
        '--------------------------------------------------
        ' Récupèration des familles de rdv disponibles
        Dim _dt_FamRdv As DataTable = _oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.Copy
        ' The extra row gets num_ordre -1 so the sort below places it ahead of any family with a
        ' higher order value. Its id -1 is the value the combo returns when no family filter is
        ' chosen. Each of its columns is given a value.
        Dim _drReadOnly As dsFamRdv0.crmp_fam_rdvRow = _dt_FamRdv.NewRow
        _drReadOnly.num_ordre = -1
        _drReadOnly.id_fam_rdv = -1
        _drReadOnly.id_env = _oBag.UserInfo.Id_Env
        _drReadOnly.annule = False
        _drReadOnly.lib_fam_rdv = _oLocal.GetText(Asy.IdRes, "_#2107", "Tous les types")
        _drReadOnly.mots_cles_debut = ""
        _drReadOnly.mots_cles_milieu = ""
        _drReadOnly.mots_cles_fin = ""
        _dt_FamRdv.Rows.Add(_drReadOnly)

        Dim _dv_FamRdv As DataView = _dt_FamRdv.DefaultView
        ' The sort applies to the view. `ToTable` then hands the combo a table already in that
        ' order, so index 0 selects the added row when it comes first.
        _dv_FamRdv.Sort = "num_ordre"

        With Me.cbo_RdvFamRdv
            .Items.Clear()
            .DataSource = _dv_FamRdv.ToTable
            .DisplayMember = "lib_fam_rdv"
            .ValueMember = "id_fam_rdv"
            ' The count includes the added row, so the combo is enabled only when the cache holds
            ' at least one real family.
            .Enabled = _dt_FamRdv.Rows.Count > 1
            .SelectedIndex = 0
            .Item0ForeColor = .BoxForeColor
        End With

    End Sub

    Private Sub Formulaire_Filtrer_Listes()
        ' Refreshes the opportunity list, the appointment list and the memo window list, one after
        ' the other.
        Me.Opport_Filtrer_Liste()
        Me.Rdv_Filtrer_Liste()
        _WinMemo.Filtrer_Liste()
    End Sub

#End Region

#Region "Méthodes: Affichage & Couleurs Fonds & Bordures"
    Private Sub Formulaire_Titrer()
        ' Produces a title like "Nom Prénom  [Contact #12]". The shorter title, without the id, is
        ' kept for the save confirmation window.
        Me.Text = Me.row_DetailContact.nom + " " + Me.row_DetailContact.prenom
        Me.Text = Me.Text + "  [" + _oLocal.GetText(Asy.IdRes, "_#0041", "Contact") + " #" & Me.row_DetailContact.id_contact & "]"
        'Titre pour la fenêtre de validation de modification du contact
        Me._Formulaire_Titre_Court = _oLocal.GetText(Asy.IdRes, "_#0041", "Contact") + " " + Me.row_DetailContact.nom + " " + Me.row_DetailContact.prenom
    End Sub

    ''' <summary>
    ''' Affiche le nªde lignes dans la barre de statut en partant de la vue
    ''' Affichage nbre total montant opportunités et nbre total montant sélectionnés
    ''' </summary>
    ''' <remarks>Affiche le nªde lignes dans la barre de statut en partant de la vue</remarks>
    Private Sub Formulaire_Rafraichir_Bar_Statut()
        ' Only the opportunities screen sets a row count and a message. On any other screen the
        ' count stays -1, which empties the list panel, and the message panel is cleared.
        Dim s As String
        Dim Nb_Ligne_Liste As Integer = -1
        Dim Stat_Msg As String = ""

        Select Case _EcranCourant

            Case eEcran.OPPORTUNITES

                ' Counts the rows of the filtered opportunity view, not of the underlying table.
                Nb_Ligne_Liste = Me.dv_ListeOpport.Count

                ' Affichage Montant pour infos personnelles de l'utilisateur
                Stat_Msg = _oLocal.GetText(Asy.IdRes, _
                                "_#0331", "Total montants: %1 %3 (pondéré: %2 %3)", _
                                Format(_MtOpport_Total, "#,0"), Format(_MtOpport_Pondere_Total, "#,0"), _
                                _oBaseCliente.Pref_Serveur.Symb_Devise)

                ' Amounts use the "#,0" format: no decimals, with the current culture's group
                ' separator, so 1234567.8 shows as "1,234,568" under a culture using commas.
                Stat_Msg = Stat_Msg & " - " & _oLocal.GetText(Asy.IdRes, _
                                "_#0332", "Sélection: %1 %3 (pondéré: %2 %3)", _
                                Format(Me._MtOpport_Selection, "#,0"), Format(Me._MtOpport_Pondere_Selection, "#,0"), _
                                _oBaseCliente.Pref_Serveur.Symb_Devise)

        End Select

        ' Picks the status word by count. 0 shows the "none" text alone. 1 uses the singular form.
        ' Any other count, such as 3, shows "3 " followed by the plural form.
        Select Case Nb_Ligne_Liste
            Case -1
                Me.bar_statut_PanelListe.Text = ""

            Case 0
                Me.bar_statut_PanelListe.Text = _oBag.GlobalInfo.Texte_Statut(0)

            Case 1
                s = _oBag.GlobalInfo.Texte_Statut(1)
                Me.bar_statut_PanelListe.Text = Nb_Ligne_Liste.ToString + " " + s

            Case Else
                'Utilitaire : formate le texte (pluriel/singulier)
                s = _oBag.GlobalInfo.Texte_Statut(2)
                Me.bar_statut_PanelListe.Text = Nb_Ligne_Liste.ToString + " " + s

        End Select

        Me.bar_Statut_PanelMsg.Text = Stat_Msg
    End Sub

    ''' <summary>
    ''' Enables commands according to the entry mode and whether the contact is cancelled. Creation
    ''' allows saving but no notes or lists. Modification allows saving unless the contact is
    ''' cancelled. Any other mode is read-only. The save-related buttons copy the `mnu_Enregistrer`
    ''' state, so that menu must be set before them.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        Dim wSupprimer As Boolean = Me.row_DetailContact.annule
        ' True only in modification mode. It drives every new, modify and delete command for
        ' opportunities, notes and appointments below.
        Dim wModeFiche As Boolean = _ModeSaisie = eModeSaisie.Modification_Agenda

        Dim wAgenda_Onglet_List As Boolean
        If _ModeSaisie = eModeSaisie.Creation_Initialisation Then
            wAgenda_Onglet_List = False

            'Cmd
            Me.mnu_Enregistrer.Enabled = True
            Me.mnu_Reactiver.Enabled = False
            'Signalétique
            Me.lbl_ts_Annule.Visible = False
            'Onglets
            Me.ong_General.Enabled = True
            Me.ong_Notes.Enabled = False
            'Barre outils
            Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = False
        ElseIf _ModeSaisie = eModeSaisie.Modification_Agenda Then
            wAgenda_Onglet_List = True

            'Cmd
            Me.mnu_Enregistrer.Enabled = Not wSupprimer
            ' Reactivation needs both a cancelled contact and the `MAJData_N3` privilege. The
            ' non-short-circuit `And` queries the privilege even when the contact is not
            ' cancelled.
            Me.mnu_Reactiver.Enabled = wSupprimer And _oBag.UserInfo.Privilege.Get(ePrivilege.MAJData_N3)
            'Signalétique
            Me.lbl_ts_Annule.Visible = wSupprimer
            'Onglets
            Me.ong_General.Enabled = Not wSupprimer
            Me.ong_Notes.Enabled = Not wSupprimer
            'Barre outils
            Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = Not wSupprimer
        Else
            wAgenda_Onglet_List = True

            'Cmd
            Me.mnu_Enregistrer.Enabled = False
            Me.mnu_Reactiver.Enabled = False
            'Signalétique
            Me.lbl_ts_Annule.Visible = wSupprimer
            'Onglets
            Me.ong_General.Enabled = Not wSupprimer
            Me.ong_Notes.Enabled = Not wSupprimer
            'Barre outils
            Me.btn_ts_Outils_Rdv_Nouveau_Rapide.Enabled = False
        End If

        'Outils
        Me.ts_btn_ListeOpportunites.Enabled = wAgenda_Onglet_List
        Me.ts_btn_ListeRdv.Enabled = wAgenda_Onglet_List

        'Cmd Enregistrer Nouveau & Fermer
        Me.mnu_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer.Enabled
        Me.mnu_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer.Enabled

        'Barre outils
        Me.btn_ts_Outils_Enregistrer.Enabled = Me.mnu_Enregistrer.Enabled
        Me.btn_ts_Outils_Enregistrer_Nouveau.Enabled = Me.mnu_Enregistrer_Nouveau.Enabled
        Me.btn_ts_Outils_Enregistrer_Fermer.Enabled = Me.mnu_Enregistrer_Fermer.Enabled

        'Mode Suppression
        Me.Formulaire_Agencer_Suppression()

        'Mémo: ouvrir le menu contextuel
        Me.mnut_Memo.Enabled = Me.ong_Notes.Enabled

        '====================================================================
        'Conteneur Design
        '--------------------------------------------------------------------
        _WinMeta.Enable_Controls(Me.ong_General.Enabled)

        '====================================================================
        'Onglets listes
        '--------------------------------------------------------------------
        Me.ong_ListeOpportunites.Enabled = Not wSupprimer
        Me.ong_ListeRdv.Enabled = Not wSupprimer

        'Ruban Opportunité

        Me.mnut_Opportunites.Enabled = Not wSupprimer
        Me.mnut_Rdv.Enabled = Not wSupprimer
        'Commande
        Me.mnu_NouveauOpport.Enabled = wModeFiche
        'Outil
        Me.pop_ts_NouveauOpport.Enabled = wModeFiche
        'Nva Opport
        Me.btn_ts_Opport_Nouveau.Enabled = wModeFiche
        'Réécrire le libellé des commandes de menu
        Me.mnu_ModifierOpportunite.Text = IIf(wModeFiche, _oLocal.GetText(Asy.IdRes, "_#0348", "Modifier une opportunité"), _oLocal.GetText(Asy.IdRes, "_#0349", "Consulter une opportunité"))
        Me.pop_ts_ModifierOpport.Text = mnu_ModifierOpportunite.Text
        Me.btn_ts_Opport_Modifier.ToolTipText = mnu_ModifierOpportunite.Text
        'Commande
        Me.mnu_SupprimerOpportunite.Enabled = wModeFiche
        'Barre outils
        Me.pop_ts_SupprimerOpport.Enabled = wModeFiche
        Me.btn_ts_Opport_Supprimer.Enabled = wModeFiche

        'Commande
        Me.mnu_NouveauMemo.Enabled = wModeFiche
        'Barre outils
        Me.pop_ts_nouveauMemo.Enabled = wModeFiche
        Me.btn_ts_Memo_Nouveau.Enabled = wModeFiche
        'Commande
        Me.mnu_ModifierMemo.Text = IIf(wModeFiche, _oLocal.GetText(Asy.IdRes, "_#0267", "Modifier une note"), _oLocal.GetText(Asy.IdRes, "_#0268", "Consulter une note"))
        Me.pop_ts_ModifierMemo.Text = Me.mnu_ModifierMemo.Text
        Me.btn_ts_Memo_Modifier.ToolTipText = Me.mnu_ModifierMemo.Text
        'Commande
        Me.mnu_SupprimerMemo.Enabled = wModeFiche
        'Barre outils
        Me.pop_ts_SupprimerMemo.Enabled = wModeFiche
        Me.btn_ts_Memo_Supprimer.Enabled = wModeFiche

        Me.mnu_NouveauRdv.Enabled = wModeFiche
        Me.pop_ts_NouveauRdv.Enabled = wModeFiche
        Me.btn_ts_Rdv_Nouveau.Enabled = wModeFiche
        'Réécriture du libellé pour adaptation "Création|Modifier" ==> "Modification|Consultation"
        Me.mnu_ModifierRdv.Text = IIf(wModeFiche, _oLocal.GetText(Asy.IdRes, "_#0346", "Modifier un rendez-vous"), _oLocal.GetText(Asy.IdRes, "_#0347", "Consulter un rendez-vous"))
        Me.pop_ts_ModifierRdv.Text = Me.mnu_ModifierRdv.Text
        Me.btn_ts_Rdv_Modifier.ToolTipText = Me.mnu_ModifierRdv.Text
        Me.mnu_SupprimerRdv.Enabled = wModeFiche
        Me.pop_ts_SupprimerRdv.Enabled = wModeFiche
        Me.btn_ts_Rdv_Supprimer.Enabled = wModeFiche
    End Sub

    ''' <summary>
    ''' Deletion is possible only in modification mode. For a contact linked to a company, the
    ''' user's profile decides, based on that company's relation type. A contact whose `id_societe`
    ''' is 0 or below can always be deleted.
    ''' </summary>
    Private Sub Formulaire_Agencer_Suppression()

        'Barre menu
        If _ModeSaisie = eModeSaisie.Modification_Agenda Then
            If Me.row_DetailContact.id_societe > 0 Then
                'Obtenir le type de relation de la Société
                Dim wSchema_Table_Societe As eSchemaTypeRelation = _App_Societe.Get_Type_Relation(Me.row_DetailContact.id_societe)
                'Tester le privilège de suppression en fonction du contact du schema_table de la Société
                Me.mnu_Supprimer.Enabled = _oUser.Profil.TestRegistre_Suppression_Contact(wSchema_Table_Societe)
            Else
                'Contact sans société associée
                Me.mnu_Supprimer.Enabled = True
            End If
        Else
            'Contact pas encore créé ==> Impossible de supprimer
            Me.mnu_Supprimer.Enabled = False
        End If

        'Barre d'outils
        Me.btn_ts_Outils_Supprimer.Enabled = Me.mnu_Supprimer.Enabled

    End Sub


#End Region

#Region "Méthodes: Ecoute Serveur"
    ''' <summary>
    ''' Server notifications are ignored until the form has finished loading. Only appointment and
    ''' contact-memo changes refresh a list here, and any other table is ignored.
    ''' </summary>
    Private Sub Messenger_Raffraichir_Ligne_Liste(p_Selection As claMessengerSelection)
        If _FormulaireCharge Then

            'Cas d'un d'un RDV
            If p_Selection.Id_Table = eSchemaTable.crmd_rdv Then
                'RDV Externe ajouté ou modifié
                Me.Rdv_Externe_Rafraichir_Liste()
            ElseIf p_Selection.Id_Table = eSchemaTable.crmd_contact_memo Then
                'Note commerciale ajoutée ou modifiée
                Me.Memo_Externe_Rafraichir_Liste()
            End If
        End If
    End Sub
#End Region

#Region "Aides à la gestion des méthodes"

#Region "Méthodes: Navigation"

    '-----------------------------------------
    'Outil Navigation => Aller
    '-----------------------------------------

    Private Sub Navigation_First()
        'Risque de forcer sur un input box
        Me.TopMost = True
        ' Moves only when a step is possible and the current contact saved. A refused save keeps
        ' the user on the current record. `TopMost` is reset after the step, whether or not the
        ' form moved.
        If _oNavigation.CanGoBackward Then
            If Me.Contact_Saisie_Enregistrer(True) Then
                _oNavigation.First()
                Me.Contact_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    Private Sub Navigation_Previous()
        'Risque de forcer sur un input box
        Me.TopMost = True
        If _oNavigation.CanGoBackward Then
            If Me.Contact_Saisie_Enregistrer(True) Then
                _oNavigation.Previous()
                Me.Contact_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    Private Sub Navigation_Next()
        'Risque de forcer sur un input box
        Me.TopMost = True
        If _oNavigation.CanGoForward Then
            If Me.Contact_Saisie_Enregistrer(True) Then
                _oNavigation.Next()
                Me.Contact_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    Private Sub Navigation_Last()
        'Risque de forcer sur un input box
        Me.TopMost = True
        If _oNavigation.CanGoForward Then
            If Me.Contact_Saisie_Enregistrer(True) Then
                _oNavigation.Last()
                Me.Contact_Saisie_Charger(False)
            End If
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Same save-then-move sequence as the record steps, but it walks the logbook and reloads with
    ''' True instead of False.
    ''' </summary>
    Private Sub Navigation_LivreBord_Previous()
        Me.TopMost = True
        If _oNavigation.LivreBord_CanGoBackward Then
            If Me.Contact_Saisie_Enregistrer(True) Then
                _oNavigation.LivreBord_Previous()
                Me.Contact_Saisie_Charger(True)
            End If
        End If
        Me.TopMost = False
    End Sub

    Private Sub Navigation_LivreBord_Next()
        Me.TopMost = True
        If _oNavigation.LivreBord_CanGoForward Then
            If Me.Contact_Saisie_Enregistrer(True) Then
                _oNavigation.LivreBord_Next()
                Me.Contact_Saisie_Charger(True)
            End If
        End If
        Me.TopMost = False
    End Sub

    '-----------------------------------------
    Private Sub Navigation_Agencer()

        ' In creation every navigation button is disabled. Otherwise the record buttons need a
        ' navigation key and follow the backward and forward state. The logbook buttons follow
        ' only the logbook state.
        If _ModeSaisie = eModeSaisie.Creation_Initialisation Then
            'Menu
            Me.btn_ts_Outils_Element_Premier.Enabled = False
            Me.btn_ts_Outils_Element_Precedent.Enabled = False
            Me.btn_ts_Outils_Element_Suivant.Enabled = False
            Me.btn_ts_Outils_Element_Dernier.Enabled = False
            Me.btn_ts_Outils_LivreBord_Precedent.Enabled = False
            Me.btn_ts_Outils_LivreBord_Suivant.Enabled = False
        Else
            'Menu: Enregistrements liés
            If _oNavigation.IsNavigationKey Then
                'Menu
                Me.btn_ts_Outils_Element_Premier.Enabled = _oNavigation.CanGoBackward
                Me.btn_ts_Outils_Element_Precedent.Enabled = _oNavigation.CanGoBackward
                Me.btn_ts_Outils_Element_Suivant.Enabled = _oNavigation.CanGoForward
                Me.btn_ts_Outils_Element_Dernier.Enabled = _oNavigation.CanGoForward
            Else
                'Mise à jour de l'affichage des commandes de navigation
                Me.btn_ts_Outils_Element_Premier.Enabled = False
                Me.btn_ts_Outils_Element_Precedent.Enabled = False
                Me.btn_ts_Outils_Element_Suivant.Enabled = False
                Me.btn_ts_Outils_Element_Dernier.Enabled = False
            End If
            'Menu: livre de bord
            Me.btn_ts_Outils_LivreBord_Precedent.Enabled = _oNavigation.LivreBord_CanGoBackward
            Me.btn_ts_Outils_LivreBord_Suivant.Enabled = _oNavigation.LivreBord_CanGoForward
        End If


        ' The menu items copy the toolbar buttons, so the toolbar states must be set before this
        ' point.
        Me.mnu_Element_Premier.Enabled = Me.btn_ts_Outils_Element_Premier.Enabled
        Me.mnu_Element_Precedent.Enabled = Me.btn_ts_Outils_Element_Precedent.Enabled
        Me.mnu_Element_Suivant.Enabled = Me.btn_ts_Outils_Element_Suivant.Enabled
        Me.mnu_Element_Dernier.Enabled = Me.btn_ts_Outils_Element_Dernier.Enabled
    End Sub
#End Region

#Region "Actions Venant de la liste Hiérarchique sur la gauche de la fiche"

    '-----------------------------------------------------------------------------
    'A partir de l'arbo de gauche, rappel de la fiche Détail de la Société
    '-----------------------------------------------------------------------------
    Public Sub Societe_plug_formulaire_detail()

        'lance le detail de la Societe
        If frmDetailSociete.DefInstance Is Nothing Then
            ' Creates the company form only when no instance exists. The lines below read
            ' `DefInstance` directly, so they need an instance to be present after this block.
            Dim wFormulaire As New frmDetailSociete
            wFormulaire.Formulaire_Initialiser(_oBag, _oUser, _oBaseCliente)
        End If

        'mise à jour des dataset
        frmDetailSociete.DefInstance.ds_ListeSociete = Me.ds_ListeSociete
        frmDetailSociete.DefInstance.ds_ListeContact = Me.ds_ListeContact

    End Sub

    Public Sub Societe_show_formulaire_detail()

        ' A minimized form is restored rather than shown again. In both cases it is brought in
        ' front of the other windows.
        If frmDetailSociete.DefInstance.WindowState = FormWindowState.Minimized Then
            frmDetailSociete.DefInstance.WindowState = FormWindowState.Normal
        Else
            frmDetailSociete.DefInstance.Show()
        End If
        frmDetailSociete.DefInstance.BringToFront()

    End Sub

#End Region
#End Region

#Region "Méthodes: Gestions des commandes Presse Papier"

    '-----------------------------------------------------------------------------------
    'Gestion du presse papier
    '-Couper, Copier, Coller
    '-----------------------------------------------------------------------------------
    Private Sub Edition_Couper()
        ' `VSTextBox` is tested before the standard `TextBox`, so that control uses its own `Cut`.
        ' If the active control is neither kind, nothing happens. The copy, paste and select-all
        ' commands below follow the same rule.
        If TypeOf Me.ActiveControl Is VSTextBox Then
            CType(Me.ActiveControl, VSTextBox).Cut()
        ElseIf TypeOf Me.ActiveControl Is TextBox Then
            CType(Me.ActiveControl, TextBox).Cut()
        End If
    End Sub

    Private Sub Edition_Copier()
        If TypeOf Me.ActiveControl Is VSTextBox Then
            CType(Me.ActiveControl, VSTextBox).Copy()
        ElseIf TypeOf Me.ActiveControl Is TextBox Then
            CType(Me.ActiveControl, TextBox).Copy()
        End If
    End Sub

    Private Sub Edition_Coller()
        If TypeOf Me.ActiveControl Is VSTextBox Then
            CType(Me.ActiveControl, VSTextBox).Paste()
        ElseIf TypeOf Me.ActiveControl Is TextBox Then
            CType(Me.ActiveControl, TextBox).Paste()
        End If
    End Sub

    Private Sub Edition_SelectionnerTout()
        If TypeOf Me.ActiveControl Is VSTextBox Then
            CType(Me.ActiveControl, VSTextBox).SelectAll()
        ElseIf TypeOf Me.ActiveControl Is TextBox Then
            CType(Me.ActiveControl, TextBox).SelectAll()
        End If
    End Sub

#End Region


#End Region

#Region "Méthodes spécifiques"

#End Region

End Class
