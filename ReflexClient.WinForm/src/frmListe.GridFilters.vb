' Keeps a list form's grid, filter bar and query filters in step with the field table
' _dt_ChampRef. Grid column order, width and filter-bar text are copied into _dt_ChampRef rows
' matched by MappingName, and the filter text can later be pushed back by column index.
' Liste_Remplir_Dataset builds the database filter through the Switch_* calls in a fixed order:
' clear, selection criteria, period, options, advanced criteria and SQL complement. It then either
' runs a simulation or checks the row count, creates a fresh dataset and fills it.
' Grille_Filtrer_Liste then filters, sorts and counts the in-memory view _dv_Liste.
Imports CalreVo.Controls
Imports CalreVo.Kernel

Imports ReflexClient.Common
Imports ReflexClient.Common.dsListeConfig
Imports ReflexClient.AppLayer

Partial Public Class frmListe
    Inherits Form

#Region "Constantes et Variables"

    ' - Contexte de l'appel

    ' - Objets

    ' - Options de l'affichage

    ' - autres

    ' - Filtres

#End Region
#Region "Contrôles"

#End Region
#Region "Assistant - Grille - Entête de liste"


    ''' <summary>
    ''' Copies the grid's current display state from the first table style into _dt_ChampRef. A
    ''' column's position in the grid becomes the field's Order. With no table style there is
    ''' nothing to read, so the field rows are left untouched.
    ''' </summary>
    Private Sub Grille_Memoriser_Colonnes()

        Dim oChampRow As dtListeChampRow
        If _gri_Liste.TableStyles.Count = 0 Then Return

        ' - RAZ ordre de tri
        For Each oChampRow In _dt_ChampRef.Rows
            ' Every field starts at -1, so fields that are no longer shown in the grid keep -1 and
            ' can be told apart from displayed columns, whose Order runs from 0 upward.
            oChampRow.Order = -1
        Next

        ' - Ordre, Largeur et filtres
        For iCol_Grid As Integer = 0 To _gri_Liste.TableStyles(0).GridColumnStyles.Count - 1
            With _gri_Liste.TableStyles(0).GridColumnStyles(iCol_Grid)

                ' Columns whose MappingName has no field row are skipped. The filter-bar text is
                ' read by grid column index, so the filter bar's columns must line up with the
                ' column styles' order.
                oChampRow = _dt_ChampRef.FindByFieldName(.MappingName)

                If oChampRow IsNot Nothing Then

                    oChampRow.Order = iCol_Grid
                    oChampRow.Width = .Width
                    oChampRow.FilterText = grf_Liste.FilterText(iCol_Grid)

                End If

            End With

        Next

    End Sub

    ''' <summary>
    ''' Reverse of Grille_Memoriser_Colonnes for filter text only: each stored FilterText goes back
    ''' to the filter-bar column at the same grid index. It reads TableStyles(0) directly, so at
    ''' least one table style must exist before it is called.
    ''' </summary>
    Private Sub Grille_Restaurer_Filtres()

        Dim oChampRow As dtListeChampRow


        With _gri_Liste.TableStyles(0)

            For iCol_Grid As Integer = 0 To .GridColumnStyles.Count - 1
                With .GridColumnStyles(iCol_Grid)

                    oChampRow = _dt_ChampRef.FindByFieldName(.MappingName)

                    If oChampRow IsNot Nothing Then

                        grf_Liste.SetFilterText(iCol_Grid, oChampRow.FilterText)

                    End If

                End With
            Next

        End With

    End Sub
