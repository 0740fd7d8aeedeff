' Fills and edits the cube form's selection filters. Each box in _tab_txt_Filtre is bound to a
' category or temporal-axis field, which sets its column type, label and buttons. The box then
' receives a value that may carry a "<>" exclusion prefix. Picker and dialog methods let the user
' choose a field or values for a box, then call Formulaire_Demande_Recalcul once the box may have
' changed. Cube_Filtrer_LevelName turns a cube level name into the same filter text for
' Cube_Filtrer_Donnees. Cube_Add_FilterText builds the _Titre_Filtre summary, and
' Cube_Effacer_Selection clears all filters and decompositions.
Imports ReflexClient.Common
Imports CalreVo.Controls
Imports CalreVo.Kernel
Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Filtre"
    ''' <summary>
    ''' Binds filter box p_Index to p_FieldName. The category table is searched first, then the
    ''' temporal-axis table, and the first match decides the box's type, label and buttons. The box
    ''' text is cleared before Selection_Remplir_FilterTextBox_Valeur runs, so an exclusion written
    ''' from here always lands as a plain "&lt;&gt;value". When the field is in neither table the
    ''' box is left untouched, and a warning appears only if a filter value was supplied; with an
    ''' empty p_New_Filter the call is silent.
    ''' </summary>
    Public Sub Selection_Remplir_FilterTextBox(ByVal p_Index As Integer, ByVal p_FieldName As String, ByVal p_New_Filter As String)
        Dim dr_cat As ReflexClient.Common.dsCubeConfig.dtCubeCategorieRow = CType(_dt_CatRef.Rows.Find(p_FieldName), ReflexClient.Common.dsCubeConfig.dtCubeCategorieRow)
        Dim rowAxeTemporel As ReflexClient.Common.dsCubeConfig.dtCubeAxeTemporelRow
        Dim flag_found As Boolean = False
        If dr_cat IsNot Nothing Then
            flag_found = True
            With _tab_txt_Filtre(p_Index)
                .Tag = p_FieldName
                .ColumnType = eFilterTextBoxColumnType.[String]
                .LabelText = _App_Cube.Get_Libelle_Categorie_Condense(p_FieldName)
                .BoxText = ""
                .SQLDateFormat = ""
                .LbtnVisible = True
                .RbtnVisible = False

                ' ColumnType 1 marks a boolean category. Otherwise a field name beginning with
                ' "id" makes the box Integer, e.g. "id_societe" is Integer while "cod_societe"
                ' stays String.
                If dr_cat.ColumnType = 1 Then
                    .ColumnType = eFilterTextBoxColumnType.[Boolean]
                ElseIf dr_cat.FieldName.StartsWith("id") Then
                    .ColumnType = eFilterTextBoxColumnType.[Integer]
                Else
                    .ColumnType = eFilterTextBoxColumnType.[String]
                End If
                ' RAppel : (20200130)si par exemple : colonne boolean ==> il y a certes un table dans la config mais elle ne doit pas aller... BoolReglement, c'est un mapping en dur... 
                .RbtnVisible = (Not String.IsNullOrEmpty(dr_cat.DisplayTable) OrElse dr_cat.ColumnType = 1)

                ' Gestion du cas où le contexte est FDS. Des comptes/tiers sont déjà sélectionnés et il n'y a pas un nombre illimité de sélections possibles.
                If (_Contexte_AppelDepuisFicheSociete _
                    AndAlso (p_FieldName = "cod_societe" _
                             Or p_FieldName = "id_societe")) _
                    And p_Index = 0 Then
                    .LbtnVisible = False
                End If
                Selection_Remplir_FilterTextBox_Valeur(p_Index, p_New_Filter)
            End With
        End If
        If Not flag_found Then
            ' Temporal axes are looked up by the same key. A match makes the box a Date filter
            ' with both buttons shown and the axis display name as its label.
            rowAxeTemporel = CType(_dt_AxeTemporel.Rows.Find(p_FieldName), ReflexClient.Common.dsCubeConfig.dtCubeAxeTemporelRow)
            If rowAxeTemporel IsNot Nothing Then
                flag_found = True
                With _tab_txt_Filtre(p_Index)
                    .Tag = p_FieldName
                    .ColumnType = eFilterTextBoxColumnType.Date
                    .LabelText = rowAxeTemporel.DisplayName
                    .BoxText = ""
                    .SQLDateFormat = ""
                    .LbtnVisible = True
                    .RbtnVisible = True

                    Selection_Remplir_FilterTextBox_Valeur(p_Index, p_New_Filter)
                End With
            End If
        End If
        If Not flag_found AndAlso p_New_Filter.Length > 0 Then
            Dim titre As String = _oLocal.GetText(Asy.IdRes, "_#0143", "Ouverture d'un cube")
            Dim msg As String = _oLocal.GetText(Asy.IdRes, "_#0810", "L'axe '%1'%/n'est pas défini sur votre poste.%/Un filtre de sélection sur cet axe a été ignoré.", _App_Cube.Get_Libelle_Categorie_Condense(p_FieldName))
            _WinBox.AffMsg_Warning(msg, titre)
        End If
    End Sub
    ''' <summary>
    ''' Writes p_New_Filter into the box text, converted to the box's column type. A leading
    ''' "&lt;&gt;" marks an exclusion; it is stripped before conversion and re-added when the box
    ''' text is built.
    ''' </summary>
    Private Sub Selection_Remplir_FilterTextBox_Valeur(ByVal p_Index As Integer, ByVal p_New_Filter As String)
        Dim New_Filter_Valeur As String
        Dim New_Filter_Split() As String
        Dim Flag_Exclure As Boolean
        Dim tb As VSFilterTextBox = _tab_txt_Filtre(p_Index)

        If p_New_Filter.StartsWith("<>") Then
            New_Filter_Valeur = p_New_Filter.Substring(2)
            Flag_Exclure = True
        Else
            New_Filter_Valeur = p_New_Filter
            Flag_Exclure = False
        End If

        If New_Filter_Valeur.Trim.Length > 0 Then
            If tb.ColumnType = eFilterTextBoxColumnType.[Boolean] Then
                ' Boolean filters arrive as "0" or "1" and are shown as the localized NON or OUI.
                ' Any other text is kept as given.
                If New_Filter_Valeur = "0" Then
                    New_Filter_Valeur = _oLocal.GetText(Asy.IdRes, "_#0946", "NON")
                ElseIf New_Filter_Valeur = "1" Then
                    New_Filter_Valeur = _oLocal.GetText(Asy.IdRes, "_#0819", "OUI")
                End If
            ElseIf tb.ColumnType = eFilterTextBoxColumnType.[Integer] Then
                ' On est en Fixed Width (2 valeurs possibles), il faut une value forcément donc on nettoie
                If New_Filter_Valeur.Contains(";") Then
                    New_Filter_Split = New_Filter_Valeur.Split(";"c)
                    New_Filter_Valeur = ""
                    For i As Integer = 0 To New_Filter_Split.GetUpperBound(0)
                        New_Filter_Valeur = New_Filter_Valeur & ";" & Val(New_Filter_Split(i))
                    Next
                    New_Filter_Valeur = New_Filter_Valeur.Substring(1)
                Else
                    ' A single value also goes through Val, e.g. "42x" gives 42 and "abc" gives 0.
                    ' The Double result is stored as text.
                    New_Filter_Valeur = Val(New_Filter_Valeur)
                End If

            End If
        End If

        ' With text already present, a boolean box is replaced by "<>value" since it holds one
        ' value, while other types append. Only the first excluded value gets the mark: box "A"
        ' plus exclusion "B" gives "A;<>B", and a further exclusion "C" gives "A;<>B;C".
        If Flag_Exclure Then
            If tb.BoxText.Length > 0 Then
                If tb.ColumnType = eFilterTextBoxColumnType.[Boolean] Then
                    tb.BoxText = "<>" & New_Filter_Valeur
                Else
                    tb.BoxText &= ";"
                    If tb.BoxText.Contains("<>") Then
                        tb.BoxText &= New_Filter_Valeur
                    Else
                        tb.BoxText &= "<>" & New_Filter_Valeur
                    End If
                End If
            Else
                tb.BoxText = "<>" & New_Filter_Valeur
            End If
        Else
            ' Without the prefix, the value replaces whatever the box held.
            tb.BoxText = New_Filter_Valeur
        End If
    End Sub
    ''' <summary>
    ''' Lets the user choose which field box p_Index filters on. Nothing happens until the form has
    ''' finished loading.
    ''' </summary>
    Private Sub Selection_Ouvrir_Picker_Categorie_Filtre(ByVal p_Index As Integer)
        Dim lPicker As New frmPickerTreeView
        If _FormulaireCharge Then
            ' Validate commits text typed in the box before the box is reconfigured.
            _tab_txt_Filtre(p_Index).Validate()

            With lPicker
                ._Contexte = 0
                ._dt_Cat = _dt_CatRef
                ._dt_Cat_Groupe = _dt_CatGroupe
                ._dt_AxeTemporel = _dt_AxeTemporel
                ' The picker opens over the box's input area: the box's left edge shifted by Width
                ' - BoxWidth. For example, a 300-pixel box with a 180-pixel input area opens the
                ' picker 120 pixels in.
                Dim lRectangle As Rectangle = _tab_txt_Filtre(p_Index).RectangleToScreen(_tab_txt_Filtre(p_Index).ClientRectangle)
                lRectangle.X += (_tab_txt_Filtre(p_Index).Width - _tab_txt_Filtre(p_Index).BoxWidth)
                .Location = lRectangle.Location
                .Formulaire_Configurer()
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The "?" choice clears the box's field through
                    ' Construction_RAZ_Filtre_Categorie and moves focus to the next control. Any
                    ' other code rebinds the box with an empty filter value and focuses it.
                    If ._Code_Choisi = "?" Then
                        Construction_RAZ_Filtre_Categorie(_tab_txt_Filtre(p_Index))
                        Me.Select(True, True)
                    Else
                        Selection_Remplir_FilterTextBox(p_Index, ._Code_Choisi, "")
                        _tab_txt_Filtre(p_Index).Select()
                    End If
                End If
                .Dispose()
            End With
            ' Re-layout and recalculation run whatever the dialog returned, including cancel.
            Construction_Agencer_Pan_Selection()
            Formulaire_Demande_Recalcul()
        End If

    End Sub
    ''' <summary>
    ''' Opens the value picker that matches the field held in the box's Tag, checking category
    ''' fields first and then temporal axes. A Tag found in neither table opens nothing.
    ''' </summary>
    Private Sub Selection_Ouvrir_Picker_Valeur_Filtre(ByVal p_TextBox As VSFilterTextBox)
        Dim dr_cat As ReflexClient.Common.dsCubeConfig.dtCubeCategorieRow
        If _FormulaireCharge Then
            dr_cat = CType(_dt_CatRef.Rows.Find(p_TextBox.Tag), ReflexClient.Common.dsCubeConfig.dtCubeCategorieRow)
            If dr_cat IsNot Nothing Then
                Selection_Ouvrir_Picker_Valeur_Filtre_Categorie(p_TextBox, dr_cat)
            Else
                If CType(_dt_AxeTemporel.Rows.Find(p_TextBox.Tag), ReflexClient.Common.dsCubeConfig.dtCubeAxeTemporelRow) IsNot Nothing Then
                    Selection_Ouvrir_Picker_Valeur_Filtre_Date(p_TextBox)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lets the user choose a category filter's values from a code/label list and writes the
    ''' resulting filter expression back into the box. Boolean columns use the fixed "boolean" list
    ''' and other columns use their display table; a column with neither opens nothing.
    ''' </summary>
    Private Sub Selection_Ouvrir_Picker_Valeur_Filtre_Categorie(ByVal p_TextBox As VSFilterTextBox, ByVal p_row_cat As ReflexClient.Common.dsCubeConfig.dtCubeCategorieRow)
        Dim lstr_SQLWhere As String
        Dim lstr_DataTableName As String
        Dim lstr_msgErr As String
        Dim lstr_Titre As String
        Dim row_cat_parent As ReflexClient.Common.dsCubeConfig.dtCubeCategorieRow
        Dim lstr_LibParent As String
        Dim lbool_Found As Boolean
        Dim lPicker As frmPickerCodeLib
        Dim lbool_ok As Boolean
        Dim lRectangle As Rectangle
        lstr_msgErr = ""
        lstr_Titre = ""
        lstr_DataTableName = ""
        lstr_LibParent = ""
        lstr_SQLWhere = ""
        lbool_Found = False
        lbool_ok = True
        If p_row_cat.ColumnType = 1 Then
            lstr_DataTableName = "boolean"
        Else
            lstr_DataTableName = p_row_cat.DisplayTable
        End If
        If Not String.IsNullOrEmpty(lstr_DataTableName) Then
            ' These two tables are narrowed by Typ_Generique: quoted for typ_generique, unquoted
            ' for id_meta_list. Other tables may be narrowed by a parent field instead.
            If p_row_cat.DisplayTable = "crmk_generique" Then
                lstr_SQLWhere = "typ_generique='" & p_row_cat.Typ_Generique & "'"
            ElseIf p_row_cat.DisplayTable = "crmp_meta_list_elt" Then
                lstr_SQLWhere = "id_meta_list=" & p_row_cat.Typ_Generique
            Else
                ' A column with a parent field lists values under one parent only. Some box tagged
                ' with that parent must hold exactly one value, which becomes "JoinParent=value"
                ' through SqlTools.PrepareString. An empty parent box, a multi-value box or no
                ' such box each show an error and open no picker. Messages use the parent's long
                ' name, or the raw field name when the parent is not in the category table.
                If Not String.IsNullOrEmpty(p_row_cat.ParentFieldName) Then
                    row_cat_parent = _dt_CatRef.FindByFieldName(p_row_cat.ParentFieldName)
                    If row_cat_parent IsNot Nothing Then
                        lstr_LibParent = row_cat_parent.LongName
                    Else
                        lstr_LibParent = p_row_cat.ParentFieldName
                    End If
                    Dim i As Integer
                    ' The bounds are inclusive, so boxes 0 through _ctMaxFiltre are scanned, and
                    ' the first box tagged with the parent decides.
                    For i = 0 To _ctMaxFiltre
                        If Not String.IsNullOrEmpty(_tab_txt_Filtre(i).Tag) AndAlso _tab_txt_Filtre(i).Tag.ToString = p_row_cat.ParentFieldName Then
                            If String.IsNullOrEmpty(_tab_txt_Filtre(i).BoxText) Then
                                lstr_msgErr = _oLocal.GetText(Asy.IdRes, "_#0702", "'%1' doit être renseigné.", lstr_LibParent)
                                lstr_Titre = Me.Text
                                _WinBox.AffMsg_Erreur(lstr_msgErr, lstr_Titre)
                                Exit Sub
                            Else
                                If _tab_txt_Filtre(i).ContainsUniqueValue = False Then
                                    lstr_msgErr = _oLocal.GetText(Asy.IdRes, "_#0647", "'%1' doit être une valeur unique.", lstr_LibParent)
                                    lstr_Titre = Me.Text
                                    _WinBox.AffMsg_Erreur(lstr_msgErr, lstr_Titre)
                                    Exit Sub
                                Else
                                    lstr_SQLWhere = p_row_cat.JoinParent & "=" & SqlTools.PrepareString(_tab_txt_Filtre(i).BoxText, True)
                                    lbool_Found = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If lbool_Found = False Then
                        lstr_msgErr = _oLocal.GetText(Asy.IdRes, "_#0703", "'%1' doit être sélectionné dans un des filtres.", lstr_LibParent)
                        lstr_Titre = Me.Text
                        _WinBox.AffMsg_Erreur(lstr_msgErr, lstr_Titre)
                        Exit Sub
                    End If
                End If
            End If
            With p_TextBox
                .Validate()

                lPicker = New frmPickerCodeLib
                lPicker._DataTableName = lstr_DataTableName
                lPicker._SelectionLibelle = False
                ' The current box text becomes the picker's starting filter expression.
                lPicker._FilterExpression = .BoxText
                lPicker._Libelle_Liste = .LabelText

                ' Boolean lists are filled locally and allow one choice. Database lists come from
                ' Fill_Liste_CodeLibelle with the where clause built above and allow several
                ' choices, with integer codes for fields starting with "id".
                If p_row_cat.ColumnType = 1 Then
                    Construction_Remplir_Liste_CodeLibelle_Boolean(lPicker.ds_ListeCodes)
                    lPicker._SelectionMultiplePermise = False
                Else
                    If p_row_cat.FieldName.StartsWith("id") Then
                        lPicker._Type_Colonne_Code = eTextBoxColumnType.Integer
                    End If
                    lbool_ok = _App_Cube.Fill_Liste_CodeLibelle(lPicker.ds_ListeCodes, p_row_cat.FieldName, lPicker._DataTableName, lstr_SQLWhere)
                    lPicker._SelectionMultiplePermise = True
                End If

                ' A failed read disposes the picker and shows the localized message followed by
                ' _App_Cube.ErrorMsg, leaving the box unchanged.
                If Not lbool_ok Then
                    lPicker.Dispose()
                    lstr_msgErr = _oLocal.GetText(Asy.IdRes, "_#0833", "Echec de la lecture des données : ")
                    lstr_msgErr &= System.Environment.NewLine & _App_Cube.ErrorMsg
                    lstr_Titre = p_TextBox.LabelText
                    _WinBox.AffMsg_Erreur(lstr_msgErr, lstr_Titre)
                    Exit Sub
                End If

                lRectangle = p_TextBox.RectangleToScreen(p_TextBox.ClientRectangle)
                ' The picker is anchored 16 pixels in from the box's right edge.
                lRectangle.X += (p_TextBox.Width - 16)
                lPicker.Location = lRectangle.Location
                lPicker.Formulaire_Configurer()
                If lPicker.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Select(True, True)
                End If
                ' The box takes back the picker's filter expression whatever the dialog result,
                ' and the recalculation is requested in both cases.
                .BoxText = lPicker._FilterExpression

                lPicker.Dispose()
                Formulaire_Demande_Recalcul()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Picks a date for a temporal-axis box with a calendar shown near the box's right edge.
    ''' </summary>
    Private Sub Selection_Ouvrir_Picker_Valeur_Filtre_Date(ByVal p_TextBox As VSFilterTextBox)
        Dim lPicker As New VSPickerCalendar
        Dim lRectangle As Rectangle
        Dim l_Date As String = ""

        p_TextBox.Validate()

        With lPicker
            .ButtonsVisible = False
            .ShowWeekNumbers = True
            lRectangle = p_TextBox.RectangleToScreen(p_TextBox.ClientRectangle)
            lRectangle.X += (p_TextBox.Width - 16)
            .Location = lRectangle.Location
            ' The calendar starts on the box's date when its text parses. Otherwise it starts on
            ' Date_jour_base, and a parse failure is caught rather than raised.
            If p_TextBox.Text.Length = 0 Then
                .CurrentDate = _oBaseCliente.UserBaseSettings.Date_jour_base
            Else
                Try
                    .CurrentDate = DateTime.Parse(p_TextBox.Text)
                Catch ex As Exception
                    .CurrentDate = _oBaseCliente.UserBaseSettings.Date_jour_base
                End Try
            End If
            If .ShowModal = Windows.Forms.DialogResult.OK Then
                ' Text ending with ":" is kept as a prefix with the chosen date appended, e.g.
                ' "X:" becomes "X:" followed by the date; otherwise the date replaces the text.
                ' Visual Basic's implicit conversion turns the date into text, so its layout
                ' follows the current culture.
                If p_TextBox.Text.EndsWith(":") Then
                    l_Date = p_TextBox.Text & .CurrentDate
                Else
                    l_Date = .CurrentDate
                End If
            End If

            .Dispose()
        End With
        ' A cancelled calendar leaves l_Date empty, so the box and recalculation are left alone.
        ' Otherwise the caret is put at the end of the new text.
        If l_Date.Length > 0 Then
            p_TextBox.BoxText = l_Date
            p_TextBox.SelectionStart = l_Date.Length
            Formulaire_Demande_Recalcul()
        End If

    End Sub
    ''' <summary>
    ''' Shows the advanced-filter dialog configured on this form. Afterwards it recalculates and
    ''' re-lays the selection panel whatever the dialog returned.
    ''' </summary>
    Private Sub Selection_Ouvir_Fenetre_FiltreAvance()
        Dim lfrmFiltreAvance As New frmDialogFiltreAvance

        lfrmFiltreAvance.Formulaire_Configurer(Me)
        lfrmFiltreAvance.ShowDialog()
        lfrmFiltreAvance.Dispose()
        Formulaire_Demande_Recalcul()
        Construction_Agencer_Pan_Selection()
    End Sub
    ''' <summary>
    ''' Returns True when any box tagged with p_FieldName holds a single value. A box with that tag
    ''' but several values is passed over and the scan continues.
    ''' </summary>
    Private Function Selection_Detecter_Valeur_Unique(ByVal p_FieldName As String) As Boolean
        Dim i_Found As Boolean = False
        ' Est-ce qu'on a une valeur unique dans le filtre ?
        Dim j As Integer
        For j = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(_tab_txt_Filtre(j).Tag) AndAlso _tab_txt_Filtre(j).Tag.ToString = p_FieldName Then
                If _tab_txt_Filtre(j).ContainsUniqueValue Then
                    i_Found = True
                    Exit For
                End If
            End If
        Next
        Return i_Found
    End Function
    ''' <summary>
    ''' Resets every selection filter, the temporal range fields and the period options, and moves
    ''' decomposition axes back to the available list. In the company-sheet context box 0 is
    ''' skipped, keeping the company already selected.
    ''' </summary>
    Private Sub Cube_Effacer_Selection()
        Dim j As Integer
        For j = CType(IIf(_Contexte_AppelDepuisFicheSociete, 1, 0), Integer) To _ctMaxFiltre
            _tab_txt_Filtre(j).BoxText = ""
        Next
        txt_FiltreAnneeDeb.BoxText = ""
        txt_FiltreAnneeFin.BoxText = ""
        txt_FiltreTrimestreDeb.BoxText = ""
        txt_FiltreTrimestreFin.BoxText = ""
        txt_FiltreMoisDeb.BoxText = ""
        txt_FiltreMoisFin.BoxText = ""
        txt_FiltreSemDeb.BoxText = ""
        txt_FiltreSemFin.BoxText = ""
        txt_FiltreJourDeb.BoxText = ""
        txt_FiltreJourFin.BoxText = ""
        dat_FiltreDateDu.SetNullDate()
        dat_FiltreDateAu.SetNullDate()

        chk_FiltreNbPeriodes.Checked = False
        ' The period count returns to 1 with no unit chosen, and the reference year returns to the
        ' current one.
        upd_FiltreNbPeriodes.Value = 1
        cbo_FiltreNbPeriodes.SelectedIndex = -1
        chk_FiltrePeriodeEnCours.Checked = False
        rad_AnneeRef_Forcee.Checked = False
        rad_AnneeRef_Encours.Checked = True
        txt_AnneeRef.BoxText = ""
        chk_AnneeACeJour.Checked = False
        chk_AnneeACeJourAuto.Checked = False
        dat_AnneeACeJour.SetNullDate()

        ' Row and column axes are handled alike, level 2 first. A decomposed level 2 is moved out,
        ' and then level 1 is moved out too if flagged. If level 2 holds a field that is not a
        ' decomposition, level 1's flag is cleared, so level 1 stays while level 2 does.
        If _dic_Flag_Decomposition("pan_R2") Then
            Construction_Deplacer_AxeVersDispo(_AxeRow.Cat(2).FieldName, "pan_R2")
        ElseIf _AxeRow.Cat(2).FieldName.Length > 0 Then
            _dic_Flag_Decomposition("pan_R1") = False
        End If
        If _dic_Flag_Decomposition("pan_R1") Then
            Construction_Deplacer_AxeVersDispo(_AxeRow.Cat(1).FieldName, "pan_R1")
        End If
        If _dic_Flag_Decomposition("pan_C2") Then
            Construction_Deplacer_AxeVersDispo(_AxeCol.Cat(2).FieldName, "pan_C2")
        ElseIf _AxeCol.Cat(2).FieldName.Length > 0 Then
            _dic_Flag_Decomposition("pan_C1") = False
        End If
        If _dic_Flag_Decomposition("pan_C1") Then
            Construction_Deplacer_AxeVersDispo(_AxeCol.Cat(1).FieldName, "pan_C1")
        End If

        ' Both panels are re-laid once filters and axes have changed.
        Construction_Agencer_Pan_Selection()
        Construction_Agencer_Pan_Temporel()
    End Sub
    ''' <summary>
    ''' Appends one entry to _Titre_Filtre, two entries per line. The Static istep lasts across
    ''' calls on this form instance. The first entry starts the text with the localized prefix and
    ''' sets istep to 1. A second entry is joined with "; " and raises istep to 2, and a third
    ''' starts a new line and drops istep back to 1.
    ''' </summary>
    Private Sub Cube_Add_FilterText(ByVal p_Filtre As String, ByVal p_Code As String, ByVal p_Lib As String)
        Static istep As Integer = 1

        If _Titre_Filtre.Length > 0 Then
            If istep = 2 Then
                _Titre_Filtre &= vbCrLf
                istep = 1
            Else
                _Titre_Filtre &= "; "
                istep += 1
            End If
        Else
            _Titre_Filtre = _oLocal.GetText(Asy.IdRes, "_#0524", "Sélection") & " : "
            istep = 1
        End If
        ' An empty code leaves out the bracketed part, e.g. filter "X" with label "Y" gives "X Y".
        If p_Code.Length = 0 Then
            _Titre_Filtre &= p_Filtre.TrimEnd & " " & p_Lib.TrimEnd
        Else
            _Titre_Filtre &= p_Filtre.TrimEnd & " [" & Selection_Detecter_Choix_Multiple(p_Code) & "] " & p_Lib.TrimEnd
        End If
    End Sub
    ''' <summary>
    ''' Appends a two-part entry on a line of its own. It leaves the other overload's istep
    ''' untouched.
    ''' </summary>
    Private Sub Cube_Add_FilterText(ByVal p_Filtre1 As String, ByVal p_Code1 As String, ByVal p_Filtre2 As String, ByVal p_code2 As String)
        If _Titre_Filtre.Length > 0 Then
            _Titre_Filtre &= vbCrLf
        Else
            _Titre_Filtre = _oLocal.GetText(Asy.IdRes, "_#0524", "Sélection") & " : "
        End If
        _Titre_Filtre &= p_Filtre1.TrimEnd & " " & p_Code1 & " " & p_Filtre2.TrimEnd & " " & p_code2
    End Sub
    ''' <summary>
    ''' Appends ready-made text on a line of its own, starting the summary with the localized prefix
    ''' when the summary is empty.
    ''' </summary>
    Private Sub Cube_Add_FilterText(ByVal p_Filtre As String)
        If _Titre_Filtre.Length > 0 Then
            _Titre_Filtre &= vbCrLf
        Else
            _Titre_Filtre = _oLocal.GetText(Asy.IdRes, "_#0524", "Sélection") & " : "
        End If
        _Titre_Filtre &= p_Filtre
    End Sub
    ''' <summary>
    ''' Turns a cube level name for p_FieldName into filter text and prefixes "&lt;&gt;" when
    ''' excluding. It then passes both filter arguments by reference to Cube_Filtrer_Donnees, whose
    ''' result is returned.
    ''' </summary>
    Private Function Cube_Filtrer_LevelName(ByVal p_FieldName As String, ByVal p_LevelName As String, ByVal p_Exclure As Boolean, ByRef p_Old_Filter As String, ByRef p_New_Filter As String) As Boolean
        If p_FieldName.StartsWith("Date-") Then
            ' These combined fields must be tested first, since "Date-MMMY" also starts with
            ' "Date-M" and "Date-QQY" with "Date-Q". The first four characters give the year and
            ' the text from the seventh character on gives the period, each read by Val: "2023 -
            ' 07" gives "2023;7".
            If p_FieldName = "Date-MMMY" OrElse p_FieldName = "Date-QQY" Then
                p_New_Filter = Val(p_LevelName.Substring(0, 4)).ToString & ";" & Val(p_LevelName.Substring(6)).ToString
            ElseIf p_FieldName.StartsWith("Date-Q") Then
                p_New_Filter = Val(p_LevelName.Substring(1)).ToString
            ElseIf p_FieldName.StartsWith("Date-M") Then
                p_New_Filter = Val(p_LevelName.Substring(1)).ToString
            ElseIf p_FieldName.StartsWith("Date-W") Then
                ' Level "W00" is filtered as week 53. Other weeks drop the leading letter, e.g.
                ' "W07" gives "7".
                If p_LevelName = "W00" Then
                    p_New_Filter = "53"
                Else
                    p_New_Filter = Val(p_LevelName.Substring(1)).ToString
                End If
            ElseIf p_FieldName.StartsWith("Date-D") Then
                ' Day levels drop their first three characters, and Val reads the rest.
                p_New_Filter = Val(p_LevelName.Substring(3)).ToString
            ElseIf p_FieldName.StartsWith("Date-C") Then
                ' Calendar levels carry yyyyMMdd after one leading character. For example,
                ' "C20240315" becomes 15 March 2024 and is then written as ISO text by
                ' DateTimeTools.DateTimeToISO. CInt or the Date constructor throws on text that
                ' does not fit this layout.
                p_New_Filter = DateTimeTools.DateTimeToISO(New Date(CInt(p_LevelName.Substring(1, 4)), CInt(p_LevelName.Substring(5, 2)), CInt(p_LevelName.Substring(7, 2))))
            Else
                p_New_Filter = Val(p_LevelName).ToString
            End If
        Else
            ' Other fields keep the name as text with ":" and ";" escaped by a backslash. A name
            ' such as "A;B" therefore stays one value instead of being split on the separator used
            ' in filter text.
            p_New_Filter = p_LevelName.Replace(":", "\:").Replace(";", "\;")
        End If
        If p_Exclure Then p_New_Filter = "<>" & p_New_Filter

        Return Cube_Filtrer_Donnees(p_FieldName, p_Old_Filter, p_New_Filter)
    End Function
#End Region
End Class
