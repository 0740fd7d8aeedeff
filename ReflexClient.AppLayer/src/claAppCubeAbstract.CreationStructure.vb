Imports ReflexClient.BusinessPropertyLayer
Imports ReflexClient.Common

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    ''' <summary>
    ''' Registry rows whose cle matches a pattern built from the environment id, sType and (when
    ''' bControlFichierCube is False) the cube abbreviation are turned into non-standard cube
    ''' fields. Each field's properties are read from keys under the root of its registry key, and a
    ''' GroupName unknown to dtCubeGroupe is replaced.
    ''' </summary>
    Private Sub Response_CreateDataStrucureGroup(ByRef p_registre As dsRegistre0, bControlFichierCube As Boolean)
        Dim racine As String

        Dim rowCubeChamp As dsCubeSchema.dtCubeChampRow

        Dim strName As String
        Dim Result As Integer

        Dim sType As String
        Dim sCube As String

        Dim rows As dsRegistre0.crms_registreRow()
        Dim strCle As String

        ' The two patterns differ only in whether "$" and _rowCubeInfo.Abreviation are appended,
        ' which scopes the search to the current cube or not.
        If bControlFichierCube = True Then
            sType = ""
            sCube = "" & _Id_env & "$" & sType
        Else
            sType = ""
            sCube = "" & _Id_env & "$" & sType & "$" & _rowCubeInfo.Abreviation
        End If

        ' The trailing "$%" in the LIKE pattern requires a "$" right after sCube, so keys that
        ' merely start with the same characters do not match.
        rows = p_registre.crms_registre.Select("cle like '" & sCube & "$%'")

        If rows.Length <= 0 Then
            Exit Sub
        End If

        For i As Integer = 0 To rows.Length - 1
            ' The root is the key minus its last three characters: a 12-character key gives its
            ' first 9 characters. A key shorter than three characters throws
            ' ArgumentOutOfRangeException.
            racine = rows(i).cle.Substring(0, rows(i).cle.Length - 3)

            strCle = racine & ""
            strName = sType & "$" & p_registre.ReadKey(strCle, "")
            strCle = racine & ""
            ' CInt throws an InvalidCastException when the stored value is not numeric, which
            ' stops the whole load.
            Result = CInt(p_registre.ReadKey(strCle, ""))
            rowCubeChamp = _dsCubeSchema.dtCubeChamp.AddNewRow(strName, Result)

            ' AddNewRow can return Nothing, and that registry entry then contributes nothing.
            If Not rowCubeChamp Is Nothing Then
                rowCubeChamp.RacineCle = racine
                rowCubeChamp.Standard = False
                strCle = racine & ""
                rowCubeChamp.Cube_LongName = p_registre.ReadKey(strCle, "")
                strCle = racine & ""
                ' The value passed to ReadKey is the long name read just before, so Cube_LongName
                ' has to be set first.
                rowCubeChamp.ShortName = p_registre.ReadKey(strCle, rowCubeChamp.Cube_LongName)
                strCle = racine & ""
                ' CBool accepts "True", "False" or numeric text and throws on anything else.
                If CBool(p_registre.ReadKey(strCle, "")) Then
                    rowCubeChamp.Cube_Axis = 2
                Else
                    rowCubeChamp.Cube_Axis = 0
                End If

                strCle = racine & ""
                rowCubeChamp.List_Field = CBool(p_registre.ReadKey(strCle, ""))
                strCle = racine & ""
                rowCubeChamp.Cube_MeasureStyle = CShort(p_registre.ReadKey(strCle, ""))
                strCle = racine & ""
                ' CSByte throws on non-numeric text or on values outside -128..127, whereas the
                ' Val-based reads below give 0 for text and, for example, 12 for "12abc".
                rowCubeChamp.Cube_DecimalDigits = CSByte(p_registre.ReadKey(strCle, ""))
                strCle = racine & ""
                rowCubeChamp.Cube_Colorization = CShort(Val(p_registre.ReadKey(strCle, "")))
                strCle = racine & ""
                rowCubeChamp.List_DecimalDigits = CByte(Val(p_registre.ReadKey(strCle, "")))
                ' The list style is derived from both the measure style and List_DecimalDigits, so
                ' both must be assigned before this line.
                rowCubeChamp.List_Id_Style = Convert_CubeStyle_to_ListStyle(CType(rowCubeChamp.Cube_MeasureStyle, eCubeStyleMesure), rowCubeChamp.List_DecimalDigits)
                strCle = racine & ""
                rowCubeChamp.List_SumVisible = CBool(p_registre.ReadKey(strCle, ""))
                strCle = racine & ""
                rowCubeChamp.List_Width = CShort(Val(p_registre.ReadKey(strCle, "")))
                ' Registry fields are always enabled in the list grid and filter, whatever the
                ' registry holds.
                rowCubeChamp.List_GridEnabled = True
                rowCubeChamp.List_FilterEnabled = True
                strCle = racine & ""
                rowCubeChamp.Cube_OperandA = p_registre.ReadKey(strCle, "")
                strCle = racine & ""
                rowCubeChamp.Cube_OperandB = p_registre.ReadKey(strCle, "")
                strCle = racine & ""
                rowCubeChamp.Cube_Operat = p_registre.ReadKey(strCle, "")
                strCle = racine & ""
                rowCubeChamp.Cube_Expression = p_registre.ReadKey(strCle, "")
                strCle = racine & "$GROUPNAME"
                rowCubeChamp.GroupName = p_registre.ReadKey(strCle, "")
                ' This check needs dtCubeGroupe to be loaded before this method runs, or every
                ' group name would be replaced.
                If _dsCubeSchema.dtCubeGroupe.ExistsGroupName(rowCubeChamp.GroupName) = False Then
                    If bControlFichierCube Then
                        rowCubeChamp.GroupName = ""
                    Else
                        rowCubeChamp.GroupName = ""
                    End If
                End If
                strCle = racine & ""
                rowCubeChamp.Confidentiel = CBool(p_registre.ReadKey(strCle, ""))
            End If
        Next
    End Sub

    ''' <summary>
    ''' This works like the group loader, but the pattern is environment id, "$" and cube
    ''' abbreviation followed directly by "%", and the field name is built from a number stored in
    ''' the registry. The schema's changes are accepted at the end.
    ''' </summary>
    Private Sub Response_CreateDataStrucureField(ByRef p_registre As dsRegistre0)
        Dim rowCubeChamp As dsCubeSchema.dtCubeChampRow
        Dim strTmp As String
        Dim strFieldName As String
        Dim iResult As Integer
        Dim iNumero As Integer

        Dim sCube As String

        Dim rows As dsRegistre0.crms_registreRow()
        Dim strRacineCle As String

        sCube = "" & _Id_env & "$" & _rowCubeInfo.Abreviation

        rows = p_registre.crms_registre.Select("cle like '" & sCube & "%'")

        If rows.Length > 0 Then
            For i As Integer = 0 To rows.Length - 1
                strRacineCle = rows(i).cle.Substring(0, rows(i).cle.Length - 3)

                strTmp = strRacineCle & ""
                ' The "0" passed to ReadKey here and for iResult lets CInt succeed on it; other
                ' non-numeric text still throws.
                iNumero = CInt(p_registre.ReadKey(strTmp, "0"))
                ' The field name is a constant prefix joined to iNumero formatted with a constant
                ' format string.
                strFieldName = "" & iNumero.ToString("")
                strTmp = strRacineCle & ""
                iResult = CInt(p_registre.ReadKey(strTmp, "0"))
                rowCubeChamp = _dsCubeSchema.dtCubeChamp.AddNewRow(strFieldName, iResult)

                If Not rowCubeChamp Is Nothing Then
                    strTmp = strRacineCle & ""
                    rowCubeChamp.RacineCle = strRacineCle
                    rowCubeChamp.Standard = False
                    rowCubeChamp.Cube_LongName = p_registre.ReadKey(strTmp, "")
                    ' The list caption is the same long name as the cube caption.
                    rowCubeChamp.List_LongName = rowCubeChamp.Cube_LongName

                    strTmp = strRacineCle & ""
                    rowCubeChamp.ShortName = p_registre.ReadKey(strTmp, rowCubeChamp.Cube_LongName)

                    strTmp = strRacineCle & ""
                    rowCubeChamp.GroupName = p_registre.ReadKey(strTmp, "")
                    If Not _dsCubeSchema.dtCubeGroupe.ExistsGroupName(rowCubeChamp.GroupName) Then
                        rowCubeChamp.GroupName = ""
                    End If

                    strTmp = strRacineCle & ""
                    rowCubeChamp.Confidentiel = CBool(p_registre.ReadKey(strTmp, ""))

                    strTmp = strRacineCle & ""
                    If CBool(p_registre.ReadKey(strTmp, "")) Then
                        rowCubeChamp.Cube_Axis = 2
                    Else
                        rowCubeChamp.Cube_Axis = 0
                    End If

                    strTmp = strRacineCle & "$FACTASXX_FIELD"
                    rowCubeChamp.List_Field = CBool(p_registre.ReadKey(strTmp, ""))

                    strTmp = strRacineCle & ""
                    rowCubeChamp.Cube_MeasureStyle = CShort(p_registre.ReadKey(strTmp, ""))

                    strTmp = strRacineCle & ""
                    ' Val turns non-numeric text into 0 before CSByte, but a value above 127 still
                    ' throws OverflowException.
                    rowCubeChamp.Cube_DecimalDigits = CSByte(Val(p_registre.ReadKey(strTmp, "")))

                    strTmp = strRacineCle & "$FACTASXX_NB_DCM"
                    ' List_DecimalDigits is read before List_Id_Style because the style conversion
                    ' uses it.
                    rowCubeChamp.List_DecimalDigits = CByte(Val(p_registre.ReadKey(strTmp, "0")))
                    rowCubeChamp.List_Id_Style = Convert_CubeStyle_to_ListStyle(CType(rowCubeChamp.Cube_MeasureStyle, eCubeStyleMesure), rowCubeChamp.List_DecimalDigits)

                    strTmp = strRacineCle & ""
                    rowCubeChamp.Cube_Colorization = CShort(Val(p_registre.ReadKey(strTmp, "")))

                    strTmp = strRacineCle & "$FACTASXX_TOT"
                    rowCubeChamp.List_SumVisible = CBool(p_registre.ReadKey(strTmp, ""))

                    strTmp = strRacineCle & "$FACTASXX_WIDTH"
                    ' "30" is the value passed to ReadKey for the column width.
                    rowCubeChamp.List_Width = CShort(Val(p_registre.ReadKey(strTmp, "30")))

                    rowCubeChamp.List_FilterEnabled = True
                    rowCubeChamp.List_GridEnabled = True
                End If
            Next
        End If

        ' AcceptChanges runs even when no row matched, and it accepts every pending change in
        ' _dsCubeSchema, not only the rows added here.
        _dsCubeSchema.AcceptChanges()
    End Sub

    ''' <summary>
    ''' One extra field is appended with id 1 when dtCubeChamp is empty, or otherwise with the value
    ''' of DataTable.Compute plus one. A Compute result of 7 gives id 8.
    ''' </summary>
    Private Sub Response_ConfigCubeDefault()
        Dim rowCubeChamp As dsCubeSchema.dtCubeChampRow
        Dim nbChamps As Integer
        Dim Id_op As Integer
        Dim strFieldName As String

        nbChamps = _dsCubeSchema.dtCubeChamp.Rows.Count()

        If nbChamps = 0 Then
            Id_op = 0
        Else
            ' CInt throws when Compute returns DBNull or a non-numeric result.
            Id_op = CInt(_dsCubeSchema.dtCubeChamp.Compute("", ""))
        End If
        Id_op += 1

        strFieldName = ""
        rowCubeChamp = _dsCubeSchema.dtCubeChamp.AddNewRow(strFieldName, Id_op)
        rowCubeChamp.GroupName = ""
        rowCubeChamp.ShortName = Loc.GetText(Asy.IdRes, "", "")
        rowCubeChamp.DisplayTableId = 0
        rowCubeChamp.DisplayAlias = ""
        rowCubeChamp.DisplayColumn = ""
        rowCubeChamp.Cube_DisplayFieldName = ""
        rowCubeChamp.DisplayParent = ""
        ' The default field's axis is 1, while registry fields get 0 or 2.
        rowCubeChamp.Cube_Axis = 1
        rowCubeChamp.Cube_LongName = Loc.GetText(Asy.IdRes, "", "")
        rowCubeChamp.List_Field = True
        rowCubeChamp.List_GridEnabled = True
        rowCubeChamp.List_FilterEnabled = True
        rowCubeChamp.List_HeaderText = ""
        rowCubeChamp.List_LongName = ""
        rowCubeChamp.List_Width = 50
    End Sub

    ''' <summary>
    ''' Returns True when the named field, or any field reachable through Cube_OperandA and then
    ''' Cube_OperandB, passes the suffix test on Cube_Operat. It returns False for an empty name or
    ''' a name missing from dtCubeChamp. The search is depth-first and stops at the first hit. No
    ''' visited set is kept, so it relies on operand references never forming a cycle.
    ''' </summary>
    Private Function Response_CheckOperationBis(ByVal p_calc_cube As String) As Boolean
        Dim p_parent As dsCubeSchema.dtCubeChampRow

        If String.IsNullOrEmpty(p_calc_cube) = True Then
            Return False
        End If

        p_parent = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_calc_cube)

        If p_parent Is Nothing Then
            Return False
        End If

        ' This node's own operator is tested before its operands, so a match here ends the search
        ' without recursing.
        If p_parent.Cube_Operat.EndsWith("") Then
            Return True
        End If

        If Response_CheckOperationBis(p_parent.Cube_OperandA) Then
            Return True
        End If

        Return Response_CheckOperationBis(p_parent.Cube_OperandB)
    End Function

    ''' <summary>
    ''' An unknown code is returned unchanged. A known code yields its Cube_LongName after keyword
    ''' substitution by Mesure_Remplacer_MotsCles_Nom.
    ''' </summary>
    Public Function Get_Libelle_Mesure(ByVal p_code As String) As String
        Dim p_mesure_row As dsCubeSchema.dtCubeChampRow

        p_mesure_row = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_code)

        If p_mesure_row Is Nothing Then
            Return p_code
        Else
            Return Mesure_Remplacer_MotsCles_Nom(p_mesure_row.Cube_LongName)
        End If

    End Function

End Class