#End Region
#Region "Grille"


    Private Sub Grille_FormatterCellules(ByVal sender As System.Object,
                                         ByVal e As VSFormatCellEventArgs)

        Me.gri_Liste.SetRowBrushes(e)

    End Sub

    ''' <summary>
    ''' A width change only requests a recalculation; the new width is stored in _dt_ChampRef the
    ''' next time the columns are memorised.
    ''' </summary>
    Private Sub Grille_ColumnWidthChanged(ByVal sender As System.Object,
                                          ByVal e As System.EventArgs)

        Formulaire_Demande_Recalcul()

    End Sub

    ''' <summary>
    ''' In Consultation mode the field picker is not offered. Otherwise the picker edits
    ''' _dt_ChampRef directly. On OK the grid is rebuilt from it and a recalculation is requested.
    ''' On cancel nothing is reorganised.
    ''' </summary>
    Private Sub gri_ListeTache_ColumnHeaderRightClick(ByVal sender As System.Object, ByVal e As VSCellPositionEventArgs) _
                                Handles gri_Liste.ColumnHeaderRightClick

        If _ModeSaisie = eModeSaisie.Consultation Then Return

        Dim oPopup As New frmPickerChamp
        With oPopup
            ' The picker opens at the click's X, just above the grid's top edge.
            .Location = Me.gri_Liste.PointToScreen(New Point(e.X, Me.gri_Liste.Top - 4))
            ._dt_Champ = _dt_ChampRef
            ._dt_Champ_Groupe = _dt_Groupe
            .Formulaire_Configurer()

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Grille_Reorganiser()
                Formulaire_Demande_Recalcul()
            End If
            .Dispose()

        End With

    End Sub

    ''' <summary>
    ''' Same field picker as for the column header, opened at the click point. Here the grid is only
    ''' reorganised when a dataset with at least one table exists.
    ''' </summary>
    Private Sub gri_Liste_backgroundRightClick(ByVal sender As System.Object, ByVal e As VSCellPositionEventArgs) _
                                Handles gri_Liste.BackgroundRightClick

        If _ModeSaisie = eModeSaisie.Consultation Then Return

        Dim oPopup As New frmPickerChamp
        With oPopup
            .Location = Me.gri_Liste.PointToScreen(New Point(e.X, e.Y))
            ._dt_Champ = _dt_ChampRef
            ._dt_Champ_Groupe = _dt_Groupe
            .Formulaire_Configurer()

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' With no dataset or no table, the picker's choices stay in _dt_ChampRef and are
                ' only applied at the next load.
                If _ds_Liste Is Nothing OrElse Not _ds_Liste.Tables.Count > 0 Then
                Else
                    Grille_Reorganiser()
                    Formulaire_Demande_Recalcul()
                End If
            End If
            .Dispose()

        End With

    End Sub

    Private Sub gri_Liste_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) _
                                Handles gri_Liste.DoubleClick

        Switch_DoubleClick_Grille(e)

    End Sub

    ''' <summary>
    ''' Filter-bar changes are ignored until _FormulaireCharge is set. After that, each change
    ''' requests a recalculation and reapplies the in-memory view filter at once.
    ''' </summary>
    Private Sub grf_Liste_FilterChanged() _
                                Handles grf_Liste.FilterChanged

        If _FormulaireCharge Then
            Formulaire_Demande_Recalcul()
            Grille_Filtrer_Liste()
        End If

    End Sub

    Private Sub gri_Liste_ProcessingStep(ByVal sender As System.Object,
                                         ByVal e As VSProcessingStepEventArgs) _
                                Handles gri_Liste.ProcessingStep

        ' Without a wait form, processing runs with no progress display and cannot be stopped from
        ' here.
        If Me._frmAttente Is Nothing Then Exit Sub

        ' e is the grid's own object, so setting Cancel tells the grid to stop. Progress goes through Invoke so
        ' the wait form is updated on the thread that owns it.
        If Me._frmAttente.ArretDemande Then
            e.Cancel = True
        Else
            Me._frmAttente.Invoke(Me._frmAttente.Delegate_Attente_Progression, e.StepText, e.StepPourcent)
        End If

    End Sub
#End Region
#Region "Dataset"

    ''' <summary>
    ''' Each call replaces both _ds_Liste and _dv_Liste. Anything still bound to the previous view
    ''' keeps the old data. The single table "dt_liste" has no columns until it is filled.
    ''' </summary>
    Private Sub Grille_Creer_Dataset()
        _ds_Liste = New DataSet
        _ds_Liste.Tables.Add(New DataTable("dt_liste"))

        _dv_Liste = New DataView
        _dv_Liste.Table = _ds_Liste.Tables(0)

    End Sub
#End Region
#Region "Filtre Colonne"

    ''' <summary>
    ''' Toggles a filter-bar value from a double-clicked cell. Double-clicking "Paris" once sets
    ''' that column's filter to Paris; double-clicking a Paris cell again clears it. BuildFilter
    ''' must run before Grille_Filtrer_Liste so that grf_Liste.Filter holds the new text.
    ''' </summary>
    Private Sub Grille_Ajouter_Filtre_DoubleClic(ByVal e As VSCellPositionEventArgs)

        Dim lValeur As String = _gri_Liste.Item(e.Row, e.Column).ToString

        If grf_Liste.FilterText(e.Column) = lValeur Then
            grf_Liste.SetFilterText(e.Column, "")
        Else
            grf_Liste.SetFilterText(e.Column, lValeur)
        End If
        grf_Liste.BuildFilter()

        Grille_Filtrer_Liste()

    End Sub

    ''' <summary>
    ''' Builds the view's RowFilter by AND-ing the calculated-column filter with the filter-bar
    ''' expression, then applies the sort and refreshes the totals and the status count. Without a
    ''' dataset, table or columns it returns before touching the cursor or the selection.
    ''' </summary>
    Private Sub Grille_Filtrer_Liste()

        Dim sFilter As String = ""
        Dim lIsFinalFilter As Boolean = True

        If _ds_Liste Is Nothing OrElse
           _ds_Liste.Tables.Count = 0 OrElse
           _ds_Liste.Tables(0).Columns.Count = 0 Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Clears the selection before the visible rows change; the first remaining row is selected
        ' again at the end.
        Me.gri_Liste.UnSelectAllRows()

        ' ---- Construire FILTER
        If lIsFinalFilter Then
            SqlTools.addAnd(sFilter, _Filtre_ColCalculees)
        End If

        If lIsFinalFilter Then
            ' On a filter-bar syntax error the whole RowFilter is cleared, so the
            ' calculated-column filter is dropped as well and all rows show.
            If grf_Liste.SyntaxError Then
                lIsFinalFilter = False
                _dv_Liste.RowFilter = ""
            Else
                SqlTools.addAnd(sFilter, grf_Liste.Filter)
            End If
        End If

        If lIsFinalFilter Then
            ' Setting CaseSensitive on the table makes string comparisons in the filter ignore
            ' case. An expression that DataView rejects throws when assigned, and the catch falls
            ' back to no filter.
            Try
                ' -VBX_271
                _dv_Liste.Table.CaseSensitive = False
                _dv_Liste.RowFilter = sFilter
            Catch
                _dv_Liste.RowFilter = ""
            End Try
        End If

        ' ---- Construire SORT
        Try
            ' A sort expression that the view rejects leaves the rows unsorted rather than
            ' raising.
            _dv_Liste.Sort = Options_Construire_SQL_Sort()
        Catch
            _dv_Liste.Sort = ""
        End Try


        ' ---- Mettre à jour les totaux
        Me.grs_Liste.Calculate()


        ' --- Afficher nb éléments trouvés
        If _dv_Liste.Count > 1 Then
            Me.gri_Liste.Select(0)
            bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0696", "%1 éléments trouvés", _
                                                  _dv_Liste.Count.ToString("#,###"))
        ElseIf _dv_Liste.Count = 1 Then
            Me.gri_Liste.Select(0)
            bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0697", "1 élément trouvé")
        Else
            bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0271", "Aucun élément trouvé")
        End If

        Cursor.Current = Cursors.Default

    End Sub

#End Region

#Region "Remplissage"

    ''' <summary>
    ''' Rebuilds the database filter and loads the list. It returns False when either criteria tab
    ''' has a syntax error or the user cancels a large extraction, and clears the filter on each of
    ''' those exits. When a simulation is requested, that result is returned and no dataset is
    ''' created. Otherwise it returns whether the fill succeeded.
    ''' </summary>
    Public Function Liste_Remplir_Dataset(ByVal p_ChargerListeVide As Boolean,
                                          ByVal p_Demande_Requete As eDemandeRequeteSQL) As Boolean

        Dim sMessage As String
        Dim sCaption As String
        Dim lIsOK As Boolean = True
        Dim iNbRows As Integer


        Switch_Clear_Filter()

        ' Required flags and the calculated-column filter from the previous load are reset so they
        ' do not carry into this one.
        _dt_ChampRef.ClearRequired()
        _Filtre_ColCalculees = ""

        ' ------------------------------------------------------------ @1
        ' --- composer Filtre 'SELECTION'
        ' ============================================================ @1

        ' --- Charger une liste vide ?
        If p_ChargerListeVide Then
            ' " 1=2 " is never true, so the query still runs with its columns but returns no rows.
            Switch_Add_Filter_DataBase(" 1=2 ")
        End If

        ' ---- REJETER si SYNTAXE ERRONNEE  
        If Not Selection_Construire_SQL_Criteres() Then

            sMessage = _oLocal.GetText(Asy.IdRes, "_#0698", "La syntaxe d'une des expressions " &
                                                            "dans les filtres de l'onglet 'Sélection' est incorrecte.")
            sCaption = MyBase.Text
            MsgBox(sMessage, MsgBoxStyle.Exclamation, sCaption)
            Switch_Clear_Filter()

            Return False

        End If


        ' ---- filtrer la période sélectionnée
        If _Contexte_AxeTemporel Then
            ' The period is only added when the list has a time axis. The period filter itself is
            ' set inside Selection_Construire_SQL_Periode through Switch_Set_Filter_Dates.
            Switch_Add_Filter_DataBase(Selection_Construire_SQL_Periode())
        End If

        ' ---- cas particuliers de la table OPPORTUNITES
        Select Case _Contexte_TypeCube
            Case eTypeCube.OPPORTUNITES
                Filtres_Construire_SQL_Opportunites()
        End Select

        ' ------------------------------------------------------------ @2
        ' --- composer Filtre 'EVITER DOUBLONS'
        ' ============================================================ @2
        Switch_Set_Filter_Options()


        ' ---------------------------------------------------------- @3
        ' --- composer autres filtres
        ' ========================================================== @3

        ' ---- REJETER si SYNTAXE AVANCEE ERRONNEE
        If Not Filtres_Construire_SQL_Criteres_avances() Then

            sMessage = _oLocal.GetText(Asy.IdRes, "_#0699", "La syntaxe d'une des expressions " &
                                                            "dans les filtres de l'onglet 'Critères avancés' est incorrecte.")
            sCaption = MyBase.Text

            MsgBox(sMessage,
                   MsgBoxStyle.Exclamation,
                   sCaption)
            Switch_Clear_Filter()

            Return False

        End If


        ' ---- ajouter complément SQL
        If _Activer_ComplementSQL Then
            Switch_Add_Filter_DataBase(StringTools.Retirer_Lignes_Commentaire(_Filtre_ComplementSQL, "#"))
        End If


        ' ----------------------------------------------------- Appliquer la simulation au besoin
        Options_Require_SQL_Sort()

        ' Any request other than None stops here: the simulation result is returned, the filter is
        ' cleared and the current dataset is left as it was.
        If p_Demande_Requete <> eDemandeRequeteSQL.None Then
            lIsOK = Switch_Simulation_Liste(p_Demande_Requete)
            Switch_Clear_Filter()
            Return lIsOK
        End If


        ' ------------------------------------------------------------ @4
        ' --- avertir quand il y a trop de résultats
        ' ===================================================== @4

        iNbRows = Switch_Get_Liste_RowCount()

        Select Case True

            ' Over the limit, the user confirms and the limit is raised to 110% of this count. For
            ' example, 20,000 rows raises it to 22,000, so a later load of up to 22,000 rows will
            ' not ask again.
            Case iNbRows > _Max_Rows_Accepte
                sMessage = _oLocal.GetText(Asy.IdRes, "_#0700", "%1 lignes seront extraites, continuer ?",
                                        iNbRows.ToString("#,###"))
                sCaption = _oLocal.GetText(Asy.IdRes, "_#0701", "Extraction des données")
                If MsgBox(sMessage, (MsgBoxStyle.OkCancel Or MsgBoxStyle.Question), sCaption) _
                    = MsgBoxResult.Cancel Then

                    Switch_Clear_Filter()
                    Return False

                Else
                    _Max_Rows_Accepte = CInt(iNbRows * 1.1)
                End If

            Case Else
                ' continuer

        End Select


        ' ------------------------------------------------------------ @5
        ' lancer la requête
        ' ===================================================== @5

        Grille_Creer_Dataset()

        ' The dataset has already been replaced, so on a read failure the grid shows the new
        ' table, empty or partly filled. The error text is appended to the localised message.
        Try
            Switch_Fill_Liste()
            lIsOK = True

        Catch ex As Exception
            sMessage = _oLocal.GetText(Asy.IdRes, "_#0833", "Echec de la lecture des données : ")
            sCaption = Me.Text
            MsgBox(sMessage & vbNewLine & ex.Message, MsgBoxStyle.Critical, sCaption)
            lIsOK = False

        End Try

        ' Runs after a failed fill as well, so whatever rows were read count as unchanged.
        _ds_Liste.AcceptChanges()   ' --> marquer les lignes existantes comme 'pas modifiées' (les nouvelles ont l'état 'ajoutées...)

        ' --------------------------------------------------------------- @End
        ' OK
        ' ===================================================== @end
        Return lIsOK

    End Function

#End Region

#Region "Formulation des filtres"

    ''' <summary>
    ''' Opens the value picker for a selection slot. The lookup table is "boolean" for boolean-style
    ''' fields and JoinTable otherwise; with neither, nothing opens. Generic fields are restricted
    ''' by their typ_generique. A field with a parent code needs the parent field present in a
    ''' selection slot with exactly one non-empty value. That value becomes the restriction
    ''' JoinParent = value.
    ''' </summary>
    Private Sub Selection_Ouvrir_Picker_Valeur(p_Index As Integer)
        Dim oListeChampRow As dtListeChampRow
        Dim oListeChampRow_Join As dtListeChampRow

        Dim sFieldName_Parent As String = ""
        Dim sSQL As String = ""
        Dim sCaption As String = ""
        Dim lJointure_Trouvee As Boolean = False
        Dim sJoinTableName As String = ""
        Dim sMessage As String

        oListeChampRow = _dt_ChampRef.FindByFieldName(_tab_FieldName_Select(p_Index))
        If oListeChampRow Is Nothing Then Exit Sub

        ' ---- Système 'BOOLEAN'
        If oListeChampRow.id_Style = eSchemaStyleChampListe.Boolean Then
            sJoinTableName = "boolean"
        Else
            sJoinTableName = oListeChampRow.JoinTable
        End If

        If String.IsNullOrEmpty(sJoinTableName) Then Exit Sub

        ' ---- Cas des 'GENERIQUE
        If sJoinTableName = "crmk_generique" Then
            sSQL = "typ_generique=" & SqlTools.PrepareString(oListeChampRow.Typ_Generique, True)

            ' ---- Cas des autres 'TABLES'
        Else
            ' ---- Cas avec PARENT
            If Not String.IsNullOrEmpty(oListeChampRow.CodParent) Then
                oListeChampRow_Join = Me._dt_ChampRef.FindByFieldName(oListeChampRow.CodParent)

                If oListeChampRow_Join IsNot Nothing Then
                    ' Messages name the parent by its LongName when it is a known field, and by
                    ' the raw code otherwise.
                    sFieldName_Parent = oListeChampRow_Join.LongName
                Else
                    sFieldName_Parent = oListeChampRow.CodParent
                End If

                ' ---- Chercher le filtre de référence dans les lignes précédentes
                For iRow = 0 To Me._tab_FieldName_Select.GetUpperBound(0)
                    If Me._tab_FieldName_Select(iRow) = oListeChampRow.CodParent Then

                        ' Pas de valeur de référence
                        If String.IsNullOrEmpty(Me._tab_txt_Select(iRow).BoxText) Then
                            sMessage = _oLocal.GetText(Asy.IdRes, "_#0702",
                                                    "'%1' doit être renseigné.", sFieldName_Parent)
                            sCaption = Me.Text
                            MsgBox(sMessage, MsgBoxStyle.Critical, sCaption)
                            Return
                        End If

                        ' Valeur non unique
                        If Not Me._tab_txt_Select(iRow).ContainsUniqueValue Then
                            sMessage = _oLocal.GetText(Asy.IdRes, "_#0647",
                                                    "'%1' doit être une valeur unique.", sFieldName_Parent)
                            sCaption = Me.Text
                            MsgBox(sMessage, MsgBoxStyle.Critical, sCaption)
                            Return
                        End If

                        sSQL = oListeChampRow.JoinParent & "=" & SqlTools.PrepareString(_tab_txt_Select(iRow).BoxText, True)
                        lJointure_Trouvee = True
                        Exit For
                    End If
                Next

                If Not lJointure_Trouvee Then
                    sMessage = _oLocal.GetText(Asy.IdRes, "_#0703",
                                            "'%1' doit être sélectionné dans un des filtres.", sFieldName_Parent)
                    sCaption = Me.Text
                    MsgBox(sMessage, MsgBoxStyle.Critical, sCaption)
                    Return
                End If
            End If

        End If
        Filtres_Ouvrir_Picker_Generique(_tab_txt_Select(p_Index), oListeChampRow, sSQL)

    End Sub

    ''' <summary>
    ''' Lays out one selection slot from its field row. An empty or unknown field name hides the
    ''' slot. Otherwise the box is set to SQL Server syntax with the full Integer range, and zero is
    ''' allowed as a value.
    ''' </summary>
    Private Sub Selection_Agencer_Critere(p_Index As Integer)
        Dim oRowChamp As dtListeChampRow

        ' ---- Initialiser les Champs vides
        If String.IsNullOrEmpty(_tab_FieldName_Select(p_Index)) Then
            _tab_txt_Select(p_Index).Visible = False
            Exit Sub
        End If

        oRowChamp = _dt_ChampRef.FindByFieldName(_tab_FieldName_Select(p_Index))
        If oRowChamp Is Nothing Then
            _tab_txt_Select(p_Index).Visible = False
            Exit Sub
        End If

        ' ---- Remplir les Champs selectionnés
        With _tab_txt_Select(p_Index)
            .Visible = True

            .ColumnType = Convert_IdStyle_to_FilterColumnType(oRowChamp.id_Style)   ' - créé au démarrage, listeType + listeStyle

            .ColumnCast = oRowChamp.ColumnCast
            .LabelText = oRowChamp.LongName
            .Engine = eFilterTextBoxEngine.SQLServer
            .MinValue = Integer.MinValue
            .MaxValue = Integer.MaxValue
            .ZeroValue = eTextBoxZero.ZeroYes
            .SQL_True = oRowChamp.SQLTrue    ' - SQL de la valeur converti
            .SQL_False = oRowChamp.SQLFalse  ' - SQL de la valeur converti

            If _tab_FieldName_Select(p_Index) = "id_societe" _
            OrElse _tab_FieldName_Select(p_Index) = "cod_societe" Then
                If Me._Contexte_AppelDepuisFicheSociete Then
                    ' When opened from a company card, the company field is narrowed by 40 pixels
                    ' and made read-only. This keeps the value forced by
                    ' Selection_Forcer_Filtrage_Contexte.
                    .Width -= 40
                    .ReadOnly = True
                End If
            End If

            If .ReadOnly Then
                .RbtnVisible = False
                .Rbtn2Visible = False

            Else
                ' Right button by style: styles 1, 2 and 3 always have it; styles 0 and 4 only
                ' when a join table exists; any other style is plain text with no button. The
                ' clear button is enabled only when there is text.
                Select Case oRowChamp.id_Style
                    Case 1, 2, 3
                        .RbtnVisible = True    ' - Calendrier, liste déroulante et boolean
                    Case 0, 4
                        .RbtnVisible = Not String.IsNullOrEmpty(oRowChamp.JoinTable) ' - Zoom, loupe
                    Case Else
                        .RbtnVisible = False    ' - vrai text
                End Select

                .Rbtn2Visible = True    ' - bouton ''raz'' visible
                .Rbtn2Enabled = Not String.IsNullOrEmpty(.Text)

            End If

        End With


    End Sub

    ''' <summary>
    ''' Refreshes every slot's clear button: it is enabled only when the slot has text and is not
    ''' read-only.
    ''' </summary>
    Private Sub Selection_Agencer_Btn_Raz()

        For iRow As Integer = 0 To _tab_txt_Select.GetUpperBound(0)
            _tab_txt_Select(iRow).Rbtn2Enabled = Not String.IsNullOrEmpty(_tab_txt_Select(iRow).Text) AndAlso Not _tab_txt_Select(iRow).ReadOnly
        Next iRow

    End Sub

    ''' <summary>
    ''' Writes the value into every slot bound to the field, not just the first.
    ''' </summary>
    Private Sub Selection_Forcer_Filtrage_Contexte(ByVal p_FieldName As String,
                                                   ByVal p_Valeur As String)
        For iRow As Integer = 0 To _tab_FieldName_Select.GetUpperBound(0)
            If _tab_FieldName_Select(iRow) = p_FieldName Then
                _tab_txt_Select(iRow).BoxText = p_Valeur
            End If
        Next iRow
    End Sub

    ''' <summary>
    ''' Syncs the time-axis controls: with no radio button checked, "all" is checked. Period count
    ''' and unit are only usable in the relative mode, and the dates only in the range mode. The
    ''' "include current" caption follows the chosen unit.
    ''' </summary>
    Private Sub Selection_Agencer_Picker_AxeTemporel()
        Dim sText As String


        If Not Me.rad_AxeTemporel_Tout.Checked AndAlso _
           Not Me.rad_AxeTemporel_cbo.Checked AndAlso _
           Not Me.rad_AxeTemporel_Plage.Checked Then
            Me.rad_AxeTemporel_Tout.Checked = True
        End If

        If Me.rad_AxeTemporel_cbo.Checked Then
            Me.upd_AxeTemporel_NbPeriodes.Enabled = True
            Me.cbo_AxeTemporel_Periode.Enabled = True

            ' With zero periods the current period is forced in. Excluded, a month unit would give
            ' a start of 1 May and an end of 30 April, an empty range.
            If upd_AxeTemporel_NbPeriodes.Value = 0 Then
                Me.chk_AxeTemporel_PeriodeEnCours.Enabled = False
                Me.chk_AxeTemporel_PeriodeEnCours.Checked = True
            Else
                Me.chk_AxeTemporel_PeriodeEnCours.Enabled = True
            End If
        Else
            Me.upd_AxeTemporel_NbPeriodes.Enabled = False
            Me.cbo_AxeTemporel_Periode.Enabled = False
            Me.chk_AxeTemporel_PeriodeEnCours.Enabled = False
            Me.chk_AxeTemporel_PeriodeEnCours.Checked = False
        End If


        Me.dat_AxeTemporel_du.Enabled = Me.rad_AxeTemporel_Plage.Checked
        Me.dat_AxeTemporel_au.Enabled = Me.rad_AxeTemporel_Plage.Checked

        ' Any index outside 0 to 3, including -1 with no selection, reads as days.
        ' Selection_Construire_SQL_Periode makes the same choice.
        Select Case Me.cbo_AxeTemporel_Periode.SelectedIndex
            Case 0
                sText = _oLocal.GetText(Asy.IdRes, "_#0840", "l'Année")
            Case 1
                sText = _oLocal.GetText(Asy.IdRes, "_#0841", "le Trimestre")
            Case 2
                sText = _oLocal.GetText(Asy.IdRes, "_#0842", "le Mois")
            Case 3
                sText = _oLocal.GetText(Asy.IdRes, "_#0843", "la Semaine")
            Case Else
                sText = _oLocal.GetText(Asy.IdRes, "_#0844", "le Jour")
        End Select

        Me.chk_AxeTemporel_PeriodeEnCours.Text = _oLocal.GetText(Asy.IdRes, "_#0845", "Et intégrer %1 en cours", sText)

    End Sub
#End Region

#Region "Composition du Filtre - FROM & WHERE & "


    ''' <summary>
    ''' Builds the SQL for each selection slot that has both a field and a value. Slots whose field
    ''' is not in _dt_ChampRef are skipped silently. The first slot whose expression fails makes it
    ''' return False, and later slots are not processed.
    ''' </summary>
    Private Function Selection_Construire_SQL_Criteres() As Boolean
        Dim oListeChampRow As dtListeChampRow

        For iSlot As Integer = 0 To _tab_FieldName_Select.GetUpperBound(0)

            ' construire le filtre de la Row  
            If Not String.IsNullOrEmpty(Me._tab_FieldName_Select(iSlot)) AndAlso Not String.IsNullOrEmpty(Me._tab_txt_Select(iSlot).BoxText) Then

                oListeChampRow = _dt_ChampRef.FindByFieldName(_tab_FieldName_Select(iSlot))
                If oListeChampRow Is Nothing OrElse Filtres_Construire_SQL_TextBox(_tab_txt_Select(iSlot), oListeChampRow) Then
                Else
                    Return False
                End If

            End If

        Next iSlot

        Return True

    End Function

    ''' <summary>
    ''' Sets the period through Switch_Set_Filter_Dates. It first resets the dates to an empty field
    ''' name and the full Date range, so the "all" option leaves no date restriction.
    ''' </summary>
    Private Function Selection_Construire_SQL_Periode() As String

        Dim sSQL As String = ""
        Dim dtDate1 As Date
        Dim dtDate2 As Date

        ' All relative periods count back from the base date in the user's base settings, not from
        ' the machine clock.
        Dim dtDateJour = _oBaseCliente.UserBaseSettings.Date_jour_base


        ' --- RAZ la période sélectionnée
        Switch_Set_Filter_Dates("", Date.MinValue, Date.MaxValue)


        If rad_AxeTemporel_cbo.Checked Then
            Select Case cbo_AxeTemporel_Periode.SelectedIndex
                Case 0 ' année complète A0/A0-1/A0-2/...
                    dtDate1 = DateTimeTools.GetFirstDayOfYear(dtDateJour)
                    dtDate1 = dtDate1.AddYears(-upd_AxeTemporel_NbPeriodes.Value)
                Case 1 ' Trimestre complet T0/T0-1/T0-2/...
                    dtDate1 = DateTimeTools.GetFirstDayOfQuarter(dtDateJour)
                    dtDate1 = dtDate1.AddMonths(-upd_AxeTemporel_NbPeriodes.Value * 3)
                Case 2 ' Mois complet M0/M0-1/M0-2/...
                    dtDate1 = DateTimeTools.GetFirstDayOfMonth(dtDateJour)
                    dtDate1 = dtDate1.AddMonths(-upd_AxeTemporel_NbPeriodes.Value)
                Case 3 ' Semaine complète en commençant lundi 
                    dtDate1 = DateTimeTools.GetFirstDayOfWeek(dtDateJour)
                    dtDate1 = dtDate1.AddDays(-upd_AxeTemporel_NbPeriodes.Value * 7)
                Case Else
                    ' Jour J/J-1/J-2/...
                    dtDate1 = dtDateJour.AddDays(-upd_AxeTemporel_NbPeriodes.Value)
            End Select
            If chk_AxeTemporel_PeriodeEnCours.Checked Then
                ' période en cours incluse
                dtDate2 = Date.MaxValue

            Else
                ' période en cours exclue
                Select Case cbo_AxeTemporel_Periode.SelectedIndex
                    Case 0 ' Année complète 
                        dtDate2 = DateTimeTools.GetFirstDayOfYear(dtDateJour)
                    Case 1 ' Trimestre complet
                        dtDate2 = DateTimeTools.GetFirstDayOfQuarter(dtDateJour)
                    Case 2 ' mois complet
                        dtDate2 = DateTimeTools.GetFirstDayOfMonth(dtDateJour)
                    Case 3 ' semaine complète
                        dtDate2 = DateTimeTools.GetFirstDayOfWeek(dtDateJour)
                    Case Else
                        dtDate2 = dtDateJour
                End Select
                ' Example: a month unit with 2 periods and a base date of 15 May gives a start of
                ' 1 March. With the current period excluded, the end is 1 May minus one day, 30
                ' April. With it included, the end is Date.MaxValue. Weeks step back 7 days per
                ' period from the week's first day.
                dtDate2 = dtDate2.AddDays(-1)

            End If

            ' --- appliquer filtre période sélectionnée
            Switch_Set_Filter_Dates(cbo_AxeTemporel.SelectedValueMember, dtDate1, dtDate2)

        ElseIf rad_AxeTemporel_Plage.Checked Then
            ' In range mode a missing end gives an open end at Date.MaxValue, and a missing start
            ' gives Date.MinValue. With both dates missing, the reset range stays.
            If Not dat_AxeTemporel_du.IsNullDate Then
                If Not dat_AxeTemporel_au.IsNullDate Then
                    Switch_Set_Filter_Dates(cbo_AxeTemporel.SelectedValueMember, dat_AxeTemporel_du.BoxDate, dat_AxeTemporel_au.BoxDate)
                Else
                    Switch_Set_Filter_Dates(cbo_AxeTemporel.SelectedValueMember, dat_AxeTemporel_du.BoxDate, Date.MaxValue)
                End If
            ElseIf Not dat_AxeTemporel_au.IsNullDate Then
                Switch_Set_Filter_Dates(cbo_AxeTemporel.SelectedValueMember, Date.MinValue, dat_AxeTemporel_au.BoxDate)
            End If
        End If

        Return sSQL

    End Function


