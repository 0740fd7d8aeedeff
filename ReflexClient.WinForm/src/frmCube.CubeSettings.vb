' Turns the row and column categories chosen on the form and the document's table configuration
' into settings on the _oCube object: sort order, row limits, number formats, measures, cell
' width, score bars and highlight. The format table _CubeFormat must be filled first, because
' every measure clones its format from it by style index. On both axes the filled categories are
' aligned to the innermost cube levels, so one category drives level 2, two drive levels 1 and 2,
' and three drive levels 0 to 2. Measure setup also writes the chosen style back into the
' selection rows and sets _Titre_Mesure and the cube's primary measure.
Imports CalreVo.Kernel
Imports ReflexCube
Imports ReflexClient.Common
Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region " Paramétrage ReflexCube "

#Region " Tri "

    ''' <summary>
    ''' Starts from ClearSort so that only the levels set below carry a sort; row levels get a sort
    ''' value and a direction, column levels only a direction.
    ''' </summary>
    Private Sub Cube_Parametrer_Sort()
        With _oCube
            .ClearSort()

            ' An empty FieldName on Cat(1) means a single row category, which is mapped onto the
            ' innermost level RowLevel2; with categories A and B filled, A goes to RowLevel1 and B
            ' to RowLevel2.
            If _AxeRow.Cat(1).FieldName.Length = 0 Then
                ' Index 0 of the sort-name combo sets no SortValue; any higher index selects the
                ' matching entry of _RowSortValue, which is cast to a String array.
                If _AxeRow.Cat(0).cbo_SortName.SelectedIndex > 0 Then
                    .RowLevel2.SortValue = CType(_RowSortValue(_AxeRow.Cat(0).cbo_SortName.SelectedIndex), String())
                End If
                ' Sort-order index 1 gives a descending sort; any other index, including -1 for no
                ' selection, gives ascending.
                .RowLevel2.DescendingSort = (_AxeRow.Cat(0).cbo_SortOrder.SelectedIndex = 1)
            ElseIf _AxeRow.Cat(2).FieldName.Length = 0 Then
                If _AxeRow.Cat(0).cbo_SortName.SelectedIndex > 0 Then
                    .RowLevel1.SortValue = CType(_RowSortValue(_AxeRow.Cat(0).cbo_SortName.SelectedIndex), String())
                End If
                If _AxeRow.Cat(1).cbo_SortName.SelectedIndex > 0 Then
                    .RowLevel2.SortValue = CType(_RowSortValue(_AxeRow.Cat(1).cbo_SortName.SelectedIndex), String())
                End If
                .RowLevel1.DescendingSort = (_AxeRow.Cat(0).cbo_SortOrder.SelectedIndex = 1)
                .RowLevel2.DescendingSort = (_AxeRow.Cat(1).cbo_SortOrder.SelectedIndex = 1)
            Else
                If _AxeRow.Cat(0).cbo_SortName.SelectedIndex > 0 Then
                    .RowLevel0.SortValue = CType(_RowSortValue(_AxeRow.Cat(0).cbo_SortName.SelectedIndex), String())
                End If
                If _AxeRow.Cat(1).cbo_SortName.SelectedIndex > 0 Then
                    .RowLevel1.SortValue = CType(_RowSortValue(_AxeRow.Cat(1).cbo_SortName.SelectedIndex), String())
                End If
                If _AxeRow.Cat(2).cbo_SortName.SelectedIndex > 0 Then
                    .RowLevel2.SortValue = CType(_RowSortValue(_AxeRow.Cat(2).cbo_SortName.SelectedIndex), String())
                End If
                .RowLevel0.DescendingSort = (_AxeRow.Cat(0).cbo_SortOrder.SelectedIndex = 1)
                .RowLevel1.DescendingSort = (_AxeRow.Cat(1).cbo_SortOrder.SelectedIndex = 1)
                .RowLevel2.DescendingSort = (_AxeRow.Cat(2).cbo_SortOrder.SelectedIndex = 1)
            End If

            ' Column levels use the same right-aligned mapping as the rows but receive only a
            ' direction, never a sort value.
            If _AxeCol.Cat(1).FieldName.Length = 0 Then
                .ColumnLevel2.DescendingSort = (_AxeCol.Cat(0).cbo_SortOrder.SelectedIndex = 1)
            ElseIf _AxeCol.Cat(2).FieldName.Length = 0 Then
                .ColumnLevel1.DescendingSort = (_AxeCol.Cat(0).cbo_SortOrder.SelectedIndex = 1)
                .ColumnLevel2.DescendingSort = (_AxeCol.Cat(1).cbo_SortOrder.SelectedIndex = 1)
            Else
                .ColumnLevel0.DescendingSort = (_AxeCol.Cat(0).cbo_SortOrder.SelectedIndex = 1)
                .ColumnLevel1.DescendingSort = (_AxeCol.Cat(1).cbo_SortOrder.SelectedIndex = 1)
                .ColumnLevel2.DescendingSort = (_AxeCol.Cat(2).cbo_SortOrder.SelectedIndex = 1)
            End If
        End With
    End Sub

