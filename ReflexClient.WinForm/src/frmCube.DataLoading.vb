' Turns the state of the cube form into loading settings on _App_Cube and then asks it to fetch
' the data. Control runs in a fixed order: categories from the column and row axes, the measure
' table, the free-text filter boxes, the specific checkbox filters, then the date criteria (year,
' quarter, month, week and day ranges, the from/to dates, rolling periods and year-to-date), and
' finally the temporal-axis flags. Along the way each active filter adds a readable caption
' through Cube_Add_FilterText, and the IsFiltered flags are reset before being set again. The last
' step either fills a new ds_Cube or, for a disguised SQL request, only builds the query, whose
' text or error ends up in _Msg_Test_Syntaxe. Failures return False and leave their message in
' _Msg_Controle or _Msg_Test_Syntaxe.
Imports ClosedXML.Excel
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.Common.DataSetTools

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region " Méthodes lecture Cube (par page) "

    ''' <summary>
    ''' Returns False in two cases: a filter box fails to build its SQL, or Fill_Cube throws. Any
    ''' value other than Aucune_Requete_SQL is treated as a disguised request: no data set is
    ''' filled, cached measures and external measures are ignored, and errors go to
    ''' _Msg_Test_Syntaxe rather than _Msg_Controle.
    ''' </summary>
    Public Function Cube_Charger_Dataset_Donnees(ByVal p_demande_requete As eDemandeRequeteSQL) As Boolean

        ' Reference day for the rolling-period computations below, taken from the client base
        ' settings rather than the system clock.
        Dim Je_Date_Ref As Date = _oBaseCliente.UserBaseSettings.Date_jour_base
        Dim Annee_Deb As Date, i As Integer
        Dim Jour_Deb As String, Jour_Fin As String
        Dim Annee_Min As Integer
        Dim Annee_Max As Integer

        ' Day-filter bounds after a "0" entry is turned into "" (an open bound). They are kept in
        ' locals because the numbering mode decides later which criteria pair receives them.
        Jour_Deb = ""
        Jour_Fin = ""
        ' Passed to Cube_Get_Annees_Catégories_Y and used to clamp the year range only when that
        ' call returns True.
        Annee_Min = 0
        Annee_Max = 0

        With _App_Cube
            ' Doc is assigned first so that the later _App_Cube calls work on the current window's
            ' document.
            .Doc = _WinCube.Doc

            ' Rebuilt on each call: the filled column slots 0 to 2 come first, then the filled row
            ' slots 0 to 2. Unfilled slots are skipped, so the list holds at most six field names.
            .ListeCat = New List(Of String)

            ' Constituer la liste des mesures confidentielles
            .ListeMesuresConfidentielles = New List(Of String)

            For i = 0 To 2   ' Colonnes
                If _AxeCol.Cat(i).IsFilled Then
                    .ListeCat.Add(_AxeCol.Cat(i).FieldName)
                End If
            Next
            For i = 0 To 2   ' Lignes
                If _AxeRow.Cat(i).IsFilled Then
                    .ListeCat.Add(_AxeRow.Cat(i).FieldName)
                End If
            Next

            ' The reference date is pushed to _App_Cube before the criteria are built. It uses the
            ' same base date as Je_Date_Ref.
            _App_Cube.Set_Date_Reference(_WinCube.Doc, _oBaseCliente.UserBaseSettings.Date_jour_base)

            ' The cached full measure table is reused only when it has already been computed and
            ' this is a normal load. Otherwise a fresh table is created that carries just the
            ' default measure.
            If _flag_Calcul_Existe_Categorie_Mesures AndAlso (p_demande_requete = eDemandeRequeteSQL.Aucune_Requete_SQL) Then       ' Si on a déjà la liste placée en mémoire, mais pas si on fait une requête déguisée

                .dt_MesureSelectFull = _dt_MesureSelectFull

            Else

                ' pas de mesure présente sur les axes, dont mesure par défaut obligatoirement
                .dt_MesureSelectFull = New ReflexClient.Common.dsCubeConfig.dtCubeMesureSelectDataTable
                ' A new table must still know the default measure, because no measure is on the
                ' axes at this point.
                .dt_MesureSelectFull.SetDefaultMeasure(_WinCube.Doc.ConfigTableau.DefaultMeasure)

            End If

            ' Renseigner la mesure par défaut. Dans le DataView à partir de Listemesure
            .NomMesureDefaut = _WinCube.Doc.ConfigTableau.DefaultMeasure

            ' Merging the external store follows the form flag only in normal mode. A disguised
            ' request always turns it off.
            If p_demande_requete = eDemandeRequeteSQL.Aucune_Requete_SQL Then
                .flag_Calcul_Fusionner_Magasin_Externe = _flag_Calcul_Existe_Mesure_Externe
            Else
                ' Si on a une requête déguisée, jamais de mesures externes
                .flag_Calcul_Fusionner_Magasin_Externe = False
            End If

            ' A new criteria object on each call means that date bounds from an earlier load
            ' cannot leak into this one.
            .Criteres_Date = New ReflexClient.Common.claStrCriteresDate

            .Exercice_Mois = _WinCube.Doc.ConfigTableau.Exercice_Mois

            ' The flags must be cleared here, before the Cube_Basculer_Flag_IsFiltered calls below
            ' set them again for the active filters.
            Cube_RAZ_Flag_IsFiltered()

            ' On nettoie la liste des filtres
            .list_Filtre_Selection = New List(Of claElement)
            Dim i_champ As Integer
            ' The upper bound is inclusive, so _ctMaxFiltre + 1 boxes are scanned. A box counts
            ' only when it has both a Tag and text. The first box that fails aborts the whole load
            ' with False, before the checkbox and date criteria are updated and before any fill.
            For i_champ = 0 To _ctMaxFiltre
                If Not String.IsNullOrEmpty(_tab_txt_Filtre(i_champ).Tag) AndAlso
                    Not String.IsNullOrEmpty(_tab_txt_Filtre(i_champ).BoxText) Then

                    If Not Selection_Construire_SQL_TextBox(_tab_txt_Filtre(i_champ)) Then
                        Return False
                    End If
                End If
            Next

            ' Traitement des filtres spécifiques
            .FiltreSpecif_Cde_Commerciale = chk_Cde_commerciale.Checked
            ' The checkbox states are always copied to _App_Cube. The Config_* flags below only
            ' decide whether a caption is shown for them.
            .FiltreSpecif_Cde_Production = chk_Cde_production.Checked
            .FiltreSpecif_Cde_Autre = chk_Cde_Autre.Checked
            .FiltreSpecif_Prv_Dossier_Histo = chk_Cde_dossier_histo.Checked
            .FiltreSpecif_Prv_Dossier_Clos = chk_Cde_dossier_clos.Checked
            .FiltreSpecif_Dev_Acceptes = chk_Devis_accepte.Checked
            .FiltreSpecif_Dev_Renouvellement = chk_Devis_renouvellement.Checked
            .FiltreSpecif_Aff_Definitif = chk_Aff_Definitif.Checked

            ' The three order-type boxes give one caption for each combination. Exactly one or two
            ' ticked boxes name those types. All three ticked, or none, adds no caption.
            If _App_Cube.Config_FiltreCommandes Then
                If .FiltreSpecif_Cde_Commerciale Then
                    If .FiltreSpecif_Cde_Production Then
                        If Not .FiltreSpecif_Cde_Autre Then
                            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#0826", "Commandes commerciales") & " " & _oLocal.GetText(Asy.IdRes, "_#0637", "et") & " " & _oLocal.GetText(Asy.IdRes, "_#0797", "Commandes de production"))
                        End If
                    Else
                        If .FiltreSpecif_Cde_Autre Then
                            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#0826", "Commandes commerciales") & " " & _oLocal.GetText(Asy.IdRes, "_#0637", "et") & " " & _oLocal.GetText(Asy.IdRes, "_#0832", "Autres commandes"))
                        Else
                            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#0826", "Commandes commerciales"))
                        End If
                    End If
                Else
                    If .FiltreSpecif_Cde_Production Then
                        If .FiltreSpecif_Cde_Autre Then
                            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#0797", "Commandes de production") & " " & _oLocal.GetText(Asy.IdRes, "_#0637", "et") & " " & _oLocal.GetText(Asy.IdRes, "_#0832", "Autres commandes"))
                        Else
                            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#0797", "Commandes de production"))
                        End If
                    Else
                        If .FiltreSpecif_Cde_Autre Then
                            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#0832", "Autres commandes"))
                        End If
                    End If
                End If
            End If

            ' Cost-price captions follow the same pattern with two boxes: both ticked, archived
            ' only, or closed only. Neither ticked adds nothing.
            If _App_Cube.Config_FiltrePrixRevient Then
                If .FiltreSpecif_Prv_Dossier_Histo Then
                    If .FiltreSpecif_Prv_Dossier_Clos Then
                        Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1033", "Dossiers historisés") & " " & _oLocal.GetText(Asy.IdRes, "_#0637", "et") & " " & _oLocal.GetText(Asy.IdRes, "_#1034", "Clos"))
                    Else
                        Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1033", "Dossiers historisés"))
                    End If
                Else
                    If .FiltreSpecif_Prv_Dossier_Clos Then
                        Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1035", "Dossiers clos"))
                    End If
                End If
            End If

            ' The freight caption is added only when the feature is configured and the box is
            ' ticked.
            If (_App_Cube.Config_FiltreAffretement) AndAlso (.FiltreSpecif_Aff_Definitif) Then
                Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#2080", "Affrètements définitifs"))
            End If

            ' Initialiser à rien
            .FiltreSpecif_Opport_Etat = ""
            ' The opportunity filters are emptied first so that stale values do not persist when
            ' Config_FiltreOpport is off. Cube_Parametrer_Filtres_Opportunites may then fill them.
            .FiltreSpecif_Opport_Etape = ""
            .FiltreSpecif_Opport_Probabilite = ""
            If _App_Cube.Config_FiltreOpport Then
                Cube_Parametrer_Filtres_Opportunites()
            End If

            ' *************** Filtre sur les dates ***************
            If (Val(txt_FiltreAnneeDeb.BoxText) > 0) Or (Val(txt_FiltreAnneeFin.BoxText) > 0) Then
                ' Reached when either year box parses (with Val) to more than 0. A "0" bound
                ' becomes "" to mean open. For example, start "2020" with an empty end gives the
                ' caption ">= 2020". The IsFiltered call below still uses the raw box texts, not
                ' the normalized ones.
                .Criteres_Date.Filtre_AnneeDeb = txt_FiltreAnneeDeb.BoxText
                If .Criteres_Date.Filtre_AnneeDeb = "0" Then
                    .Criteres_Date.Filtre_AnneeDeb = ""
                End If
                .Criteres_Date.Filtre_AnneeFin = txt_FiltreAnneeFin.BoxText
                If .Criteres_Date.Filtre_AnneeFin = "0" Then
                    .Criteres_Date.Filtre_AnneeFin = ""
                End If
                Cube_Basculer_Flag_IsFiltered("Date-Y", txt_FiltreAnneeDeb.BoxText, (txt_FiltreAnneeDeb.BoxText = txt_FiltreAnneeFin.BoxText))
                ' Equality is tested before the open-bound checks, so identical bounds give a
                ' single-value caption instead of a range.
                If .Criteres_Date.Filtre_AnneeDeb = .Criteres_Date.Filtre_AnneeFin Then
                    Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-Y"), "", .Criteres_Date.Filtre_AnneeDeb)
                Else
                    If .Criteres_Date.Filtre_AnneeFin.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-Y"), "", ">= " & .Criteres_Date.Filtre_AnneeDeb)
                    ElseIf .Criteres_Date.Filtre_AnneeDeb.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-Y"), "", "<= " & .Criteres_Date.Filtre_AnneeFin)
                    Else
                        Cube_Add_FilterText(txt_FiltreAnneeDeb.LabelText, .Criteres_Date.Filtre_AnneeDeb, txt_FiltreAnneeFin.LabelText, .Criteres_Date.Filtre_AnneeFin)
                    End If
                End If
            Else
                .Criteres_Date.Filtre_AnneeDeb = ""
                .Criteres_Date.Filtre_AnneeFin = ""
            End If

            ' Runs even with no year filter. Empty bounds are set to the years spanned by the year
            ' categories, and out-of-range bounds are pulled inside. For example, a range of 2015
            ' to "" with Min 2018 and Max 2023 becomes 2018 to 2023. The caption above keeps the
            ' user's values.
            If Cube_Get_Annees_Catégories_Y(Annee_Min, Annee_Max) Then
                If .Criteres_Date.Filtre_AnneeDeb = "" Then
                    .Criteres_Date.Filtre_AnneeDeb = Annee_Min
                Else
                    If Val(.Criteres_Date.Filtre_AnneeDeb) < Annee_Min Then
                        .Criteres_Date.Filtre_AnneeDeb = Annee_Min
                    End If
                End If
                If .Criteres_Date.Filtre_AnneeFin = "" Then
                    .Criteres_Date.Filtre_AnneeFin = Annee_Max
                Else
                    If Val(.Criteres_Date.Filtre_AnneeFin) > Annee_Max Then
                        .Criteres_Date.Filtre_AnneeFin = Annee_Max
                    End If
                End If
            End If

            ' Quarters use the same normalization and captions as years. When a year filter is
            ' also present, the combined Date-QQY flag is set with a "year;quarter" key. It counts
            ' as single only if both the year pair and the quarter pair are equal.
            If (Val(txt_FiltreTrimestreDeb.BoxText) > 0) Or (Val(txt_FiltreTrimestreFin.BoxText) > 0) Then
                .Criteres_Date.Filtre_TrimestreDeb = txt_FiltreTrimestreDeb.BoxText
                If .Criteres_Date.Filtre_TrimestreDeb = "0" Then
                    .Criteres_Date.Filtre_TrimestreDeb = ""
                End If
                .Criteres_Date.Filtre_TrimestreFin = txt_FiltreTrimestreFin.BoxText
                If .Criteres_Date.Filtre_TrimestreFin = "0" Then
                    .Criteres_Date.Filtre_TrimestreFin = ""
                End If
                Cube_Basculer_Flag_IsFiltered("Date-QQ", txt_FiltreTrimestreDeb.BoxText, (txt_FiltreTrimestreDeb.BoxText = txt_FiltreTrimestreFin.BoxText))
                If (Val(txt_FiltreAnneeDeb.BoxText) > 0) Or (Val(txt_FiltreAnneeFin.BoxText) > 0) Then
                    Cube_Basculer_Flag_IsFiltered("Date-QQY", txt_FiltreAnneeDeb.BoxText & ";" & txt_FiltreTrimestreDeb.BoxText, (txt_FiltreAnneeDeb.BoxText = txt_FiltreAnneeFin.BoxText) AndAlso (txt_FiltreTrimestreDeb.BoxText = txt_FiltreTrimestreFin.BoxText))
                End If
                If .Criteres_Date.Filtre_TrimestreDeb = .Criteres_Date.Filtre_TrimestreFin Then
                    Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-QQ"), "", .Criteres_Date.Filtre_TrimestreDeb)
                Else
                    If .Criteres_Date.Filtre_TrimestreFin.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-QQ"), "", ">= " & .Criteres_Date.Filtre_TrimestreDeb)
                    ElseIf .Criteres_Date.Filtre_TrimestreDeb.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-QQ"), "", "<= " & .Criteres_Date.Filtre_TrimestreFin)
                    Else
                        Cube_Add_FilterText(txt_FiltreTrimestreDeb.LabelText, .Criteres_Date.Filtre_TrimestreDeb, txt_FiltreTrimestreFin.LabelText, .Criteres_Date.Filtre_TrimestreFin)
                    End If
                End If
            Else
                .Criteres_Date.Filtre_TrimestreDeb = ""
                .Criteres_Date.Filtre_TrimestreFin = ""
            End If

            ' Months mirror the quarter logic, with a combined Date-MMMY flag keyed "year;month"
            ' when a year filter exists.
            If (Val(txt_FiltreMoisDeb.BoxText) > 0) Or (Val(txt_FiltreMoisFin.BoxText) > 0) Then
                .Criteres_Date.Filtre_MoisDeb = txt_FiltreMoisDeb.BoxText
                If .Criteres_Date.Filtre_MoisDeb = "0" Then
                    .Criteres_Date.Filtre_MoisDeb = ""
                End If
                .Criteres_Date.Filtre_MoisFin = txt_FiltreMoisFin.BoxText
                If .Criteres_Date.Filtre_MoisFin = "0" Then
                    .Criteres_Date.Filtre_MoisFin = ""
                End If
                Cube_Basculer_Flag_IsFiltered("Date-MMM", txt_FiltreMoisDeb.BoxText, (txt_FiltreMoisDeb.BoxText = txt_FiltreMoisFin.BoxText))
                If (Val(txt_FiltreAnneeDeb.BoxText) > 0) Or (Val(txt_FiltreAnneeFin.BoxText) > 0) Then
                    Cube_Basculer_Flag_IsFiltered("Date-MMMY", txt_FiltreAnneeDeb.BoxText & ";" & txt_FiltreMoisDeb.BoxText, (txt_FiltreAnneeDeb.BoxText = txt_FiltreAnneeFin.BoxText) AndAlso (txt_FiltreMoisDeb.BoxText = txt_FiltreMoisFin.BoxText))
                End If
                If .Criteres_Date.Filtre_MoisDeb = .Criteres_Date.Filtre_MoisFin Then
                    Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-MMM"), "", .Criteres_Date.Filtre_MoisDeb)
                Else
                    If .Criteres_Date.Filtre_MoisFin.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-MMM"), "", ">= " & .Criteres_Date.Filtre_MoisDeb)
                    ElseIf .Criteres_Date.Filtre_MoisDeb.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-MMM"), "", "<= " & .Criteres_Date.Filtre_MoisFin)
                    Else
                        Cube_Add_FilterText(txt_FiltreMoisDeb.LabelText, .Criteres_Date.Filtre_MoisDeb, txt_FiltreMoisFin.LabelText, .Criteres_Date.Filtre_MoisFin)
                    End If
                End If
            Else
                .Criteres_Date.Filtre_MoisDeb = ""
                .Criteres_Date.Filtre_MoisFin = ""
            End If

            ' Weeks are stored as numbers through Val, so 0 marks an open bound. For that reason
            ' the caption branches test against 0 rather than against string length.
            If (Val(txt_FiltreSemDeb.BoxText) > 0) Or (Val(txt_FiltreSemFin.BoxText) > 0) Then
                .Criteres_Date.Filtre_SemaineDeb = Val(txt_FiltreSemDeb.BoxText)
                .Criteres_Date.Filtre_SemaineFin = Val(txt_FiltreSemFin.BoxText)
                Cube_Basculer_Flag_IsFiltered("Date-W", txt_FiltreSemDeb.BoxText, (txt_FiltreSemDeb.BoxText = txt_FiltreSemFin.BoxText))
                If .Criteres_Date.Filtre_SemaineDeb = .Criteres_Date.Filtre_SemaineFin Then
                    Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-W"), "", .Criteres_Date.Filtre_SemaineDeb)
                Else
                    If .Criteres_Date.Filtre_SemaineFin = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-W"), "", ">= " & .Criteres_Date.Filtre_SemaineDeb)
                    ElseIf .Criteres_Date.Filtre_SemaineDeb = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-W"), "", "<= " & .Criteres_Date.Filtre_SemaineFin)
                    Else
                        Cube_Add_FilterText(txt_FiltreSemDeb.LabelText, .Criteres_Date.Filtre_SemaineDeb, txt_FiltreSemFin.LabelText, .Criteres_Date.Filtre_SemaineFin)
                    End If
                End If
            Else
                .Criteres_Date.Filtre_SemaineDeb = 0
                .Criteres_Date.Filtre_SemaineFin = 0
            End If

            ' Day filters build their captions from the normalized local bounds. Where they are
            ' stored depends on the day-numbering mode of the table.
            If (Val(txt_FiltreJourDeb.BoxText) > 0) Or (Val(txt_FiltreJourFin.BoxText) > 0) Then

                Jour_Deb = txt_FiltreJourDeb.BoxText
                If Jour_Deb = "0" Then
                    Jour_Deb = ""
                End If
                Jour_Fin = txt_FiltreJourFin.BoxText
                If Jour_Fin = "0" Then
                    Jour_Fin = ""
                End If

                Cube_Basculer_Flag_IsFiltered("Date-D", txt_FiltreJourDeb.BoxText, (txt_FiltreJourDeb.BoxText = txt_FiltreJourFin.BoxText))

                If Jour_Deb = Jour_Fin Then
                    Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-D"), "", Jour_Deb)
                Else
                    If Jour_Fin.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-D"), "", ">= " & Jour_Deb)
                    ElseIf Jour_Deb.Length = 0 Then
                        Cube_Add_FilterText(_App_Cube.Get_Libelle_Categorie_Singulier("Date-D"), "", "<= " & Jour_Fin)
                    Else
                        Cube_Add_FilterText(txt_FiltreJourDeb.LabelText, Jour_Deb, txt_FiltreJourFin.LabelText, Jour_Fin)
                    End If
                End If

                ' Exactly one of the three day pairs receives the bounds and the other two are
                ' cleared. Day of year and day of month are stored as text. Any other mode stores
                ' numbers through Val, so an empty bound becomes 0.
                Select Case _WinCube.Doc.ConfigTableau.Numerotation_Jours

                    Case eNumerotationJour.Jour_de_lAnnee
                        .Criteres_Date.Filtre_JourAnDeb = Jour_Deb
                        .Criteres_Date.Filtre_JourAnFin = Jour_Fin
                        .Criteres_Date.Filtre_JourMoisDeb = ""
                        .Criteres_Date.Filtre_JourMoisFin = ""
                        .Criteres_Date.Filtre_JourSemDeb = 0
                        .Criteres_Date.Filtre_JourSemFin = 0

                    Case eNumerotationJour.Jour_du_Mois

                        .Criteres_Date.Filtre_JourAnDeb = ""
                        .Criteres_Date.Filtre_JourAnFin = ""
                        .Criteres_Date.Filtre_JourMoisDeb = Jour_Deb
                        .Criteres_Date.Filtre_JourMoisFin = Jour_Fin
                        .Criteres_Date.Filtre_JourSemDeb = 0
                        .Criteres_Date.Filtre_JourSemFin = 0

                    Case Else

                        .Criteres_Date.Filtre_JourAnDeb = ""
                        .Criteres_Date.Filtre_JourAnFin = ""
                        .Criteres_Date.Filtre_JourMoisDeb = ""
                        .Criteres_Date.Filtre_JourMoisFin = ""
                        .Criteres_Date.Filtre_JourSemDeb = Val(Jour_Deb)
                        .Criteres_Date.Filtre_JourSemFin = Val(Jour_Fin)

                End Select
            Else

                ' With no day filter, all three pairs are reset to their empty values.
                .Criteres_Date.Filtre_JourAnDeb = ""
                .Criteres_Date.Filtre_JourAnFin = ""
                .Criteres_Date.Filtre_JourMoisDeb = ""
                .Criteres_Date.Filtre_JourMoisFin = ""
                .Criteres_Date.Filtre_JourSemDeb = 0
                .Criteres_Date.Filtre_JourSemFin = 0

            End If

            ' Dates charnière
            If Not dat_FiltreDateDu.IsNullDate OrElse Not dat_FiltreDateAu.IsNullDate Then
                ' The flag is keyed on the start date in ISO form. Its single-value test compares
                ' the two box dates.
                Cube_Basculer_Flag_IsFiltered("Date-C", DateTimeTools.DateTimeToISO(dat_FiltreDateDu.BoxDate), (dat_FiltreDateDu.BoxDate = dat_FiltreDateAu.BoxDate))
            End If
            If Not dat_FiltreDateDu.IsNullDate Then
                .Criteres_Date.Filtre_DateDeb = dat_FiltreDateDu.BoxDate
            Else
                ' Assigning Nothing to a Date gives DateTime.MinValue. Together with MaxValue for
                ' a missing end, these two sentinels stand for "open", and the comparisons below
                ' rely on them.
                .Criteres_Date.Filtre_DateDeb = Nothing
            End If
            If Not dat_FiltreDateAu.IsNullDate Then
                .Criteres_Date.Filtre_DateFin = dat_FiltreDateAu.BoxDate
            Else
                .Criteres_Date.Filtre_DateFin = DateTime.MaxValue
            End If

            ' Filtre relatif au dernières années, trimestres, mois,...
            If chk_FiltreNbPeriodes.Checked Then

                ' The rolling start is the first day of the current period at the reference date,
                ' moved back by N periods. For example, with Months and N = 3 and a reference in
                ' month M, the start is the first day of month M − 3. Weeks step back 7·N days.
                ' Days step back N days from the reference itself.
                Select Case cbo_FiltreNbPeriodes.SelectedIndex
                    Case 0    ' Année(s)
                        Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfYear(Je_Date_Ref)
                        ' A fiscal month offset moves the start of the year forward by that many
                        ' months. If the result falls after the reference, the fiscal year began a
                        ' year earlier. For example, with an offset of 3 and a reference in the
                        ' second month, the start lands in the fourth month, which is later, so
                        ' one year is subtracted.
                        If _WinCube.Doc.ConfigTableau.Exercice_Mois <> 0 Then
                            Annee_Deb = Annee_Deb.AddMonths(_WinCube.Doc.ConfigTableau.Exercice_Mois)
                            If Annee_Deb > Je_Date_Ref Then
                                Annee_Deb = Annee_Deb.AddYears(-1)
                            End If
                        End If
                        Annee_Deb = Annee_Deb.AddYears(-upd_FiltreNbPeriodes.Value)
                    Case 1    ' Trimestre(s)
                        Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfQuarter(Je_Date_Ref)
                        Annee_Deb = Annee_Deb.AddMonths(-upd_FiltreNbPeriodes.Value * 3)
                    Case 2    ' Mois
                        Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfMonth(Je_Date_Ref)
                        Annee_Deb = Annee_Deb.AddMonths(-upd_FiltreNbPeriodes.Value)
                    Case 3    ' Semaines
                        Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfWeek(Je_Date_Ref)
                        Annee_Deb = Annee_Deb.AddDays(-upd_FiltreNbPeriodes.Value * 7)
                    Case Else ' Jours
                        Annee_Deb = Je_Date_Ref.AddDays(-upd_FiltreNbPeriodes.Value)
                End Select

                ' The later of the user's start date and the rolling start wins. A MinValue start
                ' means no user date was given.
                If (.Criteres_Date.Filtre_DateDeb = DateTime.MinValue) OrElse (.Criteres_Date.Filtre_DateDeb < Annee_Deb) Then
                    .Criteres_Date.Filtre_DateDeb = Annee_Deb
                End If

                ' When the current period is excluded, the end becomes the day before the current
                ' period starts. It is then kept only if it is earlier than the user's end date or
                ' there is no end date at all.
                If Not chk_FiltrePeriodeEnCours.Checked Then
                    Select Case cbo_FiltreNbPeriodes.SelectedIndex
                        Case 0    ' Année(s)
                            Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfYear(Je_Date_Ref)
                            If _WinCube.Doc.ConfigTableau.Exercice_Mois <> 0 Then
                                Annee_Deb = Annee_Deb.AddMonths(_WinCube.Doc.ConfigTableau.Exercice_Mois)
                                If Annee_Deb > Je_Date_Ref Then
                                    Annee_Deb = Annee_Deb.AddYears(-1)
                                End If
                            End If
                        Case 1    ' Trimestre(s)
                            Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfQuarter(Je_Date_Ref)
                        Case 2    ' Mois
                            Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfMonth(Je_Date_Ref)
                        Case 3    ' Semaines
                            Annee_Deb = CalreVo.Kernel.DateTimeTools.GetFirstDayOfWeek(Je_Date_Ref)
                        Case Else ' Jours
                            Annee_Deb = Je_Date_Ref
                    End Select
                    Annee_Deb = Annee_Deb.AddDays(-1)

                    If (.Criteres_Date.Filtre_DateFin = DateTime.MaxValue) OrElse (.Criteres_Date.Filtre_DateFin > Annee_Deb) Then
                        .Criteres_Date.Filtre_DateFin = Annee_Deb
                    End If
                End If
            End If

            ' The date caption is built from the final bounds, so it already includes the
            ' rolling-period limits. The year-to-date cap applied below is not part of it.
            If .Criteres_Date.Filtre_DateDeb > DateTime.MinValue Then
                If .Criteres_Date.Filtre_DateFin < DateTime.MaxValue Then
                    Cube_Add_FilterText(dat_FiltreDateDu.LabelText, _oLocal.Format(.Criteres_Date.Filtre_DateDeb, "d"), dat_FiltreDateAu.LabelText, _oLocal.Format(.Criteres_Date.Filtre_DateFin, "d"))
                Else
                    Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1589", "Depuis le"), "", _oLocal.Format(.Criteres_Date.Filtre_DateDeb, "d"))
                End If
            Else
                If .Criteres_Date.Filtre_DateFin < DateTime.MaxValue Then
                    Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1590", "Jusqu'au"), "", _oLocal.Format(.Criteres_Date.Filtre_DateFin, "d"))
                End If
            End If

            ' Année à ce jour
            If chk_AnneeACeJour.Checked Then
                ' When year-to-date is on, the end bound is capped at its date. The caption says
                ' "fiscal year" instead of "year" whenever a fiscal month offset is set.
                .Criteres_Date.AnneeACeJour_Actif = True
                .Criteres_Date.Date_AnneeACeJour = dat_AnneeACeJour.BoxDate
                If _WinCube.Doc.ConfigTableau.Exercice_Mois = 0 Then
                    Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1591", "Pour l'année à ce jour au "), "", dat_AnneeACeJour.Text)
                Else
                    Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1592", "Pour l'exercice à ce jour au "), "", dat_AnneeACeJour.Text)
                End If
                If (.Criteres_Date.Filtre_DateFin = DateTime.MaxValue) OrElse (.Criteres_Date.Filtre_DateFin > .Criteres_Date.Date_AnneeACeJour) Then
                    .Criteres_Date.Filtre_DateFin = .Criteres_Date.Date_AnneeACeJour
                End If
            Else
                .Criteres_Date.AnneeACeJour_Actif = False
            End If

            ' Paramétrage pour axe temporel
            .Criteres_Date.Charger_AxeTemporel = (Cube_Existe_Categorie_Date() OrElse (.Criteres_Date.Filtre_SemaineDeb <> 0) OrElse (.Criteres_Date.Filtre_SemaineFin <> 0) OrElse (.Criteres_Date.Filtre_JourSemDeb <> 0) OrElse (.Criteres_Date.Filtre_JourSemFin <> 0))
            .Criteres_Date.NomChamp_AxeTemporel = _WinCube.Doc.ConfigTableau.AxeTemporelName
            ' The axis is loaded when any date category exists or a week or day-of-week filter is
            ' set. It is narrowed to year-only or month-only granularity only without a fiscal
            ' offset and without week or day-of-week filters. Year-only requires that no finer
            ' date category is present. Month-only requires that no week, day or Date-C category
            ' is present, so both flags can be True at the same time.
            If _
                .Criteres_Date.Charger_AxeTemporel _
                AndAlso (_WinCube.Doc.ConfigTableau.Exercice_Mois = 0) _
                AndAlso (.Criteres_Date.Filtre_SemaineDeb = 0) _
                AndAlso (.Criteres_Date.Filtre_SemaineFin = 0) _
                AndAlso (.Criteres_Date.Filtre_JourSemDeb = 0) _
                AndAlso (.Criteres_Date.Filtre_JourSemFin = 0) _
            Then
                .Criteres_Date.ChargerUniquement_Annee_AxeTemporel =
                    Not Cube_Existe_Categorie("Date-QQ") _
                    AndAlso Not Cube_Existe_Categorie("Date-QQY") _
                    AndAlso Not Cube_Existe_Categorie("Date-MMM") _
                    AndAlso Not Cube_Existe_Categorie("Date-MMMY") _
                    AndAlso Not Cube_Existe_Categorie("Date-W") _
                    AndAlso Not Cube_Existe_Categorie("Date-D") _
                    AndAlso Not Cube_Existe_Categorie("Date-C")
                .Criteres_Date.ChargerUniquement_Mois_AxeTemporel =
                    Not Cube_Existe_Categorie("Date-W") _
                    AndAlso Not Cube_Existe_Categorie("Date-D") _
                    AndAlso Not Cube_Existe_Categorie("Date-C")
            Else
                .Criteres_Date.ChargerUniquement_Annee_AxeTemporel = False
                .Criteres_Date.ChargerUniquement_Mois_AxeTemporel = False
            End If

            ' Complément SQL
            If _WinCube.Doc.ConfigTableau.Activer_ComplementSQL AndAlso (_WinCube.Doc.ConfigTableau.Filtre_ComplementSQL.Length > 0) Then
                ' The advanced SQL complement appears only as a generic caption, and only when it
                ' is both enabled and not empty.
                Cube_Add_FilterText("..." & _oLocal.GetText(Asy.IdRes, "_#0820", "Sélection avancée") & "...")
            End If

            ' init data set
            If p_demande_requete = eDemandeRequeteSQL.Aucune_Requete_SQL Then
                ' In normal mode ds_Cube is replaced before the fill, so the previous data is
                ' dropped even when the fill throws. The error text is prefixed and stored in
                ' _Msg_Controle.
                ds_Cube = New DataSet
                Try
                    .Fill_Cube(ds_Cube, eDemandeRequeteSQL.Aucune_Requete_SQL)
                Catch ex As Exception
                    _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0833", "Echec de la lecture des données : ") & vbCrLf & ex.Message
                    Return False
                End Try
            Else
                Try
                    ' A disguised request passes no data set. On success, the request text built
                    ' by the extractor is left in _Msg_Test_Syntaxe. On failure, the exception
                    ' message is left there instead.
                    .Fill_Cube(Nothing, p_demande_requete)
                Catch ex As Exception
                    _Msg_Test_Syntaxe = ex.Message
                    Return False
                End Try
                _Msg_Test_Syntaxe = .LastExtractorRequest

            End If

        End With

        ' Reached only after every filter box built its SQL and Fill_Cube completed without
        ' throwing.
        Return True

    End Function

#End Region

End Class
