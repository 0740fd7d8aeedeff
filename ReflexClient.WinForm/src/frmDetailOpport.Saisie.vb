' Drives the detail form for one sales opportunity. It fills the combo boxes from cached lookup
' tables, prepares a blank record for creation or loads one by navigation key, and saves, deletes
' or reactivates it. Loading and saving set _FormulaireCharge to False while rows and child lists
' are rebuilt, then set it back to True at the end. _ModeSaisie (Creation, Consultation, ReadOnly,
' Abandon, Aucun) decides whether Opport_Saisie_Enregistrer creates, updates or returns at once.
' Each navigation step first calls Opport_Saisie_Enregistrer and moves the key and reloads only
' when it returns True. After a load or save, Navigation_Agencer, Formulaire_Agencer,
' Formulaire_Verrouiller_Picker and Formulaire_Titrer refresh the buttons, pickers and title from
' the current row.
Imports System.Data.SqlClient
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.Controls
Imports ReflexClient.AppLayer
Imports ReflexClient.Layer


Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form


#Region "Gestion des contrôles du formulaire"


    ''' <summary>
    ''' Binds every combo box of the form to cached data. Priority, scenario, origin and family bind
    ''' straight to the cached tables. The two user combos share one filtered view of contact-type
    ''' persons. The appointment-family and task-type combos get a private copy of their table with
    ''' an extra "all types" row placed first.
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()
        '--------------------------------------
        '
        '     Boite combo des niveaux de priorités
        '
        With Me.cbo_Priorite
            ' Binding straight to the cache tables means these combos show the cached rows as they
            ' are; no copy or filter is made.
            .DataSource = _oCache.dt_Priorite
            .DisplayMember = "libelle"
            .ValueMember = "id"
        End With

        '     Boite combo des types de scénario de vente
        '
        With Me.cbo_scenario_vente
            .DataSource = _oCache.ds_ScenarioVent.crmp_scenario_vent
            .DisplayMember = "lib_scenario_vente"
            .ValueMember = "id_scenario_vente"
        End With

        '     Boite combo des origines
        '
        With Me.cbo_origine
            .DataSource = _oCache.ds_Origine.crmp_origine
            .DisplayMember = "lib_origine"
            .ValueMember = "id_origine"
        End With


        '     Boite combo des familles d'opportunité
        '
        With Me.cbo_Fam_Opport
            .DataSource = _oCache.ds_FamOpport.crmp_fam_opport
            .DisplayMember = "lib_fam_opport"
            .ValueMember = "id_fam_opport"
        End With

        '-----------
        'RDV Organisateur
        'Chargement de la liste des Users
        Dim vueListeUsers As DataView = New DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne)
        ' The base filter keeps only persons whose id_table is the contact schema table; the enum
        ' value is turned into an integer so it can be written into the RowFilter expression.
        Dim varFiltre As String = String.Format("id_table = {0}", CInt(eSchemaTable.Contact))
        ' Users who may see every agenda keep the base filter. Others are limited to the -1 entry,
        ' themselves, and any users whose agendas are shared with them.
        If _oBag.UserInfo.Voir_Tous_les_Agendas = False Then
            ' The parenthesis opened here is closed after the optional shared-users clause, so the
            ' OR terms stay grouped under the AND. For user 12, the result is "id_table = N AND
            ' (id_enreg = -1 OR id_enreg = 12 OR id_enreg <Lst>)".
            varFiltre &= String.Format(" AND (id_enreg = -1 OR id_enreg = {0}", _oBag.UserInfo.Id_User)
            ' Construire_SQL_Users_Partage_Agenda returns the right-hand side of a condition on
            ' id_enreg, appended after "id_enreg " as it stands. When it is blank or whitespace,
            ' the clause is skipped.
            Dim Lst As String = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda()
            If Not String.IsNullOrWhiteSpace(Lst) Then
                varFiltre &= String.Format(" OR id_enreg {0}", Lst)
            End If
            ' Closes the group opened by the AND clause; without it the RowFilter expression would
            ' not parse.
            varFiltre &= ")"
        End If

        ' Both user combos below read this same filtered view, so the organiser and owner lists
        ' always offer the same users.
        vueListeUsers.RowFilter = varFiltre
        'Boite combo des User
        With Me.cbo_RdvOrganisateur
            ' ToTable gives each combo its own snapshot table of the filtered rows, so the two
            ' combos do not share a binding position.
            .Items.Clear()
            .DataSource = vueListeUsers.ToTable
            .DisplayMember = "nom_prenom"
            .ValueMember = "id_enreg"
            ' With one row or none left after filtering there is nothing to choose, so the combo
            ' is disabled and shows its first entry.
            .Enabled = (vueListeUsers.Count > 1)
            'Sélectionner le premier élément
            .SelectedIndex = 0
        End With

        '-----------
        'Tâches Proprietaire
        'Boite combo des User
        With Me.cbo_TacheProprietaire
            ' Same snapshot of the filtered user view as the organiser combo, made with a fresh
            ' ToTable call.
            .Items.Clear()
            .DataSource = vueListeUsers.ToTable
            .DisplayMember = "nom_prenom"
            .ValueMember = "id_enreg"
            .Enabled = (vueListeUsers.Count > 1)
            'Sélectionner le premier élément
            .SelectedIndex = 0
        End With


        '-----------
        'RDV Famille
        'Boite combo des Familles de RDV

        Dim ListeTypeRdv As DataTable = _oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.Copy

        'Ajout de "Tous les types"
        Dim Drw_FamRdv As dsFamRdv0.crmp_fam_rdvRow = ListeTypeRdv.NewRow
        ' num_ordre -1 sorts this synthetic row ahead of every real family once the view is sorted
        ' on num_ordre. id -1 lets later code recognise the "all types" choice.
        Drw_FamRdv.num_ordre = -1
        Drw_FamRdv.id_fam_rdv = -1
        Drw_FamRdv.id_env = _oBag.UserInfo.Id_Env
        Drw_FamRdv.annule = False
        ' The label comes from the localisation resources, with the French text as fallback when
        ' no translation is found.
        Drw_FamRdv.lib_fam_rdv = _oLocal.GetText(Asy.IdRes, "_#2107", "Tous les types")
        Drw_FamRdv.mots_cles_debut = ""
        Drw_FamRdv.mots_cles_milieu = ""
        Drw_FamRdv.mots_cles_fin = ""
        ' The row is added to the Copy of the cached table, so the shared cache never receives the
        ' "all types" entry.
        ListeTypeRdv.Rows.Add(Drw_FamRdv)

        Dim vueListeTypeRdv As DataView = ListeTypeRdv.DefaultView
        ' Sorting on num_ordre puts the -1 row at index 0. The later SelectedIndex = 0 therefore
        ' selects "all types" by default.
        vueListeTypeRdv.Sort = "num_ordre"

        With Me.cbo_RdvFamRdv
            .Items.Clear()
            .DataSource = vueListeTypeRdv.ToTable
            .DisplayMember = "lib_fam_rdv"
            .ValueMember = "id_fam_rdv"
            ' Count includes the synthetic row, so the combo is enabled only when at least one
            ' real family exists (for example, two rows = one real family plus "all types").
            .Enabled = (ListeTypeRdv.Rows.Count > 1)
            'Sélectionner le premier élément
            .SelectedIndex = 0
            ' Gives the first item, the "all types" entry, the same fore colour as the box.
            .Item0ForeColor = .BoxForeColor
        End With

        '-----------
        'Tâche Type
        'Boite combo des Types de tâches
        Dim ListeTypeTache As DataTable = _oBaseCliente.Cache.ds_TypeTache.crmp_type_tache.Copy

        'Ajout de "Tous les types"
        Dim Drw_TypeTache As dsTypeTache0.crmp_type_tacheRow = ListeTypeTache.NewRow
        ' Same scheme as the appointment families: a -1 row sorted first and used as the default
        ' "all types" choice for task types.
        Drw_TypeTache.num_ordre = -1
        Drw_TypeTache.id_type_tache = -1
        Drw_TypeTache.id_env = _oBag.UserInfo.Id_Env
        Drw_TypeTache.annule = False
        Drw_TypeTache.lib_type_tache = _oLocal.GetText(Asy.IdRes, "_#2107", "Tous les types")
        Drw_TypeTache.mots_cles_debut = ""
        Drw_TypeTache.mots_cles_milieu = ""
        Drw_TypeTache.mots_cles_fin = ""
        ' Added to the copied table only; the cached task-type table stays unchanged.
        ListeTypeTache.Rows.Add(Drw_TypeTache)

        Dim vueListeTypeTache As DataView = ListeTypeTache.DefaultView
        vueListeTypeTache.Sort = "num_ordre"


        With Me.cbo_TacheTypeTache
            .Items.Clear()
            .DataSource = vueListeTypeTache.ToTable
            .DisplayMember = "lib_type_tache"
            .ValueMember = "id_type_tache"
            ' Enabled only when there is at least one real task type beside the synthetic "all
            ' types" row.
            .Enabled = (ListeTypeTache.Rows.Count > 1)
            'Sélectionner le premier élément
            .SelectedIndex = 0
            .Item0ForeColor = .BoxForeColor
        End With

    End Sub

#End Region


#Region "Formulaire : Invalider / Rafraichir Liste(s) / Bar de status General"
    ''' <summary>
    ''' Reapplies the filters of every child list (products, competitors, partners, contacts,
    ''' appointments, tasks, memos) without reloading their data. It is called after the lists are
    ''' initialised or loaded, and again after creation once the opportunity id is known.
    ''' </summary>
    Private Sub Formulaire_Filtrer_Listes()
        '-------------------------------------------
        'Reassigner Filtre SANS forcer Rafraichissement
        '
        '
        Opport_Prod_Filtrer_Liste()
        Opport_conc_Filtrer_Liste()
        Opport_part_Filtrer_Liste()
        Contact_Filtrer_Liste()
        Rdv_Filtrer_Liste()
        Tache_Filtrer_Liste()
        _WinMemo.Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Enables the picker buttons from the current row. Left buttons need a positive id to act on.
    ''' The establishment and contact right buttons need a company first. The company right button
    ''' is open only while creating, and the current-stage left button only in Consultation mode.
    ''' </summary>
    Private Sub Formulaire_Verrouiller_Picker()
        '-----------------------------------------
        With Me
            ' The group button depends on _ElementSociete, which Opport_Saisie_Charger_Complements
            ' fills from the row's company; it must run before this method.
            .txt_Lib_Groupe.LbtnEnabled = (_ElementSociete.Id_groupe > 0)
            .txt_Lib_Societe.LbtnEnabled = (Me.row_DetailOpport.id_societe > 0)
            .txt_Lib_Societe.RbtnEnabled = _ModeSaisie = eModeSaisie.Creation
            .txt_Lib_Etablis.LbtnEnabled = (Me.row_DetailOpport.id_etablissement > 0)
            .txt_Lib_Etablis.RbtnEnabled = (Me.row_DetailOpport.id_societe > 0)
            .txt_Lib_Contact.LbtnEnabled = (Me.row_DetailOpport.id_contact > 0)
            .txt_Lib_Contact.RbtnEnabled = (Me.row_DetailOpport.id_societe > 0)
            .txt_Etape_courante.LbtnEnabled = _ModeSaisie = eModeSaisie.Consultation
            ' Needs both a responsible user and a non-empty email for that user. Since this runs
            ' after Opport_Saisie_Charger_Complements, its value replaces the one set there.
            .txt_User_resp.LbtnEnabled = (Me.row_DetailOpport.id_user_resp > 0 AndAlso Not _App_User.Get_Email_User(ds_ListeUser, Me.row_DetailOpport.id_user_resp) = "")

        End With
    End Sub


    ''' <summary>
    ''' Builds the window title from the subject and id, and a short title kept in
    ''' _Formulaire_Titre_Court. With subject "Renewal", id 57 and the fallback text, the window
    ''' shows "Renewal  [Opportunité #57]".
    ''' </summary>
    Private Sub Formulaire_Titrer()
        '-----------------------------
        Me.Text = Me.row_DetailOpport.objet
        Me.Text &= "  [" & _oLocal.GetText(Asy.IdRes, "_#0125", "Opportunité") & " #" & Me.row_DetailOpport.id_opport & "]"

        _Formulaire_Titre_Court = _oLocal.GetText(Asy.IdRes, "_#0125", "Opportunité") & " " & Me.row_DetailOpport.objet

    End Sub

    ''' <summary>
    ''' Shows the item count of the list on the current screen in the status bar. Screens 3, 8 and 9
    ''' are counted from the contact, partner and competitor views; any other screen keeps -1 and
    ''' clears the count panel.
    ''' </summary>
    Private Sub Formulaire_Rafraichir_Bar_Statut()
        '------------------------------------------
        'Rafraichissement de la barre de status
        '
        Dim Varnb As Integer = -1
        ' Stays empty, so every call also clears the message panel.
        Dim Varmsg As String = ""

        'Compter le nbre d'éléments dans la liste affichée
        Select Case _EcranCourant
            Case 3 : Varnb = Me.dv_ListeContact.Count
            Case 8 : Varnb = Me.dv_ListeOpportPart.Count
            Case 9 : Varnb = Me.dv_ListeOpportConc.Count

        End Select

        ' The count chooses which status text to use: index 0 for none, 1 for one item, 2 for
        ' several. For example, 5 contacts give "5 " followed by Texte_Statut(2).
        Select Case Varnb
            Case -1 : Me.bar_Statut_PanelListe.Text = ""
            Case 0 : Me.bar_Statut_PanelListe.Text = _oBag.GlobalInfo.Texte_Statut(0)
            Case 1 : Me.bar_Statut_PanelListe.Text = Varnb.ToString & " " & _oBag.GlobalInfo.Texte_Statut(1)
            Case Else : Me.bar_Statut_PanelListe.Text = Varnb.ToString & " " & _oBag.GlobalInfo.Texte_Statut(2)
        End Select

        'Clear
        Me.bar_Statut_PanelMsg.Text = Varmsg
    End Sub

    ''' <summary>
    ''' Handles a selection from the messenger by reloading only the matching child list:
    ''' appointments, tasks or memos. Other tables are ignored.
    ''' </summary>
    Private Sub Messenger_Raffraichir_Ligne_Liste(ByVal p_Selection As claMessengerSelection)
        '------------------------------------------------------------------------------------------------------

        'Validations de sécurité
        If Not _FormulaireCharge Then Exit Sub

        ' Each handled table exits once refreshed, so a single selection triggers at most one list
        ' refresh.
        If p_Selection.Id_Table = eSchemaTable.RDV Then
            Rdv_Externe_Rafraichir_Liste()
            Exit Sub
        End If

        If p_Selection.Id_Table = eSchemaTable.TACHE Then
            Tache_Externe_Rafraichir_Liste()
            Exit Sub
        End If

        If p_Selection.Id_Table = eSchemaTable.MEMO Then
            Memo_Externe_Rafraichir_Liste()
        End If

    End Sub

#End Region

#Region "Navigation dans la liste"
    '-----------------------------------
    Private Sub Navigation_First()
        '---------------------------
        'Afin que le MsgBox ne reste pas dissimulé derrière la fiche
        Me.TopMost = True

        'Solliciter l'enregistrement de la saisie en cours
        If _oNavigation.CanGoBackward Then
            ' Moves only when saving succeeds. A save the user declines still returns True, since
            ' the pending edit is abandoned, and the move goes ahead without the changes.
            If Opport_Saisie_Enregistrer(True) Then
                _oNavigation.First()
                ' False reads the key from the main navigation list. The load then also records
                ' the visit in the logbook.
                Opport_Saisie_Charger(False)
            End If
        End If

        ' Restores normal window stacking once any confirmation box has closed.
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Same save-then-move sequence as Navigation_First, moving one key back in the navigation
    ''' list.
    ''' </summary>
    Private Sub Navigation_Previous()
        '---------------------------------
        'Afin que le MsgBox ne reste pas dissimulé derrière la fiche
        Me.TopMost = True

        'Solliciter l'enregistrement de la saisie en cours
        If _oNavigation.CanGoBackward Then
            If Opport_Saisie_Enregistrer(True) Then
                _oNavigation.Previous()
                Opport_Saisie_Charger(False)
            End If
        End If

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Same save-then-move sequence, guarded by CanGoForward and moving one key ahead.
    ''' </summary>
    Private Sub Navigation_Next()
        '-----------------------------
        'Afin que le MsgBox ne reste pas dissimulé derrière la fiche
        Me.TopMost = True

        'Solliciter l'enregistrement de la saisie en cours
        If _oNavigation.CanGoForward Then
            If Opport_Saisie_Enregistrer(True) Then
                _oNavigation.Next()
                Opport_Saisie_Charger(False)
            End If
        End If

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Same save-then-move sequence, jumping to the last key of the navigation list.
    ''' </summary>
    Private Sub Navigation_Last()
        '---------------------------
        'Afin que le MsgBox ne reste pas dissimulé derrière la fiche
        Me.TopMost = True

        'Solliciter l'enregistrement de la saisie en cours
        If _oNavigation.CanGoForward Then
            If Opport_Saisie_Enregistrer(True) Then
                _oNavigation.Last()
                Opport_Saisie_Charger(False)
            End If
        End If

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Walks the logbook of visited opportunities instead of the main list. The save check is the
    ''' same, but the key comes from the logbook.
    ''' </summary>
    Private Sub Navigation_LivreBord_Previous()
        '-----------------------------------
        'Afin que le MsgBox ne reste pas dissimulé derrière la fiche
        Me.TopMost = True

        'Solliciter l'enregistrement de la saisie en cours
        If _oNavigation.LivreBord_CanGoBackward Then
            If Opport_Saisie_Enregistrer(True) Then
                _oNavigation.LivreBord_Previous()
                ' True makes the load take the logbook key and skip LivreBord_Write, so going back
                ' through history does not add a new entry.
                Opport_Saisie_Charger(True)
            End If
        End If

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Logbook counterpart of Navigation_Next; the reload passes True for the same reason as the
    ''' previous-entry move.
    ''' </summary>
    Private Sub Navigation_LivreBord_Next()
        '-------------------------------
        'Afin que le MsgBox ne reste pas dissimulé derrière la fiche
        Me.TopMost = True

        'Solliciter l'enregistrement de la saisie en cours
        If _oNavigation.LivreBord_CanGoForward Then
            If Opport_Saisie_Enregistrer(True) Then
                _oNavigation.LivreBord_Next()
                Opport_Saisie_Charger(True)
            End If
        End If

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Sets the enabled state of the record and logbook navigation buttons from the mode and the
    ''' navigation object, then copies the record buttons' state to the main menu. The logbook
    ''' buttons have no menu copy here.
    ''' </summary>
    Private Sub Navigation_Agencer()
        '-----------------------------
        If _ModeSaisie = eModeSaisie.Creation Then
            '-------------------------------------
            btn_ts_Outils_Element_Premier.Enabled = False
            btn_ts_Outils_Element_Precedent.Enabled = False
            btn_ts_Outils_Element_Suivant.Enabled = False
            btn_ts_Outils_Element_Dernier.Enabled = False

            btn_ts_Outils_LivreBord_Precedent.Enabled = False
            btn_ts_Outils_LivreBord_Suivant.Enabled = False


        Else

            ' Record buttons work only when the current key comes from the navigation list;
            ' otherwise all four are disabled even if the logbook can still move.
            If _oNavigation.IsNavigationKey Then
                btn_ts_Outils_Element_Premier.Enabled = _oNavigation.CanGoBackward
                btn_ts_Outils_Element_Precedent.Enabled = _oNavigation.CanGoBackward
                btn_ts_Outils_Element_Suivant.Enabled = _oNavigation.CanGoForward
                btn_ts_Outils_Element_Dernier.Enabled = _oNavigation.CanGoForward
            Else
                btn_ts_Outils_Element_Premier.Enabled = False
                btn_ts_Outils_Element_Precedent.Enabled = False
                btn_ts_Outils_Element_Suivant.Enabled = False
                btn_ts_Outils_Element_Dernier.Enabled = False
            End If

            btn_ts_Outils_LivreBord_Precedent.Enabled = _oNavigation.LivreBord_CanGoBackward
            btn_ts_Outils_LivreBord_Suivant.Enabled = _oNavigation.LivreBord_CanGoForward

        End If

        '-----------------------------------------
        'Duplication dans menu principal
        '-----------------------------------------
        mnu_Element_Premier.Enabled = btn_ts_Outils_Element_Premier.Enabled
        ' Menu items copy the toolbar buttons, so the two stay in step whichever branch above ran.
        mnu_Element_Precedent.Enabled = btn_ts_Outils_Element_Precedent.Enabled
        mnu_Element_Suivant.Enabled = btn_ts_Outils_Element_Suivant.Enabled
        mnu_Element_Dernier.Enabled = btn_ts_Outils_Element_Dernier.Enabled

    End Sub

