' Saves the list screen's settings to an XML store and builds or rebuilds the result grid from the
' field table _dt_ChampRef. Fichier_XML_Sauver writes its blocks in a fixed order: document
' version and assignments, column list, criteria, context-dependent selection controls, free SQL
' filter, filters, sort and print options, then mail-merge options. Grille_Charger and
' Grille_Reorganiser run the same chain: memorise columns, unbind the grid, fill the dataset,
' build one column style per checked field, map those styles in Order and then pickerposition
' sequence, rebind to _dv_Liste, restore filters and filter. Grille_Creer_TableStyle must run
' before Grille_Generer_Colonnes, because the latter reaches the styles by position in
' TableStyles(0).
Imports CalreVo.Controls
Imports ReflexClient.Common

Partial Public Class frmListe
    Inherits System.Windows.Forms.Form


    '----------------------------------------------------------------
    Private Sub Fichier_XML_Sauver()
        '----------------------------------------------------------------
        Dim i As Integer
        Dim oColStyle As DataGridColumnStyle
        Dim sKey As String
        Dim oRowChamp As dsListeConfig.dtListeChampRow
        Dim sAffectation As String

        ' Each block sets Section first, and the writes that follow are stored under it, so a
        ' write placed in the wrong block lands in the wrong section.
        _oControlXML.Section = _ctSection_Document
        _oControlXML.Sauver_Valeur("Version", _ctVersionFichier)

        'Garder a jour la liste d'affecations par defaut, 
        'ce qui permet de toujours juste lire la cle "affectation" du fichier XML
        'pour savoir tout de suite quoi filtrer
        sAffectation = "aff_general=True;aff_detail_societe=True"
        ' The combined key repeats the two single keys written just below, with the same values,
        ' so both forms stay in agreement.
        _oControlXML.Sauver_Valeur("affectation", sAffectation)
        _oControlXML.Sauver_Valeur("aff_general", "True")
        _oControlXML.Sauver_Valeur("aff_detail_societe", "True")

        'call reset to default, in order to record events
        Formulaire_Retablir_Defaut()

        '-- Sauvegarde de ["Listes"]
        _oControlXML.Section = _ctSection_ListeChamps

        ' The column list has two sources. When the grid already has a table style, its column
        ' styles are saved in display order. Otherwise the checked rows of _dt_ChampRef are saved.
        ' Col_n and Width_n are paired by the same n.
        If _gri_Liste.TableStyles.Count > 0 Then
            'Recuperation depuis la colonne affectees a la grille (cas par defaut et pour les listes inchangees)

            For i = 0 To _gri_Liste.TableStyles(0).GridColumnStyles.Count - 1
                oColStyle = _gri_Liste.TableStyles(0).GridColumnStyles(i)
                ' Blank mappings are skipped but i still advances, so saved indexes can have gaps.
                ' For example, styles 0, 1 and 2 with style 1 blank give only Col_0 and Col_2.
                If String.IsNullOrWhiteSpace(oColStyle.MappingName) Then Continue For

                sKey = "Col_" & i
                _oControlXML.Sauver_Valeur(sKey, oColStyle.MappingName)

                sKey = "Width_" & i
                _oControlXML.Sauver_Valeur(sKey, oColStyle.Width.ToString)

            Next

        Else
            'Recuperation depuis la table des listes (cas ou l'utilisateur a change les colonnes)

            'write checked columns at the beginning of the list
            i = -1
            ' The first pass writes each checked row at its own Order and keeps the highest Order
            ' in i. i starts at -1 so that, with no positioned row, the second pass starts at 0.
            For Each oRowChamp In _dt_ChampRef.Rows
                If oRowChamp.Order > -1 AndAlso oRowChamp.Checked Then

                    If oRowChamp.Order > i Then i = oRowChamp.Order

                    sKey = "Col_" & oRowChamp.Order
                    _oControlXML.Sauver_Valeur(sKey, oRowChamp.FieldName)

                    sKey = "Width_" & oRowChamp.Order
                    _oControlXML.Sauver_Valeur(sKey, oRowChamp.Width.ToString)
                End If
            Next

            'write checked columns without position at the end of the list
            For Each oRowChamp In _dt_ChampRef.Rows
                ' The second pass appends checked rows whose Order is -1 after the highest saved
                ' position, in the row order of _dt_ChampRef. For example, Orders 0 and 3 leave
                ' i=3, so two unpositioned rows become Col_4 and Col_5.
                If oRowChamp.Order = -1 AndAlso oRowChamp.Checked Then
                    i += 1

                    sKey = "Col_" & i
                    _oControlXML.Sauver_Valeur(sKey, oRowChamp.FieldName)

                    sKey = "Width_" & i
                    _oControlXML.Sauver_Valeur(sKey, oRowChamp.Width.ToString)
                End If
            Next

        End If


        'sauvegarde de [Criteres]
        _oControlXML.Section = _ctSection_Criteres

        ' The bounds come from _tab_txt_Select, so _tab_FieldName_Select needs at least as many
        ' entries. The field name is the key and the box text is the value; entries with no field
        ' name are skipped.
        For i = 0 To _tab_txt_Select.GetUpperBound(0)
            If Not String.IsNullOrEmpty(_tab_FieldName_Select(i)) Then
                _oControlXML.Sauver_Valeur(_tab_FieldName_Select(i), _tab_txt_Select(i).BoxText)
            End If
        Next

        _oControlXML.Section = _ctSection_Selection
        ' Only the controls of the active context are written, so a context that is switched off
        ' leaves no keys in this section.
        If _Contexte_AxeTemporel Then
            _oControlXML.Sauver(cbo_AxeTemporel)
            _oControlXML.Sauver(rad_AxeTemporel_Tout)
            _oControlXML.Sauver(rad_AxeTemporel_cbo)
            _oControlXML.Sauver(rad_AxeTemporel_Plage)
            ' The period combo is stored by its index rather than through the generic Sauver.
            _oControlXML.Sauver_Combobox_Index(cbo_AxeTemporel_Periode)
            _oControlXML.Sauver(upd_AxeTemporel_NbPeriodes)
            _oControlXML.Sauver(chk_AxeTemporel_PeriodeEnCours)
            _oControlXML.Sauver(dat_AxeTemporel_du)
            _oControlXML.Sauver(dat_AxeTemporel_au)
        End If

        If _Contexte_TypeRelation Then
            _oControlXML.Sauver(chk_Suspects)
            _oControlXML.Sauver(chk_Prospects)
            _oControlXML.Sauver(chk_Clients)
            _oControlXML.Sauver(chk_Fournisseurs)
            _oControlXML.Sauver(chk_Partenaires)
            _oControlXML.Sauver(chk_Concurrents)
            _oControlXML.Sauver(chk_Sans_Societe)
        End If

        ' The cube-type blocks are separate Ifs on one value, so at most one matches. CdeVente and
        ' HistoVente share three checkboxes, and HistoVente adds two more.
        If _Contexte_TypeCube = eTypeCube.OpportSyst_Cube Then
            _oControlXML.Sauver(chk_FiltreOpport_Bas)
            _oControlXML.Sauver(chk_FiltreOpport_Normal)
            _oControlXML.Sauver(chk_FiltreOpport_Haut)
            _oControlXML.Sauver(chk_FiltreOpport_Cloture)
            _oControlXML.Sauver(dat_Opport_Creation_Du)
            _oControlXML.Sauver(dat_Opport_Creation_Au)
            _oControlXML.Sauver(dat_Opport_Signature_Du)
            _oControlXML.Sauver(dat_Opport_Signature_Au)
            _oControlXML.Sauver(cbo_Opport_Etape)
            _oControlXML.Sauver(trk_Opport_Probabilite)
        End If
        If _Contexte_TypeCube = eTypeCube.DevisSyst_Cube Then
            _oControlXML.Sauver(chk_FiltreDevis_Representatif)
            _oControlXML.Sauver(chk_FiltreDevis_Accepte)
            _oControlXML.Sauver(chk_FiltreDevis_Renouvellement)
        End If
        If _Contexte_TypeCube = eTypeCube.CdeVente_Cube Then
            _oControlXML.Sauver(chk_Cde_commerciale)
            _oControlXML.Sauver(chk_Cde_production)
            _oControlXML.Sauver(chk_Cde_Autre)
        End If
        If _Contexte_TypeCube = eTypeCube.HistoVente_Cube Then
            _oControlXML.Sauver(chk_Cde_commerciale)
            _oControlXML.Sauver(chk_Cde_production)
            _oControlXML.Sauver(chk_Cde_Autre)
            _oControlXML.Sauver(chk_Cde_dossier_histo)
            _oControlXML.Sauver(chk_Cde_dossier_clos)
        End If

        ' The choice is saved as an enum value, not as radio states. Tout is written when
        ' neither Commande nor Reception is selected.
        If _Contexte_TypeCube = eTypeCube.CdeAchat_Cube Then
            ' Commande is tested before Reception, so it takes precedence, and Tout is the
            ' fallback.
            If rad_Achat_Commande.Checked Then
                _oControlXML.Sauver_Valeur(_ctKeyGranularite, eGranulariteAchat.Commande)
            ElseIf rad_Achat_Reception.Checked Then
                _oControlXML.Sauver_Valeur(_ctKeyGranularite, eGranulariteAchat.Reception)
            Else
                _oControlXML.Sauver_Valeur(_ctKeyGranularite, eGranulariteAchat.Tout)
            End If
        End If
        If _Contexte_TypeCube = eTypeCube.FacturationVente_Cube Then
            _oControlXML.Sauver(chk_Aff_Definitif)
        End If
        ' Saved in every context, outside the cube-type blocks.
        _oControlXML.Sauver(chk_InclureAnnule)

        'Persistence des filtres textes libres
        _oControlXML.Sauver_Valeur(_ctKeyActiverComplementSQL, _Activer_ComplementSQL.ToString)
        ' Line breaks are replaced by the &crlf marker so the SQL text is stored as one value;
        ' reading it back needs the reverse replacement to restore the breaks.
        _oControlXML.Sauver_Valeur(_ctKeyFiltreComplementSQL, _Filtre_ComplementSQL.Replace(vbCrLf, "&crlf"))

        'sauvegarde de [Filtres]
        '-----------------------
        _oControlXML.Section = _ctSection_Filtres

        Dim index As Integer
        ' The loop runs to _ctMaxFiltre inclusive, so _tab_txt_Filtre needs _ctMaxFiltre+1
        ' entries. Each used filter is saved as a triplet keyed by its array index with its Tag
        ' and text; indexes are not renumbered when some are skipped.
        For index = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(CStr(_tab_txt_Filtre(index).Tag)) Then
                _oControlXML.Sauver_Triplet(index.ToString, CStr(_tab_txt_Filtre(index).Tag), _tab_txt_Filtre(index).BoxText)
            End If
        Next

        'sauvegarde de [Options] - criteres
        '----------------------------------
        _oControlXML.Section = _ctSection_Options
        ' Each sort combo is saved with its descending radio at the same index, so
        ' _tab_rad_SortDesc must be at least as long as _tab_cbo_Sort.
        For index = 0 To _tab_cbo_Sort.GetUpperBound(0)
            _oControlXML.Sauver(_tab_cbo_Sort(index))
            _oControlXML.Sauver(_tab_rad_SortDesc(index))
        Next

        'sauvegarde de [Options] - options avancees
        '------------------------------------------
        _oControlXML.Section = _ctSection_Options
        ' The advanced print options go into the same Options section as the sort criteria above.
        _oControlXML.Sauver(chk_PageBreak)
        _oControlXML.Sauver(cbo_PageBreak)
        _oControlXML.Sauver(chk_BreakSumPrinted)
        _oControlXML.Sauver(chk_ReportSumPrinted)

        'sauvegarde de [Publipostage.]
        '-----------------------------
        _oControlXML.Section = _ctSection_Publipostage
        ' Mail-merge settings are written last, under their own section.
        _oControlXML.Sauver(chk_ActiverPublipostage)
        _oControlXML.Sauver(txt_ModelePublipostage)
        _oControlXML.Sauver(chk_ActuAutoPublipostage)

    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_Initialisation()
        '----------------------------------------------------------------
        With _gri_Liste
            ' Fixed grid settings: read-only, no row headers, alternating light-yellow rows, and
            ' columns that can be moved.
            .DataMember = ""
            .RowHeaderWidth = 16
            .ReadOnly = True
            .RowHeadersVisible = False
            .UseAlternateColor = True
            .AllowColumnMoving = True
            .AllowDrop = True
            .AlternatingBackColor = Color.LightYellow
            .CaptionText = ""
            .RowSelectionEnabled = False
            .ExportAutoFitRows = 100

            ' Export texts come from _oLocal by resource id, with the French text as the fallback.
            .ExportStartStepMessage = _oLocal.GetText(Asy.IdRes, "_#1022", "Ouverture du tableur")
            .ExportLinesStepMessage = _oLocal.GetText(Asy.IdRes, "_#1023", "Transfert des lignes #1 à #2")
            .ExportBusyMessage = _oLocal.GetText(Asy.IdRes, "_#0759", "Excel est occupé. Veuillez essayer plus tard après avoir fermé l'application Excel.")

        End With
    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_RAZ()
        '----------------------------------------------------------------

        'memorisation des colonnes de la liste
        '-------------------------------------
        Grille_Memoriser_Colonnes()

        'vidage des donnees et du format de la grille
        '--------------------------------------------
        gri_Liste.DataSource = Nothing
        ' Grille_Memoriser_Colonnes runs above while the old table style still exists. The two
        ' linked controls are detached before the table styles are cleared.
        grf_Liste.DataGrid = Nothing
        grs_Liste.DataGrid = Nothing
        gri_Liste.TableStyles.Clear()
    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_Creer_TableStyle()
        '----------------------------------------------------------------
        Dim odgTableStyle_ As New DataGridTableStyle
        ' One column style is created per checked field row, numbered by its position.
        Dim ovscColonne_() As VSDataGridTextBoxColumn
        Dim index As Integer
        Dim max_index As Integer

        max_index = 0
        ' Compute counts the rows matching checked=TRUE; for example, 5 checked out of 12 rows
        ' gives 5. With 0, the ReDim below makes an empty array.
        max_index = CInt(_dt_ChampRef.Compute("count(checked)", "checked=TRUE"))

        'creation des styles de colonne
        '------------------------------
        ReDim ovscColonne_(max_index - 1)
        For index = 0 To max_index - 1
            ovscColonne_(index) = New VSDataGridTextBoxColumn(index)
            ' Handlers go on the new styles, while the ones on the old style are removed by
            ' Grille_Deconnecter_Evenements before the old style is cleared.
            AddHandler ovscColonne_(index).CellFormat, AddressOf Grille_FormatterCellules
            AddHandler ovscColonne_(index).WidthChanged, AddressOf Grille_ColumnWidthChanged
        Next

        'deconnexion des evenements pour ne pas bloquer l action de changement de TableStyle
        Grille_Deconnecter_Evenements()

        'creation du style de table
        '--------------------------
        gri_Liste.TableStyles.Clear()
        With odgTableStyle_
            ' AddRange is skipped when no field is checked, leaving a table style with no columns.
            If max_index > 0 Then .GridColumnStyles.AddRange(ovscColonne_)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            ' In a DataGrid, a table style applies only to a list whose name matches this
            ' MappingName.
            .MappingName = "dt_liste"
            .ReadOnly = True
            .RowHeadersVisible = False
            .ColumnHeadersVisible = True
            .AllowSorting = True

            ' This later assignment overrides the earlier None, so grid lines end up Solid.
            .GridLineStyle = DataGridLineStyle.Solid
        End With
        gri_Liste.TableStyles.Add(odgTableStyle_)
    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_Deconnecter_Evenements()
        '----------------------------------------------------------------

        'deconnexion des evenements pour ne pas bloquer l action de changement de TableStyle
        Try
            ' Only the first table style is handled. Any exception is swallowed so that removing
            ' handlers never stops the table from being rebuilt.
            If gri_Liste.TableStyles.Count > 0 Then
                For Each oColStyle As DataGridColumnStyle In gri_Liste.TableStyles(0).GridColumnStyles
                    If TypeOf oColStyle Is VSDataGridTextBoxColumn Then
                        RemoveHandler DirectCast(oColStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf Grille_FormatterCellules
                        RemoveHandler DirectCast(oColStyle, VSDataGridTextBoxColumn).WidthChanged, AddressOf Grille_ColumnWidthChanged

                    End If
                Next
            End If
        Catch
        End Try


    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_Generer_Colonnes()
        '----------------------------------------------------------------
        Dim col As VSDataGridTextBoxColumn
        Dim rowChamp As dsListeConfig.dtListeChampRow
        Dim dv As New DataView
        Dim pos As Integer
        Dim ind As Integer
        Dim TrouverOrder As Boolean = False

        ' Without a loaded dataset there is nothing to map the column styles to, so the method
        ' reports the problem and returns.
        If _ds_Liste Is Nothing OrElse _ds_Liste.Tables.Count = 0 Then
            MsgBox("Internal Error - the list dataset is empty", MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        'ajout explicite des colonnes
        '----------------------------
        pos = -1    'How many columns were processed
        ind = -1    'idx for the selected column

        ' Walks positions 0, 1, 2 and so on while some row has that Order. ind counts only checked
        ' rows, so it indexes the column styles. For example, Orders 0 (checked), 1 (unchecked)
        ' and 2 (checked) map to styles 0 and 1; position 3 has no row and ends the loop. With
        ' duplicate Orders, only the first row met is used.
        Do
            pos += 1
            TrouverOrder = False
            For Each rowChamp In _dt_ChampRef.Rows
                If rowChamp.Order = pos Then
                    TrouverOrder = True
                    If rowChamp.Checked = False Then Exit For
                    ind += 1
                    ' ind must stay below the number of styles made by Grille_Creer_TableStyle,
                    ' which counted the same Checked values.
                    col = DirectCast(gri_Liste.TableStyles(0).GridColumnStyles(ind), VSDataGridTextBoxColumn)
                    Grille_Formatter_Colonne(col, rowChamp)
                    Exit For
                End If
            Next
        Loop Until Not TrouverOrder

        'We still have a list of fields (in the original order) in the _dt_ChampRef
        'We Use a sorted DataView over this list to save time, as I don't trust this framework version
        dv.Table = _dt_ChampRef
        ' Checked rows still at Order -1 are added after the positioned ones, sorted by
        ' pickerposition.
        dv.RowFilter = "order=-1 AND checked=TRUE" 'Keep only the fields which still have to be processed
        dv.Sort = "pickerposition"    'In the order they are displayed in the screen

        For Each drv As DataRowView In dv
            rowChamp = DirectCast(drv.Row, dsListeConfig.dtListeChampRow)
            ind += 1
            ' The new position is written back into the row, so later saves and loads treat the
            ' field as positioned.
            rowChamp.Order = CShort(ind)
            col = DirectCast(gri_Liste.TableStyles(0).GridColumnStyles(ind), VSDataGridTextBoxColumn)
            Grille_Formatter_Colonne(col, rowChamp)
        Next

    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_Charger(Optional ByVal p_ChargerListeVide As Boolean = False)
        '----------------------------------------------------------------
        'recuperation des informations de la liste
        '-----------------------------------------
        If Formulaire_Controler_Saisie() = False Then Exit Sub
        ' Formulaire_Controler_Saisie must pass before anything is shown or loaded.
        bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0634", "Calcul en cours, merci de patienter ...")

        'remplissage des donnees
        '-----------------------
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the status text and wait cursor repaint before the long dataset fill.
        Application.DoEvents()
        ' If the fill fails, the status is cleared and the method returns before the grid is
        ' touched.
        If Liste_Remplir_Dataset(p_ChargerListeVide, eDemandeRequeteSQL.Aucune) = False Then
            bar_Status_Msg.Text = ""
            Exit Sub
        End If
        ' Columns are memorised, and the grid is unbound, before its table style is replaced.
        Grille_Memoriser_Colonnes()
        gri_Liste.DataSource = Nothing
        'creation du style de la grille
        '------------------------------
        Grille_Creer_TableStyle()

        'generation des colonnes
        '-----------------------
        Grille_Generer_Colonnes()

        'affectation des donnees a la grille
        '------------------------------------
        gri_Liste.DataSource = _dv_Liste
        ' The two linked controls are reattached only after the grid has its new data source.
        grf_Liste.DataGrid = gri_Liste
        grs_Liste.DataGrid = gri_Liste

        'Initialisation de la grille de filtres
        '-------------------------------------
        Grille_Restaurer_Filtres()
        ' Saved filters are restored and the filter is built before Grille_Filtrer_Liste applies
        ' it.
        grf_Liste.BuildFilter()

        'filtrage de la grille
        '---------------------
        Grille_Filtrer_Liste()

        'positionne le drapeau a RecalculerListe a False
        _RecalculerListe = False

        ' An empty load shows the criteria tab and clears the status. Otherwise the results tab is
        ' shown and the status text is left as it is.
        If p_ChargerListeVide Then
            ongr_Liste.SelectedTab = ong_Criteres
            bar_Status_Msg.Text = ""

        Else
            ongr_Liste.SelectedTab = ong_Resultat

        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    '----------------------------------------------------------------
    Private Sub Grille_Reorganiser()
        '----------------------------------------------------------------
        Dim sTitre As String
        sTitre = _oLocal.GetText(Asy.IdRes, "_#0693", "Construction de la liste")
        ' Unlike Grille_Charger, this skips the input check, always loads data, keeps the existing
        ' links of grf_Liste and grs_Liste and only refreshes them, and leaves _RecalculerListe
        ' unchanged.
        bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0634", "Calcul en cours, merci de patienter ...")

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        'raz du tableau
        '--------------

        'memorisation des colonnes de la liste
        '-------------------------------------
        Grille_Memoriser_Colonnes()

        ' The grid is unbound before the dataset is refilled and the table style is replaced.
        gri_Liste.DataSource = Nothing

        'remplissage des donnees
        '-----------------------
        If Liste_Remplir_Dataset(False, eDemandeRequeteSQL.Aucune) = False Then
            bar_Status_Msg.Text = ""
            Exit Sub
        End If

        'creation du style de la grille
        '------------------------------
        Grille_Creer_TableStyle()

        'generation des colonnes
        '-----------------------
        Grille_Generer_Colonnes()

        'affectation des donnees a la grille
        '------------------------------------
        gri_Liste.DataSource = _dv_Liste
        ' The controls keep the grid link they already have and are only redrawn.
        grf_Liste.Refresh()
        grs_Liste.Refresh()

        'Initialisation de la grille de filtres
        Grille_Restaurer_Filtres()
        grf_Liste.BuildFilter()

        'filtrage de la grille
        Grille_Filtrer_Liste()

        'affichage de la grille
        ongr_Liste.SelectedTab = ong_Resultat
        System.Windows.Forms.Cursor.Current = Cursors.Default
        bar_Status_Msg.Text = ""

    End Sub

    ' ----------------------------------------------------------------
    Private Sub Grille_Formatter_Colonne(ByVal p_Col As VSDataGridTextBoxColumn, ByVal p_Row As dsListeConfig.dtListeChampRow)
        ' ----------------------------------------------------------------

        If Not (_ds_Liste.Tables(0).Columns.Contains(p_Row.FieldName)) Then
            ' On a missing column, the style is left unformatted and the caller continues with the
            ' next field.
            MsgBox("Internal Error - Column " & p_Row.FieldName & " not found in the list dataset", MsgBoxStyle.Critical, "")
            Exit Sub
        End If
        With p_Col
            ' The common settings are copied from the field row; the Select below adds per-style
            ' formatting.
            .HeaderText = p_Row.HeaderText
            .MappingName = p_Row.FieldName
            .Width = p_Row.Width
            .SumVisible = p_Row.SumVisible
            .ColumnType = Convert_IdStyle_to_ColumnType(CType(p_Row.id_Style, eSchemaStyleChampListe))

            Select Case p_Row.id_Style
                Case eSchemaStyleChampListe.Date
                    ' Screen dates use the current culture's short date pattern, while export uses
                    ' the user's spreadsheet date format.
                    .Format = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                    .ExportFormat = _oBag.UserGlobalSettings.Tableur.Format_DateDefaut

                Case eSchemaStyleChampListe.DateEtHeure
                    .Format = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                    ' Export appends a 24-hour time pattern to the user's date format.
                    .ExportFormat = _oBag.UserGlobalSettings.Tableur.Format_DateDefaut & " HH:mm"

                Case eSchemaStyleChampListe.Jour
                    ' Shows the abbreviated day name. The export format repeats Format_Jour three
                    ' times; for example, d becomes ddd.
                    .Format = "ddd"
                    .ExportFormat = _oBag.UserGlobalSettings.Tableur.Format_Jour & _oBag.UserGlobalSettings.Tableur.Format_Jour & _oBag.UserGlobalSettings.Tableur.Format_Jour

                Case eSchemaStyleChampListe.Numeric
                    .TextAlignment = StringAlignment.Far
                    .ThousandsVisible = True
                    ' Fields whose name starts with id_ (compared in lower case) get ZeroYesHide;
                    ' all other numeric fields get ZeroYes.
                    If p_Row.FieldName.ToLower.StartsWith("id_") Then
                        .ZeroValue = eTextBoxZero.ZeroYesHide
                    Else
                        .ZeroValue = eTextBoxZero.ZeroYes
                    End If

                Case eSchemaStyleChampListe.Pourcentage
                    .TextAlignment = StringAlignment.Far
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.Amount
                    .TextAlignment = StringAlignment.Far
                    ' The currency unit comes from Switch_Get_Devise at formatting time.
                    .RightUnit = Switch_Get_Devise()
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.Money
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = Switch_Get_Devise()
                    ' Money always uses 2 decimals, whatever DecimalDigits the row holds.
                    .DecimalDigits = 2
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.weight_t
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "T"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.weight_kg
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "kg"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.surface_m2
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "m²"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes


                ' Percent shows a % unit and no thousands separator, while Pourcentage has
                ' separators and no unit.
                Case eSchemaStyleChampListe.Percent
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "%"
                    .DecimalDigits = p_Row.DecimalDigits
                    .ZeroValue = eTextBoxZero.ZeroYes

                ' Texte has an empty case and gets only the common settings; Logical is
                ' right-aligned.
                Case eSchemaStyleChampListe.Texte
                Case eSchemaStyleChampListe.Logical
                    .TextAlignment = StringAlignment.Far
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.Time
                    .TextAlignment = StringAlignment.Far
                    .RightUnit = "H"
                    ' Only Time and Duration copy the display unit into ExportRightUnit; the other
                    ' units are set for display only.
                    .ExportRightUnit = .RightUnit
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                Case eSchemaStyleChampListe.Duration
                    .TextAlignment = StringAlignment.Far
                    ' The duration unit is localised, with J as the fallback.
                    .RightUnit = _oLocal.GetText(Asy.IdRes, "_#1206", "J")
                    .ExportRightUnit = .RightUnit
                    .DecimalDigits = p_Row.DecimalDigits
                    .ThousandsVisible = True
                    .ZeroValue = eTextBoxZero.ZeroYes

                ' Any other style keeps only the common settings set above the Select.
                Case Else

            End Select
        End With
    End Sub


End Class