#End Region

#Region " Limitation du nombre de lignes "

    ''' <summary>
    ''' Applies the document's row limits with the same right alignment: Limite_NbLignes goes to the
    ''' outermost filled row category, Limite_NbLignes_1 to the next and Limite_NbLignes_2 to the
    ''' third.
    ''' </summary>
    Private Sub Cube_Parametrer_Limite_NbLignes()
        ' The number of categories is judged here from the long-name label text, not from
        ' FieldName as in the sort method, so the label and the field must be emptied together.
        If _AxeRow.Cat(1).lbl_LongName.Text.Length = 0 Then
            If _WinCube.Doc.ConfigTableau.LimiterLignes Then
                _oCube.RowLevel2.TopRows = _WinCube.Doc.ConfigTableau.Limite_NbLignes
            Else
                ' A disabled limit is written as 0 instead of being left untouched, so a value
                ' from an earlier setup does not remain on the level.
                _oCube.RowLevel2.TopRows = 0
            End If
        ElseIf _AxeRow.Cat(2).lbl_LongName.Text.Length = 0 Then
            If _WinCube.Doc.ConfigTableau.LimiterLignes Then
                _oCube.RowLevel1.TopRows = _WinCube.Doc.ConfigTableau.Limite_NbLignes
            Else
                _oCube.RowLevel1.TopRows = 0
            End If
            If _WinCube.Doc.ConfigTableau.LimiterLignes_1 Then
                _oCube.RowLevel2.TopRows = _WinCube.Doc.ConfigTableau.Limite_NbLignes_1
            Else
                _oCube.RowLevel2.TopRows = 0
            End If
        Else
            If _WinCube.Doc.ConfigTableau.LimiterLignes Then
                _oCube.RowLevel0.TopRows = _WinCube.Doc.ConfigTableau.Limite_NbLignes
            Else
                _oCube.RowLevel0.TopRows = 0
            End If
            If _WinCube.Doc.ConfigTableau.LimiterLignes_1 Then
                _oCube.RowLevel1.TopRows = _WinCube.Doc.ConfigTableau.Limite_NbLignes_1
            Else
                _oCube.RowLevel1.TopRows = 0
            End If
            If _WinCube.Doc.ConfigTableau.LimiterLignes_2 Then
                _oCube.RowLevel2.TopRows = _WinCube.Doc.ConfigTableau.Limite_NbLignes_2
            Else
                _oCube.RowLevel2.TopRows = 0
            End If
        End If
    End Sub

#End Region

#Region " Formats "

    ''' <summary>
    ''' Builds one template format per measure style, to be cloned by each measure; units are
    ''' appended only when the table configuration does not hide currencies or units.
    ''' </summary>
    Private Sub Cube_Parametrer_Formats()
        ' _CubeFormat is indexed by the integer value of eCubeStyleMesure, so its upper bound must
        ' reach the largest style used below.
        For i As Integer = 0 To _CubeFormat.GetUpperBound(0)
            _CubeFormat(i) = New VSCubeFormat(CType(i, eCubeStyleMesure))
        Next

        _CubeFormat(CInt(eCubeStyleMesure.Pourcentage)).DecimalDigits = 2
        _CubeFormat(CInt(eCubeStyleMesure.Pourcentage)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Pourcentage)).Zero = eCubeZero.Show_Empty
        _CubeFormat(CInt(eCubeStyleMesure.Pourcentage)).RightUnit = "%"

        _CubeFormat(CInt(eCubeStyleMesure.Montant)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Montant)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Montant)).Zero = eCubeZero.Show_Empty
        ' The currency suffix comes from the application setting Parametre_Devise and is
        ' controlled by CacherDevises, separately from the other units, which follow CacherUnites.
        If _WinCube.Doc.ConfigTableau.CacherDevises = False Then
            _CubeFormat(CInt(eCubeStyleMesure.Montant)).RightUnit = _App_Cube.Parametre_Devise
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Quantite)).DecimalDigits = 3
        _CubeFormat(CInt(eCubeStyleMesure.Quantite)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Quantite)).Zero = eCubeZero.Show_Empty
        If _WinCube.Doc.ConfigTableau.CacherUnites = False Then
            _CubeFormat(CInt(eCubeStyleMesure.Quantite)).RightUnit = "T"
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Poids)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Poids)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Poids)).Zero = eCubeZero.Show_Empty
        If _WinCube.Doc.ConfigTableau.CacherUnites = False Then
            _CubeFormat(CInt(eCubeStyleMesure.Poids)).RightUnit = "KG"
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Surface)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Surface)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Surface)).Zero = eCubeZero.Show_Empty
        If _WinCube.Doc.ConfigTableau.CacherUnites = False Then
            _CubeFormat(CInt(eCubeStyleMesure.Surface)).RightUnit = "m²"
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Indement)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Indement)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Indement)).Zero = eCubeZero.Show_Empty

        _CubeFormat(CInt(eCubeStyleMesure.Grammage)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Grammage)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Grammage)).Zero = eCubeZero.Show_Empty
        If _WinCube.Doc.ConfigTableau.CacherUnites = False Then
            _CubeFormat(CInt(eCubeStyleMesure.Grammage)).RightUnit = "g/m²"
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Heure)).DecimalDigits = 2
        _CubeFormat(CInt(eCubeStyleMesure.Heure)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Heure)).Zero = eCubeZero.Show_Empty
        If _WinCube.Doc.ConfigTableau.CacherUnites = False Then
            _CubeFormat(CInt(eCubeStyleMesure.Heure)).RightUnit = "H"
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Energie)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Energie)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Energie)).Zero = eCubeZero.Show_Empty
        If _WinCube.Doc.ConfigTableau.CacherUnites = False Then
            ' Unlike the other units, the energy suffix is fetched through _oLocal.GetText rather
            ' than written as a literal.
            _CubeFormat(CInt(eCubeStyleMesure.Energie)).RightUnit = _oLocal.GetText(Asy.IdRes, "_#1206", "J")
        End If

        _CubeFormat(CInt(eCubeStyleMesure.Ppm)).DecimalDigits = 0
        _CubeFormat(CInt(eCubeStyleMesure.Ppm)).Sign = eCubeSign.Show_Always
        _CubeFormat(CInt(eCubeStyleMesure.Ppm)).Zero = eCubeZero.Show_Empty

        ' The Excel format strings are built after all DecimalDigits values are set, because each
        ' string follows the digits; the measure methods repeat this call whenever they override
        ' the digits.
        For i As Integer = 0 To _CubeFormat.GetUpperBound(0)
            _CubeFormat(i).Set_ExcelFormatString(_WinCube.Export_SepMilliers, _WinCube.Export_PointDecimal)
        Next
    End Sub

#End Region

#Region " Mesure Default "

    ''' <summary>
    ''' Adds a single measure under the fixed cube name "mes00", built from the reference row whose
    ''' key is DefaultMeasure, and gives it the score settings.
    ''' </summary>
    Private Sub Cube_Parametrer_Mesure_Defaut()
        Dim row_mesure_default As dsCubeConfig.dtCubeMesureRow
        Dim oCubeMesure As VSCubeMeasure

        ' Rows.Find looks the key up in the primary key of _dt_MesureRef.
        row_mesure_default = CType(_dt_MesureRef.Rows.Find(_WinCube.Doc.ConfigTableau.DefaultMeasure), dsCubeConfig.dtCubeMesureRow)

        oCubeMesure = New VSCubeMeasure

        With oCubeMesure
            .CubeName = "mes00"
            .MeasureName = row_mesure_default.MeasureName
            .LongName = row_mesure_default.CondensedLongName
            ' The template is cloned, so changing the digits of this measure does not alter the
            ' shared entry in _CubeFormat that other measures copy.
            .Style.Format = CType(_CubeFormat(CInt(row_mesure_default.id_Style)).Clone, VSCubeFormat)
            ' A DecimalDigits value of -1 means the style's own digits are kept; for example a
            ' Montant measure with 2 gets 2 decimals instead of 0.
            If row_mesure_default.DecimalDigits > -1 Then
                .Style.Format.DecimalDigits = CInt(row_mesure_default.DecimalDigits)
                .Style.Format.Set_ExcelFormatString(_WinCube.Export_SepMilliers, _WinCube.Export_PointDecimal)
            End If
            .Style.Colorization = CBool(row_mesure_default.Colorization)
        End With
        ' The score is set on this measure's own Score before AddMeasure.
        Cube_Parametrer_Score(oCubeMesure.Score)
        _oCube.AddMeasure(oCubeMesure)
        _Titre_Mesure = _App_Cube.Get_Libelle_Mesure(_WinCube.Doc.ConfigTableau.DefaultMeasure)
    End Sub

#End Region

#Region " Liste des Mesures "

    ''' <summary>
    ''' Adds each selected measure in Position order, sending plain and calculated rows to their own
    ''' builders, then sets the measure title if all selected measures share one type.
    ''' </summary>
    Private Sub Cube_Parametrer_Mesure_Liste()
        Dim row_mesure_select As dsCubeConfig.dtCubeMesureSelectRow
        Dim rows_mesure_select() As DataRow
        Dim Oppc_Help As String

        Dim Cube_Flag_Mesure_Typee_Unique As Boolean

        Oppc_Help = ""

        ' The result of Contains_OnlyGen_WithSameTyp decides whether generic measure names get a
        ' type suffix in both builders, and whether the title is taken from the type.
        Cube_Flag_Mesure_Typee_Unique = _dt_MesureSelectFull.Contains_OnlyGen_WithSameTyp()

        ' The empty filter keeps every row, and the sort on the position column fixes the order in
        ' which measures are added to the cube.
        rows_mesure_select = _dt_MesureSelectFull.Select("", _dt_MesureSelectFull.PositionColumn.ColumnName)
        For j As Integer = 0 To rows_mesure_select.Length - 1
            row_mesure_select = CType(rows_mesure_select(j), dsCubeConfig.dtCubeMesureSelectRow)

            If row_mesure_select.IsCalc = False Then
                Cube_Parametrer_Mesure_Liste_Simple(row_mesure_select, Cube_Flag_Mesure_Typee_Unique)
            Else
                ' Calculated measures are dropped when _LevelIndex_MesuresCalculees_Report is -1
                ' or lower; Continue For also skips the Oppc_Help update for them.
                If _LevelIndex_MesuresCalculees_Report <= -1 Then
                    Continue For
                End If
                Cube_Parametrer_Mesure_Liste_Calculee(row_mesure_select, Cube_Flag_Mesure_Typee_Unique)
            End If

            ' Oppc_Help ends up holding the type field of the last processed row, which the flag
            ' guarantees is the shared type when it is used.
            Oppc_Help = row_mesure_select.FieldName_Typ
        Next

        If Cube_Flag_Mesure_Typee_Unique Then
            _Titre_Mesure = _App_Cube.Get_Libelle_Mesure(Oppc_Help)
        End If
    End Sub

    ''' <summary>
    ''' Builds a non-calculated measure from its reference row and, for generic measures, from the
    ''' type row, and stores the chosen style id back into the selection row.
    ''' </summary>
    Private Sub Cube_Parametrer_Mesure_Liste_Simple(ByVal p_Row_Mesure_select As dsCubeConfig.dtCubeMesureSelectRow, ByVal p_flag_Mesure_Typee_Unique As Boolean)
        Dim row_Mesure As dsCubeConfig.dtCubeMesureRow
        Dim row_Mesure_Typ As dsCubeConfig.dtCubeMesureRow
        Dim oCubeMesure As VSCubeMeasure
        Dim decimalDigits As SByte

        row_Mesure = Nothing : row_Mesure_Typ = Nothing
        ' Both rows are passed ByRef and filled by FindSelectedMeasures; they start as Nothing.
        _dt_MesureRef.FindSelectedMeasures(p_Row_Mesure_select, row_Mesure, row_Mesure_Typ)

        oCubeMesure = New VSCubeMeasure
        With oCubeMesure
            .CubeName = p_Row_Mesure_select.CubeName
            .MeasureName = row_Mesure.MeasureName
            .LongName = row_Mesure.CondensedLongName
            .Visible = p_Row_Mesure_select.Visible
            ' When the selected generic measures have mixed types, the type is appended, e.g.
            ' MeasureName "Qty" with type "Sales" becomes "Qty///Sales" and the long name "Qty -
            ' Sales", so measures stay distinct.
            If row_Mesure.Generic Then
                If Not p_flag_Mesure_Typee_Unique Then
                    .MeasureName = .MeasureName & "///" & row_Mesure_Typ.MeasureName
                    .LongName = .LongName & " - " & row_Mesure_Typ.CondensedLongName.Trim()
                End If
                ' A generic field starting with "mesure_gen" whose SQL does not use "mesure_cube"
                ' gets the Indement style with digits -1, so the template's 0 decimals stay, and
                ' Colorization is left as the new measure's default.
                If row_Mesure.FieldName.StartsWith("mesure_gen") AndAlso Not row_Mesure.SQLSelect.Contains("mesure_cube") Then 'Annexe VS Cube
                    ' The style id is written into the selection row itself, so the data table
                    ' holds the style actually used for this measure.
                    p_Row_Mesure_select.id_Style = CShort(eCubeStyleMesure.Indement)
                    .Style.Format = CType(_CubeFormat(CInt(p_Row_Mesure_select.id_Style)).Clone, VSCubeFormat)
                    decimalDigits = -1
                Else 'mesure_typ ou mesure_mvt
                    p_Row_Mesure_select.id_Style = row_Mesure_Typ.id_Style
                    .Style.Format = CType(_CubeFormat(CInt(p_Row_Mesure_select.id_Style)).Clone, VSCubeFormat)
                    decimalDigits = row_Mesure_Typ.DecimalDigits
                    .Style.Colorization = CBool(row_Mesure_Typ.Colorization)
                End If
            Else
                p_Row_Mesure_select.id_Style = row_Mesure.id_Style
                .Style.Format = CType(_CubeFormat(CInt(p_Row_Mesure_select.id_Style)).Clone, VSCubeFormat)
                decimalDigits = row_Mesure.DecimalDigits
                .Style.Colorization = CBool(row_Mesure.Colorization)
            End If
            If decimalDigits > -1 Then
                .Style.Format.DecimalDigits = CInt(decimalDigits)
                .Style.Format.Set_ExcelFormatString(_WinCube.Export_SepMilliers, _WinCube.Export_PointDecimal)
            End If
        End With
        ' The measure whose cube name equals ScoreMeasure gets the score settings and becomes the
        ' cube's primary measure.
        If p_Row_Mesure_select.CubeName = _WinCube.Doc.ConfigTableau.ScoreMeasure Then
            Cube_Parametrer_Score(oCubeMesure.Score)
            _oCube.PrimaryMeasureCubeName = p_Row_Mesure_select.CubeName
        End If
        _oCube.AddMeasure(oCubeMesure)
    End Sub

    ''' <summary>
    ''' Builds a calculated measure: the name is formed as for plain measures, the operator comes
    ''' from the operation row or else from the type row, and the style is chosen by whether that
    ''' row is generic.
    ''' </summary>
    Private Sub Cube_Parametrer_Mesure_Liste_Calculee(ByVal p_Row_Mesure_select As dsCubeConfig.dtCubeMesureSelectRow, ByVal p_flag_Mesure_Typee_Unique As Boolean)
        Dim row_Mesure_OP, row_Mesure_TYP As dsCubeConfig.dtCubeMesureRow
        Dim row_Mesure_TYPA As dsCubeConfig.dtCubeMesureRow
        Dim row_Mesure_Actuelle As dsCubeConfig.dtCubeMesureRow

        Dim oCubeMesure As VSCubeMeasure

        row_Mesure_OP = Nothing : row_Mesure_TYP = Nothing
        _dt_MesureRef.FindSelectedMeasures(p_Row_Mesure_select, row_Mesure_OP, row_Mesure_TYP)

        oCubeMesure = New VSCubeMeasure

        With oCubeMesure
            .CubeName = p_Row_Mesure_select.CubeName
            .MeasureName = row_Mesure_OP.MeasureName
            .LongName = row_Mesure_OP.CondensedLongName.Trim
            If row_Mesure_OP.Generic AndAlso Not p_flag_Mesure_Typee_Unique Then
                .MeasureName = .MeasureName & "///" & row_Mesure_TYP.MeasureName
                .LongName = .LongName & " - " & row_Mesure_TYP.CondensedLongName.Trim()
            End If
            .Visible = p_Row_Mesure_select.Visible
            .IsCalc = True
        End With

        ' The operation row's own Operat wins; the type row is used only when the first is empty,
        ' and it may be Nothing.
        If row_Mesure_OP.Operat.Length > 0 Then
            row_Mesure_Actuelle = row_Mesure_OP
        ElseIf row_Mesure_TYP IsNot Nothing AndAlso row_Mesure_TYP.Operat.Length > 0 Then
            row_Mesure_Actuelle = row_Mesure_TYP
        Else
            ' Leaving here means the measure is never passed to AddMeasure and the selection row's
            ' id_Style is not changed.
            Exit Sub
        End If

        ' Cube_Parametrer_Mesure_Objet_Calc always returns True, so this branch is always taken
        ' once an operator row was found.
        If Cube_Parametrer_Mesure_Objet_Calc(p_Row_Mesure_select, row_Mesure_Actuelle, oCubeMesure) Then
            If row_Mesure_Actuelle.Generic Then
                ' For a generic operator, the row of its first operand is looked up by key in
                ' _dt_MesureRef to decide the style and digits.
                row_Mesure_TYPA = CType(_dt_MesureRef.Rows.Find(row_Mesure_Actuelle.OperandA), dsCubeConfig.dtCubeMesureRow)
                p_Row_Mesure_select.id_Style = Cube_Parametrer_Style_Mesure_Calculee_Generique(row_Mesure_Actuelle, row_Mesure_TYP, row_Mesure_TYPA, oCubeMesure.Calc)
            Else
                p_Row_Mesure_select.id_Style = Cube_Parametrer_Style_Mesure_Calculee_Typee(row_Mesure_Actuelle, oCubeMesure.Calc)
            End If
            If p_Row_Mesure_select.CubeName = _WinCube.Doc.ConfigTableau.ScoreMeasure Then
                Cube_Parametrer_Score(oCubeMesure.Score)
                _oCube.PrimaryMeasureCubeName = p_Row_Mesure_select.CubeName
            End If
            _oCube.AddMeasure(oCubeMesure)
        End If
    End Sub

    ''' <summary>
    ''' Fills the calculation object of the measure: name and code from the measure, operator,
    ''' expression and the cumulative flag from the chosen row, and the cube names of operands A and
    ''' B placed at the column level that holds the "measure" category.
    ''' </summary>
    Private Function Cube_Parametrer_Mesure_Objet_Calc(ByVal p_Row_Mesure_select As dsCubeConfig.dtCubeMesureSelectRow, ByVal p_Row_Mesure As dsCubeConfig.dtCubeMesureRow, ByRef p_CubeMeasure As VSCubeMeasure) As Boolean
        With p_CubeMeasure.Calc
            .CalcName = p_CubeMeasure.MeasureName
            .CalcCode = p_CubeMeasure.CubeName
            .OperandCumExists = p_Row_Mesure.OperandCumExists
            .MeasureCubeName = p_CubeMeasure.CubeName
            .UpFieldName = ""
            .Operat = p_Row_Mesure.Operat
            .Expression = p_Row_Mesure.Expression

            ' The level follows the right-aligned column mapping; for example, with columns Year
            ' then measure, two categories are filled and measure is Cat(1), so WantedCode2 is
            ' set; if no column category is "measure", no wanted code is set.
            If _AxeCol.Cat(2).IsFilled Then
                If _AxeCol.Cat(0).FieldName = "measure" Then
                    .OperandA.WantedCode0 = p_Row_Mesure_select.CubeName_OperandA
                    .OperandB.WantedCode0 = p_Row_Mesure_select.CubeName_OperandB
                ElseIf _AxeCol.Cat(1).FieldName = "measure" Then
                    .OperandA.WantedCode1 = p_Row_Mesure_select.CubeName_OperandA
                    .OperandB.WantedCode1 = p_Row_Mesure_select.CubeName_OperandB
                ElseIf _AxeCol.Cat(2).FieldName = "measure" Then
                    .OperandA.WantedCode2 = p_Row_Mesure_select.CubeName_OperandA
                    .OperandB.WantedCode2 = p_Row_Mesure_select.CubeName_OperandB
                End If
            Else
                If _AxeCol.Cat(1).IsFilled Then
                    If _AxeCol.Cat(0).FieldName = "measure" Then
                        .OperandA.WantedCode1 = p_Row_Mesure_select.CubeName_OperandA
                        .OperandB.WantedCode1 = p_Row_Mesure_select.CubeName_OperandB
                    ElseIf _AxeCol.Cat(1).FieldName = "measure" Then
                        .OperandA.WantedCode2 = p_Row_Mesure_select.CubeName_OperandA
                        .OperandB.WantedCode2 = p_Row_Mesure_select.CubeName_OperandB
                    End If
                Else
                    If _AxeCol.Cat(0).FieldName = "measure" Then
                        .OperandA.WantedCode2 = p_Row_Mesure_select.CubeName_OperandA
                        .OperandB.WantedCode2 = p_Row_Mesure_select.CubeName_OperandB
                    End If
                End If
            End If

            ' Highlighting is switched on for every calculation built here.
            .HighlightVisible = True
        End With

        Return True
    End Function

    ''' <summary>
    ''' Chooses the style and digits of a generic calculated measure and returns the style id for
    ''' the caller to store in the selection row.
    ''' </summary>
    Private Function Cube_Parametrer_Style_Mesure_Calculee_Generique(ByVal p_Row_Mesure As dsCubeConfig.dtCubeMesureRow, ByVal p_Row_Mesure_Typ As dsCubeConfig.dtCubeMesureRow, ByVal p_Row_OperandA As dsCubeConfig.dtCubeMesureRow, ByRef p_oCalc As VSCubeCalc) As Short
        Dim id_Style As Short
        Dim decimalDigits As SByte

        With p_oCalc
            ' Any operator containing "%" is shown as a percentage, whatever its operands.
            If p_Row_Mesure.Operat.Contains("%") Then
                id_Style = CShort(eCubeStyleMesure.Pourcentage)
            Else
                Select Case p_Row_Mesure.Operat
                    ' Sums, differences, averages and cumulatives take their style from operand A:
                    ' Indement for a generic operand without "mesure_cube" in its SQL, the type
                    ' row's style for a generic one with it, or the operand's own style; any other
                    ' operator gets Indement.
                    Case "A", "+", "-", "MOY", "CUM"
                        If p_Row_OperandA.Generic Then
                            If Not p_Row_OperandA.SQLSelect.Contains("mesure_cube") Then
                                id_Style = CShort(eCubeStyleMesure.Indement)
                            Else
                                id_Style = p_Row_Mesure_Typ.id_Style
                            End If
                        Else
                            id_Style = p_Row_OperandA.id_Style
                        End If
                    Case Else
                        id_Style = CShort(eCubeStyleMesure.Indement)
                End Select
            End If
            .Style.Format = CType(_CubeFormat(CInt(id_Style)).Clone, VSCubeFormat)

            ' Only "A", "+" and "-" inherit operand A's digits; "MOY", "CUM" and other operators
            ' use the calculated row's own DecimalDigits, so an average can share A's unit but not
            ' its precision.
            Select Case p_Row_Mesure.Operat
                Case "A", "+", "-"
                    If p_Row_OperandA.Generic Then
                        If Not p_Row_OperandA.SQLSelect.Contains("mesure_cube") Then
                            decimalDigits = -1
                        Else
                            decimalDigits = p_Row_Mesure_Typ.DecimalDigits
                        End If
                    Else
                        decimalDigits = p_Row_OperandA.DecimalDigits
                    End If
                Case Else
                    decimalDigits = p_Row_Mesure.DecimalDigits
            End Select
            If decimalDigits > -1 Then
                .Style.Format.DecimalDigits = CInt(decimalDigits)
                .Style.Format.Set_ExcelFormatString(_WinCube.Export_SepMilliers, _WinCube.Export_PointDecimal)
            End If

            ' Colorization always comes from the calculated row, not from the operand or the type.
            .Style.Colorization = CBool(p_Row_Mesure.Colorization)
        End With

        Return id_Style
    End Function

    ''' <summary>
    ''' Typed calculated measures take style, digits and colorization straight from the operator row
    ''' and return its style id.
    ''' </summary>
    Private Function Cube_Parametrer_Style_Mesure_Calculee_Typee(ByVal p_Row_Mesure As dsCubeConfig.dtCubeMesureRow, ByRef p_oCalc As VSCubeCalc) As Short
        Dim id_Style As Short
        Dim decimalDigits As SByte

        With p_oCalc
            id_Style = p_Row_Mesure.id_Style
            .Style.Format = CType(_CubeFormat(CInt(id_Style)).Clone, VSCubeFormat)
            decimalDigits = p_Row_Mesure.DecimalDigits
            If decimalDigits > -1 Then
                .Style.Format.DecimalDigits = CInt(decimalDigits)
                .Style.Format.Set_ExcelFormatString(_WinCube.Export_SepMilliers, _WinCube.Export_PointDecimal)
            End If

            .Style.Colorization = CBool(p_Row_Mesure.Colorization)
        End With

        Return id_Style
    End Function

#End Region

#Region " Largeur des cellules "

    ''' <summary>
    ''' A configured width of -1 selects the default width of 80; any other value is used as given.
    ''' </summary>
    Private Sub Cube_Parametrer_Largeur_Cellules()
        If _WinCube.Doc.ConfigTableau.CellWidth = -1 Then
            _oCube.CellWidth = 80
        Else
            _oCube.CellWidth = _WinCube.Doc.ConfigTableau.CellWidth
        End If
    End Sub

