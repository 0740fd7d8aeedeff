Option Strict Off
Imports ReflexClient.Common

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    ' Cube abréviation
    ' Modèle du cube
    ' Ligne centrale contenant les infos du cube

#Region " Fonctions Pour Cube Export d'un cube entre environnement "

    ''' <summary>
    ''' Each of the slots 1 to MaxChamp under the environment cube path plus _Abreviation is read
    ''' from the environment registry, and it becomes a new dtCubeChamp row only when its long-name
    ''' key holds text. Every other setting is read from the same slot, each with its own default
    ''' value.
    ''' </summary>
    Private Sub CreateNewChampSchemaFromEnv()
        '----------------------------------------------------------------------------------
        ' Procédure qui ajoute les nouveaux champs spécifique d'un cube
        '----------------------------------------------------------------------------------
        Dim path As String = CrmsEnvironnementCubePath & _Abreviation

        ' Slots are tested independently, so gaps are allowed: if only slots 1 and 3 have a long
        ' name, two rows are added and slots 2, 4 and 5 are skipped.
        Const MaxChamp As Integer = 5
        Dim old_id As Integer
        Dim NewRow As dsCubeSchema.dtCubeChampRow

        For nChamp As Integer = 1 To MaxChamp
            Dim FullPath As String = path & nChamp & CrmsEnvironnementCubeLongName
            ' The long name serves as the existence test for the slot, and it is reused below as
            ' the default short name.
            Dim TestPath As String = Registre_ReadKey_Env(FullPath, "", False)

            If String.IsNullOrEmpty(TestPath) Then
                Continue For
            End If

            ' This key is built from the environment cube path and the slot number only.
            ' RacineCle, set further down, also includes _Abreviation.
            Dim racine_cle As String = CrmsEnvironnementCubePath & nChamp

            FullPath = path & nChamp & CrmsEnvironnementCubeChampId
            ' Val parses only the leading numeric part of the text, and text with no leading
            ' digits gives 0. The result is then passed to CInt.
            old_id = CInt(Val(Registre_ReadKey_Env(FullPath, CrmsEnvironnementListDefaultValue, False)))

            ' Test si le champ datagrid existe ou non
            NewRow = _dsCubeSchema.dtCubeChamp.AddNewRow(racine_cle, old_id)
            ' When AddNewRow returns Nothing, the slot is skipped and none of its remaining keys
            ' are read.
            If NewRow Is Nothing Then
                Continue For
            End If

            NewRow.RacineCle = path & nChamp
            NewRow.Standard = False
            NewRow.Cube_LongName = TestPath
            NewRow.List_LongName = TestPath

            FullPath = path & nChamp & CrmsEnvironnementCubeShortName
            NewRow.ShortName = Registre_ReadKey_Env(FullPath, TestPath, False)

            ' Nouveaux champs, historisé sous un autre groupe, rétro compatibilité 
            FullPath = path & nChamp & CrmsEnvironnementCubeGroupName
            ' The group name comes from a separate group key. If that group is not in
            ' dtCubeGroupe, the name falls back to the default group so that the field always
            ' lands in an existing group.
            NewRow.GroupName = Registre_ReadKey_Env(FullPath, CrmsEnvironnementCubeGroupNameDefaut, False)

            ' Champ inexistant
            If Not _dsCubeSchema.dtCubeGroupe.ExistsGroupName(NewRow.GroupName) Then
                NewRow.GroupName = CrmsEnvironnementCubeGroupNameDefaut
            End If

            FullPath = path & nChamp & CrmsEnvironnementCubeConfidential
            ' CBool converts the stored registry text, and an absent key gives False.
            NewRow.Confidentiel = CBool(Registre_ReadKey_Env(FullPath, False, False))

            ' 20130110 : Inversion du paramètre
            FullPath = path & nChamp & CrmsEnvironnementCubeAxis
            ' A true value puts the field on the Rows axis and a false value puts it on Columns.
            ' The default for an absent key is CrmsEnvironnementMeasureValChamp0.
            If CBool(Registre_ReadKey_Env(FullPath, CrmsEnvironnementMeasureValChamp0, False)) Then
                NewRow.Cube_Axis = CType(eCubeAxis.Rows, Short)
            Else
                NewRow.Cube_Axis = CType(eCubeAxis.Columns, Short)
            End If

            FullPath = path & nChamp & CrmsEnvironnementListField
            NewRow.List_Field = CBool(Registre_ReadKey_Env(FullPath, CrmsEnvironnementMeasureValChamp0, False))

            FullPath = path & nChamp & CrmsEnvironnementListSumVisible
            NewRow.List_SumVisible = CBool(Registre_ReadKey_Env(FullPath, CrmsEnvironnementMeasureValChamp0, False))

            FullPath = path & nChamp & CrmsEnvironnementCubeDecimalDigits
            ' Val returns a Double, and CSByte or CByte then narrow it. A value outside the target
            ' range, for example 300 for CByte, throws an OverflowException.
            NewRow.Cube_DecimalDigits = CSByte(Val(Registre_ReadKey_Env(FullPath, CrmsEnvironnementCubeDecimalDigitsDefaut, False)))

            FullPath = path & nChamp & CrmsEnvironnementListDecimalDigits
            NewRow.List_DecimalDigits = CByte(Val(Registre_ReadKey_Env(FullPath, CrmsEnvironnementListDefaultValue, False)))

            FullPath = path & nChamp & CrmsEnvironnementListWidth
            NewRow.List_Width = CShort(Val(Registre_ReadKey_Env(FullPath, CrmsEnvironnementCarLength, False)))

            ' Fields created this way always get the grid and the filter enabled, whatever the
            ' registry holds.
            NewRow.List_GridEnabled = True
            NewRow.List_FilterEnabled = True

            FullPath = path & nChamp & CrmsEnvironnementCubeMeasureStyle
            NewRow.Cube_MeasureStyle = CShort(Val(Registre_ReadKey_Env(FullPath, CrmsEnvironnementCubeStyle, False)))
            ' The list style is derived from both the measure style and List_DecimalDigits, so
            ' those two must be assigned before this line.
            NewRow.List_Id_Style = Convert_CubeStyle_to_ListStyle(CType(NewRow.Cube_MeasureStyle, eCubeStyleMesure), NewRow.List_DecimalDigits)

            FullPath = path & nChamp & CrmsEnvironnementCubeColorization
            NewRow.Cube_Colorization = CShort(Val(Registre_ReadKey_Env(FullPath, CrmsEnvironnementCubeStyle, False)))

        Next nChamp
    End Sub

    ''' <summary>
    ''' Fields are read from an in-memory registry dataset rather than the environment registry. The
    ''' key prefix depends on the kind of field: specific, external or standard.
    ''' </summary>
    Private Sub CreateNewChampSchema(ByRef p_registre As dsRegistre0, ByVal IsSpecif As Boolean, ByVal IsExternal As Boolean)
        '----------------------------------------------------------------------------------
        ' Procédure qui ajoute les champs d'un cube lus dans le registre
        '----------------------------------------------------------------------------------
        Dim row As dsCubeSchema.dtCubeChampRow, path As String
        Dim abrev As String, old_id As Integer
        Dim racine_cle As String, FieldName As String
        Dim tabReg As dsRegistre0.crms_registreRow()

        ' The specific prefix stops at the specific path, while external and standard prefixes add
        ' a separator and _rowCubeInfo.Abreviation. Only those last two are therefore narrowed to
        ' the current cube.
        If IsSpecif Then
            abrev = CrmsEnvironnementCubeSpecifPath
            path = CubeChampCrmPath & _Id_env & CrmRegistreSeparateur & abrev
        Else
            If IsExternal Then
                abrev = CrmsEnvironnementCubeExternalPath
            Else
                abrev = CrmsEnvironnementCubeStandardPath
            End If
            path = CubeChampCrmPath & _Id_env & CrmRegistreSeparateur & abrev & CrmRegistreSeparateur & _rowCubeInfo.Abreviation
        End If

        ' The filter keeps every registry row whose key starts with the prefix. All keys of all
        ' matching fields are therefore returned.
        tabReg = CType(p_registre.crms_registre.Select(CrmRegistreSCle & " like '" & path & "%'"), dsRegistre0.crms_registreRow())

        If tabReg.Length > 0 Then

            ' Boucle et récupération des infos
            For j As Integer = 0 To tabReg.Length - 1

                ' Each matching key loses its last three characters to give the field's base key.
                ' When a field has several keys under the prefix, the same base key is processed
                ' once per key.
                Dim FullPath As String = tabReg(j).cle.Substring(0, tabReg(j).cle.Length - 3)

                FieldName = FullPath & CrmsEnvironnementCubeRacineCle
                ' The root key passed to AddNewRow combines the kind path, a separator and the
                ' stored root-key value.
                racine_cle = abrev & CrmRegistreSeparateur & p_registre.ReadKey(FieldName, "")
                FieldName = FullPath & CrmsEnvironnementCubeChampId
                ' CInt is applied directly to the stored text, without Val. Non-numeric text here
                ' throws an InvalidCastException instead of becoming 0.
                old_id = CInt(p_registre.ReadKey(FieldName, CrmsEnvironnementListDefaultValue))

                row = _dsCubeSchema.dtCubeChamp.AddNewRow(racine_cle, old_id)
                If row Is Nothing Then
                    Continue For
                End If

                FieldName = FullPath & CrmsEnvironnementCubeLongName
                ' RacineCle keeps the full registry base key, which is not the same value as
                ' racine_cle given to AddNewRow.
                row.RacineCle = FullPath
                row.Standard = False
                row.External = IsExternal

                row.Cube_LongName = p_registre.ReadKey(FieldName, "")
                row.List_LongName = row.Cube_LongName

                FieldName = FullPath & CrmsEnvironnementCubeShortName
                ' When no short name is stored, the short name defaults to the long name just
                ' read.
                row.ShortName = p_registre.ReadKey(FieldName, row.Cube_LongName)

                ' Nouveaux champs, historisé sous un autre groupe, rétro compatibilité 
                FieldName = FullPath & CrmsEnvironnementCubeGroupName
                row.GroupName = p_registre.ReadKey(FieldName, "")

                ' Champ inexistant
                If Not _dsCubeSchema.dtCubeGroupe.ExistsGroupName(row.GroupName) Then
                    ' When the stored group is unknown, specific fields fall back to the default
                    ' group and other fields to the optional default group.
                    If IsSpecif Then
                        row.GroupName = CrmsEnvironnementCubeGroupNameDefaut
                    Else
                        row.GroupName = CrmsEnvironnementCubeGroupNameOptionnalDefaut
                    End If
                End If

                FieldName = FullPath & CrmsEnvironnementCubeConfidential
                row.Confidentiel = CBool(p_registre.ReadKey(FieldName, False))

                ' 20130110 : Inversion du paramètre
                FieldName = FullPath & CrmsEnvironnementCubeAxis
                If CBool(p_registre.ReadKey(FieldName, CrmsEnvironnementMeasureValChamp0)) Then
                    row.Cube_Axis = CType(eCubeAxis.Rows, Short)
                Else
                    row.Cube_Axis = CType(eCubeAxis.Columns, Short)
                End If

                FieldName = FullPath & CrmsEnvironnementCubeSelect_Requete_SQL
                row.Cube_SQLSelect = p_registre.ReadKey(FieldName, "")

                FieldName = FullPath & CrmsEnvironnementListField
                row.List_Field = CBool(p_registre.ReadKey(FieldName, CrmsEnvironnementMeasureValChamp0))

                FieldName = FullPath & CrmsEnvironnementCubeMeasureStyle
                ' The measure style is converted with CShort without Val, unlike the colorization
                ' below. Non-numeric text therefore throws here.
                row.Cube_MeasureStyle = CShort(p_registre.ReadKey(FieldName, CrmsEnvironnementCubeStyle))

                FieldName = FullPath & CrmsEnvironnementCubeDecimalDigits
                row.Cube_DecimalDigits = CSByte(p_registre.ReadKey(FieldName, CrmsEnvironnementCubeDecimalDigitsDefaut))

                FieldName = FullPath & CrmsEnvironnementCubeColorization
                row.Cube_Colorization = CShort(Val(p_registre.ReadKey(FieldName, CrmsEnvironnementCubeStyle)))

                FieldName = FullPath & CrmsEnvironnementListDecimalDigits
                row.List_DecimalDigits = CByte(Val(p_registre.ReadKey(FieldName, CrmsEnvironnementListDefaultValue)))

                ' The list style is computed only after the measure style and List_DecimalDigits
                ' are both set, because it derives from them.
                row.List_Id_Style = Convert_CubeStyle_to_ListStyle(CType(row.Cube_MeasureStyle, eCubeStyleMesure), row.List_DecimalDigits)

                FieldName = FullPath & CrmsEnvironnementListSumVisible
                row.List_SumVisible = CBool(p_registre.ReadKey(FieldName, CrmsEnvironnementMeasureValChamp0))

                FieldName = FullPath & CrmsEnvironnementListWidth
                row.List_Width = CShort(Val(p_registre.ReadKey(FieldName, CrmsEnvironnementCarLength)))

                ' Filtering and grid display are always enabled for fields read from the registry.
                row.List_FilterEnabled = True
                row.List_GridEnabled = True

            Next j

        End If
    End Sub

#End Region

End Class
