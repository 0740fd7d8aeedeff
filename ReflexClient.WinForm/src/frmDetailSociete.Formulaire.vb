' Sets up and refreshes the company detail form: it lists which controls fall under profile
' restrictions and applies them, fills the relation-type table and the combo and list bindings
' from cached datasets, and shows or hides parts of the screen for the current record's relation
' type, country and SIREN/SIRET. Most routines read the current record through Row_DetailSociete,
' so they are only meaningful once that row is loaded. Navigation routines save the current record
' before moving and reload it afterwards. _Formulaire_Type_Relation_Precedent keeps the relation
' type last applied to the form. _FormulaireCharge changes how the country and messenger routines
' behave once the form has finished loading.
Imports System
Imports System.Data
Imports System.Drawing
Imports ReflexClient.Common
Imports CalreVo.Kernel

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the catalogue of form controls that profile restrictions refer to, each given by its
    ''' control name and an integer group number. One group number can cover several controls, so
    ''' group 3 spans the country combo and every address field, and group 22 spans all the
    ''' financial fields. Every entry is created with False as its third argument.
    ''' </summary>
    Private Function Formulaire_Plug_Habilitation() As List(Of claElement)
        ' A new list is built on every call, so changes made to the returned elements do not
        ' affect later calls.
        Return New List(Of claElement) From _
                {New claElement(0, "txt_Societe", False), _
                 New claElement(0, "btn_Doublons", False), _
                 New claElement(1, "txt_Groupe", False), _
                 New claElement(2, "txt_Memo_Groupe", False), _
                 New claElement(3, "cbo_Pays", False), _
                 New claElement(3, "txt_Adresse_1", False), _
                 New claElement(3, "txt_Adresse_2", False), _
                 New claElement(3, "txt_Adresse_3", False), _
                 New claElement(3, "txt_Code_postal", False), _
                 New claElement(3, "txt_Ville", False), _
                 New claElement(3, "txt_Departement", False), _
                 New claElement(3, "txt_Region", False), _
                 New claElement(3, "txt_Etat_Province", False), _
                 New claElement(4, "txt_Teleph_princip", False), _
                 New claElement(4, "txt_Teleph_second", False), _
                 New claElement(4, "txt_site_web", False), _
                 New claElement(4, "txt_FAx", False), _
                 New claElement(4, "txt_email", False), _
                 New claElement(5, "cbo_secteur_geo", False), _
                 New claElement(6, "cbo_Validite", False), _
                 New claElement(7, "cbo_Dern_Etat", False), _
                 New claElement(8, "cbo_Categorie", False), _
                 New claElement(9, "cbo_Sect_activite", False), _
                 New claElement(9, "cbo_Sect_activite_2", False), _
                 New claElement(9, "cbo_Sect_activite_3", False), _
                 New claElement(10, "txt_Memo_Sect_activite", False), _
                 New claElement(11, "cbo_Ambiance", False), _
                 New claElement(12, "cbo_Potentiel", False), _
                 New claElement(13, "cbo_Commercial", False), _
                 New claElement(13, "cbo_Commercial_2", False), _
                 New claElement(13, "cbo_Commercial_3", False), _
                 New claElement(14, "cbo_Suivi_affaire", False), _
                 New claElement(15, "cbo_Mode_Reglement", False), _
                 New claElement(15, "cbo_Echeance", False), _
                 New claElement(16, "cbo_Forme_juridique", False), _
                 New claElement(17, "cbo_origine", False), _
                 New claElement(18, "txt_Memo_Origine", False), _
                 New claElement(19, "txt_Cod_siren", False), _
                 New claElement(19, "txt_Cod_fin_siret", False), _
                 New claElement(20, "txt_Lib_Naf", False), _
                 New claElement(21, "txt_Effectif", False), _
                 New claElement(22, "txt_Annee_dern_CA", False), _
                 New claElement(22, "txt_Dern_CA_connu", False), _
                 New claElement(22, "txt_Annee_dern_res", False), _
                 New claElement(22, "txt_dern_res", False), _
                 New claElement(22, "cbo_Score", False), _
                 New claElement(22, "txt_Annee_score", False), _
                 New claElement(22, "txt_Financier", False), _
                 New claElement(22, "txt_Plafond_Autorise", False), _
                 New claElement(22, "txt_Montant_Encours", False), _
                 New claElement(22, "txt_Memo_Financier", False)}
    End Function

    ''' <summary>
    ''' Reapplies profile restrictions only when the record's relation type differs from the one
    ''' last applied, unless p_Force is True. For example, if the last applied type was 2 and the
    ''' row is still type 2, nothing happens.
    ''' </summary>
    Private Sub Formulaire_Appliquer_Habilitations(Optional ByVal p_Force As Boolean = False)
        If p_Force OrElse _Formulaire_Type_Relation_Precedent <> Me.Row_DetailSociete.id_type_relation Then
            ' The previously applied type is passed first with True, and the new type with False.
            ' This keeps the current type's call as the last one applied to the form.
            Me._WinProfil.AppliqueRestrictionFormulaire(Me, _Formulaire_Type_Relation_Precedent, True)
            Me._WinProfil.AppliqueRestrictionFormulaire(Me, Me.Row_DetailSociete.id_type_relation, False)

            ' The general display is rebuilt only when the tab restrictions report True and the
            ' user is on the creation or general screen. On any other screen it is left as it is.
            If Me._WinMeta.Appliquer_Restrictions_Onglets(Me.Row_DetailSociete.id_type_relation) Then
                If (Me._EcranCourant = eEcran.CREATION) OrElse (Me._EcranCourant = eEcran.GENERAL) Then
                    Me.ChangementAffichage_general(True)
                End If
            End If

            ' Recording the applied type here is what lets the next call without p_Force skip the
            ' work.
            _Formulaire_Type_Relation_Precedent = Me.Row_DetailSociete.id_type_relation
        End If
    End Sub

    Private Sub Formulaire_Init_DataTables()
        ' The id column is a Byte, so any relation-type id added later must lie between 0 and 255
        ' or the row assignment fails.
        dt_TypeRelation = New System.Data.DataTable
        dt_TypeRelation.Columns.Add("id", Type.GetType("System.Byte"))
        dt_TypeRelation.Columns.Add("libelle", Type.GetType("System.String"))
    End Sub

    ' Remplit la structure de données
    Private Sub Formulaire_Charger_Table_Type_Relation(ByVal p_Type_Relation As eSchemaTypeRelation)
        ' Replaces the rows of dt_TypeRelation with the relation types the user may choose, then
        ' enables the type selector button only when at least one row was produced.
        Dim oAppModif As New AppLayer.claAppModif
        dt_TypeRelation.Clear()
        Dim dr As DataRow

        ' Profile 0 ignores the creation and transformation registers and uses fixed id ranges.
        ' Each id is looked up in the cached label list LibFix_TypeRelation.
        If _oBag.UserInfo.Id_Profil = 0 Then
            'super user
            Dim _Deb As Integer
            Dim _Fin As Integer
            ' For example, ClientProspect gives ids 1 to 3 (three rows), and Concurrent gives the
            ' single id 6. If p_Type_Relation matches no case, both bounds stay at their default
            ' of 0, and the loop adds a single row for id 0.
            Select Case p_Type_Relation
                Case eSchemaTypeRelation.ClientProspect 'Client-Prospect
                    _Deb = 1 : _Fin = 3
                Case eSchemaTypeRelation.Concurrent 'Concurrent
                    _Deb = 6 : _Fin = _Deb
                Case eSchemaTypeRelation.ACirconscrire 'A circonscrire
                    _Deb = 4 : _Fin = _Deb
                Case eSchemaTypeRelation.Partenaire 'Partenaire
                    _Deb = 5 : _Fin = _Deb
                Case eSchemaTypeRelation.Client_Prospect, eSchemaTypeRelation.Client
                    ' The upper bound is the last index of the cached label list, so every label
                    ' from index 1 onward is offered.
                    _Deb = 1 : _Fin = _oCache.LibFix_TypeRelation.Count - 1
            End Select
            For i As Integer = _Deb To _Fin
                dr = dt_TypeRelation.NewRow()
                dr("id") = i
                dr("libelle") = _oCache.LibFix_TypeRelation(i)
                dt_TypeRelation.Rows.Add(dr)
            Next

        Else
            Dim libre As Boolean = False
            ' In creation mode, the user's creation register decides the list. Only checked
            ' entries are added, in register order.
            If Me._ModeSaisie = eModeSaisie.Creation Then
                For Each ItemReg As claElement In _oUser.Profil.GetRegistreCreation()
                    If ItemReg.Checked Then
                        dr = dt_TypeRelation.NewRow()
                        dr("id") = ItemReg.Id
                        dr("libelle") = _oCache.LibFix_TypeRelation(ItemReg.Id)
                        dt_TypeRelation.Rows.Add(dr)
                    End If
                Next
            Else

                ' When editing, the choices come from the transformation register for the record's
                ' current relation type, not for p_Type_Relation.
                Dim oList As List(Of claElement) = _oUser.Profil.GetRegistreTransformation(Me.Row_DetailSociete.id_type_relation)

                ' An empty transformation register falls back to the same fixed ranges used for
                ' profile 0.
                If oList.Count = 0 Then
                    Dim _Deb As Integer
                    Dim _Fin As Integer
                    Select Case p_Type_Relation
                        Case eSchemaTypeRelation.ClientProspect 'Client-Prospect
                            _Deb = 1 : _Fin = 3
                        Case eSchemaTypeRelation.Concurrent 'Concurrent
                            _Deb = 6 : _Fin = _Deb
                        Case eSchemaTypeRelation.ACirconscrire 'A circonscrire
                            _Deb = 4 : _Fin = _Deb
                        Case eSchemaTypeRelation.Partenaire 'Partenaire
                            _Deb = 5 : _Fin = _Deb
                        Case eSchemaTypeRelation.Client_Prospect, eSchemaTypeRelation.Client
                            _Deb = 1 : _Fin = _oCache.LibFix_TypeRelation.Count - 1
                    End Select

                    For i As Integer = _Deb To _Fin
                        dr = dt_TypeRelation.NewRow()
                        dr("id") = i
                        dr("libelle") = _oCache.LibFix_TypeRelation(i)
                        dt_TypeRelation.Rows.Add(dr)
                    Next
                Else
                    'Ajout du type Client si la fiche vient d'être créée par synchronisation
                    If oAppModif.Est_En_Attente_Synchronisation(eSchemaTable.Societe, Me.Row_DetailSociete.id_societe, 1) And Me.Row_DetailSociete.id_type_relation <> eSchemaTypeRelation.Client Then
                        dr = dt_TypeRelation.NewRow()
                        dr("id") = eSchemaTypeRelation.Client
                        dr("libelle") = _oCache.LibFix_TypeRelation(eSchemaTypeRelation.Client)
                        dt_TypeRelation.Rows.Add(dr)
                        libre = True
                    End If

                    For Each ItemReg As claElement In oList
                        If ItemReg.Checked Then
                            'Enlever libre si déjà inséré via bloc précédent
                            If Not (libre And ItemReg.Id = eSchemaTypeRelation.Client) Then
                                dr = dt_TypeRelation.NewRow()
                                dr("id") = ItemReg.Id
                                dr("libelle") = _oCache.LibFix_TypeRelation(ItemReg.Id)
                                dt_TypeRelation.Rows.Add(dr)
                            End If
                        End If
                    Next
                End If

            End If
        End If
        ' With no rows the selector button is disabled, so the user cannot open an empty choice
        ' list.
        If dt_TypeRelation.Rows.Count = 0 Then
            Me.txt_type_relation.RbtnEnabled = False
        Else
            Me.txt_type_relation.RbtnEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Binds every lookup combo to its cached table, then builds the derived lists: the commune
    ''' view, the opportunity scope, the appointment and task owners, and the appointment and task
    ''' type filters.
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()
        '--------------
        With cbo_Validite
            .DataSource = _oCache.ds_Validite.crmp_validite
            .DisplayMember = "lib_validite"
            .ValueMember = "id_validite"
        End With
        '--------------
        With cbo_Echeance
            .DataSource = _oCache.ds_Echeance.crmp_echeance
            .DisplayMember = "lib_echeance"
            .ValueMember = "id_echeance"
        End With
        '--------------
        With cbo_Mode_Reglement
            .DataSource = _oCache.ds_Mode_Reglement.crmp_mode_reglem
            .DisplayMember = "lib_mode_reglem"
            .ValueMember = "id_mode_reglem"
        End With
        '--------------
        With cbo_Potentiel
            .DataSource = Me._oCache.dt_Potentiel
            .DisplayMember = "libelle"
            .ValueMember = "id"
        End With
        '--------------
        With cbo_Sect_activite
            .DataSource = _oCache.ds_SectActivite.crmp_sect_activite
            .DisplayMember = "lib_sect_activite"
            .ValueMember = "id_sect_activite"
        End With
        '--------------
        ds_SectActivite_2 = DirectCast(_oCache.ds_SectActivite.Copy(), dsSectActivite0)
        With cbo_Sect_activite_2
            .DataSource = ds_SectActivite_2.crmp_sect_activite
            .DisplayMember = "lib_sect_activite"
            .ValueMember = "id_sect_activite"
        End With
        '--------------
        ds_SectActivite_3 = DirectCast(_oCache.ds_SectActivite.Copy(), dsSectActivite0)
        With cbo_Sect_activite_3
            .DataSource = ds_SectActivite_3.crmp_sect_activite
            .DisplayMember = "lib_sect_activite"
            .ValueMember = "id_sect_activite"
        End With
        '--------------
        With cbo_Categorie
            .DataSource = _oCache.ds_Categorie.crmp_categorie
            .DisplayMember = "lib_categorie"
            .ValueMember = "id_categorie"
        End With
        '--------------
        With cbo_Ambiance
            .DataSource = _oCache.ds_Ambiance.crmp_ambiance
            .DisplayMember = "lib_ambiance"
            .ValueMember = "id_ambiance"
        End With
        '--------------
        With cbo_Dern_Etat
            .DataSource = _oCache.ds_DernEtat.crmp_dern_etat
            .DisplayMember = "lib_dern_etat"
            .ValueMember = "id_dern_etat"
        End With
        '--------------
        With cbo_secteur_geo
            .DataSource = _App_Geo.ds_SectGeo.crmp_sect_geo
            .DisplayMember = "lib_sect_geo"
            .ValueMember = "id_sect_geo"
        End With
        '--------------
        With cbo_Pays
            .DataSource = _App_Geo.ds_Pays.crmp_pays
            .DisplayMember = "lib_pays"
            .ValueMember = "cod_pays"
        End With
        '--------------
        With cbo_Forme_juridique
            .DataSource = _oCache.ds_FormeJuridique.crmp_forme_juridi
            .DisplayMember = "lib_forme_juridi"
            .ValueMember = "id_forme_juridique"
        End With
        '--------------
        With cbo_Score
            .DataSource = _oCache.ds_Score.crmp_score
            .DisplayMember = "lib_score"
            .ValueMember = "id_score"
        End With
        '--------------
        With cbo_origine
            .DataSource = _oCache.ds_Origine.crmp_origine
            .DisplayMember = "lib_origine"
            .ValueMember = "id_origine"
        End With
        '--------------
        With cbo_Suivi_affaire
            .DataSource = _oCache.ds_SuiviAffaire.crmp_suivi_affaire
            .DisplayMember = "lib_suivi_affaire"
            .ValueMember = "id_suivi_affaire"
        End With

        '--------------
        With Me.cbo_Commercial
            .DataSource = Me._oCache.ds_Commercial.crmp_commercial
            .DisplayMember = "lib_commercial"
            .ValueMember = "id_commercial"
        End With
        '--------------
        Me.ds_Commercial_2 = DirectCast(Me._oCache.ds_Commercial.Copy(), dsCommercial0)
        With cbo_Commercial_2
            .DataSource = ds_Commercial_2.crmp_commercial
            .DisplayMember = "lib_commercial"
            .ValueMember = "id_commercial"
        End With
        '--------------
        Me.ds_Commercial_3 = DirectCast(Me._oCache.ds_Commercial.Copy(), dsCommercial0)
        With cbo_Commercial_3
            .DataSource = ds_Commercial_3.crmp_commercial
            .DisplayMember = "lib_commercial"
            .ValueMember = "id_commercial"
        End With

        '--------------
        'Charger la vue afin de modifier le filtre de celle-ci
        dv_ListeCommune = New DataView
        ' The list is bound to a DataView rather than to the table, so that its RowFilter can be
        ' changed later without rebinding.
        dv_ListeCommune.Table = Me.ds_ListeCommune.crmp_commune_fr
        With Me.lis_Commune
            .DataSource = dv_ListeCommune
            .DisplayMember = "ligne"
            .ValueMember = "ligne"
            .IntegralHeight = True
            ' The list height is sized to show exactly _cListeCommune_NbLignes rows plus 2 pixels
            ' of border. For example, an ItemHeight of 13 with 8 rows gives 106.
            .Height = .ItemHeight * _cListeCommune_NbLignes + 2
        End With

        '--------------
        '------- Mes opportunités / Toutes les opportunités
        _LibelleVoirOpport(_iVoirOpport_Tous) = _oLocal.GetText(Asy.IdRes, "_#0139", "Toutes les opportunités")
        _LibelleVoirOpport(_iVoirOpport_Mes) = _oLocal.GetText(Asy.IdRes, "_#0140", "Mes opportunités")

        _dt_VoirOpport = New DataTable()
        _dt_VoirOpport.Columns.Add("id", Type.GetType("System.Byte"))
        _dt_VoirOpport.Columns.Add("libelle", Type.GetType("System.String"))
        Dim dr As DataRow
        ' The "all opportunities" choice is offered only when the user shares opportunities with
        ' other users or may see all of them. "My opportunities" is always added.
        If _oBag.UserInfo.Liste_Users_Partage_Opport.Count > 0 OrElse _oBag.UserInfo.Voir_Toutes_les_Opportunites Then
            dr = _dt_VoirOpport.NewRow()
            dr("id") = _iVoirOpport_Tous
            dr("libelle") = _LibelleVoirOpport(_iVoirOpport_Tous)
            _dt_VoirOpport.Rows.Add(dr)
        End If
        dr = _dt_VoirOpport.NewRow()
        dr("id") = _iVoirOpport_Mes
        dr("libelle") = _LibelleVoirOpport(_iVoirOpport_Mes)
        _dt_VoirOpport.Rows.Add(dr)

        With Me.cbo_VoirOpport
            .Items.Clear()
            .DataSource = _dt_VoirOpport
            .DisplayMember = "libelle"
            .ValueMember = "id"
            ' Index 0 selects "all" when it is present and "mine" otherwise. The combo is enabled
            ' only when both choices exist.
            .SelectedIndex = 0
            .Enabled = _dt_VoirOpport.Rows.Count > 1
        End With
        '--------------
        Dim dvTmp As New DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne)
        ' The person cache is narrowed to contact rows. Unless the user may see every agenda, it
        ' is further limited to id_enreg -1, the user's own id, or the shared-agenda users.
        Dim sTmp As String = String.Format("id_table = {0}", CInt(eSchemaTable.Contact))
        If Not _oBag.UserInfo.Voir_Tous_les_Agendas Then
            ' The bracket opened here is closed only after the optional shared-agenda clause. For
            ' user 42 with no sharing, the clause reads " AND (id_enreg = -1 OR id_enreg = 42)".
            sTmp &= String.Format(" AND (id_enreg = -1 OR id_enreg = {0}", _oBag.UserInfo.Id_User) ' Les RDV sont enregistrés avec l'identifiant -1 quand aucun contact n'est lié
            Dim sAgendas As String = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda()
            If Not String.IsNullOrWhiteSpace(sAgendas) Then
                ' The shared-agenda text follows "id_enreg " directly, so it must supply both the
                ' operator and its operand.
                sTmp &= String.Format(" OR id_enreg {0}", sAgendas)
            End If
            sTmp &= ")"
        End If
        dvTmp.RowFilter = sTmp

        With Me.cbo_RdvOrganisateur
            .Items.Clear()
            ' ToTable gives each combo its own table, so the organiser and owner combos keep
            ' independent selections. SelectedIndex = 0 requires at least one row to pass the
            ' filter.
            .DataSource = dvTmp.ToTable()
            .DisplayMember = "nom_prenom"
            .ValueMember = "id_enreg"
            .Enabled = dvTmp.Count > 1
            .SelectedIndex = 0
        End With
        '--------------
        With Me.cbo_TacheProprietaire
            .Items.Clear()
            .DataSource = dvTmp.ToTable()
            .DisplayMember = "nom_prenom"
            .ValueMember = "id_enreg"
            .Enabled = dvTmp.Count > 1
            .SelectedIndex = 0
        End With

        '--------------
        Dim dtTmp As DataTable = _oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.Copy()
        Dim drTmp As dsFamRdv0.crmp_fam_rdvRow

        drTmp = CType(dtTmp.NewRow(), dsFamRdv0.crmp_fam_rdvRow)
        ' num_ordre and id_fam_rdv of -1 mark the added "all types" row. Sorting on num_ordre
        ' places it ahead of any family with a higher order number, so index 0 selects it.
        drTmp.num_ordre = -1
        drTmp.id_fam_rdv = -1
        drTmp.id_env = _oBag.UserInfo.Id_Env
        drTmp.annule = False
        drTmp.lib_fam_rdv = _oLocal.GetText(Asy.IdRes, "_#2107", "Tous les types")
        drTmp.mots_cles_debut = ""
        drTmp.mots_cles_milieu = ""
        drTmp.mots_cles_fin = ""
        dtTmp.Rows.Add(drTmp)

        Dim dvFamRdv As DataView = dtTmp.DefaultView
        dvFamRdv.Sort = "num_ordre"

        With Me.cbo_RdvFamRdv
            .Items.Clear()
            .DataSource = dvFamRdv.ToTable()
            .DisplayMember = "lib_fam_rdv"
            .ValueMember = "id_fam_rdv"
            ' The combo is enabled only when at least one real family exists besides the added
            ' row.
            .Enabled = dtTmp.Rows.Count > 1
            .SelectedIndex = 0
            .Item0ForeColor = .BoxForeColor
        End With

        '--------------
        Dim dtTmp2 As DataTable = _oBaseCliente.Cache.ds_TypeTache.crmp_type_tache.Copy()
        Dim drTmp2 As dsTypeTache0.crmp_type_tacheRow

        drTmp2 = CType(dtTmp2.NewRow(), dsTypeTache0.crmp_type_tacheRow)
        drTmp2.num_ordre = -1
        drTmp2.id_type_tache = -1
        drTmp2.id_env = _oBag.UserInfo.Id_Env
        drTmp2.annule = False
        drTmp2.lib_type_tache = _oLocal.GetText(Asy.IdRes, "_#2107", "Tous les types")
        drTmp2.mots_cles_debut = ""
        drTmp2.mots_cles_milieu = ""
        drTmp2.mots_cles_fin = ""
        dtTmp2.Rows.Add(drTmp2)

        Dim dvTypeTache As DataView = dtTmp2.DefaultView
        dvTypeTache.Sort = "num_ordre"

        With Me.cbo_TacheTypeTache
            .Items.Clear()
            .DataSource = dvTypeTache.ToTable()
            .DisplayMember = "lib_type_tache"
            .ValueMember = "id_type_tache"
            .Enabled = dtTmp2.Rows.Count > 1
            .SelectedIndex = 0
            .Item0ForeColor = .BoxForeColor
        End With

    End Sub

    ''' <summary>
    ''' Reapplies the filter of each tab's list (contacts, group companies, establishments, the
    ''' three opportunity lists, appointments, tasks), then the memo list.
    ''' </summary>
    Private Sub Formulaire_Filtrer_Listes()
        Me.Contact_Filtrer_Liste()
        Me.Groupe_Filtrer_Liste_societes()
        Me.Etablis_Filtrer_Liste()
        Me.Opport_Filtrer_Liste()
        Me.Opport_conc_Filtrer_Liste()
        Me.Opport_part_Filtrer_Liste()
        Me.Rdv_Filtrer_Liste()
        Me.Tache_Filtrer_Liste()

        Me._WinMemo.Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' The competitor and partner shortcuts start hidden and are shown only for Client, Prospect
    ''' and ClientProspect. For any other relation type the opportunity checkboxes are left as they
    ''' were.
    ''' </summary>
    Private Sub Formulaire_Agencer_Type_Relation()
        Me.ts_btn_ListeConcurrents.Visible = False
        Me.mnu_AllerConcurrents.Visible = False
        Me.ts_btn_ListePartenaires.Visible = False
        Me.mnu_AllerPartenaires.Visible = False

        Select Case Row_DetailSociete.id_type_relation
            Case eSchemaTypeRelation.Client, eSchemaTypeRelation.Prospect, eSchemaTypeRelation.ClientProspect
                ' Client, Prospect, ClientProspect and ACirconscrire all check only the company
                ' opportunity filter. Partenaire and Concurrent each check only their own filter.
                Me.chk_FiltreOpport_Societe.Checked = True
                Me.chk_FiltreOpport_Part.Checked = False
                Me.chk_FiltreOpport_Conc.Checked = False

                Me.ts_btn_ListeConcurrents.Visible = True
                Me.mnu_AllerConcurrents.Visible = True
                Me.ts_btn_ListePartenaires.Visible = True
                Me.mnu_AllerPartenaires.Visible = True

            Case eSchemaTypeRelation.Partenaire
                Me.chk_FiltreOpport_Societe.Checked = False
                Me.chk_FiltreOpport_Part.Checked = True
                Me.chk_FiltreOpport_Conc.Checked = False
            Case eSchemaTypeRelation.Concurrent
                Me.chk_FiltreOpport_Societe.Checked = False
                Me.chk_FiltreOpport_Part.Checked = False
                Me.chk_FiltreOpport_Conc.Checked = True

            Case eSchemaTypeRelation.ACirconscrire
                Me.chk_FiltreOpport_Societe.Checked = True
                Me.chk_FiltreOpport_Part.Checked = False
                Me.chk_FiltreOpport_Conc.Checked = False
        End Select
    End Sub

    ''' <summary>
    ''' Switches the address block between the French layout (department and region) and the foreign
    ''' layout (state or province), and passes the record's country code to the phone fields.
    ''' </summary>
    Private Sub Formulaire_Agencer_Pays()
        '---------
        If Not Row_DetailSociete Is Nothing Then
            '---------
            If Not IsDBNull(Me.Row_DetailSociete.cod_pays) AndAlso AppLayer.claAppGeo.EstUnPaysFrancais(Me.Row_DetailSociete.cod_pays) Then
                'Affichage de l'adresse en France
                If Not Me.txt_Departement.Visible Or Not Me._FormulaireCharge Then
                    Me.txt_Departement.Visible = True
                    Me.txt_Region.Visible = True
                    Me.txt_Etat_Province.Visible = False
                    Me.lnk_societe_com.Enabled = True
                End If
            Else
                'Affichage de l'adresse hors France
                If Me.txt_Departement.Visible Or Not Me._FormulaireCharge Then
                    Me.txt_Departement.Visible = False
                    Me.txt_Region.Visible = False
                    Me.txt_Etat_Province.Visible = True
                    Me.lnk_societe_com.Enabled = False
                End If
            End If
            '---------
            If Not IsDBNull(Me.Row_DetailSociete.cod_pays) Then
                Me.txt_Teleph_princip.DefaultCountryCode = Me.Row_DetailSociete.cod_pays
                Me.txt_Teleph_second.DefaultCountryCode = Me.Row_DetailSociete.cod_pays
                Me.txt_FAx.DefaultCountryCode = Me.Row_DetailSociete.cod_pays

                Me._WinMeta.Parametrer_Pays_Telephone(Me.Row_DetailSociete.cod_pays)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the SIREN and end-of-SIRET fields in red when their values fail validation, and in
    ''' black when valid or empty.
    ''' </summary>
    Private Sub Formulaire_Agencer_Siret()
        If Not Me.Row_DetailSociete Is Nothing Then
            If Not Me.Row_DetailSociete.Iscod_sirenNull AndAlso Me.Row_DetailSociete.cod_siren.Trim.Length > 0 Then
                If Not NormTools.Validate_Siren(Me.Row_DetailSociete.cod_siren) Then
                    Me.txt_Cod_siren.BoxForeColor = Drawing.Color.Red
                Else
                    Me.txt_Cod_siren.BoxForeColor = Drawing.Color.Black
                End If

                If Not Me.Row_DetailSociete.Iscod_fin_siretNull AndAlso Me.Row_DetailSociete.cod_fin_siret.Trim.Length > 0 Then
                    ' The SIRET check runs on the SIREN followed by the end-of-SIRET value, so an
                    ' invalid SIREN can also make the SIRET show red.
                    If Not NormTools.Validate_Siret(Me.Row_DetailSociete.cod_siren & Me.Row_DetailSociete.cod_fin_siret) Then
                        Me.txt_Cod_fin_siret.BoxForeColor = Drawing.Color.Red
                    Else
                        Me.txt_Cod_fin_siret.BoxForeColor = Drawing.Color.Black
                    End If
                Else
                    Me.txt_Cod_fin_siret.BoxForeColor = Drawing.Color.Black
                End If
            Else
                ' When the SIREN is empty, only its own colour is reset. The end-of-SIRET field
                ' keeps whatever colour it had.
                Me.txt_Cod_siren.BoxForeColor = Drawing.Color.Black
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the appointment, task or memo list when another window reports a change to that
    ''' table. Other tables, and messages that arrive before the form is loaded, are ignored.
    ''' </summary>
    Private Sub Messenger_Raffraichir_Ligne_Liste(ByVal p_Selection As claMessengerSelection)
        If Me._FormulaireCharge Then
            Select Case p_Selection.Id_Table
                Case eSchemaTable.Rdv ' Raffraichir T_Rendez_Vous
                    Rdv_Externe_Rafraichir_Liste()
                Case eSchemaTable.Tache ' Raffraichir T_Tache
                    Tache_Externe_Rafraichir_Liste()
                Case eSchemaTable.Memo
                    'Raffraichir T_Memo
                    Memo_Externe_Rafraichir_Liste()
            End Select
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '-- Navigation
    '-------------------------------------------------------------------------------
    Private Sub Navigation_First()
        ' TopMost is held for the whole save-and-load step and cleared afterwards, whether or not
        ' a move happened.
        Me.TopMost = True
        ' AndAlso means the save is attempted only when a move is possible. If
        ' Societe_Saisie_Enregistrer returns False, the position and the displayed record stay
        ' unchanged.
        If Me._oNavigation.CanGoBackward() AndAlso Me.Societe_Saisie_Enregistrer(True) Then
            Me._oNavigation.First()
            Me.Societe_Saisie_Charger(False)
        End If
        Me.TopMost = False
    End Sub

    Private Sub Navigation_Previous()
        Me.TopMost = True
        If Me._oNavigation.CanGoBackward() AndAlso Me.Societe_Saisie_Enregistrer(True) Then
            Me._oNavigation.Previous()
            Me.Societe_Saisie_Charger(False)
        End If
        Me.TopMost = False
    End Sub

    Private Sub Navigation_Next()
        Me.TopMost = True
        If Me._oNavigation.CanGoForward() AndAlso Me.Societe_Saisie_Enregistrer(True) Then

            Me._oNavigation.Next()
            Me.Societe_Saisie_Charger(False)
        End If
        Me.TopMost = False

    End Sub

    Private Sub Navigation_Last()
        Me.TopMost = True
        If Me._oNavigation.CanGoForward() AndAlso Me.Societe_Saisie_Enregistrer(True) Then
            ' Last is guarded by CanGoForward, just as First is guarded by CanGoBackward.
            Me._oNavigation.Last()
            Me.Societe_Saisie_Charger(False)
        End If
        Me.TopMost = False

    End Sub

    Private Sub Navigation_LivreBord_Previous()
        Me.TopMost = True

        ' Logbook navigation uses its own position and checks. It reloads with True, where element
        ' navigation reloads with False.
        If Me._oNavigation.LivreBord_CanGoBackward() AndAlso Me.Societe_Saisie_Enregistrer(True) Then
            Me._oNavigation.LivreBord_Previous()
            Me.Societe_Saisie_Charger(True)

        End If
        Me.TopMost = False

    End Sub

    Private Sub Navigation_LivreBord_Next()
        Me.TopMost = True

        If Me._oNavigation.LivreBord_CanGoForward() AndAlso Me.Societe_Saisie_Enregistrer(True) Then
            Me._oNavigation.LivreBord_Next()
            Me.Societe_Saisie_Charger(True)

        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Enables the element and logbook buttons according to what the navigation object reports,
    ''' then copies the element buttons' state to the matching menu items.
    ''' </summary>
    Private Sub Navigation_Agencer()
        ' On grise les boutons Navigation si nécessaire
        If Me._ModeSaisie = eModeSaisie.Creation Then
            Me.btn_ts_Outils_Element_Premier.Enabled = False
            Me.btn_ts_Outils_Element_Precedent.Enabled = False
            Me.btn_ts_Outils_Element_Suivant.Enabled = False
            Me.btn_ts_Outils_Element_Dernier.Enabled = False

            Me.btn_ts_Outils_LivreBord_Precedent.Enabled = False
            Me.btn_ts_Outils_LivreBord_Suivant.Enabled = False
        Else
            ' The element buttons depend on IsNavigationKey, while the logbook buttons below are
            ' set from their own checks in either case.
            If _oNavigation.IsNavigationKey() Then

                Me.btn_ts_Outils_Element_Premier.Enabled = Me._oNavigation.CanGoBackward()
                Me.btn_ts_Outils_Element_Precedent.Enabled = Me._oNavigation.CanGoBackward()
                Me.btn_ts_Outils_Element_Suivant.Enabled = Me._oNavigation.CanGoForward()
                Me.btn_ts_Outils_Element_Dernier.Enabled = Me._oNavigation.CanGoForward()

            Else
                Me.btn_ts_Outils_Element_Premier.Enabled = False
                Me.btn_ts_Outils_Element_Precedent.Enabled = False
                Me.btn_ts_Outils_Element_Suivant.Enabled = False
                Me.btn_ts_Outils_Element_Dernier.Enabled = False

            End If

            Me.btn_ts_Outils_LivreBord_Precedent.Enabled = Me._oNavigation.LivreBord_CanGoBackward()
            Me.btn_ts_Outils_LivreBord_Suivant.Enabled = Me._oNavigation.LivreBord_CanGoForward()

        End If
        ' Only the four element menu items mirror the toolbar. The logbook buttons have no menu
        ' counterpart set here.
        Me.mnu_Element_Premier.Enabled = Me.btn_ts_Outils_Element_Premier.Enabled
        Me.mnu_Element_Precedent.Enabled = Me.btn_ts_Outils_Element_Precedent.Enabled
        Me.mnu_Element_Suivant.Enabled = Me.btn_ts_Outils_Element_Suivant.Enabled
        Me.mnu_Element_Dernier.Enabled = Me.btn_ts_Outils_Element_Dernier.Enabled

    End Sub

    Private Sub EtatCheckBoxesAction_Memoriser(ByVal p_iVoirAction As Short)
    End Sub
    Private Sub EtatCheckBoxesAction_Restaurer(ByVal p_iVoirAction As Short)
    End Sub

End Class
