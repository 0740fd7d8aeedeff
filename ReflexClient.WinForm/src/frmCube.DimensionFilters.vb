' Exchanges the filter values of cube dimensions between the filter boxes of the form and
' semicolon-separated filter strings, and keeps the filter flags and the date labels of each
' category row up to date. Cube_Filtrer_Donnees hands back the current filter of a field, writes
' the new one into the start and end boxes or into a filter slot, then lays out the selection and
' time panels again and asks for a recalculation. Cube_Retirer_Filtre_Auto calls it to put the
' previous filter back, but only while the field still shows the filter it was given. The category
' rows in _dt_CatRef are shared by these methods: their IsFiltered, FilterContainsOneValue and
' AutoFilter columns are reset, set and cleared here.
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Gestion des filtres Dimensions"
    ''' <summary>
    ''' Returns True when the filter was applied and the recalculation requested. p_Old_Filter is
    ''' emptied first and then filled, for the date fields, with the values that the boxes held
    ''' before the change. Filter strings use ";" between a start and an end value, and a single
    ''' value means the start and the end are equal.
    ''' </summary>
    Private Function Cube_Filtrer_Donnees(ByVal p_FieldName As String, ByRef p_Old_Filter As String, ByVal p_New_Filter As String) As Boolean
        Dim tmp As String()
        Dim b_Ok As Boolean = False
        p_Old_Filter = ""
        Select Case p_FieldName
            Case "Date-QQ"
                ' A start value that is empty or that Val reads as 0 counts as no filter. For
                ' example, Deb "0" with Fin "4" gives ";4", Deb "1" with Fin "4" gives "1;4", and
                ' Deb "3" with Fin "3" gives "3". The same rule is used for months, weeks and days
                ' below.
                If String.IsNullOrEmpty(txt_FiltreTrimestreDeb.BoxText) = False AndAlso Val(txt_FiltreTrimestreDeb.BoxText) <> 0 Then
                    p_Old_Filter = txt_FiltreTrimestreDeb.BoxText
                Else
                    p_Old_Filter = ""
                End If
                If String.IsNullOrEmpty(txt_FiltreTrimestreFin.BoxText) = False AndAlso Val(txt_FiltreTrimestreFin.BoxText) <> 0 AndAlso txt_FiltreTrimestreDeb.BoxText <> txt_FiltreTrimestreFin.BoxText Then
                    p_Old_Filter &= ";" & txt_FiltreTrimestreFin.BoxText
                End If
                ' An empty new filter clears both boxes. "1;4" sets Deb to 1 and Fin to 4, and "2"
                ' sets both boxes to 2. Only the first two parts of a split are read.
                If p_New_Filter.Length = 0 Then
                    txt_FiltreTrimestreDeb.BoxText = ""
                    txt_FiltreTrimestreFin.BoxText = ""
                Else
                    If p_New_Filter.Contains(";") Then
                        tmp = p_New_Filter.Split(";")
                        txt_FiltreTrimestreDeb.BoxText = tmp(0)
                        txt_FiltreTrimestreFin.BoxText = tmp(1)
                    Else
                        txt_FiltreTrimestreDeb.BoxText = p_New_Filter
                        txt_FiltreTrimestreFin.BoxText = p_New_Filter
                    End If
                End If
                b_Ok = True
            Case "Date-QQY"
                ' The old value always has four parts, even when the boxes are empty, so it can be
                ' fed back into this same case.
                p_Old_Filter = txt_FiltreAnneeDeb.BoxText & ";" & txt_FiltreTrimestreDeb.BoxText & ";" & txt_FiltreAnneeFin.BoxText & ";" & txt_FiltreTrimestreFin.BoxText
                tmp = p_New_Filter.Split(";")
                ' A new filter of two parts such as "2023;2" becomes a range that starts and ends
                ' on year 2023, quarter 2. Any other number of parts, including an empty string
                ' (one part), leaves the boxes as they are, yet b_Ok is still set to True.
                If tmp.Length = 4 Then
                    txt_FiltreAnneeDeb.BoxText = tmp(0)
                    txt_FiltreTrimestreDeb.BoxText = tmp(1)
                    txt_FiltreAnneeFin.BoxText = tmp(2)
                    txt_FiltreTrimestreFin.BoxText = tmp(3)
                ElseIf tmp.Length = 2 Then
                    txt_FiltreAnneeDeb.BoxText = tmp(0)
                    txt_FiltreTrimestreDeb.BoxText = tmp(1)
                    txt_FiltreAnneeFin.BoxText = tmp(0)
                    txt_FiltreTrimestreFin.BoxText = tmp(1)
                End If
                b_Ok = True
            Case "Date-MMM"
                If String.IsNullOrEmpty(txt_FiltreMoisDeb.BoxText) = False AndAlso Val(txt_FiltreMoisDeb.BoxText) <> 0 Then
                    p_Old_Filter = txt_FiltreMoisDeb.BoxText
                Else
                    p_Old_Filter = ""
                End If
                If String.IsNullOrEmpty(txt_FiltreMoisFin.BoxText) = False AndAlso Val(txt_FiltreMoisFin.BoxText) <> 0 AndAlso txt_FiltreMoisDeb.BoxText <> txt_FiltreMoisFin.BoxText Then
                    p_Old_Filter &= ";" & txt_FiltreMoisFin.BoxText
                End If
                If p_New_Filter.Length = 0 Then
                    txt_FiltreMoisDeb.BoxText = ""
                    txt_FiltreMoisFin.BoxText = ""
                Else
                    If p_New_Filter.Contains(";") Then
                        tmp = p_New_Filter.Split(";")
                        txt_FiltreMoisDeb.BoxText = tmp(0)
                        txt_FiltreMoisFin.BoxText = tmp(1)
                    Else
                        txt_FiltreMoisDeb.BoxText = p_New_Filter
                        txt_FiltreMoisFin.BoxText = p_New_Filter
                    End If
                End If
                b_Ok = True
            Case "Date-MMMY"
                ' Same four-part layout as the year and quarter case, with the month boxes in
                ' place of the quarter boxes.
                p_Old_Filter = txt_FiltreAnneeDeb.BoxText & ";" & txt_FiltreMoisDeb.BoxText & ";" & txt_FiltreAnneeFin.BoxText & ";" & txt_FiltreMoisFin.BoxText
                tmp = p_New_Filter.Split(";")
                If tmp.Length = 4 Then
                    txt_FiltreAnneeDeb.BoxText = tmp(0)
                    txt_FiltreMoisDeb.BoxText = tmp(1)
                    txt_FiltreAnneeFin.BoxText = tmp(2)
                    txt_FiltreMoisFin.BoxText = tmp(3)
                ElseIf tmp.Length = 2 Then
                    txt_FiltreAnneeDeb.BoxText = tmp(0)
                    txt_FiltreMoisDeb.BoxText = tmp(1)
                    txt_FiltreAnneeFin.BoxText = tmp(0)
                    txt_FiltreMoisFin.BoxText = tmp(1)
                End If
                b_Ok = True
            Case "Date-W"
                If String.IsNullOrEmpty(txt_FiltreSemDeb.BoxText) = False AndAlso Val(txt_FiltreSemDeb.BoxText) <> 0 Then
                    p_Old_Filter = txt_FiltreSemDeb.BoxText
                Else
                    p_Old_Filter = ""
                End If
                If String.IsNullOrEmpty(txt_FiltreSemFin.BoxText) = False AndAlso Val(txt_FiltreSemFin.BoxText) <> 0 AndAlso txt_FiltreSemDeb.BoxText <> txt_FiltreSemFin.BoxText Then
                    p_Old_Filter &= ";" & txt_FiltreSemFin.BoxText
                End If
                If p_New_Filter.Length = 0 Then
                    txt_FiltreSemDeb.BoxText = ""
                    txt_FiltreSemFin.BoxText = ""
                Else
                    If p_New_Filter.Contains(";") Then
                        tmp = p_New_Filter.Split(";")
                        txt_FiltreSemDeb.BoxText = tmp(0)
                        txt_FiltreSemFin.BoxText = tmp(1)
                    Else
                        txt_FiltreSemDeb.BoxText = p_New_Filter
                        txt_FiltreSemFin.BoxText = p_New_Filter
                    End If
                End If
                b_Ok = True
            Case "Date-D"
                If String.IsNullOrEmpty(txt_FiltreJourDeb.BoxText) = False AndAlso Val(txt_FiltreJourDeb.BoxText) <> 0 Then
                    p_Old_Filter = txt_FiltreJourDeb.BoxText
                Else
                    p_Old_Filter = ""
                End If
                If String.IsNullOrEmpty(txt_FiltreJourFin.BoxText) = False AndAlso Val(txt_FiltreJourFin.BoxText) <> 0 AndAlso txt_FiltreJourDeb.BoxText <> txt_FiltreJourFin.BoxText Then
                    p_Old_Filter &= ";" & txt_FiltreJourFin.BoxText
                End If
                If p_New_Filter.Length = 0 Then
                    txt_FiltreJourDeb.BoxText = ""
                    txt_FiltreJourFin.BoxText = ""
                Else
                    If p_New_Filter.Contains(";") Then
                        tmp = p_New_Filter.Split(";")
                        txt_FiltreJourDeb.BoxText = tmp(0)
                        txt_FiltreJourFin.BoxText = tmp(1)
                    Else
                        txt_FiltreJourDeb.BoxText = p_New_Filter
                        txt_FiltreJourFin.BoxText = p_New_Filter
                    End If
                End If
                b_Ok = True
            Case "Date-C"
                ' Dates are read from date controls instead of text boxes and are turned into ISO
                ' text, so the old value can later be parsed back by Convert.ToDateTime below.
                If dat_FiltreDateDu.IsNullDate = False Then
                    p_Old_Filter = DateTimeTools.DateTimeToISO(dat_FiltreDateDu.BoxDate)
                Else
                    p_Old_Filter = ""
                End If
                If dat_FiltreDateAu.IsNullDate = False AndAlso dat_FiltreDateDu.BoxDate <> dat_FiltreDateAu.BoxDate Then
                    p_Old_Filter &= ";" & DateTimeTools.DateTimeToISO(dat_FiltreDateAu.BoxDate)
                End If
                If p_New_Filter.Length = 0 Then
                    dat_FiltreDateDu.SetNullDate()
                    dat_FiltreDateAu.SetNullDate()
                Else
                    ' With a range, an empty first part leaves the start date null, so
                    ' ";2024-01-31" filters only by an end date. The end part, like a single
                    ' value, must be text that Convert.ToDateTime can parse.
                    If p_New_Filter.Contains(";") Then
                        tmp = p_New_Filter.Split(";")
                        If tmp(0).Length = 0 Then
                            dat_FiltreDateDu.SetNullDate()
                        Else
                            dat_FiltreDateDu.BoxDate = Convert.ToDateTime(tmp(0))
                        End If
                        dat_FiltreDateAu.BoxDate = Convert.ToDateTime(tmp(1))
                    Else
                        dat_FiltreDateDu.BoxDate = Convert.ToDateTime(p_New_Filter)
                        dat_FiltreDateAu.BoxDate = Convert.ToDateTime(p_New_Filter)
                    End If
                End If
                b_Ok = True
            ' A string range: any field name that sorts from "Date-Y" to "Date-Z" lands here,
            ' unless one of the cases above matched it first.
            Case "Date-Y" To "Date-Z"
                ' The old value always holds the separator, for example "2022;2023" or ";" when
                ' both boxes are empty. An empty new filter has no ";" and so empties both boxes.
                p_Old_Filter = txt_FiltreAnneeDeb.BoxText & ";" & txt_FiltreAnneeFin.BoxText
                If p_New_Filter.Contains(";") Then
                    tmp = p_New_Filter.Split(";")
                    txt_FiltreAnneeDeb.BoxText = tmp(0)
                    txt_FiltreAnneeFin.BoxText = tmp(1)
                Else
                    txt_FiltreAnneeDeb.BoxText = p_New_Filter
                    txt_FiltreAnneeFin.BoxText = p_New_Filter
                End If
                b_Ok = True
            Case Else
                'l'utilisateur a validé son choix via le ctlValueSelectorC dans le slot
                b_Ok = Selection_Remplir_Slot_Filtre(p_FieldName, p_Old_Filter, p_New_Filter, True)
        End Select

        ' Every date case sets b_Ok to True, so only the slot filler in Case Else can stop the
        ' layout and the recalculation.
        If b_Ok = True Then
            Construction_Agencer_Pan_Selection()
            Construction_Agencer_Pan_Temporel()
            'la valeur du champ de filtrage vient de changer 
            'al y'a un ou des champs dans le tableau dont les données sont ainsi modifiées
            'donc les valeurs affichées dans les cellules du tableau doivent être recalculées dans la BDD
            Formulaire_Demande_Recalcul()
        End If
        Return b_Ok
    End Function
    ''' <summary>
    ''' Returns True only when the filter was put back. It reads what the field shows now and
    ''' compares it with p_Nouveau_Filtre; if the two differ, the user has moved the filter since,
    ''' and nothing is done.
    ''' </summary>
    Private Function Cube_Retirer_Filtre_Auto(ByVal p_FieldName As String, ByVal p_Ancien_Filtre As String, ByVal p_Nouveau_Filtre As String) As Boolean
        Dim filtreRemplace As String = ""
        Dim tmp As String = ""
        Dim b_Ok As Boolean = False
        Select Case p_FieldName
            Case "Date-QQ"
                ' For the date fields only the start box, or the start date, is compared with
                ' p_Nouveau_Filtre.
                tmp = txt_FiltreTrimestreDeb.BoxText
            Case "Date-MMM"
                tmp = txt_FiltreMoisDeb.BoxText
            Case "Date-W"
                tmp = txt_FiltreSemDeb.BoxText
            Case "Date-D"
                tmp = txt_FiltreJourDeb.BoxText
            Case "Date-C"
                tmp = DateTimeTools.DateTimeToISO(dat_FiltreDateDu.BoxDate)
            Case "Date-Y"
                tmp = txt_FiltreAnneeDeb.BoxText
            Case Else
                ' Any field name not listed above is looked up among the filter slots 0 to
                ' _ctMaxFiltre inclusive, matching on the Tag of the slot. If no slot matches, tmp
                ' stays "", and only an empty p_Nouveau_Filtre can then match.
                For n As Integer = 0 To _ctMaxFiltre
                    If String.IsNullOrEmpty(_tab_txt_Filtre(n).Tag) = False Then
                        If _tab_txt_Filtre(n).Tag.ToString = p_FieldName Then
                            tmp = _tab_txt_Filtre(n).BoxText
                            Exit For
                        End If
                    End If
                Next
        End Select
        'Exemple : la dimension de filtrage est l'année.
        'On change d'année dans le filtre pour voir les chiffres de déc de l'année dernière
        'par défaut changer dans le filtre l'année retire l'année dans les lignes ou colonnes
        'si l'utilisateur rechange l'annee du filtre à l'année d'origine alors
        'on resupprime l'année des lignes et des colonnes
        'Si l'utilisateur a entre temps changé d'avis sur le positionnement de l'année dans les lignes ou colonnes
        'alors on ne fait plus rien
        If tmp = p_Nouveau_Filtre Then
            ' filtreRemplace receives the filter being replaced and is not used afterwards.
            b_Ok = Cube_Filtrer_Donnees(p_FieldName, filtreRemplace, p_Ancien_Filtre)
        End If
        Return b_Ok
    End Function
    ''' <summary>
    ''' Clears both flags on every reference category. Cube_Basculer_Flag_IsFiltered is the method
    ''' that sets them again, one category at a time.
    ''' </summary>
    Private Sub Cube_RAZ_Flag_IsFiltered()
        For Each p_catRef As dsCubeConfig.dtCubeCategorieRow In _dt_CatRef.Rows
            p_catRef.IsFiltered = False
            p_catRef.FilterContainsOneValue = False
        Next
    End Sub
    ''' <summary>
    ''' Does nothing unless the month in the document configuration differs from the one held by
    ''' _App_Cube. Copying the month first means Get_Libelle_Categorie builds the labels from the
    ''' new month.
    ''' </summary>
    Public Sub Cube_Basculer_Noms_Annee_Exercice()
        Dim p_cat As dsCubeConfig.dtCubeCategorieRow
        If _App_Cube.Exercice_Mois <> _WinCube.Doc.ConfigTableau.Exercice_Mois Then
            _App_Cube.Exercice_Mois = _WinCube.Doc.ConfigTableau.Exercice_Mois
            For Each p_cat In _dt_CatRef.Rows
                If p_cat.FieldName.StartsWith("Date-") Then
                    p_cat.LongName = _App_Cube.Get_Libelle_Categorie(p_cat.FieldName)
                End If
                'le changement d'année au mois changera aussi les intitulés des filtres
                'ce libellé ne sera pas mis à jour car les contrôles déjà instanciés.
                'déclencher un recalcul va forcer à remettre à jour les  libellés de filtres
            Next
            ' The available categories hold their own copies of the labels, so they are renamed
            ' too, and then the tree and the period combo are reloaded from them.
            For Each p_cat In _dt_CatDispo.Rows
                If p_cat.FieldName.StartsWith("Date-") Then
                    p_cat.LongName = _App_Cube.Get_Libelle_Categorie(p_cat.FieldName)
                End If
            Next
            Construction_MAJ_Annees_tvw_Categories(tvw_Disponible.Nodes)
            Formulaire_Charger_Combo_Periode()

            ' The bound of _AxeRow.Cat is also used for _AxeCol.Cat, so the column axis must have
            ' at least as many slots. A slot whose label is empty is left alone, and only filled
            ' slots are relabelled from the reference row.
            For si As Integer = 0 To _AxeRow.Cat.GetUpperBound(0)
                If _AxeRow.Cat(si).lbl_LongName.Text.Length > 0 Then
                    _AxeRow.Cat(si).lbl_LongName.Text = _dt_CatRef.FindByFieldName(_AxeRow.Cat(si).FieldName).LongName
                End If
                If _AxeCol.Cat(si).lbl_LongName.Text.Length > 0 Then
                    _AxeCol.Cat(si).lbl_LongName.Text = _dt_CatRef.FindByFieldName(_AxeCol.Cat(si).FieldName).LongName
                End If
            Next
            Mesure_Remplacer_MotsCles_Tables()
        End If
    End Sub
    ''' <summary>
    ''' Marks the category p_Cat as filtered and records whether its filter holds one value. Unknown
    ''' categories and categories that cannot be filtered are left unchanged.
    ''' </summary>
    Private Sub Cube_Basculer_Flag_IsFiltered(ByVal p_Cat As String, ByVal p_FilterText As String, ByVal p_ContainsOneValue As Boolean)
        Dim dr_CatRef As dsCubeConfig.dtCubeCategorieRow
        dr_CatRef = _dt_CatRef.Rows.Find(p_Cat)
        If dr_CatRef Is Nothing = True Then Exit Sub
        If dr_CatRef.IsFilterable = True Then
            dr_CatRef.IsFiltered = True
            dr_CatRef.FilterContainsOneValue = p_ContainsOneValue
            ' The stored auto filter pair is kept only while the current filter text still equals
            ' AutoFilterNew. For example, AutoFilterNew "2023" with p_FilterText "2024" clears
            ' both fields, while "2023" keeps them. An empty AutoFilterNew always clears
            ' AutoFilterOld.
            If String.IsNullOrEmpty(dr_CatRef.AutoFilterNew) Then
                dr_CatRef.AutoFilterOld = ""
            Else
                If dr_CatRef.AutoFilterNew <> p_FilterText Then
                    dr_CatRef.AutoFilterNew = ""
                    dr_CatRef.AutoFilterOld = ""
                End If
            End If
        End If
    End Sub
#End Region
End Class