#End Region

#Region "Score"

    ''' <summary>
    ''' Turns on row scores only when Cube_Existe_Categorie_Date_Score is True and at least one row
    ''' score box, including the report box, is checked; Highlight is set in every case.
    ''' </summary>
    Private Sub Cube_Parametrer_Score_Barre_General()
        If Cube_Existe_Categorie_Date_Score() Then
            If _AxeRow.Cat(0).chk_Score.Checked _
                OrElse _AxeRow.Cat(1).chk_Score.Checked _
                OrElse _AxeRow.Cat(2).chk_Score.Checked _
                OrElse _AxeRow.chk_Score_Report.Checked Then

                _oCube.ScoreDimension = eCubeDimension.Row
                ' Visibility follows the score box of the innermost filled row category, judged by
                ' the label text.
                If _AxeRow.Cat(1).lbl_LongName.Text.Length = 0 Then
                    _oCube.ScoreVisible = _AxeRow.Cat(0).chk_Score.Checked
                ElseIf _AxeRow.Cat(2).lbl_LongName.Text.Length = 0 Then
                    _oCube.ScoreVisible = _AxeRow.Cat(1).chk_Score.Checked
                Else
                    _oCube.ScoreVisible = _AxeRow.Cat(2).chk_Score.Checked
                End If

                ' With "measure" on the row axis, the score ranges are set on the cube's own Score
                ' as well as on the score measure.
                If _AxeRow.Cat(0).FieldName = "measure" OrElse _AxeRow.Cat(1).FieldName = "measure" OrElse _AxeRow.Cat(2).FieldName = "measure" Then
                    Cube_Parametrer_Score(_oCube.Score)
                End If
            End If
        End If

        ' Highlight also follows the innermost filled row category and is applied even when no
        ' score is set up.
        If _AxeRow.Cat(1).lbl_LongName.Text.Length = 0 Then
            _oCube.Highlight = _AxeRow.Cat(0).chk_Highlight.Checked
        ElseIf _AxeRow.Cat(2).lbl_LongName.Text.Length = 0 Then
            _oCube.Highlight = _AxeRow.Cat(1).chk_Highlight.Checked
        Else
            _oCube.Highlight = _AxeRow.Cat(2).chk_Highlight.Checked
        End If
    End Sub

    ''' <summary>
    ''' Marks a quarter or month level as a score group, per Score_CompAnnee, only when its parent
    ''' code is "Date-Y" or starts with "Date-Y0-".
    ''' </summary>
    Private Sub Cube_Parametrer_Score_Annee_Periode(ByRef p_Level As VSCubeAxisLevel, ByVal p_Code_Parent As String)
        If p_Code_Parent = "Date-Y" OrElse p_Code_Parent.StartsWith("Date-Y0-") Then
            If p_Level.FieldName.StartsWith("Date-Q") OrElse p_Level.FieldName.StartsWith("Date-M") Then
                p_Level.IsScoreGroup = _WinCube.Doc.ConfigTableau.Score_CompAnnee
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every score uses type PTM and base image 0, with range 1 as the low range and ranges 2 to 5
    ''' starting at the four Score_Progression values from the table configuration.
    ''' </summary>
    Private Sub Cube_Parametrer_Score(ByRef p_Score As VSCubeScore)
        p_Score.ScoreType = eCubeScoreType.PTM
        p_Score.BaseImageIndex = 0
        p_Score.SetLowRange(1)
        p_Score.AddRange(CDec(_WinCube.Doc.ConfigTableau.Score_Progression2), 2)
        p_Score.AddRange(CDec(_WinCube.Doc.ConfigTableau.Score_Progression3), 3)
        p_Score.AddRange(CDec(_WinCube.Doc.ConfigTableau.Score_Progression4), 4)
        p_Score.AddRange(CDec(_WinCube.Doc.ConfigTableau.Score_Progression5), 5)
    End Sub

#End Region

#End Region

End Class