#End Region


#Region "Saisie d'un opportunité"
    '-----------------------------

    Private Function Opport_Saisie_Initialiser() As Boolean
        '-------------------------------------------------
        'Prépare les éléments de saisie pour la création d'une nouvelle opportunité
        'Propositions par défaut
        '
        Dim varRetour As Boolean
        Dim VarTitre As String
        Dim varMsg As String

        ' 99 is the default relation type used when no company is forced or the forced company is
        ' not found. With it, the "< 5" tests below fail, so neither company nor contact is
        ' forced.
        Dim Var_AddFunc As Integer = 99

        ' Creation needs at least one sales scenario, for the default selected below, and at least
        ' one closing reason. If either table is empty, an error is shown and False returned with
        ' the form left as it was.
        If Me._oCache.ds_ScenarioVent.crmp_scenario_vent.Rows.Count = 0 Then
            '----------------------------------------------------------------
            VarTitre = _oLocal.GetText(Asy.IdRes, "_#0147", "Création d'une opportunité")
            varMsg = _oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : "
            varMsg &= _oLocal.GetText(Asy.IdRes, "_#0148", "La table des scénarios de vente est vide")
            _WinBox.AffMsg_Erreur(varMsg, VarTitre)

            varRetour = False
        ElseIf _oCache.ds_MotifCloture.crmp_motif_cloture.Rows.Count = 0 Then
            VarTitre = _oLocal.GetText(Asy.IdRes, "_#0147", "Création d'une opportunité")
            varMsg = _oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : "
            varMsg &= _oLocal.GetText(Asy.IdRes, "_#0149", "La table des motifs de cloture est vide")
            _WinBox.AffMsg_Erreur(varMsg, VarTitre)

            varRetour = False
        Else
            '---------
            'Donnees
            '-----------
            'Nouvelle saisie en cours
            Cursor.Current = Cursors.WaitCursor
            ' SuspendLayout is paired with a ResumeLayout on every exit path, including the early
            ' return when closing data cannot be read.
            Me.SuspendLayout()

            ' Held False while the new record and lists are built;
            ' Messenger_Raffraichir_Ligne_Liste ignores messages until it is True again.
            _FormulaireCharge = False

            ' Fills ds_DetailOpport and the metadata with a new blank opportunity; the next line
            ' takes its first row as the main record.
            _App_Opport.New_Detail_Opport(Me.ds_DetailOpport, _WinMeta.ds_MetaData)

            'Raccourci sur ligne principale
            Me.row_DetailOpport = Me.ds_DetailOpport.crmd_opport_info.Rows(0)

            'Récupérer les données Clôture de l'opportunité
            '-------------------------------------------
            If Not Me.Opport_Data_Lire_Cloture() Then
                '------------------------------------------
                'MECANISME DE SORTIE PAR LA TANGETE ROUGE
                Me.ResumeLayout()
                Cursor.Current = Cursors.Default
                Return False

            End If


            'Ajuster si saisie avec un "ForceSociete" ou "ForceContact"
            '-----------------------------
            If _FormulaireSocieteForcee Or _FormulaireContactForce Then
                Dim DrwSociete As ReflexClient.Common.dsSociete1.crmd_societeRow
                ' Looks the forced company up in the company list to read its relation type. If
                ' the company is absent, nothing is forced.
                DrwSociete = ds_ListeSociete.crmd_societe.FindByid_societe(_Id_Societe_Forcee)

                If Not DrwSociete Is Nothing Then
                    'Elément existant : relire le type de relation
                    Var_AddFunc = DrwSociete.id_type_relation
                    '-------------------------------------------------------------
                    'Société forcée
                    If Var_AddFunc < 5 Then
                        ' A company with relation type 3, for example, is set on the row; type 7
                        ' leaves the company empty. The establishment below is set whenever one is
                        ' given and the company exists in the list.
                        Me.row_DetailOpport.id_societe = _Id_Societe_Forcee
                    End If

                    'Etablissement forcé (complément de la société)
                    If _Id_Etablis_Force > 0 Then
                        Me.row_DetailOpport.id_etablissement = _Id_Etablis_Force
                    End If

                End If
            End If

            'Contact forcé
            'Test sur le type relation de la société
            If _FormulaireContactForce And Var_AddFunc < 5 Then
                ' The contact is forced only when the company was found with a relation type below
                ' 5. With a missing company, Var_AddFunc is still 99 and the contact is left
                ' empty.
                Me.row_DetailOpport.id_contact = _Id_Contact_Force
            End If


            'Updater manuellement les valeurs par défaut
            Me.cbo_scenario_vente.SelectedIndex = 0
            ' Index 0 exists because the scenario table was checked as non-empty above; its value
            ' is copied into the row by hand.
            Me.row_DetailOpport.id_scenario_vente = Me.cbo_scenario_vente.SelectedValueMember

            ' The responsible user defaults to the logged-in user.
            Me.row_DetailOpport.id_user_resp = _oBag.UserInfo.Id_User

            '--------------------------------
            'Initialisation de l'étape courante
            '--------------------------------
            Me.txt_Etape_courante.BoxText = ""
            ' A new opportunity has no current stage yet, so the stage text, dataset and row are
            ' cleared before the rest is prepared.
            Me.ds_EtapeCourante.Clear()
            Me.row_EtapeCourante = Nothing
            Me.Champs_Parametrer_Telephone()

            'Gestion de la partie fixe
            Me.Opport_Saisie_Charger_Cloture()
            ' Fills company, establishment, contact, project and user labels from the defaults
            ' just set on the row.
            Me.Opport_Saisie_Charger_Complements()

            'Gestion des tables enfants
            Me.Opport_Prod_Init_Liste()
            ' The child lists are initialised empty for the new record, then filtered once all are
            ' ready.
            Me.Opport_Etape_Init_Liste()
            Me.Opport_conc_Init_Liste()
            Me.Opport_part_Init_Liste()
            _WinMemo.Init_Liste()
            Me.Rdv_Init_Liste()
            Me.Tache_Init_Liste()


            Me.Formulaire_Filtrer_Listes()


            '-----------------------------------------
            'Finalisation
            '-----------------------------------------
            Me._ModeSaisie = eModeSaisie.Creation

            ' Mode is Creation before this flag returns to True, and before Navigation_Agencer and
            ' Formulaire_Verrouiller_Picker run, since both read it to disable navigation and open
            ' the company picker.
            _FormulaireCharge = True

            ' Position 0 makes the form's bound controls show the new row.
            Me.BindingContext(Me.ds_DetailOpport.crmd_opport_info).Position = 0
            _WinMeta.Charger_Donnees()

            Me.Navigation_Agencer()
            Me.Formulaire_Agencer()     '5
            Me.Formulaire_Verrouiller_Picker()

            '-----------
            'Affichage
            Me.ChangementAffichage_Creation()

            ' The title is set here instead of by Formulaire_Titrer, which would show an empty
            ' subject and no real id.
            Me.Text = _oLocal.GetText(Asy.IdRes, "_#0150", "Nouvelle Opportunité")

            Me.ActiveControl = Me.txt_Objet
            Me.txt_Objet.Focus()

            Me.ResumeLayout()
            Cursor.Current = Cursors.Default

            varRetour = True

        End If

        Return varRetour

    End Function

    ''' <summary>
    ''' Loads the opportunity whose key the navigation object currently points at. It reads the
    ''' detail, then the current stage and the closing data, loads every child list, sets the mode
    ''' from the user's rights and refreshes the display. It returns False, with layout and cursor
    ''' restored, if any read fails.
    ''' </summary>
    Private Function Opport_Saisie_Charger(ByVal p_Depuis_LivreBord As Boolean) As Boolean
        '------------------------------------------------------------------------------------

        'Nouvelle saisie en cours
        Cursor.Current = Cursors.WaitCursor
        Me.SuspendLayout()

        ' Held False for the whole reload so that handlers testing it ignore the rebuilding rows.
        _FormulaireCharge = False

        '-------------------------------------------------------------------------------
        'Lire les données dans la base selon la clé définie lors de la navigation
        '-------------------------------------------------------------------------------
        If Not _App_Opport.Fill_Detail_Opport(Me.ds_DetailOpport, _WinMeta.ds_MetaData, _oNavigation.GetCurrentKey(p_Depuis_LivreBord)) Then
            ' On a read failure the error is shown and the form is hidden if it was visible, since
            ' it has no record to show.
            _WinBox.AffMsg_Erreur("'Fill_Detail_Opport' Internal Error : " & _App_Opport.ErrorMsg, "")

            If Me.Visible Then Me.Hide()
            Me.ResumeLayout()
            Cursor.Current = Cursors.Default
            Return False
        End If


        'Raccourci sur ligne principale
        Me.row_DetailOpport = Me.ds_DetailOpport.crmd_opport_info.Rows(0)
        ' Runs once row_DetailOpport points at the freshly read row.
        Me.Champs_Parametrer_Telephone()

        '------------------------------------------------------
        'Avant Clôture
        '------------------------------------------------------
        'Récupérer l'étape courante de l'opportunité
        If Not Me.Opport_Data_Lire_Etape_courante() Then
            '----------------------------------------
            'MECANISME DE SORTIE PAR LA TANGETE ROUGE
            Me.ResumeLayout()
            ' Each early exit restores layout and cursor before returning False; the callers do
            ' not restore them.
            Cursor.Current = Cursors.Default
            Return False
        End If

        'Récupérer les données Clôture de l'opportunité
        If Not Me.Opport_Data_Lire_Cloture() Then
            '----------------------------------------
            'MECANISME DE SORTIE PAR LA TANGETE ROUGE
            Me.ResumeLayout()
            Cursor.Current = Cursors.Default
            Return False

        End If

        '-------------------------------------------------------------------------------
        'Partie Identique
        '----------------
        Me.Opport_Saisie_Charger_Complements()
        ' Both use data read above; Opport_Saisie_Charger_Etape_courante below needs
        ' row_EtapeCourante to be set, which the stage read guarantees on success.
        Me.Opport_Saisie_Charger_Cloture()

        Me.Opport_Saisie_Charger_Etape_courante()

        '----------------------------------
        'Rafraichissement des onglets de la fiche détaillée (saisie ou consultation)
        '----------------------------------
        Me.Opport_Prod_Charger_Liste()
        ' Each child list is reloaded for the new record before the single filter pass below.
        Me.Opport_Etape_Charger_Liste()
        Me.Opport_conc_Charger_Liste()
        Me.Opport_part_Charger_Liste()
        Me.Rdv_Charger_Liste()
        Me.Tache_Charger_Liste()
        ' The memo list is reloaded by opportunity id.
        _WinMemo.Charger_Liste(Me.row_DetailOpport.id_opport)
        ' Filters are applied once all child lists are loaded. Right after, the mode becomes
        ' Consultation or ReadOnly depending on the user's rights; in ReadOnly,
        ' Opport_Saisie_Enregistrer abandons edits instead of saving them.
        Me.Formulaire_Filtrer_Listes()

        '-------------------------------------------------------------------------------
        'Lecture seule si la modification n'est pas autorisée
        Me._ModeSaisie = IIf(_oBag.UserInfo.Modification_CRM_Autorisee, eModeSaisie.Consultation, eModeSaisie.ReadOnly)


        '-------------------------------------------------------------------------------
        _FormulaireCharge = True

        'Rafraichissement affichage après création
        Me.BindingContext(Me.ds_DetailOpport.crmd_opport_info).Position = 0

        'Raffraichir la saisie - Sans Eligibilite
        _WinMeta.Charger_Donnees()

        ' Only loads from the main list are written to the logbook; loads from the logbook pass
        ' True and skip this, so the history does not record itself.
        If Not p_Depuis_LivreBord Then
            _oNavigation.LivreBord_Write()
        End If

        Recents_Basculer()

        '----------------
        'Affichage global
        '----------------
        Me.Navigation_Agencer()     '3
        Me.Formulaire_Agencer()     '5

        ' Runs after Opport_Saisie_Charger_Complements, so its picker states replace those set
        ' there.
        Me.Formulaire_Verrouiller_Picker()
        Me.Formulaire_Titrer()      '6

        '-------------------------------------
        'Focaliser le controle le plus adapté
        '-------------------------------------
        If Me._EcranCourant = 2 Then
            '-------------------------------------
            Me.ActiveControl = Me.txt_Objet
            ' Only on screen 2 does focus move to the subject box.
            Me.txt_Objet.Focus()
        End If

        Me.ResumeLayout()
        Cursor.Current = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' Resolves the row's ids into display labels for company, group, establishment, contact,
    ''' project and the responsible, creating and modifying users. Each user's email button is
    ''' enabled only when that user has an email. _ElementSociete is kept for
    ''' Formulaire_Verrouiller_Picker.
    ''' </summary>
    Private Sub Opport_Saisie_Charger_Complements()
        '-------------------------------------------------------------
        Me._ElementSociete = _App_Societe.Get_Element_Societe(Me.row_DetailOpport.id_societe)
        Me.txt_Lib_Societe.BoxText = Me._ElementSociete.Libelle
        Me.txt_Lib_Groupe.BoxText = Me._ElementSociete.Lib_groupe
        Me.txt_Lib_Etablis.BoxText = Me._App_Etablis.Get_Lib_Etablis(Me.row_DetailOpport.id_etablissement)
        Me.txt_Lib_Contact.BoxText = Me._App_Contact.Get_Nom_Prenom_Contact(Me.ds_ListeContact, Me.row_DetailOpport.id_contact)
        Me.txt_Lib_Projet.BoxText = Me._App_Projet.Get_Lib_Projet(Me.row_DetailOpport.id_projet, False)

        '--Responsable courant
        'Recherche du nom prénom de l'utilisateur par son ID (Impossible avec l'autocomplete WinForm)
        Me.txt_User_resp.BoxText = Me._App_User.Get_Nom_Prenom_User(ds_ListeUser, Me.row_DetailOpport.id_user_resp)

        'Recherche de l'Email du user courant
        Dim Str_Email_User_Modif As String = _App_User.Get_Email_User(ds_ListeUser, Me.row_DetailOpport.id_user_resp)
        ' A zero-length email disables the button; the same test is repeated for the creator and
        ' the modifier.
        Me.txt_User_resp.LbtnEnabled = Str_Email_User_Modif.Length <> 0

        '--Créateur
        'Recherche du nom prénom de l'utilisateur par son ID (Impossible avec l'autocomplete WinForm)
        Me.txt_User_creation.BoxText = Me._App_User.Get_Nom_Prenom_User(ds_ListeUser, Me.row_DetailOpport.id_user_creation)

        'Recherche de l'Email du user courant
        Str_Email_User_Modif = _App_User.Get_Email_User(ds_ListeUser, Me.row_DetailOpport.id_user_creation)
        Me.txt_User_creation.LbtnEnabled = Str_Email_User_Modif.Length <> 0

        '--Modificateur
        'Recherche du nom prénom de l'utilisateur par son ID (Impossible avec l'autocomplete WinForm)
        Me.txt_User_modif.BoxText = Me._App_User.Get_Nom_Prenom_User(ds_ListeUser, Me.row_DetailOpport.id_user_modif)

        'Recherche de l'Email du user courant
        Str_Email_User_Modif = _App_User.Get_Email_User(ds_ListeUser, Me.row_DetailOpport.id_user_modif)
        Me.txt_User_modif.LbtnEnabled = Str_Email_User_Modif.Length <> 0

    End Sub

    Private Sub Opport_Saisie_Basculer_Creation_Modif()
        '----------------------------------------------------------------------------
        Me._ModeSaisie = eModeSaisie.Consultation
        ' After a creation the new id is known, so the closing row and the memo key are pointed at
        ' it. The list filters are then reapplied so the child lists follow the new record.
        Me.row_Cloture.id_opport = Me.row_DetailOpport.id_opport
        _WinMemo.Id_Cle = Me.row_DetailOpport.id_opport
        Formulaire_Filtrer_Listes()

        'Ajouter un court résumé au log général
        _oNavigation.Index = _oNavigation.Add(Me.row_DetailOpport.id_opport)
        ' The new id is added to the navigation list, made current and written to the logbook, so
        ' the buttons computed next count it.
        _oNavigation.LivreBord_Write()

        Me.Navigation_Agencer()     '3

        '-----------
        'Affichage
        '-----------
        Me.ChangementAffichage_general()
        Me.Formulaire_Agencer()     '5
        Me.Formulaire_Verrouiller_Picker()


    End Sub

    ''' <summary>
    ''' Runs the control validator on the General tab, then the Detail tab, stopping at the first
    ''' tab that fails. Both must pass before a save goes on.
    ''' </summary>
    Private Function Opport_Saisie_Valider() As Boolean
        '----------------------------------------------
        '
        'Identique contact

        If Not Me._oVSCtlManager.Valider_Saisie_VSTextBox(ong_General.Controls) Then Return False

        If Not Me._oVSCtlManager.Valider_Saisie_VSTextBox(ong_Detail.Controls) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Saves without asking, then starts a new opportunity pre-filled with the company,
    ''' establishment and contact of the one just saved. If the save fails, the form stays on the
    ''' current record.
    ''' </summary>
    Private Sub Opport_Saisie_Enregistrer_Et_Nouveau()
        '--------------------------------------------------------------
        If Not Opport_Saisie_Enregistrer(False) Then Exit Sub

        'Reset des Societes/Mandataire Forces
        Me._FormulaireSocieteForcee = False
        ' All forced values are reset first, so a field left empty in the saved record is not
        ' carried over from an earlier forced entry.
        Me._FormulaireContactForce = False
        Me._Id_Societe_Forcee = 0
        Me._Id_Etablis_Force = 0
        Me._Id_Contact_Force = 0


        'PROPOSITION D'UNE SOCIETE PAR DEFAUT
        '--------------------------------------------------------------

        'On récupère la société forcée issue de l'opportunité
        If Me.row_DetailOpport.id_societe > 0 Then
            ' For example, a saved record with company 40, establishment 0 and no contact makes
            ' the next creation force company 40, establishment 0 and no contact.
            ' Opport_Saisie_Initialiser still checks the company's relation type before applying
            ' it.
            Me._Id_Societe_Forcee = Me.row_DetailOpport.id_societe
            Me._Id_Etablis_Force = Me.row_DetailOpport.id_etablissement
            Me._FormulaireSocieteForcee = True
        End If

        'On récupère le contact forcé issu de l'opportunité
        If Me.row_DetailOpport.id_contact > 0 Then
            Me._Id_Contact_Force = Me.row_DetailOpport.id_contact
            Me._FormulaireContactForce = True
        End If

        ' Its result is not tested: if the lookup tables are empty, the error box is shown and the
        ' form keeps the saved record.
        Me.Opport_Saisie_Initialiser()

    End Sub

    ''' <summary>
    ''' Returns True when the caller may continue, which includes no edit, read-only mode and a save
    ''' the user declined. Otherwise it validates, pushes pending control edits into the row with
    ''' EndCurrentEdit, then creates or updates. False means validation or saving failed, and the
    ''' form should stay on the record.
    ''' </summary>
    Private Function Opport_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        '--------------------------------------------------------------------------------
        'Retour False si échec enregistrement données
        '

        'Sortir immédiatement si pas de modif en cours
        '---------------------------------------------
        If Me._ModeSaisie = eModeSaisie.Abandon Or Me._ModeSaisie = eModeSaisie.Aucun Then
            '------------------------------------------------------------------------------------
            Return True

        ElseIf Me._ModeSaisie = eModeSaisie.ReadOnly Then
            '-----------------------------------------
            Me.Opport_Saisie_Abandonner()   'Ajoute les bons Etats

            ' Abandoning sets the mode to Abandon, so later calls return True at once until a load
            ' or creation sets the mode again.
            Return True

        End If

        '
        'Valider le contenu de la saisie et de la Partiefixe
        '----------------------------------------------------
        '
        If Not Me.Opport_Saisie_Valider() Then Return False

        'Avance à l'enregistrement final
        '----------------------------------------------------
        Me.BindingContext(Me.ds_DetailOpport.crmd_opport_info).EndCurrentEdit()

        'Enregistrer/créer l'opportunité
        '--------------------------
        If Me._ModeSaisie = eModeSaisie.Creation Then
            '------------------------------------------

            If p_Confirmer Then
                Dim varTitre As String
                Dim varMsg As String
                varTitre = _oLocal.GetText(Asy.IdRes, "_#0147", "Création d'une opportunité")
                varMsg = _oLocal.GetText(Asy.IdRes, "_#0151", "Voulez-vous enregistrer la nouvelle opportunité %1 ?", Me.row_DetailOpport.objet)

                ' Answering No throws away the new record and returns True, so a navigation that
                ' asked for the save still moves on.
                If _WinBox.AffMsg_Question_YesNo(varMsg, varTitre, MessageBoxIcon.Question) = DialogResult.No Then
                    Me.Opport_Saisie_Abandonner()
                    Return True
                End If
            End If

            ' A failed creation shows its error inside Opport_Data_Creer and returns False here,
            ' which stops the caller's navigation.
            Dim varRetCreer As Boolean = Me.Opport_Data_Creer()
            If varRetCreer Then
                ' Switching to modification comes before reading the stage text and stage list,
                ' since they depend on the new id being in place.
                Me.Opport_Saisie_Basculer_Creation_Modif()
                Me.Opport_Saisie_Charger_Etape_courante()
                Me.Opport_Etape_Charger_Liste()
                Me.Formulaire_Titrer()

            End If

            Return varRetCreer


        Else
            '-----------------------
            'Modifier l'opportunité
            '-------------------------

            '------------------------------------------------------------
            'Sortie immédiate si pas de modif
            '------------------------------------------------------------
            If Not DatasetTools.HasChanges(Me.ds_DetailOpport) And Not _WinMeta.HasChanges Then Return True

            'Confirmation éventuelle de l'enregistrement
            If p_Confirmer Then
                Dim varTitre As String
                Dim varMsg As String
                ' Reached only when the dataset or the metadata holds changes; with neither, the
                ' method has already returned True.
                varTitre = _oLocal.GetText(Asy.IdRes, "_#0112", "Modification d'une opportunité")
                varMsg = _oLocal.GetText(Asy.IdRes, "_#0153", "Voulez-vous enregistrer les modifications apportées à l'opportunité %1 ?", Me.row_DetailOpport.objet)

                If _WinBox.AffMsg_Question_YesNo(varMsg, varTitre, MessageBoxIcon.Question) = DialogResult.No Then
                    Me.Opport_Saisie_Abandonner()
                    Return True
                End If

            End If

            '----------------------------------------------------------------
            'L'enregistrement du pere maitre efface les changements filles 
            '----------------------------------------------------------------
            Dim varRetUpdate As Boolean = Me.Opport_Data_Modifier()

            'Mise à jour affichage si succès update
            If varRetUpdate Then
                ' The title is refreshed because the subject may have been edited.
                Me.Formulaire_Titrer()
            End If


            Return varRetUpdate

        End If

    End Function
    ''' <summary>
    ''' Shows the current stage as order, label and probability. Order 2, label "Qualification" and
    ''' 30 show as "2 - Qualification (30 %)". row_EtapeCourante must be set, since it is read
    ''' without a check.
    ''' </summary>
    Public Sub Opport_Saisie_Charger_Etape_courante()
        Me.txt_Etape_courante.BoxText = CType(Me.row_EtapeCourante.num_ordre, String) & " - " & Me.row_EtapeCourante.lib_etape_vente & " (" & CType(Me.row_EtapeCourante.probabilite, String) & " %)"

    End Sub


    ''' <summary>
    ''' Deletes an opportunity on a request from outside this form. If it is the one on screen, the
    ''' form's own delete runs, including moving to the next record. Otherwise the user confirms,
    ''' the row is deleted by id and its key is removed from navigation.
    ''' </summary>
    Public Function Opport_Externe_Supprimer(ByVal p_Id_Opport As Integer, ByVal p_Objet As String) As Boolean
        '---------------------------------------------------------------------------------------------------
        Dim varMsg As String
        Dim varTitre As String

        '----------------------------------------------------------
        'Déféré si écran ouvert et même ID
        '----------------------------------------------------------
        Dim VarModeVerrouille As Boolean = False
        ' Before any record has loaded, row_DetailOpport is Nothing and the request is treated as
        ' one for another opportunity.
        If Not Me.row_DetailOpport Is Nothing Then
            VarModeVerrouille = (p_Id_Opport = Me.row_DetailOpport.id_opport)

        End If

        If VarModeVerrouille Then
            '------------------------------------------------------
            Return Me.Opport_Saisie_Supprimer()


        Else
            '------------------------------------------------------
            'Pas de prévention si à distance
            Dim Msgaide As String = vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")

            ' The message names the opportunity by the subject passed in, since it is not the row
            ' loaded on screen.
            varMsg = _oLocal.GetText(Asy.IdRes, "_#0154", "%1 va être supprimé de la liste des opportunités.", p_Objet) & Msgaide
            varTitre = _oLocal.GetText(Asy.IdRes, "_#0155", "Suppression d'une opportunité")

            If _WinBox.AffMsg_Question_YesNo(varMsg, varTitre, MessageBoxIcon.Warning) = DialogResult.No Then
                '-------------------------------------------------------------
                'Demande non confirmée
                Return False


            ElseIf Me.Opport_Data_Supprimer(p_Id_Opport) Then
                '------------------------------------------------------------
                Me._oNavigation.RemoveKey(p_Id_Opport)
                '#314 Rafraichissement navigation
                Me.Navigation_Agencer()
                ' The key has been removed and the buttons rebuilt, so navigation no longer offers
                ' the deleted record.
                Return True

            Else
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' Deletes the opportunity on screen after confirmation, then shows the next key in navigation
    ''' or hides the form if none is left. False means the user refused or the delete failed, and
    ''' the record stays shown.
    ''' </summary>
    Private Function Opport_Saisie_Supprimer() As Boolean
        '----------------------------------------------
        'Retour False si échec enregistrement données
        '
        Dim varTitre As String
        Dim varMsg As String

        ' The confirmation names the loaded opportunity by its subject.
        Dim Msgaide As String = vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")

        varMsg = _oLocal.GetText(Asy.IdRes, "_#0154", "%1 va être supprimé de la liste des opportunités.", Me.row_DetailOpport.objet) & Msgaide
        varTitre = _oLocal.GetText(Asy.IdRes, "_#0155", "Suppression d'une opportunité")

        If _WinBox.AffMsg_Question_YesNo(varMsg, varTitre, MessageBoxIcon.Warning) = DialogResult.No Then
            '-------------------------------------------------------------
            'Demande non confirmée
            Return False

        ElseIf Not Me.Opport_Data_Supprimer(Me.row_DetailOpport.id_opport) Then
            '--------------------------------------------------------------
            Return False

        End If

        '================================
        'Suppression ok Basculer dans la suite
        '================================
        Me.Opport_Saisie_Abandonner()

        ' RemoveCurrentKey returning True means another key is current, and it is loaded from the
        ' main list.
        If _oNavigation.RemoveCurrentKey() Then
            '------------------------
            Me.Opport_Saisie_Charger(False)
        Else
            ' With no key left there is nothing to show, so the form is hidden instead of
            ' reloaded.
            Me.Hide()
        End If

        Return True

    End Function


    ''' <summary>
    ''' Reactivates the opportunity on screen, then abandons any pending edit and reloads it, so the
    ''' form shows the stored state. False leaves the form unchanged.
    ''' </summary>
    Private Function Opport_Saisie_Reactiver() As Boolean
        '------------------------------------------------
        If Not Me.Opport_Data_Reactiver(Me.row_DetailOpport.id_opport) Then
            '--------------------------------------------------------------
            Return False

        End If

        '-----------------------------------
        'Lecture avec l'id sélectionné
        '-----------------------------
        Me.Opport_Saisie_Abandonner()
        ' Reloads through the main navigation list, which also writes a logbook entry.
        Me.Opport_Saisie_Charger(False)
        Return True

    End Function


    ''' <summary>
    ''' Drops control edits not yet pushed into the row and sets the mode to Abandon. A following
    ''' Opport_Saisie_Enregistrer then returns True without saving, until a load or creation sets a
    ''' new mode.
    ''' </summary>
    Private Sub Opport_Saisie_Abandonner()
        '----------------------------------
        '1. Annuler l'édition en cours

        Me.BindingContext(Me.ds_DetailOpport.crmd_opport_info).CancelCurrentEdit()

        '2. Ajuster changement état
        Me._ModeSaisie = eModeSaisie.Abandon

    End Sub


    ''' <summary>
    ''' Creates the opportunity from the form's data. The metadata and closing data are collected
    ''' into the datasets, the add is sent, and on success changes are accepted and the calling
    ''' lists refreshed. _FormulaireCharge is False during the work and True on every exit.
    ''' </summary>
    Private Function Opport_Data_Creer() As Boolean
        '------------------------------------------
        Me._FormulaireCharge = False

        'Enregistrement des informations de partie fixe
        '--------------------------------------------------------------
        _WinMeta.Enregistrer_Donnees()

        ' Closing data must be moved into the dataset before the add, or it would not be sent.
        Me.Opport_Data_Collecter_Cloture()

        ' Passes the detail dataset and the metadata dataset together so the add covers both.
        If _App_Opport.Add_Detail_Opport(Me.ds_DetailOpport, _WinMeta.ds_MetaData) Then
            '----------------------------------------------------------------------------------
            Me.ds_DetailOpport.AcceptChanges()
            ' After accepting, neither dataset reports changes, so an immediate save in
            ' modification mode finds nothing and returns at once.
            _WinMeta.Accepter_Changements()

            'Séquence pour WPF
            '-------------------------------------
            If Not Me.Opport_Data_Lire_Etape_courante() Then
                '----------------------------------------
                'MECANISME DE SORTIE PAR LA TANGETE ROUGE
                Me.Opport_Saisie_Basculer_Creation_Modif()
                ' The record already exists here, so the form is switched to modification mode
                ' even though False is returned.
                Me._FormulaireCharge = True
                Return False
            End If

            '-------------
            'Rafraichir la partie liste correspondante dans le Calling
            '-------------
            Me.Opport_Rafraichir_Liste_Update_WPF(Me.row_DetailOpport.id_opport)
            ' The WPF list and the calling list are both refreshed with the new record.
            Me.Opport_Rafraichir_Liste_Update()

            Me._FormulaireCharge = True
            Return True

        Else
            Dim varMsg As String
            Dim varTitre As String

            varTitre = _oLocal.GetText(Asy.IdRes, "_#0147", "Création d'une opportunité")
            ' The message carries the error text from the application layer so the user sees why
            ' creation failed.
            varMsg = _oLocal.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Opport.ErrorMsg
            _WinBox.AffMsg_Erreur(varMsg, varTitre)

            Me._FormulaireCharge = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Updates the opportunity: metadata, current stage id and closing data go into the datasets,
    ''' the update is sent, and on success changes are accepted and the calling lists refreshed. On
    ''' failure the error is shown, and the datasets keep their pending changes.
    ''' </summary>
    Private Function Opport_Data_Modifier() As Boolean
        '--------------------------------------------
        '
        Me._FormulaireCharge = False

        'Enregistrement des informations de partie fixe
        '--------------------------------------------------------------
        _WinMeta.Enregistrer_Donnees()

        ' The current stage lives in row_EtapeCourante, not in a bound control, so its id is
        ' copied into the main row here; row_EtapeCourante must be set.
        Me.row_DetailOpport.id_etape_courante = Me.row_EtapeCourante.id_etape_vente
        Me.Opport_Data_Collecter_Cloture()

        ' Detail and metadata are sent together in one update call.
        If _App_Opport.Update_Detail_Opport(Me.ds_DetailOpport, _WinMeta.ds_MetaData) Then
            '------------------------------------------------------------------------
            Me.ds_DetailOpport.AcceptChanges()
            _WinMeta.Accepter_Changements()

            '-------------
            'Rafraichir la partie liste correspondante dans le Calling
            '-------------
            Me.Opport_Rafraichir_Liste_Update_WPF(Me.row_DetailOpport.id_opport)
            Me.Opport_Rafraichir_Liste_Update()
            ' Restored only after the lists are refreshed, so handlers stay quiet during the
            ' update.
            Me._FormulaireCharge = True
            Return True

        Else
            Dim varMsg As String
            Dim varTitre As String

            varTitre = _oLocal.GetText(Asy.IdRes, "_#0112", "Modification d'une opportunité")
            ' Uses the same error box as creation, with the modification title and the application
            ' layer's error text.
            varMsg = _oLocal.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Opport.ErrorMsg
            _WinBox.AffMsg_Erreur(varMsg, varTitre)

            Me._FormulaireCharge = True
            Return False
        End If


    End Function


#End Region

End Class
