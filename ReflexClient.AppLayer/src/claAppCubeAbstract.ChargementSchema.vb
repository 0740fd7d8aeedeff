Option Strict Off

Imports ReflexClient.DataLayer
Imports ReflexClient.DataLayer.DataSources
Imports ReflexClient.Common

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    ''' <summary>
    ''' When set, Charge_dsCubeSchema also runs Response_CreateDataStrucureField to add the ERP
    ''' measure fields.
    ''' </summary>
    Protected _Config_MesuresERP As Boolean


#Region "dsCubeSchema"
#Region "Build_2"
    ''' <summary>
    ''' Builds the cube schema from the registry in a fixed order: the information row first, then
    ''' the groups, then the group list, then the fields in three passes, then the group structures.
    ''' The same registry dataset is shared by every step.
    ''' </summary>
    Private Sub Charge_dsCubeSchema()

        '' creation dataset de travail registre
        Dim ds_registre As dsRegistre0 = New dsRegistre0

        ' On récupère tout le registre utile pour les infos cube
        Dim Fkey_Cube As String

        Fkey_Cube = cst_REGISTRE_CONFIG_Cube_All & _Id_env.ToString.Trim & ";"
        oDataBase.Registre.Fill_Liste_Registre(ds_registre, Fkey_Cube)

        ' Must run before Charge_RegistreGroupes(..., False), which builds its key from
        ' _rowCubeInfo.Abreviation.
        Charge_RegistreCube()
        Charge_RegistreGroupes(ds_registre, True)
        Charge_RegistreGroupes(ds_registre, False)

        Fkey_Cube = cst_REGISTRE_CONFIG_Cube_All & _Id_env.ToString.Trim & ""
        oDataBase.Registre.Fill_Liste_Registre(ds_registre, Fkey_Cube)

        LoadListeGroupes()
        CreateNewChampSchema(ds_registre, True, False)
        CreateNewChampSchema(ds_registre, False, False)
        CreateNewChampSchema(ds_registre, False, True)
        Response_CreateDataStrucureGroup(ds_registre, True)
        Response_CreateDataStrucureGroup(ds_registre, False)

        If _Config_MesuresERP Then
            Response_CreateDataStrucureField(ds_registre)
        End If

    End Sub

    ''' <summary>
    ''' La ligne d'information du cube (dtCubeInfo), tirée de sa configuration : type, table, clé, abréviations.
    ''' </summary>
    Private Sub Charge_RegistreCube()
        ' The information row is created only once. Recharger_dsCubeSchema clears fields and
        ' groups but not dtCubeInfo, so a reload keeps the existing row.
        If _rowCubeInfo IsNot Nothing Then Exit Sub
        _rowCubeInfo = _dsCubeSchema.dtCubeInfo.NewdtCubeInfoRow
        With _rowCubeInfo
            .TypeCube = CShort(_TypeCube)
            .TypeCubeParent = CShort(_TypeCubeParent)
            .IdTableCube = CShort(_IdTableCube)
            .NomTableCube = _NomTableCube
            .PrimaryKeyTableCube = _PrimaryKeyTableCube
            .Abreviation = _Abreviation
            ' When no table abbreviation is set, the cube's abbreviation is used instead.
            .AbreviationTableCube = If(String.IsNullOrEmpty(_AbreviationTableCube), _Abreviation, _AbreviationTableCube)
            .NomCube = _TypeCube.ToString
            .NomCourtCube = _Abreviation
            .TitreCube = .NomCube
            .TitreReport = .NomCube
            .DepuisTablesCRM = _Config_DepuisTablesCRM
            ' Stores an empty string when the registry suffix is Nothing.
            .SuffixeMesureERP = If(SuffixeMesureERP_DansRegistre, "")
            .Def_Measure_FieldName = ""
            .Def_Time_FieldName = ""
            .List_Sort_FieldName1 = ""
            .List_Sort_FieldName2 = ""
            .List_Sort_FieldName3 = ""
            .List_Break_FieldName = ""
            .ValuesArray = ""

        End With
        _dsCubeSchema.dtCubeInfo.AdddtCubeInfoRow(_rowCubeInfo)
    End Sub


    ''' <summary>
    ''' Adds one dtCubeGroupe row for each matching registry key. With bFilter the key is
    ''' environment-wide; without it, the key is specific to this cube's abbreviation.
    ''' </summary>
    Private Sub Charge_RegistreGroupes(ByRef x As dsRegistre0, ByVal bFilter As Boolean)
        Dim cFkey As String, KeyGrp As String
        Dim cKeyBase As String
        Dim rowGrp As dsCubeSchema.dtCubeGroupeRow
        Dim i As Integer
        Dim cleRacineGroupe As String, cles As String
        Dim n As Integer

        Dim rowReg() As dsRegistre0.crms_registreRow
        '' Registre vers xxGroupe
        If bFilter Then
            cKeyBase = ""
            KeyGrp = cst_REGISTRE_CONFIG_Group & _Id_env & ""
        Else
            cKeyBase = ""
            KeyGrp = cst_REGISTRE_CONFIG_Group & _Id_env & cst_REGISTRE_CONFIG_Group_Cube & _rowCubeInfo.Abreviation
        End If

        ' The filter ends with a % wildcard, so every registry key that starts with KeyGrp is
        ' selected.
        rowReg = CType(x.crms_registre.Select(cst_REGISTRE_CONFIG_key & "'" & KeyGrp & "%'"), dsRegistre0.crms_registreRow())

        If rowReg.Length > 0 Then
            n = rowReg.Length - 1
            For i = 0 To n
                ' The last three characters of the key are cut off to get the group's root key.
                ' The ParentName, Position and LongName sub-keys are appended to that root. A key
                ' shorter than three characters makes Substring throw.
                cleRacineGroupe = rowReg(i).cle.Substring(0, rowReg(i).cle.Length - 3)

                cles = cleRacineGroupe & ""

                cFkey = cKeyBase & "" & x.ReadKey(cles, cst_REGISTRE_REF_CodeDefaut)

                ' When AddNewRow gives no row, that group's remaining settings are not read.
                rowGrp = _dsCubeSchema.dtCubeGroupe.AddNewRow(cFkey)

                If Not rowGrp Is Nothing Then
                    rowGrp.Standard = False

                    cles = cleRacineGroupe & cst_REGISTRE_CONFIG_Group_ParentName

                    rowGrp.ParentName = x.ReadKey(cles, cst_REGISTRE_REF_CodeDefaut)

                    cles = cleRacineGroupe & cst_REGISTRE_CONFIG_Group_Position

                    ' CInt throws if the stored position is not numeric.
                    rowGrp.Position = CInt(x.ReadKey(cles, cst_REGISTRE_REF_CodeDefaut))

                    cles = cleRacineGroupe & cst_REGISTRE_CONFIG_Group_LongName

                    ' Unlike the other settings, LongName defaults to an empty string rather than
                    ' to cst_REGISTRE_REF_CodeDefaut.
                    rowGrp.LongName = x.ReadKey(cles, "")
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Removes the fields V1 to V5 when they exist; absent names are skipped.
    ''' </summary>
    Private Sub Supprime_ChampsV()
        Dim rowChamp As dsCubeSchema.dtCubeChampRow
        Dim n As Integer
        n = 1
        While n <= 5
            Dim KeyIdx = "V" & n

            rowChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(KeyIdx)
            If Not rowChamp Is Nothing Then
                _dsCubeSchema.dtCubeChamp.Rows.Remove(rowChamp)
            End If
            n = n + 1
        End While

        ' Rows.Remove already takes the rows out; AcceptChanges then commits every other pending
        ' change in the dataset.
        _dsCubeSchema.AcceptChanges()

    End Sub


    ''' <summary>
    ''' Collects field names first, from the dimension filter and then twice from Select(""), and
    ''' then removes the fields by name in a second pass.
    ''' </summary>
    Private Sub Supprime_ChampsDims()

        Dim rowChamp As dsCubeSchema.dtCubeChampRow
        Dim aField As New ArrayList
        Dim Arr_Row() As DataRow, Arr_Row2() As DataRow, Arr_Row3() As DataRow
        ' Tous les champs dims
        Arr_Row = _dsCubeSchema.dtCubeChamp.Select(cst_PdtFieldIsDim)
        For Each rowChamp In Arr_Row
            aField.Add(rowChamp.FieldName)
        Next

        Arr_Row2 = _dsCubeSchema.dtCubeChamp.Select("")
        For Each rowChamp In Arr_Row2
            aField.Add(rowChamp.FieldName)
        Next

        Arr_Row3 = _dsCubeSchema.dtCubeChamp.Select("")
        For Each rowChamp In Arr_Row3
            aField.Add(rowChamp.FieldName)
        Next

        Dim y As String
        For Each y In aField
            rowChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(y)
            _dsCubeSchema.dtCubeChamp.Rows.Remove(rowChamp)
        Next
        _dsCubeSchema.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Removes every field matched by the cst_cubeCHAMP_vue_and_proj_game filter. The names are
    ''' gathered before any row is removed.
    ''' </summary>
    Private Sub Supprime_ChampsNonUtilises()

        Dim rowChamp As dsCubeSchema.dtCubeChampRow
        Dim aField As New ArrayList
        Dim Arr_Row() As DataRow

        ' supprime champs dims non utiliséss dans mesures et qui ne sont pas dans hierarchie
        Arr_Row = _dsCubeSchema.dtCubeChamp.Select(cst_cubeCHAMP_vue_and_proj_game)
        For Each rowChamp In Arr_Row
            aField.Add(rowChamp.FieldName)
        Next

        Dim y As String
        For Each y In aField
            rowChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(y)
            _dsCubeSchema.dtCubeChamp.Rows.Remove(rowChamp)
        Next
        _dsCubeSchema.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Collects group names twice from Select("") and then removes the groups by name.
    ''' </summary>
    Private Sub Supprime_Groupes()
        Dim rowGroupe As dsCubeSchema.dtCubeGroupeRow
        Dim aField As New ArrayList
        Dim Arr_Row() As DataRow, Arr_Row2() As DataRow
        Dim y As String

        Arr_Row = _dsCubeSchema.dtCubeGroupe.Select("")
        For Each rowGroupe In Arr_Row
            aField.Add(rowGroupe.GroupName)
        Next

        Arr_Row2 = _dsCubeSchema.dtCubeGroupe.Select("")
        For Each rowGroupe In Arr_Row2
            aField.Add(rowGroupe.GroupName)
        Next

        For Each y In aField
            rowGroupe = _dsCubeSchema.dtCubeGroupe.FindByGroupName(y)

            _dsCubeSchema.dtCubeGroupe.Rows.Remove(rowGroupe)
        Next
        _dsCubeSchema.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Removes the fields named "VAL" followed by n formatted with cst_Format_2chifres, for n from
    ''' 1 to 100; names that are absent are skipped.
    ''' </summary>
    Private Sub Supprime_ChampsVAL()
        Dim rowChamp As dsCubeSchema.dtCubeChampRow
        Dim n As Integer
        n = 1
        While n <= 100
            Dim KeyIdx = "VAL" & n.ToString(cst_Format_2chifres)

            rowChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(KeyIdx)
            If Not rowChamp Is Nothing Then
                _dsCubeSchema.dtCubeChamp.Rows.Remove(rowChamp)
            End If
            n = n + 1
        End While

        _dsCubeSchema.AcceptChanges()


    End Sub


    ''' <summary>
    ''' Relire dans le registre les groupes et champs du cube (après une modification des mesures ou des catégories
    ''' configurables) ; la ligne d'information et les accès aux données restent.
    ''' </summary>
    Private Sub Recharger_dsCubeSchema()
        ' Only fields and groups are cleared. The configuration parameters and the category table
        ' are refreshed after the reload, because they work on the rebuilt fields.
        _dsCubeSchema.dtCubeChamp.Clear()
        _dsCubeSchema.dtCubeGroupe.Clear()
        Charge_dsCubeSchema()
        MiseAJour_Actualiser_Parametres_Configuration()
        Completer_Table_Categories()
    End Sub

    ''' <summary>
    ''' Every Refresh_* entry point below runs the same full reload; none of them reloads only its
    ''' own kind of measure.
    ''' </summary>
    Public Sub Refresh_Mesures_Simples_Specifiques()
        Recharger_dsCubeSchema()
    End Sub

    Public Sub Refresh_Mesures_Calculees_Specifiques()
        Recharger_dsCubeSchema()
    End Sub

    Public Sub Refresh_Mesures_Agregees_Specifiques()
        Recharger_dsCubeSchema()
    End Sub

    Public Sub Refresh_Mesures_ERP()
        Recharger_dsCubeSchema()
    End Sub

    Public Sub Refresh_Categories_Configurables()
        Recharger_dsCubeSchema()
    End Sub

#End Region
#End Region

End Class      ' claAppCubeAbstract
