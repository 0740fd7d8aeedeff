' Copies the settings of a saved cube document (_oDoc) to and from the cube form (_frmCube). The
' Lire methods push stored axes, time filters, selection flags, filters, measures, categories and
' chart options onto the form's controls, and the Sauver methods copy control states back into
' _oDoc. Stored names are checked against the form's reference tables (_dt_CatRef, _dt_MesureRef,
' _dt_MesureSelect, _dt_AxeTemporel), and entries that are no longer available are dropped or
' replaced, sometimes with a message box. Controles_Restaurer_Agencement then rebuilds the
' construction panels in a fixed order. The rest builds fiscal-month and sort labels, picks the
' spreadsheet export route, reports export errors and lays out the sheet geometry of an export
' controller.
Imports ReflexCube

Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ClosedXML.Excel
Imports ClosedXML
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel.Asy
Imports ReflexClient.Common
Imports ReflexClient.AppLayer.ClaAppLayer
Imports ResDef = ReflexClient.Common.claRes

Partial Public Class claWinCube

#Region " Membres "
    ' Référence à la fiche graphique

    ' Référence au Cube

    ' Description du format des dates


    ' Instance du bag
    ' Instance de localisation

#End Region

#Region "Configuration de l'export fichier"
#End Region
#Region " Document "

#Region " Lire Tableau "
    ''' <summary>
    ''' Restores three levels (indexes 0 to 2) on each axis, then the report options, the time
    ''' filters, the period count and the year-to-date settings. A level whose stored FieldName is
    ''' empty keeps its panel as it is, but its check boxes are still set from the document.
    ''' </summary>
    Private Sub Document_Lire_Tableau()
        With _frmCube
            'Restauration des axes
            For i As Integer = 0 To 2
                ' Non-empty names go through Controles_Restaurer_Axe, which places the category
                ' only if it still exists in _dt_CatRef and otherwise shows a message and skips
                ' it.
                If _oDoc.AxeCol(i).FieldName.Length > 0 Then
                    Controles_Restaurer_Axe(_oDoc.AxeCol(i).FieldName, .AxeCol.Cat(i))
                End If
                If _oDoc.AxeRow(i).FieldName.Length > 0 Then
                    Controles_Restaurer_Axe(_oDoc.AxeRow(i).FieldName, .AxeRow.Cat(i))
                End If
                .AxeCol.Cat(i).chk_Sum.Checked = _oDoc.AxeCol(i).chk_Sum
                .AxeRow.Cat(i).chk_Sum.Checked = _oDoc.AxeRow(i).chk_Sum
                ' Score and Highlight are only stored for row levels; column levels carry only the
                ' Sum flag.
                .AxeRow.Cat(i).chk_Score.Checked = _oDoc.AxeRow(i).chk_Score
                .AxeRow.Cat(i).chk_Highlight.Checked = _oDoc.AxeRow(i).chk_Highlight
            Next

            .AxeCol.Chk_Sum_Report.Checked = _oDoc.Tableau.chk_Sum_C_Report
            .AxeCol.chk_Repartition_Report.Checked = _oDoc.Tableau.chk_Repartition_C_Report
            .AxeCol.Chk_Cum_Report.Checked = _oDoc.Tableau.chk_Cum_C_Report
            .AxeCol.chk_RepartitionCum_Report.Checked = _oDoc.Tableau.chk_RepartitionCum_C_Report
            .AxeRow.Chk_Sum_Report.Checked = _oDoc.Tableau.chk_Sum_R_Report
            .AxeRow.chk_Score_Report.Checked = _oDoc.Tableau.chk_Score_R_Report

            'Filtres temporel
            .txt_FiltreAnneeDeb.BoxText = _oDoc.Tableau.txt_FiltreAnneeDeb
            .txt_FiltreAnneeFin.BoxText = _oDoc.Tableau.txt_FiltreAnneeFin
            .txt_FiltreTrimestreDeb.BoxText = _oDoc.Tableau.txt_FiltreTrimestreDeb
            .txt_FiltreTrimestreFin.BoxText = _oDoc.Tableau.txt_FiltreTrimestreFin
            .txt_FiltreMoisDeb.BoxText = _oDoc.Tableau.txt_FiltreMoisDeb
            .txt_FiltreMoisFin.BoxText = _oDoc.Tableau.txt_FiltreMoisFin
            .txt_FiltreSemDeb.BoxText = _oDoc.Tableau.txt_FiltreSemDeb
            .txt_FiltreSemFin.BoxText = _oDoc.Tableau.txt_FiltreSemFin
            .txt_FiltreJourDeb.BoxText = _oDoc.Tableau.txt_FiltreJourDeb
            .txt_FiltreJourFin.BoxText = _oDoc.Tableau.txt_FiltreJourFin
            .dat_FiltreDateDu.BoxDate = _oDoc.Tableau.dat_FiltreDateDu
            .dat_FiltreDateAu.BoxDate = _oDoc.Tableau.dat_FiltreDateAu

            .chk_FiltreNbPeriodes.Checked = _oDoc.Tableau.chk_FiltreNbPeriodes
            .upd_FiltreNbPeriodes.Value = _oDoc.Tableau.upd_FiltreNbPeriodes
            .cbo_FiltreNbPeriodes.SelectIndex(_oDoc.Tableau.cbo_FiltreNbPeriodes)
            .chk_FiltrePeriodeEnCours.Checked = _oDoc.Tableau.chk_FiltrePeriodeEnCours

            .chk_AnneeACeJour.Checked = _oDoc.Tableau.chk_AnneeACeJour
            .chk_AnneeACeJourAuto.Checked = _oDoc.Tableau.chk_AnneeACeJourAuto
            .dat_AnneeACeJour.BoxDate = _oDoc.Tableau.dat_AnneeACeJour
            ' When both the year-to-date box and its automatic box are checked, the stored date is
            ' discarded and replaced by the day before the base's current date. The value read at
            ' the previous line is kept only when automatic mode is off.
            If .chk_AnneeACeJour.Checked AndAlso .chk_AnneeACeJourAuto.Checked Then
                .dat_AnneeACeJour.BoxDate = _oBaseCliente.UserBaseSettings.Date_jour_base.AddDays(-1)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Validates the stored table configuration against what the form currently offers. The score
    ''' measure is checked against the _dt_MesureSelect table as it is at the time of the call, so
    ''' the result depends on which measures have already been loaded into it.
    ''' </summary>
    Private Sub Document_Lire_Config_Tableau()


        With _frmCube

            'Vérifier si mesure de score toujours disponible
            If Not ._dt_MesureSelect.Exists_CubeName(_oDoc.ConfigTableau.ScoreMeasure) Then
                _oDoc.ConfigTableau.ScoreMeasure = ""
            End If

            'Vérifier si mesure par défaut
            If Not ._dt_MesureRef.Rows.Contains(_oDoc.ConfigTableau.DefaultMeasure) Then
                Dim libTitre As String = _oLocal.GetText(IdRes, "_#0143", "Ouverture d'un cube")
                MsgBox(_oLocal.GetText(IdRes, "_#0471", "La mesure par défaut '%1'%/n'est pas définie sur votre poste.%/Elle a été remplacée par '%2'.", _oDoc.ConfigTableau.DefaultMeasure, _App_Cube.Get_Libelle_Mesure(_App_Cube.Info.Def_Measure_FieldName)), MsgBoxStyle.Exclamation, libTitre)
                _oDoc.ConfigTableau.DefaultMeasure = _App_Cube.Info.Def_Measure_FieldName
            End If

            ' An unknown time axis is replaced by the cube's default time field without any
            ' message.
            If Not ._dt_AxeTemporel.Rows.Contains(_oDoc.ConfigTableau.AxeTemporelName) Then
                _oDoc.ConfigTableau.AxeTemporelName = _App_Cube.Info.Def_Time_FieldName
            End If

            ' The two radio buttons always receive opposite states from the single AnneeRef_Forcee
            ' flag.
            .rad_AnneeRef_Encours.Checked = Not _oDoc.ConfigTableau.AnneeRef_Forcee
            _frmCube.rad_AnneeRef_Forcee.Checked = _oDoc.ConfigTableau.AnneeRef_Forcee
            _frmCube.txt_AnneeRef.BoxText = CStr(_oDoc.ConfigTableau.AnneeRef)


        End With


    End Sub
#End Region 'Terminé

    Private Sub Document_Lire_Sources()

    End Sub
#Region " Lire Graphique "
    ''' <summary>
    ''' Copies six chart check boxes into ConfigGraphique. IgnorerAutres is read back in
    ''' Document_Lire_Graphique but is not written here.
    ''' </summary>
    Private Sub Document_Sauver_Graphique()

        With _frmCube
            _oDoc.ConfigGraphique.chk_Graph_Interpol = .chk_Graph_Interpol.Checked
            _oDoc.ConfigGraphique.chk_Graph_Etiquettes = .chk_Graph_Etiquettes.Checked
            _oDoc.ConfigGraphique.chk_Graph_EtiquettesDetail = .chk_Graph_EtiquettesDetail.Checked
            _oDoc.ConfigGraphique.chk_Graph_Total = .chk_Graph_Total.Checked
            _oDoc.ConfigGraphique.chk_Graph_Groupement = .chk_Graph_Groupement.Checked
            _oDoc.ConfigGraphique.chk_Graph_Pourcentages = .chk_Graph_Pourcentages.Checked
        End With
    End Sub
    Private Sub Document_Lire_Graphique()

        ' Mesure1 is cleared when it is not in the current selected-measure table, so the chart
        ' does not point at a measure that was removed.
        If Not _frmCube._dt_MesureSelect.Exists_CubeName(_oDoc.ConfigGraphique.Mesure1) Then
            _oDoc.ConfigGraphique.Mesure1 = ""
        End If

        With _frmCube
            .chk_Graph_Interpol.Checked = _oDoc.ConfigGraphique.chk_Graph_Interpol
            .chk_Graph_Etiquettes.Checked = _oDoc.ConfigGraphique.chk_Graph_Etiquettes
            .chk_Graph_EtiquettesDetail.Checked = _oDoc.ConfigGraphique.chk_Graph_EtiquettesDetail
            .chk_Graph_Total.Checked = _oDoc.ConfigGraphique.chk_Graph_Total
            .chk_Graph_Groupement.Checked = _oDoc.ConfigGraphique.chk_Graph_Groupement
            .chk_Graph_Pourcentages.Checked = _oDoc.ConfigGraphique.chk_Graph_Pourcentages
        End With
        _frmCube.chk_Graph_IgnorerAutres.Checked = _oDoc.ConfigGraphique.IgnorerAutres
    End Sub
#End Region 'Terminé

#Region " Lire/Sauver Categories"
    ''' <summary>
    ''' tab_cat maps a category FieldName to its TitleDisplay value, stored as text. Keys no longer
    ''' found in _dt_CatRef are ignored, and the value is converted back with CByte.
    ''' </summary>
    Private Sub Document_Lire_Categories()
        Dim dtCatRow As dsCubeConfig.dtCubeCategorieRow
        For Each catSaved As KeyValuePair(Of String, String) In _oDoc.tab_cat
            dtCatRow = CType(_frmCube._dt_CatRef.Rows.Find(catSaved.Key), dsCubeConfig.dtCubeCategorieRow)
            If dtCatRow IsNot Nothing Then dtCatRow.TitleDisplay = CByte(catSaved.Value)
        Next
    End Sub

    Private Sub Document_Sauver_Categories()
        ' Clearing first means categories reset to 0 disappear from the document. Only non-zero
        ' TitleDisplay values are stored, so on reading, a category absent from tab_cat keeps
        ' whatever value it currently has.
        _oDoc.tab_cat.Clear()
        Dim display As String = ""
        Dim dtCatRow As dsCubeConfig.dtCubeCategorieRow
        For Each dtCatRow In _frmCube._dt_CatRef.Rows
            If dtCatRow.TitleDisplay <> 0 Then
                display = CStr(dtCatRow.TitleDisplay)
                _oDoc.tab_cat.Add(dtCatRow.FieldName, display)
            End If
        Next
    End Sub

#End Region


#Region " Lire Selection "
    ''' <summary>
    ''' Each filter group is saved only when the cube enables that module. For a disabled module,
    ''' _oDoc.Tableau keeps the values it already had.
    ''' </summary>
    Private Sub Document_Sauver_Selection()

        'MODULE COMMERCIAL
        With _frmCube
            If _App_Cube.Config_FiltreCommandes Then
                _oDoc.Tableau.chk_Cde_commerciale = .chk_Cde_commerciale.Checked
                _oDoc.Tableau.chk_Cde_production = .chk_Cde_production.Checked
                _oDoc.Tableau.chk_Cde_Autre = .chk_Cde_Autre.Checked
            End If
            If _App_Cube.Config_FiltreDevis Then
                _oDoc.Tableau.chk_Devis_accepte = .chk_Devis_accepte.Checked
                _oDoc.Tableau.chk_Devis_renouvellement = .chk_Devis_renouvellement.Checked
            End If
            If _App_Cube.Config_FiltrePrixRevient Then
                _oDoc.Tableau.chk_Cde_dossier_histo = .chk_Cde_dossier_histo.Checked
                _oDoc.Tableau.chk_Cde_dossier_clos = .chk_Cde_dossier_clos.Checked
            End If

            If _App_Cube.Config_FiltreAffretement Then
                _oDoc.Tableau.chk_Aff_Definitif = .chk_Aff_Definitif.Checked
            End If
            If Me._App_Cube.Config_FiltreOpport Then
                _oDoc.Tableau.chk_Opport_Ouvert = .chk_Opport_Ouvert.Checked
                _oDoc.Tableau.chk_Opport_Gagne = .chk_Opport_Gagne.Checked
                _oDoc.Tableau.chk_Opport_Perdu = .chk_Opport_Perdu.Checked
                _oDoc.Tableau.chk_Opport_Abandon = .chk_Opport_Abandon.Checked
                ' The stage combo is stored as the string form of its selected value.
                ' Document_Lire_Selection restores it by value with SelectValue, not by index.
                _oDoc.Tableau.cbo_Opport_Etape = CStr(.cbo_Opport_Etape.SelectedValueMember)
                _oDoc.Tableau.trk_Opport_Probabilite = .trk_Opport_Probabilite.Value
            End If
        End With

    End Sub

    ''' <summary>
    ''' Mirror of Document_Sauver_Selection, guarded by the same module flags, so a group is
    ''' restored only when its controls are in use.
    ''' </summary>
    Private Sub Document_Lire_Selection()

        'MODULE COMMERCIAL
        With _frmCube
            If _App_Cube.Config_FiltreCommandes Then
                .chk_Cde_commerciale.Checked = _oDoc.Tableau.chk_Cde_commerciale
                .chk_Cde_production.Checked = _oDoc.Tableau.chk_Cde_production
                .chk_Cde_Autre.Checked = _oDoc.Tableau.chk_Cde_Autre
            End If
            If _App_Cube.Config_FiltreDevis Then
                .chk_Devis_accepte.Checked = _oDoc.Tableau.chk_Devis_accepte
                .chk_Devis_renouvellement.Checked = _oDoc.Tableau.chk_Devis_renouvellement
            End If
            If _App_Cube.Config_FiltrePrixRevient Then
                .chk_Cde_dossier_histo.Checked = _oDoc.Tableau.chk_Cde_dossier_histo
                .chk_Cde_dossier_clos.Checked = _oDoc.Tableau.chk_Cde_dossier_clos
            End If
            If _App_Cube.Config_FiltreAffretement Then
                .chk_Aff_Definitif.Checked = _oDoc.Tableau.chk_Aff_Definitif
            End If
            If Me._App_Cube.Config_FiltreOpport Then
                .chk_Opport_Ouvert.Checked = _oDoc.Tableau.chk_Opport_Ouvert
                .chk_Opport_Gagne.Checked = _oDoc.Tableau.chk_Opport_Gagne
                .chk_Opport_Perdu.Checked = _oDoc.Tableau.chk_Opport_Perdu
                .chk_Opport_Abandon.Checked = _oDoc.Tableau.chk_Opport_Abandon
                .cbo_Opport_Etape.SelectValue(_oDoc.Tableau.cbo_Opport_Etape)
                .trk_Opport_Probabilite.Value = _oDoc.Tableau.trk_Opport_Probabilite
                ' Called after the track bar value is restored so that the probability label
                ' matches the restored value.
                .Selection_Set_Libelle_Probabilite()
            End If

        End With

    End Sub
#End Region

#Region " Lire Filtres "

    ''' <summary>
    ''' In the company-card context, form slot 0 holds the company filter injected by
    ''' Document_Lire_Filtres, so it is not saved. Form slots 1 to N are shifted down into document
    ''' entries 0 to N-1, and the last entry is emptied. For example, with an upper bound of 3, form
    ''' slots 1, 2 and 3 go to entries 0, 1 and 2, and entry 3 is cleared.
    ''' </summary>
    Private Sub Document_Sauver_Filtres()

        'Spécificité fiche société
        If _frmCube._Contexte_AppelDepuisFicheSociete Then
            For i As Integer = 1 To _oDoc.tab_txt_filtre.GetUpperBound(0)
                If Not String.IsNullOrEmpty(CStr(_frmCube._tab_txt_Filtre(i).Tag)) Then
                    _oDoc.tab_txt_filtre(i - 1) = New KeyValuePair(Of String, String)(CStr(_frmCube._tab_txt_Filtre(i).Tag), _frmCube._tab_txt_Filtre(i).BoxText)
                Else
                    _oDoc.tab_txt_filtre(i - 1) = New KeyValuePair(Of String, String)(String.Empty, String.Empty)
                End If
            Next
            _oDoc.tab_txt_filtre(_oDoc.tab_txt_filtre.GetUpperBound(0)) = New KeyValuePair(Of String, String)(String.Empty, String.Empty)
            Exit Sub
        End If

        ' Outside that context, slot i maps one-to-one to entry i. A slot with an empty Tag is
        ' stored as an empty pair, which Document_Lire_Filtres skips.
        For i As Integer = 0 To _oDoc.tab_txt_filtre.GetUpperBound(0)
            If Not String.IsNullOrEmpty(CStr(_frmCube._tab_txt_Filtre(i).Tag)) Then
                _oDoc.tab_txt_filtre(i) = New KeyValuePair(Of String, String)(CStr(_frmCube._tab_txt_Filtre(i).Tag), _frmCube._tab_txt_Filtre(i).BoxText)
            Else
                _oDoc.tab_txt_filtre(i) = New KeyValuePair(Of String, String)(String.Empty, String.Empty)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Starts by clearing the Tag, label and text of every form slot from 0 to _ctMaxFiltre. In the
    ''' company-card context, slot 0 is then filled with the company filter: id_societe when
    ''' _Contexte_IdSociete is above -1, otherwise cod_societe.
    ''' </summary>
    Private Sub Document_Lire_Filtres()
        Dim capture As Boolean = True
        With _frmCube
            For i As Integer = 0 To frmCube._ctMaxFiltre
                ._tab_txt_Filtre(i).Tag = ""
                ._tab_txt_Filtre(i).LabelText = ""
                ._tab_txt_Filtre(i).BoxText = ""
            Next
            If ._Contexte_AppelDepuisFicheSociete Then
                If ._Contexte_IdSociete > -1 Then
                    .Selection_Remplir_FilterTextBox(0, "id_societe", ._Contexte_IdSociete.ToString)
                Else
                    .Selection_Remplir_FilterTextBox(0, "cod_societe", ._Contexte_CodeSociete)
                End If
            End If
        End With

        ' Entries with an empty key are skipped, but the index i is kept, so every other entry
        ' returns to the same slot number it was saved from.
        For i As Integer = 0 To _oDoc.tab_txt_filtre.GetUpperBound(0)
            If Not String.IsNullOrEmpty(_oDoc.tab_txt_filtre(i).Key) Then

                ' In the company-card context, a non-empty entry 0 sets capture to False. It stays
                ' False for the rest of the loop, so that entry and every later one go to
                ' Selection_Remplir_Slot_Filtre instead of a text box slot.
                If _frmCube._Contexte_AppelDepuisFicheSociete AndAlso i = 0 Then capture = False
                If capture Then
                    'Filtre dynamique
                    _frmCube.Selection_Remplir_FilterTextBox(i, _oDoc.tab_txt_filtre(i).Key, _oDoc.tab_txt_filtre(i).Value)
                Else
                    'Filtre Table
                    _frmCube.Selection_Remplir_Slot_Filtre(_oDoc.tab_txt_filtre(i).Key, _oDoc.tab_txt_filtre(i).Value, False)
                End If

            End If
        Next
    End Sub
#End Region

#Region " Lire Mesures Selectionnees "

    ''' <summary>
    ''' Rebuilds _dt_MesureSelect from the serialized tab_Mesures and then validates each row. The
    ''' loop enumerates a copy because Mesure_Controler_Validite removes rows from _dt_MesureSelect,
    ''' and changing a DataRowCollection while enumerating it raises an exception.
    ''' </summary>
    Private Sub Document_Lire_Mesure_Selectionnees()


        With _frmCube
            ._dt_MesureSelect = New dsCubeConfig.dtCubeMesureSelectDataTable
            ._dt_MesureSelect.TableName = "_dt_MesureSelect"
            ._dt_MesureSelect.Deserialiser(_oDoc.tab_Mesures)
            Dim copie As dsCubeConfig.dtCubeMesureSelectDataTable
            copie = DirectCast(._dt_MesureSelect.Copy, dsCubeConfig.dtCubeMesureSelectDataTable)
            For Each scanRow As dsCubeConfig.dtCubeMesureSelectRow In copie.Rows
                ' The Gen field is checked only when the Typ field passed. This way an invalid row
                ' produces one message and one removal, never two.
                If Mesure_Controler_Validite(copie, scanRow.CubeName, scanRow.FieldName_Typ) Then
                    Mesure_Controler_Validite(copie, scanRow.CubeName, scanRow.FieldName_Gen)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' An empty field name counts as valid. A name missing from _dt_MesureRef gets a specific
    ''' message when it is listed as confidential and a generic one otherwise. The row with
    ''' p_CubeName is then removed from the form's _dt_MesureSelect, and the function returns False.
    ''' </summary>
    Private Function Mesure_Controler_Validite(ByVal p_dt As dsCubeConfig.dtCubeMesureSelectDataTable, ByVal p_CubeName As String, ByVal p_FieldName As String) As Boolean

        Dim libTitre As String = ""
        Dim libMessage As String = ""
        Dim valide As Boolean = True
        If p_FieldName.Length > 0 AndAlso Not _frmCube._dt_MesureRef.ExistsFieldName(p_FieldName) Then
            libTitre = _oLocal.GetText(IdRes, "_#0143", "Ouverture d'un cube")
            If _App_Cube.ListeMesuresConfidentielles.Contains(p_FieldName) Then
                libMessage = _oLocal.GetText(IdRes, "_#1612", "Ce modèle contient la mesure confidentielle '%1'%/que vous n'êtes pas habilité à consulter.", _App_Cube.Get_Libelle_Mesure(p_FieldName))
                libMessage &= ControlChars.CrLf & _oLocal.GetText(IdRes, "_#1613", "Merci de contacter votre administrateur.")
            Else
                libMessage = _oLocal.GetText(IdRes, "_#0566", "La mesure '%1'%/n'est pas définie sur votre poste et a été ignorée.", _App_Cube.Get_Libelle_Mesure(p_FieldName))
            End If
            valide = False
        End If

        If Not valide Then
            _frmCube._dt_MesureSelect.Rows.Remove(_frmCube._dt_MesureSelect.FindByCubeName(p_CubeName))
            MsgBox(libMessage, MsgBoxStyle.Information, libTitre)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Serialiser is the counterpart of the Deserialiser call in
    ''' Document_Lire_Mesure_Selectionnees, so tab_Mesures makes the round trip unchanged.
    ''' </summary>
    Private Sub Document_Sauver_Mesure_Selectionnees()
        _oDoc.tab_Mesures = _frmCube._dt_MesureSelect.Serialiser
    End Sub
#End Region

#Region " Appliquer agencement "
    ''' <summary>
    ''' Rebuilds the panels in a fixed order: date groups and year/fiscal names first, then the
    ''' default measure and keyword replacement, then the column panel, the row panel, the selection
    ''' panel and the time panel, and finally the sort orders. Later steps read the state left by
    ''' earlier ones.
    ''' </summary>
    Private Sub Controles_Restaurer_Agencement()

        ' eEcart starts at the zero value of the enum and serves as the output variable for
        ' Enum.TryParse.
        Dim eEcart As ReflexClient.Common.eCubeEcart = CType(0, Common.eCubeEcart)
        With _frmCube

            _frmCube.Construction_MAJ_Groupe_Dates_tvw_Categories()
            .Cube_Basculer_Noms_Annee_Exercice()

            'la mesure par défaut doit être attribuée avant les MdC et donc avant la mise à jour de l'agencement
            _App_Cube.NomMesureDefaut = _oDoc.ConfigTableau.DefaultMeasure
            .Mesure_Remplacer_MotsCles_Tables()

            'étape 1 : on agence la zone de construction des colonnes
            .Construction_Agencer_Pan_Construction_Colonnes()
            'on sélectionne les derniers tris
            For i As Integer = 0 To 2
                ' Only gap levels restore their sort name here. The stored Gap is turned into a
                ' string and parsed as eCubeEcart, which accepts either a member name or a numeric
                ' string. If parsing fails, the first item is selected.
                If .AxeCol.Cat(i).IsGapField Then
                    If [Enum].TryParse(CStr(_oDoc.AxeCol(i).Gap), eEcart) Then
                        .AxeCol.Cat(i).cbo_SortName.SelectValue(eEcart)
                    Else
                        .AxeCol.Cat(i).cbo_SortName.SelectFirstItem()
                    End If
                End If
            Next

            'étape 2 : on agence la zone de construction des lignes
            '  attention, il se peut que l'étape 1 déplace des éléments de la zone de construction des lignes, sur la zone de construction des colonnes
            .Construction_Agencer_Pan_Construction_Lignes()

            'étape 3 : on agence le panneau de sélection (en désactivant les groupes de dates qui sont déjà présents sur les lignes/colonnes)
            .Construction_Agencer_Pan_Selection()

            ' Placed after the selection panel, which is the step that disables date groups
            ' already used on the axes.
            .Construction_Agencer_Pan_Temporel()

            'étape 4 : on met à jour les ordres de tri
            For i = 0 To 2
                ' Row sort names are restored through Select_Combo_Tri from the stored value,
                ' while the sort directions on both axes are restored by stored index.
                .AxeRow.Cat(i).Select_Combo_Tri(_oDoc.AxeRow(i).cbo_SortName)
                .AxeCol.Cat(i).cbo_SortOrder.SelectIndex(_oDoc.AxeCol(i).cbo_SortOrder)
                .AxeRow.Cat(i).cbo_SortOrder.SelectIndex(_oDoc.AxeRow(i).cbo_SortOrder)
            Next
        End With

    End Sub
    ''' <summary>
    ''' Only categories still present in _dt_CatRef are moved onto the axis panel. Otherwise a
    ''' message shows the condensed category label, and the level stays empty.
    ''' </summary>
    Private Sub Controles_Restaurer_Axe(ByVal p_Element As String, ByVal p_panel As CtlPanelCategorieCube)
        If _frmCube._dt_CatRef.Rows.Contains(p_Element) Then
            _frmCube.Construction_Restaurer_DispoVersAxe(p_Element, p_panel)
        Else
            Dim libTitre As String = _oLocal.GetText(IdRes, "_#0143", "Ouverture d'un cube")
            MsgBox(_oLocal.GetText(IdRes, "_#0317", "L'axe '%1'%/n'est pas défini sur votre poste et a été ignoré.", _App_Cube.Get_Libelle_Categorie_Condense(p_Element)), MsgBoxStyle.Information, libTitre)
        End If
    End Sub

    ''' <summary>
    ''' With no selection, returns ";;", which is three empty parts. Otherwise it joins the string
    ''' array stored in _RowSortValue at the selected index; for example, {"A","LEVEL-SUM",""}
    ''' becomes "A;LEVEL-SUM;".
    ''' </summary>
    Private Function Controles_Serialiser_Combo_Sort(ByVal p_Cbo As VSComboBox) As String
        If p_Cbo.SelectedItem Is Nothing Then
            Return ";;"
        Else
            Dim o() As String = CType(_frmCube._RowSortValue(p_Cbo.SelectedIndex), String())
            Return String.Join(";", o)
        End If
    End Function

#End Region
    ''' <summary>
    ''' Returns an empty string as soon as any year, quarter or month filter box holds text.
    ''' Otherwise it returns a line break followed by the fiscal-year range. A negative
    ''' Exercice_Mois counts back from December: -3 gives a start month of 10. A non-negative value
    ''' counts forward from January: 3 gives 4.
    ''' </summary>
    Public Function Get_Libelle_Exercice_Comptable() As String

        With _frmCube
            If Not String.IsNullOrEmpty(.txt_FiltreAnneeDeb.Text) OrElse Not String.IsNullOrEmpty(.txt_FiltreAnneeFin.Text) _
                OrElse Not String.IsNullOrEmpty(.txt_FiltreTrimestreDeb.Text) OrElse Not String.IsNullOrEmpty(.txt_FiltreTrimestreFin.Text) _
                OrElse Not String.IsNullOrEmpty(.txt_FiltreMoisDeb.Text) OrElse Not String.IsNullOrEmpty(.txt_FiltreMoisFin.Text) Then
                Return ""
            End If

        End With

        Dim Num_Mois_Debut As Integer
        If _oDoc.ConfigTableau.Exercice_Mois < 0 Then
            Num_Mois_Debut = 13 + _oDoc.ConfigTableau.Exercice_Mois
        Else
            Num_Mois_Debut = 1 + _oDoc.ConfigTableau.Exercice_Mois
        End If
        ' The end month is eleven months after the start, wrapped once. A start of 4 gives 15,
        ' which becomes 3; a start of 1 gives 12, which is kept.
        Dim Num_Mois_Fin As Integer = Num_Mois_Debut + 11
        If Num_Mois_Fin > 12 Then Num_Mois_Fin = Num_Mois_Fin - 12
        Return vbCrLf & _oLocal.GetText(IdRes, "_#0951", "Exercice comptable de %1 à %2", _DateTimeInfo.GetMonthName(Num_Mois_Debut), _DateTimeInfo.GetMonthName(Num_Mois_Fin))

    End Function

    ''' <summary>
    ''' Converts a fiscal month number into a calendar month name, and returns "" outside 1 to 12.
    ''' With an offset of 3, month 11 gives 14, which becomes 2; with -3, month 1 gives -2, which
    ''' becomes 10. These match the start months of Get_Libelle_Exercice_Comptable. The single wrap
    ''' keeps x within 1 to 12 for any Exercice_Mois from -12 to 12.
    ''' </summary>
    Public Function Get_Libelle_Mois_Comptable(ByVal p_Mois As Integer) As String
        If p_Mois < 1 OrElse p_Mois > 12 Then Return ""
        Dim x As Integer = p_Mois + _oDoc.ConfigTableau.Exercice_Mois
        If x < 1 Then
            x = x + 12
        ElseIf x > 12 Then
            x = x - 12
        End If
        Return _DateTimeInfo.GetMonthName(x)
    End Function

    ''' <summary>
    ''' Joins the labels of up to three sort values with "/". The second and third are skipped when
    ''' empty, and the first is always looked up. A third label beginning with the localized "Total"
    ''' is cut down to just "Total". The result goes through VSCube.CondenseText.
    ''' </summary>
    Public Function Get_libelle_Combo_Tri(ByVal p_Value0 As String, _
                                ByVal p_Value1 As String, _
                                ByVal p_Value2 As String) As String

        Dim libSortName As String = ""
        libSortName = Get_Libelle_Item_Tri(p_Value0)
        If p_Value1.Length > 0 Then
            If libSortName.Length > 0 Then libSortName &= "/"
            libSortName &= Get_Libelle_Item_Tri(p_Value1)
        End If
        If p_Value2.Length > 0 Then
            If libSortName.Length > 0 Then libSortName &= "/"
            Dim libSort2 = Get_Libelle_Item_Tri(p_Value2)
            If libSort2.StartsWith(_oLocal.GetText(IdRes, "_#0472", "Total")) Then
                libSort2 = _oLocal.GetText(IdRes, "_#0472", "Total")
            End If
            libSortName &= libSort2
        End If
        Return VSCube.CondenseText(libSortName)
    End Function


    ''' <summary>
    ''' "LEVEL-SUM" is matched without regard to case and mapped to the Total label; every other
    ''' value goes to the category label lookup. When the label comes back equal to the value
    ''' itself, the value is tried as a selected measure's CubeName and given its condensed measure
    ''' name. If no such measure exists, the raw value is returned.
    ''' </summary>
    Private Function Get_Libelle_Item_Tri(ByVal p_Value As String) As String
        Dim libSort As String = String.Empty
        Select Case p_Value.ToUpper
            Case "LEVEL-SUM"
                libSort = _oLocal.GetText(IdRes, "_#0472", "Total")
            Case Else
                libSort = _App_Cube.Get_Libelle_Categorie(p_Value)
        End Select

        If libSort = p_Value Then
            Dim row As dsCubeConfig.dtCubeMesureSelectRow
            row = _frmCube._dt_MesureSelect.FindByCubeName(p_Value)
            If row IsNot Nothing Then
                libSort = _frmCube._dt_MesureRef.GetCondensedMeasureName(row)
            Else
                libSort = p_Value
            End If
        End If
        Return libSort
    End Function
    ''' <summary>
    ''' A spreadsheet-type export goes through the relay when the user setting asks for it,
    ''' otherwise to Excel or OpenOffice depending on the configured software. Every other export
    ''' type goes to the file export.
    ''' </summary>
    Public Sub Tableur_Exporter()
        'Export par le fichier
        If Me._dicTypeExportFichier.SelectedItem.Id = dicTypeExportFichier.eTypeExportFichier.Tableur Then  'Export Tableur direct
            ' Export via le RELAIS
            If _oBag.UserGlobalSettings.Tableur.Relais Then
                Me.f_VMC_Exporter()
                'Export via le TABLEUR
            ElseIf _oBag.UserGlobalSettings.Tableur.Logiciel = eVSLogicielTableur.Excel Then
                Me.f_Excel_Exporter()
            Else
                Me.f_OpenOffice_Exporter()
            End If
        Else
            Me.f_Fichier_Exporter()
        End If
    End Sub


    ''' <summary>
    ''' The title gets the spreadsheet version appended in parentheses only when one is given. The
    ''' body names _Nom_Tableur and _Phase_Tableur and adds the failing row, column and string,
    ''' followed by the exception message.
    ''' </summary>
    Friend Sub f_Message_Erreur_Exception_Export(ByVal p_Exception As Exception, _
                                                ByVal p_NumLigne As Integer, _
                                                ByVal p_NumCol As Integer, _
                                                ByVal p_Chaine As String, _
                                                ByVal p_StrVersion_Tableur As String)
        Dim p_Libelle_Titre As String = ""
        Dim p_Libelle_Msg_Erreur As String = ""

        p_Libelle_Titre = Me._oLocal.GetText(IdRes, "_#0552", "Export du modèle") ' Export du modèle
        If p_StrVersion_Tableur.Length > 0 Then
            p_Libelle_Titre &= " (" & p_StrVersion_Tableur & ")"
        End If

        p_Libelle_Msg_Erreur = "Internal Error : Export " & Me._Nom_Tableur & "-->" & Me._Phase_Tableur

        p_Libelle_Msg_Erreur &= ControlChars.CrLf & " Row=" & p_NumLigne & ";Col=" & p_NumCol & ";String=" & p_Chaine
        p_Libelle_Msg_Erreur &= ControlChars.CrLf & p_Exception.Message
        MsgBox(p_Libelle_Msg_Erreur, MsgBoxStyle.Critical, p_Libelle_Titre)

    End Sub

    ''' <summary>
    ''' Overload for callers that already have the text: same title without a version, and the
    ''' message shown as given.
    ''' </summary>
    Friend Sub f_Message_Erreur_Exception_Export(ByVal p_MsgErreur As String)
        Dim p_Libelle_Titre As String = ""

        p_Libelle_Titre = Me._oLocal.GetText(IdRes, "_#0552", "Export du modèle") ' Export du modèle
        MsgBox(p_MsgErreur, MsgBoxStyle.Critical, p_Libelle_Titre)

    End Sub
#Region " Export / Gestion du plan "
    ''' <summary>
    ''' Worked case: a 20 by 8 array with 2 column levels and 3 row levels gives Prem_lig 7,
    ''' Dern_lig 24, Dern_lig_autofit 24, Prem_col 4 and Dern_col 8. With 300 rows, Dern_lig_autofit
    ''' stops at 104, because autofit covers at most the first 100 array rows.
    ''' </summary>
    Private Function f_Export_Creer_Controller(ByVal p_tab_cube As String(,)) As ClaExportController
        Dim x As New ClaExportController
        With x
            .nb_lig_tab_cube = p_tab_cube.GetUpperBound(0) + 1
            .nb_col_tab_cube = p_tab_cube.GetUpperBound(1) + 1
            ' Le prem_col et le dern col sont inclus dans l'objet tableau
            ' La première col et la dernière col ont pour vocation d'aggréger les valeurs voisines pour determiner le type des cellules (ex : Titre colonne) 
            ' Interdir donc de ranger dans l'objet tableau un calculatif dans ces colonnes
            '==> cf chargement cube.  L'agrégation des cellules / ajouter, se fait dans ce tableau
            .nb_levels_col = Me._oCube.ColumnAxis.NbLevels_AndSubLevels
            .nb_levels_row = Me._oCube.RowAxis.NbLevels_AndSubLevels
            ' The array's first row is placed on sheet row 5, and the column headers occupy the
            ' nb_levels_col rows that follow it.
            .Prem_lig_tableau = 5 '4 On laisse une ligne après la dernière ligne du tableau
            ' A partir de la prem_lig = indice de ligne de la 1er ligne des En_Tete (=header) 
            .Prem_lig = .Prem_lig_tableau + .nb_levels_col
            .Dern_lig = .nb_lig_tab_cube + .Prem_lig_tableau - 1
            ' Affectation de la dern ligne qui va être prise en compte pour l'autofit
            .Dern_lig_autofit = Math.Min(.nb_lig_tab_cube, 100) + .Prem_lig_tableau - 1

            ' A partir de la prem_col = 1er indice de colonne des En_Tete (=header) 
            .Prem_col = .nb_levels_row + 1

            ' Dernère colonne de la partie données du tableau : il s'agit du nb de colonnes du tableau Hors Cube + 1
            .Dern_col = .nb_col_tab_cube

        End With
        Return x
    End Function
    ' ================================================================================================================================
#End Region
#Region " propriétés /Fonctions génériques des tableurs"
    ' ================================================================================================================================
    Private Sub f_Excel_Initialiser_Format()
        ' The separators come from the current culture, so exported numbers follow the user's
        ' regional settings.
        Me._Nom_Tableur = "Excel"
        Me._Export_PointDecimal = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Me._Export_SepMilliers = System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator
    End Sub

    ' ================================================================================================================================
    '   influence du sort Ecart Abs/Ecart%/Prévisionnel/Score
    '       => Le variance publié dans la col Parent provoquait une erreur de dimensions de tableaux entre le publication du nom de la colonne, le sous-titre et la variance 
    '       => la variance parent étant réduite à deux colonnes qui avaient parfois de grandes largeurs, on dimentionnait à la première colonne
    Private Function f_Excel_GetRangeText_ColumnHeader_Span_Droit_Bas(ByRef p_Controller As ClaExportController, ByVal p_Group As VSCubeHeaderGroup) As String
        ' Both branches start at the header's level row and cover Span columns from the visible
        ' column. With Prem_lig_tableau 5, NumLevel 1, Prem_col 4, IdxCol_Visible 2 and Span 3,
        ' the range starts at row 5 and covers columns 6 to 8. A ranking calculation extends down
        ' to Prem_lig - 1, which is row 6 when Prem_lig is 7. Any other header ends at NumLevel +
        ' 1 - IdxRow + 5, which is row 7 when IdxRow is 0.
        Dim RangeText As String
        If p_Group.Header.IsCalc AndAlso p_Group.Header.Calc.IsRanking Then
            RangeText = ExcelTools.GetRangeText(p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible,
                                                    p_Controller.Prem_lig - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible + p_Group.Span - 1)
        Else
            RangeText = ExcelTools.GetRangeText(p_Controller.NumLevel + p_Controller.Prem_lig_tableau - 1, p_Controller.Prem_col + p_Controller.IdxCol_Visible,
                                                    p_Controller.NumLevel + 1 - p_Controller.IdxRow + p_Controller.Prem_lig_tableau, p_Controller.Prem_col + p_Controller.IdxCol_Visible + p_Group.Span - 1)
        End If
        Return RangeText
    End Function

    ' ================================================================================================================================
#End Region

#End Region

End Class