#End Region

#Region "Filtres - Picker et autres"

    ''' <summary>
    ''' Works only once the form is loaded. Validating the box first commits any typed value before
    ''' the picker opens. The picker is aligned with the input part of the box by shifting right by
    ''' Width minus BoxWidth. A "?" choice empties the slot and moves focus to the next control. Any
    ''' other code fills the slot with that field and an empty value.
    ''' </summary>
    Private Sub Filtres_Ouvrir_Picker_Champ(ByVal p_Index As Integer)

        Dim oPopup As New frmPickerTreeView
        If _FormulaireCharge Then
            _tab_txt_Filtre(p_Index).Validate()
            Dim oRectangle As Rectangle
            With oPopup
                ._Contexte = 1
                ._dt_Champ = _dt_ChampRef
                ._dt_Champ_Groupe = _dt_Groupe
                oRectangle = _tab_txt_Filtre(p_Index).RectangleToScreen(_tab_txt_Filtre(p_Index).ClientRectangle)
                oRectangle.X += _tab_txt_Filtre(p_Index).Width - _tab_txt_Filtre(p_Index).BoxWidth
                .Location = oRectangle.Location

                .Formulaire_Configurer()
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If ._Code_Choisi = "?" Then
                        Filtres_RAZ_Champ(_tab_txt_Filtre(p_Index))
                        Me.Select(True, True)
                    Else
                        Filtres_Remplir_TextBox(p_Index, ._Code_Choisi, "")
                        _tab_txt_Filtre(p_Index).Select()
                    End If

                End If
                .Dispose()

            End With
            Formulaire_Agencer()
            Formulaire_Demande_Recalcul()

        End If

    End Sub

    ''' <summary>
    ''' Frees a slot completely. An empty Tag is what Filtres_Remplir_Slot treats as a free slot,
    ''' and both buttons are shown again.
    ''' </summary>
    Private Sub Filtres_RAZ_Champ(p_TextBox As VSFilterTextBox)
        p_TextBox.LabelText = ""
        p_TextBox.BoxText = ""
        p_TextBox.Tag = ""
        p_TextBox.LbtnVisible = True
        p_TextBox.RbtnVisible = True

        Formulaire_Agencer()
        Formulaire_Demande_Recalcul()

    End Sub

    ''' <summary>
    ''' Keeps the slot's field and clears only its value.
    ''' </summary>
    Private Sub Filtres_RAZ_Valeur(p_TextBox As VSFilterTextBox)
        p_TextBox.BoxText = ""
        Formulaire_Agencer()
        Formulaire_Demande_Recalcul()

    End Sub


    ''' <summary>
    ''' For callers that do not need the replaced value.
    ''' </summary>
    Private Function Filtres_Remplir_Slot(ByVal p_FieldName As String,
                                          ByVal p_New_Filter As String) _
                                       As Boolean
        Dim sOldData As String = ""
        Return Filtres_Remplir_Slot(p_FieldName, sOldData, p_New_Filter)

    End Function
    ''' <summary>
    ''' Affecter une nouvelle valeur, champ et filtre à une TextBox.
    ''' </summary>
    Private Function Filtres_Remplir_Slot(ByVal p_FieldName As String,
                                          ByRef p_Old_Filter As String,
                                          ByRef p_New_Filter As String) _
                                       As Boolean
        ' Search order: a slot whose Tag already equals the field gets the new value and hands
        ' back its old one. Otherwise the first slot with an empty Tag is filled. Otherwise,
        ' scanning from 9 down to 0, the first slot with an empty value has its field replaced. An
        ' empty field name returns True with no change. False means every slot is taken and has a
        ' value.
        Dim lFieldNameFound As Boolean = False

        p_Old_Filter = ""

        ' - Vider un champ du GROUPE
        If String.IsNullOrEmpty(p_FieldName) Then Return True


        ' - Chercher si le champ existe déjà
        For i As Integer = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(Me._tab_txt_Filtre(i).Tag) AndAlso Me._tab_txt_Filtre(i).Tag = p_FieldName Then
                p_Old_Filter = Me._tab_txt_Filtre(i).BoxText
                Me.Filtres_Remplir_FilterTextBox_Valeur(i, p_New_Filter)
                lFieldNameFound = True
                Exit For
            End If
        Next

        ' - Ajouter champ
        If Not lFieldNameFound Then
            For i As Integer = 0 To _ctMaxFiltre
                If String.IsNullOrEmpty(Me._tab_txt_Filtre(i).Tag) Then
                    Me.Filtres_Remplir_TextBox(i, p_FieldName, p_New_Filter)
                    lFieldNameFound = True
                    Exit For
                End If
            Next
        End If


        ' --- pas de slot disponible, réutiliser le dernier filtre sans valeur
        If Not lFieldNameFound Then
            ' Scanning downward reuses the highest-numbered slot without a value. For example, if
            ' slots 3 and 7 are empty, slot 7 is replaced.
            For i As Integer = 9 To 0 Step -1

                If String.IsNullOrEmpty(Me._tab_txt_Filtre(i).BoxText) Then
                    Me.Filtres_Remplir_TextBox(i, p_FieldName, p_New_Filter)
                    lFieldNameFound = True
                    Exit For
                End If
            Next

        End If

        Return lFieldNameFound

    End Function

#End Region


End Class
