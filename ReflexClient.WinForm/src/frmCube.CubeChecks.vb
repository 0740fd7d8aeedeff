' Sets up the cube form's filters, checks its input and shapes its display before a calculation.
' The opportunity filter and text-box selection builders write SQL fragments and filter captions
' into the shared cube view `_App_Cube`. The check routines read the category slots of the row
' axis `_AxeRow` and the column axis `_AxeCol`. On failure they return False with the reason left
' in `_Msg_Controle`, and they set the `_flag_Calcul_Forcer_Sum_*` flags to force subtotal rows
' when a setting needs them. The remaining routines configure the `_oCube` fonts and titles and
' add one SUM subtotal calc per selected measure, in the measures' position order.
Imports ReflexClient.Common
Imports Common_Des.VB_OutilDesktop
Imports Common_Ope.VB_Util

Imports CalreVo
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports CalreVo.Common
Imports ReflexCube
Imports ReflexClient.AppLayer



Partial Public Class frmCube
    Inherits Form

    '### PROPRIETES ####################################################<Subs et fonctions>

    Private Sub Cube_Parametrer_Filtres_Opportunites()
        Dim l_FiltreSpecif_Opport_Etape_List As String
        Dim l_Vue_Filtre As claAppCubeAbstract
        Dim l_Probabilite As Integer
        Dim l_Probabilite_Filter As String
        Dim l_list_etat As String

        l_Vue_Filtre = _App_Cube

        'Parametrer les choix de filtre sur état d'opportunité:
        If (Not chk_Opport_Ouvert.Checked OrElse Not chk_Opport_Gagne.Checked _
        OrElse Not chk_Opport_Perdu.Checked OrElse Not chk_Opport_Abandon.Checked) Then
            'Default value
            l_list_etat = ""
            If chk_Opport_Ouvert.Checked Then
                l_Vue_Filtre.FiltreSpecif_Opport_Etat = ",0"
                l_list_etat &= "," & _oLocal.GetText(Asy.IdRes, "_#1340", "ouvertes")
            End If
            If chk_Opport_Gagne.Checked Then
                l_Vue_Filtre.FiltreSpecif_Opport_Etat &= ",5"
                l_list_etat &= "," & _oLocal.GetText(Asy.IdRes, "_#1341", "gagnées")
            End If
            If chk_Opport_Perdu.Checked Then
                l_Vue_Filtre.FiltreSpecif_Opport_Etat &= ",4"
                l_list_etat &= "," & _oLocal.GetText(Asy.IdRes, "_#1342", "perdues")
            End If
            If chk_Opport_Abandon.Checked Then
                ' The abandon box maps to two state codes, 3 and 6.
                l_Vue_Filtre.FiltreSpecif_Opport_Etat &= ",3,6"
                l_list_etat &= "," & _oLocal.GetText(Asy.IdRes, "_#1343", "abandonnées")
            End If
            ' Nothing is trimmed or captioned when no box is checked, since l_list_etat is then
            ' still empty.
            If l_list_etat.Length > 0 Then
                l_Vue_Filtre.FiltreSpecif_Opport_Etat = l_Vue_Filtre.FiltreSpecif_Opport_Etat.Substring(1) 'remove start comma
                Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1344", "Opportunités") & " " & l_list_etat.Substring(1))
            End If
        End If

        'Parametrer les choix de filtre sur étape de vente:
        If cbo_Opport_Etape.SelectedIndex > 0 Then
            l_FiltreSpecif_Opport_Etape_List = "t33.num_ordre >= " & cbo_Opport_Etape.SelectedValueMember.ToString()
            l_Vue_Filtre.FiltreSpecif_Opport_Etape = l_FiltreSpecif_Opport_Etape_List
            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1345", "A partir de l'étape de vente '%1'", CStr(cbo_Opport_Etape.SelectedDisplayMember)))
            ' The step filter needs the current-step category, so it is added to the view's
            ' category list once, without duplicates.
            If Not (l_Vue_Filtre.ListeCat.Contains("id_etape_courante")) Then
                l_Vue_Filtre.ListeCat.Add("id_etape_courante")
            End If
        End If
        'Parametrer les choix de filtre sur probabilite:
        If trk_Opport_Probabilite.Value > 0 Then
            ' Integer division rounds down to a multiple of 5, e.g. a slider value of 37 gives
            ' "t8.probabilite >= 35".
            l_Probabilite = (trk_Opport_Probabilite.Value \ 5) * 5
            l_Probabilite_Filter = l_Probabilite.ToString
            l_Vue_Filtre.FiltreSpecif_Opport_Probabilite = "t8.probabilite >= " & l_Probabilite_Filter
            Cube_Add_FilterText(_oLocal.GetText(Asy.IdRes, "_#1346", "% Estimation de réussite") & " >= " & l_Probabilite_Filter)
        End If

        l_Vue_Filtre = Nothing
    End Sub

    Private Function Selection_Construire_SQL_TextBox(p_FilterTextBox As CalreVo.Controls.VSFilterTextBox) As Boolean
        Dim l_Vue As claAppCubeAbstract
        Dim l_FieldName_Code As String
        Dim l_Filter As String

        l_Vue = _App_Cube

        l_FieldName_Code = p_FilterTextBox.Tag.ToString

        ' The box needs its SQL column name before BuildFilter runs, so the column is resolved
        ' from the field code first.
        p_FilterTextBox.ColumnName = Selection_Get_ColumnName_From_FieldName(l_FieldName_Code)

        ' The token "n_a" selects empty values and "<>n_a" selects non-empty values, in any case
        ' and with any spaces, e.g. "<> N_A". These bypass the box's parser.
        If p_FilterTextBox.BoxText.ToLower = "n_a" Then
            l_Filter = p_FilterTextBox.ColumnName & " IS NULL"
        ElseIf p_FilterTextBox.BoxText.ToLower.Replace(" ", "") = "<>n_a" Then
            l_Filter = p_FilterTextBox.ColumnName & " IS NOT NULL"
        Else
            If Not p_FilterTextBox.BuildFilter Then
                _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0834", "La sélection sur la catégorie %1 n'est pas conforme.", p_FilterTextBox.LabelText)
                Return False
            End If
            l_Filter = p_FilterTextBox.Filter
        End If

        ' The clause is recorded only after a successful parse. The caption and the filtered flag
        ' of the field are then updated with the raw box text.
        l_Vue.list_Filtre_Selection.Add(New claElement(l_FieldName_Code, l_Filter, False))
        Cube_Add_FilterText(p_FilterTextBox.LabelText, p_FilterTextBox.BoxText, "")
        Cube_Basculer_Flag_IsFiltered(l_FieldName_Code, p_FilterTextBox.BoxText, p_FilterTextBox.ContainsUniqueValue)
        Return True
    End Function

    Private Function Cube_Get_Annees_Catégories_Y(ByRef p_AnneeDeb As Integer, ByRef p_AnneeFin As Integer) As Boolean

        Dim l_anneeRef As Integer

        p_AnneeDeb = 0
        p_AnneeFin = 0

        ' The reference year is either forced in the table configuration or taken from the current
        ' date of the database.
        If _WinCube.Doc.ConfigTableau.AnneeRef_Forcee Then
            l_anneeRef = _WinCube.Doc.ConfigTableau.AnneeRef
        Else
            l_anneeRef = _oBaseCliente.UserBaseSettings.Date_jour_base.Year
        End If

        'Puisque l'exercice comptable est différent de l'année civile, on prend les catégories en compte :
        If Cube_Existe_Categorie("Date-Y0-Y1-Y2") Then       '3 années demandées
            p_AnneeDeb = l_anneeRef - 2
            p_AnneeFin = l_anneeRef
        ElseIf Cube_Existe_Categorie("Date-Y0-Y1") Then      '2 années demandées
            p_AnneeDeb = l_anneeRef - 1
            p_AnneeFin = l_anneeRef
        ElseIf Cube_Existe_Categorie("Date-Y0") Then         '1 année demandée : année N
            p_AnneeDeb = l_anneeRef
            p_AnneeFin = l_anneeRef
        ElseIf Cube_Existe_Categorie("Date-Y1") Then         '1 année demandée : année N-1
            p_AnneeDeb = l_anneeRef - 1
            p_AnneeFin = l_anneeRef - 1
        ElseIf Cube_Existe_Categorie("Date-Y2") Then         '1 année demandée : année N-2
            p_AnneeDeb = l_anneeRef - 2
            p_AnneeFin = l_anneeRef - 2
        End If

        'Prise en compte de l'exercice comptable qui est décalé par rapport à l'année civile :
        If _WinCube.Doc.ConfigTableau.Exercice_Mois > 0 Then
            p_AnneeDeb -= 1
        ElseIf _WinCube.Doc.ConfigTableau.Exercice_Mois < 0 Then
            p_AnneeFin += 1
        End If

        Return p_AnneeDeb > 0

    End Function

    Private Function Cube_Existe_Categorie(p_code As String) As Boolean

        If _AxeCol.Cat(0).FieldName = p_code OrElse _
           _AxeCol.Cat(1).FieldName = p_code OrElse _
           _AxeCol.Cat(2).FieldName = p_code OrElse _
           _AxeRow.Cat(0).FieldName = p_code OrElse _
           _AxeRow.Cat(1).FieldName = p_code OrElse _
           _AxeRow.Cat(2).FieldName = p_code Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function Cube_Existe_Categorie_Seule_Sur_Axe(p_code As String) As Boolean

        ' If the code is at column level 1 but other column levels are filled, the result is False
        ' and the row axis is not examined.
        If _AxeCol.Cat(0).FieldName = p_code Then
            If String.IsNullOrEmpty(_AxeCol.Cat(1).FieldName) AndAlso _
               String.IsNullOrEmpty(_AxeCol.Cat(2).FieldName) Then                'ONLY FIRST COLUMNAXIS CATEGORY IS FILLED
                Return True
            Else
                Return False
            End If
        ElseIf _AxeRow.Cat(0).FieldName = p_code AndAlso _
               String.IsNullOrEmpty(_AxeRow.Cat(1).FieldName) AndAlso _
               String.IsNullOrEmpty(_AxeRow.Cat(2).FieldName) Then            'ONLY FIRST ROWAXIS CATEGORY IS FILLED
            Return True
        Else
            Return False
        End If

    End Function

    Private Function Cube_Existe_Categorie_Mesure() As Boolean

        Return _AxeCol.Contains_MeasureField OrElse _AxeRow.Contains_MeasureField

    End Function

    Private Function Cube_Existe_Categorie_Date() As Boolean

        Return _AxeCol.Contains_DateField OrElse _AxeRow.Contains_DateField

    End Function

    ''' <summary>
    ''' Only the three column-axis levels are tested here.
    ''' </summary>
    Private Function Cube_Existe_Categorie_Date_Score() As Boolean

        If (Cube_Est_Categorie_Date_Score(_AxeCol.Cat(0).FieldName) OrElse _
           Cube_Est_Categorie_Date_Score(_AxeCol.Cat(1).FieldName) OrElse _
           Cube_Est_Categorie_Date_Score(_AxeCol.Cat(2).FieldName)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function Cube_Existe_Categories_Semaine_Jour() As Boolean
        ' When the column axis holds a week category, only the column axis decides. A row axis
        ' pair is then not looked at.
        If (_AxeCol.Cat(0).FieldName = "Date-W" OrElse _
            _AxeCol.Cat(1).FieldName = "Date-W" OrElse _
            _AxeCol.Cat(2).FieldName = "Date-W") Then
            If (_AxeCol.Cat(0).FieldName = "Date-D" OrElse _
                _AxeCol.Cat(1).FieldName = "Date-D" OrElse _
                _AxeCol.Cat(2).FieldName = "Date-D") Then
                Return True
            Else
                Return False
            End If
        ElseIf (_AxeRow.Cat(0).FieldName = "Date-W" OrElse _
             _AxeRow.Cat(1).FieldName = "Date-W" OrElse _
             _AxeRow.Cat(2).FieldName = "Date-W") AndAlso _
            (_AxeRow.Cat(0).FieldName = "Date-D" OrElse _
             _AxeRow.Cat(1).FieldName = "Date-D" OrElse _
             _AxeRow.Cat(2).FieldName = "Date-D") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Cube_Est_Sur_Annee_Unique() As Boolean

        If Cube_Existe_Categorie("Date-Y0") OrElse Cube_Existe_Categorie("Date-Y1") OrElse Cube_Existe_Categorie("Date-Y2") Then
            Return True
        ElseIf _App_Cube.Criteres_Date.Filtre_Est_Sur_Annee_Unique() Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function Cube_Est_Categorie_Date_Score(p_code As String) As Boolean

        If p_code = "Date-Y" OrElse p_code.StartsWith("Date-Y0-") OrElse p_code.StartsWith("Date-Q") OrElse p_code.StartsWith("Date-M") Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub Cube_Get_SortValues_Total(ByRef p_tab_Valeurs As List(Of String))
        If p_tab_Valeurs(0).Length > 0 Then
            p_tab_Valeurs.Add("LEVEL-SUM")
        Else
            p_tab_Valeurs(0) = "LEVEL-SUM"
        End If

    End Sub

    Private Function Cube_Controle_global_saisie() As Boolean

        Dim l_Msg_Capt As String
        Dim l_msg_Err As String

        l_Msg_Capt = _oLocal.GetText(Asy.IdRes, "_#0539", "Calcul du cube")

        ' Par défaut, on ne force pas le calcul de la ligne de total intermédiaires ou globale
        _flag_Calcul_Forcer_Sum_R0 = False
        _flag_Calcul_Forcer_Sum_R1 = False
        _flag_Calcul_Forcer_Sum_R_Report = False

        ' Si on à choisi une mesure, on construit les valeurs
        If Cube_Existe_Categorie_Mesure() AndAlso _dt_MesureSelect.Count = 0 Then
            l_msg_Err = _oLocal.GetText(Asy.IdRes, "_#0641", "La liste des mesures est vide")
            l_msg_Err &= vbCrLf & _oLocal.GetText(Asy.IdRes, "_#1724", "Voulez-vous définir la liste des mesures à afficher ?")
            If _WinBox.AffMsg_Question_YesNo(l_msg_Err, l_Msg_Capt, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            End If

            Formulaire_Ouvrir_Fenetre_Mesures(False)

        End If

        ' The current field name of every level is copied into FieldName_NEXT on both axes. The
        ' row axis bound is used for both, so both axes are expected to have the same number of
        ' levels.
        For l_i As Integer = 0 To _AxeRow.Cat.GetUpperBound(0)
            _AxeRow.Cat(l_i).FieldName_NEXT = _AxeRow.Cat(l_i).FieldName
            _AxeCol.Cat(l_i).FieldName_NEXT = _AxeCol.Cat(l_i).FieldName
        Next

        ' Level 1 is required on each axis, and level 2 is required whenever level 3 is filled.
        ' Category compatibility and the row-limit rules are checked only after these pass.
        If _AxeCol.Cat(0).lbl_LongName.Text.Length = 0 Then
            _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0530", "La donnée en colonne au niveau 1 est manquante")
            Return False
        ElseIf _AxeRow.Cat(0).lbl_LongName.Text.Length = 0 Then
            _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0531", "La donnée en ligne au niveau 1 est manquante")
            Return False
        ElseIf _AxeCol.Cat(1).lbl_LongName.Text.Length = 0 AndAlso _AxeCol.Cat(2).lbl_LongName.Text.Length > 0 Then
            _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0532", "La donnée en colonne au niveau 2 est manquante")
            Return False
        ElseIf _AxeRow.Cat(1).lbl_LongName.Text.Length = 0 AndAlso _AxeRow.Cat(2).lbl_LongName.Text.Length > 0 Then
            _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0533", "La donnée en ligne au niveau 2 est manquante")
            Return False
        ElseIf Not Coherence_Compatibilite_Categories() Then
            Return False
        ElseIf Not Cube_Controle_Limitation_NbLignes() Then
            Return False
        End If

        ' Ranking with two or more row levels works on level-1 subtotals. It fails if that
        ' subtotal cannot be shown, and forces its calculation when the user left it unticked.
        If _WinCube.Doc.ConfigTableau.Classement AndAlso _AxeRow.Cat(1).lbl_LongName.Text.Length > 0 Then

            If Not _AxeRow.Cat(0).ChkSumVisible Then 'Peu probable...
                _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#1224", "Impossible d'appliquer le classement.") & vbCrLf & _Msg_Sum_R0_NOT_Visible
                Return False
            End If

            If Not _AxeRow.Cat(0).chk_Sum.Checked Then
                _flag_Calcul_Forcer_Sum_R0 = True
            End If

        End If

        Return True

    End Function

    Private Function Cube_Controle_mesures_externes() As Boolean


        If Not _oBag.UserLicence.Option_Mesures_Externes Then
            _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#1952", "Vous ne disposez pas de la licence nécessaire à l'emploi des mesures externes.")
            Return False
        ElseIf String.IsNullOrWhiteSpace(_WinCube.Doc.Serial_Data) Then
            If _WinCube.Peut_sauvegarder_modele_cube Then
                _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#1953", "Avant d'employer des mesures externes, vous devez enregistrer votre modèle et intégrer ces données dans le modèle.")
            Else
                _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#2106", "Ce modèle exploite des données externes, mais le propriétaire de ce modèle n'a pas encore intégré ces données.")
            End If
            Return False
        End If


        Return True

    End Function

    Private Function Cube_Controle_Limitation_NbLignes() As Boolean

        Dim l_Msg_Capt As String
        Dim l_Msg As String

        l_Msg_Capt = _oLocal.GetText(Asy.IdRes, "_#0539", "Calcul du cube")
        l_Msg = _oLocal.GetText(Asy.IdRes, "_#0630", "Une limitation du nombre de lignes a été activée dans la fenêtre de configuration.")
        l_Msg &= vbCrLf & _oLocal.GetText(Asy.IdRes, "_#1696", "Impossible d'appliquer cette limitation") & " : "


        ' The global limit needs the report total row, and with two or more row levels it also
        ' needs the level-1 subtotal.
        If _WinCube.Doc.ConfigTableau.LimiterLignes Then
            If _AxeRow.Cat(1).lbl_LongName.Text.Length > 0 Then

                If Not _AxeRow.Cat(0).ChkSumVisible Then
                    _Msg_Controle = l_Msg & vbCrLf & _Msg_Sum_R0_NOT_Visible
                    Return False
                End If

                If Not _AxeRow.Cat(0).chk_Sum.Checked Then
                    _flag_Calcul_Forcer_Sum_R0 = True
                End If
            End If

            If Not _AxeRow.ChkSumReportVisible Then
                _Msg_Controle = l_Msg & vbCrLf & _Msg_Sum_R_Report_NOT_Visible
                Return False
            End If

            If Not _AxeRow.Chk_Sum_Report.Checked Then
                _flag_Calcul_Forcer_Sum_R_Report = True
            End If
        End If

        ' The level-1 limit applies only when row level 2 exists. It always needs the level-1
        ' subtotal, and it needs the level-2 subtotal too when level 3 is a real category rather
        ' than "measure".
        If _AxeRow.Cat(1).lbl_LongName.Text.Length > 0 AndAlso _WinCube.Doc.ConfigTableau.LimiterLignes_1 Then
            If _AxeRow.Cat(2).lbl_LongName.Text.Length > 0 AndAlso _AxeRow.Cat(2).FieldName <> "measure" Then


                If Not _AxeRow.Cat(1).ChkSumVisible Then
                    _Msg_Controle = l_Msg & vbCrLf & _Msg_Sum_R1_NOT_Visible
                    Return False
                End If

                If Not _AxeRow.Cat(1).chk_Sum.Checked Then
                    _flag_Calcul_Forcer_Sum_R1 = True
                End If
            End If

            If Not _AxeRow.Cat(0).ChkSumVisible Then
                _Msg_Controle = l_Msg & vbCrLf & _Msg_Sum_R0_NOT_Visible
                Return False
            End If

            If Not _AxeRow.Cat(0).chk_Sum.Checked Then
                _flag_Calcul_Forcer_Sum_R0 = True
            End If
        End If

        ' The level-2 limit applies only when row level 3 exists and needs the level-2 subtotal.
        If _AxeRow.Cat(2).lbl_LongName.Text.Length > 0 AndAlso _WinCube.Doc.ConfigTableau.LimiterLignes_2 Then

            If Not _AxeRow.Cat(1).ChkSumVisible Then
                _Msg_Controle = l_Msg & vbCrLf & _Msg_Sum_R1_NOT_Visible
                Return False
            End If


            If Not _AxeRow.Cat(1).chk_Sum.Checked Then
                _flag_Calcul_Forcer_Sum_R1 = True
            End If
        End If

        Return True

    End Function


    Private Sub Cube_Parametrer_Polices()

        Dim l_FontName As String
        Dim l_Cube_FontName As String

        l_FontName = "Verdana"        'Default font Name for cube titles
        l_Cube_FontName = "Microsoft Sans Serif"

        With _oCube
            ' A title size of -1 selects the defaults: 8 pt cells and column axis, 12 pt title, 10
            ' pt subtitle. Otherwise the sizes come from the configuration and the subtitle is 2
            ' pt smaller than the title, e.g. title 14 gives subtitle 12.
            If _WinCube.Doc.ConfigTableau.TitleFontSize = -1 Then
                .SetDefaultFont(New Drawing.Font(l_Cube_FontName, 8, FontStyle.Regular))
                .SetColumnAxisFont(New Drawing.Font(l_Cube_FontName, 8, FontStyle.Regular))
                .Title.TextFont = New Drawing.Font(l_FontName, 12, FontStyle.Regular)
                .SubTitle.TextFont = New Drawing.Font(l_FontName, 10, FontStyle.Regular)
            Else
                .SetDefaultFont(New Drawing.Font(l_Cube_FontName, _WinCube.Doc.ConfigTableau.CellFontSize, FontStyle.Regular))
                .SetColumnAxisFont(New Drawing.Font(l_Cube_FontName, _WinCube.Doc.ConfigTableau.ColumnAxisFontSize, FontStyle.Regular))
                .Title.TextFont = New Drawing.Font(l_FontName, _WinCube.Doc.ConfigTableau.TitleFontSize, FontStyle.Regular)
                .SubTitle.TextFont = New Drawing.Font(l_FontName, _WinCube.Doc.ConfigTableau.TitleFontSize - 2, FontStyle.Regular)
            End If
            ' The empty-cube text and the axis labels reuse the title font, and the axis title
            ' text is a bold copy of it at the same size.
            .EmptyCubeText.TextFont = .Title.TextFont
            .AxisTitle.LabelFont = .Title.TextFont
            .AxisTitle.TextFont = New Drawing.Font(.Title.TextFont.Name, .Title.TextFont.Size, FontStyle.Bold)
        End With

    End Sub


    Private Sub Cube_Parametrer_Titre()

        Dim l_CubeTitle_Contains_MeasureField As Boolean
        Dim l_CubeTitle_Contains_DateField As Boolean
        Dim l_CubeTitle_Contains_DateAxisName As Boolean
        Dim l_i As Integer

        l_CubeTitle_Contains_MeasureField = False
        l_CubeTitle_Contains_DateField = False
        l_CubeTitle_Contains_DateAxisName = False

        With _oCube

            .Title.Text = _App_Cube.Info.TitreCube
            If _Titre_Mesure.Length > 0 Then
                .Title.Text &= " " & _oLocal.GetText(Asy.IdRes, "_#1697", "en %1", _Titre_Mesure)
            End If

            'Définir le titre principal des axes horizontal et vertical
            For l_i = 0 To _AxeRow.Cat.GetUpperBound(0)
                If _AxeRow.Cat(l_i).IsFilled AndAlso Not _AxeRow.Cat(l_i).IsMeasureField Then
                    'C'est le cas pour les observations par rapport à un relevé d'opportunités
                    If _AxeRow.Cat(l_i).IsDateField Then
                        l_CubeTitle_Contains_MeasureField = True
                    Else
                        If l_CubeTitle_Contains_MeasureField = True And l_CubeTitle_Contains_DateAxisName = False Then
                            .AxisTitle.Text &= " (" & _App_Cube.Get_Libelle_Categorie_Condense(_WinCube.Doc.ConfigTableau.AxeTemporelName) & ")"
                            l_CubeTitle_Contains_DateAxisName = True
                        End If
                    End If

                    If .AxisTitle.Text.Length > 0 Then
                        .AxisTitle.Text &= ", "
                    End If
                    .AxisTitle.Text &= _App_Cube.Get_Libelle_Categorie_Court(_AxeRow.Cat(l_i).FieldName)
                End If
            Next

            ' Column labels go into Text2. A pending temporal name from the row axis is still
            ' written into Text, while a column date category puts the name into Text2 before the
            ' next column label.
            For l_i = 0 To _AxeCol.Cat.GetUpperBound(0)
                If _AxeCol.Cat(l_i).IsFilled AndAlso Not _AxeCol.Cat(l_i).IsMeasureField Then
                    'C'est le cas pour les observations par rapport à un relevé d'opportunités
                    If _AxeCol.Cat(l_i).IsDateField Then
                        l_CubeTitle_Contains_DateField = True
                    ElseIf l_CubeTitle_Contains_MeasureField = True And l_CubeTitle_Contains_DateAxisName = False Then
                        .AxisTitle.Text &= " (" & _App_Cube.Get_Libelle_Categorie_Condense(_WinCube.Doc.ConfigTableau.AxeTemporelName) & ")"
                        l_CubeTitle_Contains_DateAxisName = True
                    ElseIf l_CubeTitle_Contains_DateField = True And l_CubeTitle_Contains_DateAxisName = False Then
                        .AxisTitle.Text2 &= " (" & _App_Cube.Get_Libelle_Categorie_Condense(_WinCube.Doc.ConfigTableau.AxeTemporelName) & ")"
                        l_CubeTitle_Contains_DateAxisName = True
                    End If

                    If .AxisTitle.Text2.Length > 0 Then
                        .AxisTitle.Text2 &= ", "
                    End If
                    .AxisTitle.Text2 &= _App_Cube.Get_Libelle_Categorie_Court(_AxeCol.Cat(l_i).FieldName)
                End If
            Next

            ' If no later label triggered it, the temporal axis name is added at the end, with the
            ' column axis taking priority over the row axis.
            If l_CubeTitle_Contains_DateField = True And l_CubeTitle_Contains_DateAxisName = False Then
                .AxisTitle.Text2 &= " (" & _App_Cube.Get_Libelle_Categorie_Condense(_WinCube.Doc.ConfigTableau.AxeTemporelName) & ")"
            ElseIf l_CubeTitle_Contains_MeasureField = True And l_CubeTitle_Contains_DateAxisName = False Then
                .AxisTitle.Text &= " (" & _App_Cube.Get_Libelle_Categorie_Condense(_WinCube.Doc.ConfigTableau.AxeTemporelName) & ")"
            End If


            ' The analysis date line appears only when the reference date differs from today, and
            ' the fiscal-year caption only when a month offset is set.
            If _App_Cube.Date_Reference <> Today Then
                .SubTitle.Text = _oLocal.GetText(Asy.IdRes, "_#1546", "Analyse à la date du %1", CStr(_App_Cube.Date_Reference)) & vbCrLf
            End If
            .SubTitle.Text &= _Titre_Filtre

            If _WinCube.Doc.ConfigTableau.Exercice_Mois <> 0 Then
                .SubTitle.Text &= _WinCube.Get_Libelle_Exercice_Comptable()
            End If

        End With

    End Sub

    Private Sub Cube_Parametrer_SousTotal_ColumnAxis_Liste(p_UpFieldName As String, p_Level As Integer)

        Cube_Parametrer_SousTotal_Liste(p_UpFieldName, p_Level, False, True, True, False)

    End Sub

    Private Sub Cube_Parametrer_SousTotal_ColumnAxis_Liste_Par_Mesure(p_UpFieldName As String, p_Level As Integer)

        Cube_Parametrer_SousTotal_Liste(p_UpFieldName, p_Level, False, True, True, True)

    End Sub

    Private Sub Cube_Parametrer_SousTotal_ColumnAxis_Liste_Invisible(p_UpFieldName As String, p_Level As Integer)

        Cube_Parametrer_SousTotal_Liste(p_UpFieldName, p_Level, False, False, False, False)

    End Sub

    Private Sub Cube_Parametrer_SousTotal_RowAxis_Liste(p_UpFieldName As String, p_flag_AvecScore As Boolean, p_flag_AvecHighlight As Boolean)

        Cube_Parametrer_SousTotal_Liste(p_UpFieldName, -1, p_flag_AvecScore, p_flag_AvecHighlight, True, False)

    End Sub

    Private Sub Cube_Parametrer_SousTotal_RowAxis_Liste_Invisible(p_UpFieldName As String)

        Cube_Parametrer_SousTotal_Liste(p_UpFieldName, -1, False, False, False, False)

    End Sub

    Private Sub Cube_Parametrer_SousTotal_Liste(p_UpFieldName As String, p_Level_MesuresCalculees As Integer, p_flag_AvecScore As Boolean, p_flag_AvecHighlight As Boolean, _
                                                            p_flag_Visible As Boolean, _
                                                            p_flag_Par_Mesure As Boolean)

        Dim l_i As Integer
        Dim l_Point_Row As DataRow()
        Dim l_row As dsCubeConfig.dtCubeMesureSelectRow

        ' The empty filter keeps every row, and the second argument sorts them by the position
        ' column.
        l_Point_Row = _dt_MesureSelectFull.Select("", _dt_MesureSelectFull.PositionColumn.ColumnName)

        For l_i = 0 To l_Point_Row.Length - 1
            l_row = CType(l_Point_Row(l_i), dsCubeConfig.dtCubeMesureSelectRow)
            If l_row.IsCalc Then
                Cube_Parametrer_SousTotal_Liste_Mesure_Calc(l_row, p_UpFieldName, p_Level_MesuresCalculees, p_flag_AvecScore, p_flag_AvecHighlight, p_flag_Visible, p_flag_Par_Mesure)
            Else
                Cube_Parametrer_SousTotal_Liste_Mesure_Simple(l_row, p_UpFieldName, p_Level_MesuresCalculees, p_flag_AvecScore, p_flag_AvecHighlight, p_flag_Visible, p_flag_Par_Mesure)
            End If

        Next


    End Sub

    Private Sub Cube_Parametrer_SousTotal_Liste_Mesure_Simple(p_row_mesure_select As dsCubeConfig.dtCubeMesureSelectRow, p_UpFieldName As String, p_Level_MesuresCalculees As Integer, _
                                                                           p_flag_AvecScore As Boolean, p_flag_AvecHighlight As Boolean, p_flag_Visible As Boolean, _
                                                                           p_flag_Par_Mesure As Boolean)
        Dim l_rowMesureSelected As dsCubeConfig.dtCubeMesureRow
        Dim l_rowMesureRef As dsCubeConfig.dtCubeMesureRow
        Dim l_calc As VSCubeCalc
        Dim l_grp_Mesure As String

        l_rowMesureSelected = Nothing
        l_rowMesureRef = Nothing

        ' Both measure rows start as Nothing and are read after this call, so this call must
        ' supply the selected measure row and its reference row.
        _dt_MesureRef.FindSelectedMeasures(p_row_mesure_select, l_rowMesureSelected, l_rowMesureRef)

        l_calc = New VSCubeCalc
        With l_calc
            .UpFieldName = p_UpFieldName
            .Operat = "SUM"
            .IsTotal = True
            ' A per-measure calc targets the measure at level 0 through WantedCode0 and at any
            ' other level through WantedCode1.
            If p_flag_Par_Mesure Then
                If p_Level_MesuresCalculees = 0 Then
                    .WantedCode0 = p_row_mesure_select.CubeName
                Else
                    .WantedCode1 = p_row_mesure_select.CubeName
                End If
            End If

            .CalcName = Cube_Parametrer_SousTotal_Liste_Texte(l_rowMesureSelected, l_rowMesureRef, p_UpFieldName)
            .CalcCode = Cube_Parametrer_Code_Total_Mesure(p_row_mesure_select.CubeName)
            .MeasureCubeName = p_row_mesure_select.CubeName
            ' A generic measure takes its style from the reference row, and any other measure from
            ' its own row. The resulting style id is written back to the selection row.
            If l_rowMesureSelected.Generic Then
                p_row_mesure_select.id_Style = Cube_Parametrer_Style_Mesure_Calculee_Typee(l_rowMesureRef, l_calc)
            Else
                p_row_mesure_select.id_Style = Cube_Parametrer_Style_Mesure_Calculee_Typee(l_rowMesureSelected, l_calc)
            End If
            .ScoreVisible = p_flag_AvecScore
            .HighlightVisible = p_flag_AvecHighlight
            ' Report-level totals share a highlight group named after the operation, "SUM".
            If p_UpFieldName = "REPORT-COLUMNAXIS" OrElse p_UpFieldName = "REPORT-ROWAXIS" Then
                .HighlightGroup = .Operat
            End If
            ' A calc is shown only when the caller allows it and the measure row itself is
            ' visible.
            .Visible = p_flag_Visible AndAlso p_row_mesure_select.Visible

        End With

        _oCube.AddCalc(l_calc)

    End Sub

End Class
