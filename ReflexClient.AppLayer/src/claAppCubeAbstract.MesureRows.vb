Imports System.Windows.Forms
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot


    ''' <summary>
    ''' Loads user-defined groups from the registry into p_dt. Generic groups come from the
    ''' environment's CLG root, and cube-specific ones from that root plus the cube's abbreviation.
    ''' Each "_Field" entry becomes one non-standard group row, filled from sibling keys, and the
    ''' final AcceptChanges leaves the rows Unchanged.
    ''' </summary>
    Public Sub Groupe_Config_Charger_Depuis_Registre(ByRef p_dt As dsMesureConfig.dtGroupeDataTable, ByVal p_Generique As Boolean)
        Dim strCle As String
        Dim strRacineCle As String
        Dim strPrefixe As String
        Dim rowGroupe As dsMesureConfig.dtGroupeRow
        Dim ldsRegistre As New dsRegistre0
        Dim Rows() As dsRegistre0.crms_registreRow
        Dim idx2 As Integer
        Dim idx3 As Integer

        Select Case p_Generique
            Case True
                strPrefixe = ""
                strCle = "CLG" & _Id_env
            Case False
                strPrefixe = ""
                strCle = "CLG" & _Id_env & "\" & _rowCubeInfo.Abreviation
        End Select

        oDataBase.Registre.Fill_Liste_Registre(ldsRegistre, strCle)

        ' In a DataTable expression % is a wildcard but _ is literal, so only keys ending in
        ' "_Field" are taken, one group per key.
        Rows = ldsRegistre.crms_registre.Select("cle like '%_Field'")

        If Rows.Length > 0 Then
            idx2 = Rows.Length - 1
            idx3 = 0

            Do While idx3 <= idx2
                rowGroupe = p_dt.NewRow

                ' Classement par numero de champ
                rowGroupe.Index = CInt(Val(Rows(idx3).valeur))

                ' Six characters is the length of "_Field", so the key root & "_Field" gives back
                ' root; the long name, parent name and position keys are then read under that
                ' root.
                rowGroupe.RacineCle = Rows(idx3).cle.Substring(0, Rows(idx3).cle.Length - 6)

                ' Standard
                rowGroupe.Standard = False

                ' On verifie si c'est une donnee generique
                rowGroupe.Generic = p_Generique

                ' The name is derived from the registry index, so two entries holding the same
                ' index get the same group name.
                rowGroupe.GroupName = strPrefixe & "" & rowGroupe.Index

                ' Lecture du nom long
                strRacineCle = rowGroupe.RacineCle & "LongName"
                rowGroupe.LongName = ldsRegistre.ReadKey(strRacineCle, "")

                ' Lecture du nom long de groupe parent
                strRacineCle = rowGroupe.RacineCle & "ParentGroupLongName"
                rowGroupe.ParentName = ldsRegistre.ReadKey(strRacineCle, "")

                ' Lecture de la position du champ
                strRacineCle = rowGroupe.RacineCle & "Postion"
                ' CInt, unlike the Val used for the index, throws when the stored position text is
                ' not numeric.
                rowGroupe.Position = CInt(ldsRegistre.ReadKey(strRacineCle, ""))

                p_dt.Rows.Add(rowGroupe)

                idx3 = idx3 + 1
            Loop
        End If

        ' Raz de l'indicateur de ligne modifiee
        p_dt.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Reads a measure's properties from keys under p_Row.RacineCle in the dataset the caller
    ''' already filled, so no further registry query is made. FieldName is blanked here;
    ''' Mesure_Config_Charger_Depuis_Registre sets it afterwards through a SetFieldName method.
    ''' </summary>
    Public Sub MesureRow_Charger(ByRef p_ds As dsRegistre0, ByRef p_Row As dsMesureConfig.dtMesureRow)
        Dim strRacineCle As String

        ' Init
        p_Row.FieldName = ""

        strRacineCle = p_Row.RacineCle & ""
        p_Row.Position = CInt(p_ds.ReadKey(strRacineCle, ""))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.FieldCode = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        p_Row.LongName = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        p_Row.ShortName = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        p_Row.GroupName = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        ' CBool reads back the True/False text that MesureRow_Enregistrer writes with CStr; other
        ' non-numeric text throws.
        p_Row.Confidentiel = CBool(p_ds.ReadKey(strRacineCle, ""))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.External = CBool(p_ds.ReadKey(strRacineCle, ""))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.Cube_Field = CBool(p_ds.ReadKey(strRacineCle, ""))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.List_Field = CBool(p_ds.ReadKey(strRacineCle, ""))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.List_SumVisible = CBool(p_ds.ReadKey(strRacineCle, ""))

        strRacineCle = p_Row.RacineCle & ""
        ' Val turns non-numeric text into 0, and CShort throws once the number is outside the
        ' Short range.
        p_Row.List_Width = CShort(Val(p_ds.ReadKey(strRacineCle, "")))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.List_DecimalDigits = CShort(Val(p_ds.ReadKey(strRacineCle, "")))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.Cube_DecimalDigits = CShort(Val(p_ds.ReadKey(strRacineCle, "")))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.id_Style = CShort(Val(p_ds.ReadKey(strRacineCle, "")))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.Colorization = CInt(Val(p_ds.ReadKey(strRacineCle, "")))

        strRacineCle = p_Row.RacineCle & ""
        p_Row.OperandA = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        p_Row.OperandB = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        p_Row.Operat = p_ds.ReadKey(strRacineCle, "")

        strRacineCle = p_Row.RacineCle & ""
        p_Row.Expression = p_ds.ReadKey(strRacineCle, "")

        ' GroupPath depends on GroupName, so it is computed last, after all keys are read.
        p_Row.GroupPath = Get_Chemin_Groupe("", p_Row.GroupName)
    End Sub

    ''' <summary>
    ''' Deletes every registry key whose name begins with the measure's root, then updates the DHC
    ''' history stamp with the current time in ISO form. The row itself stays in its table. Only
    ''' roots under the current environment's "CM" branch may be deleted; any other root shows an
    ''' error and nothing is removed.
    ''' </summary>
    Public Sub MesureRow_Supprimer(ByVal p_Row As dsMesureConfig.dtMesureRow)
        If p_Row.RacineCle.StartsWith("CM" & _Id_env & "\") = False Then
            MsgBox("Pour T23, suppression impossible du champ " & p_Row.RacineCle, MsgBoxStyle.Critical, "Erreur programme")
            Exit Sub
        End If

        oDataBase.Registre.DeleteKeysLike(p_Row.RacineCle & "*")

        ' Historique
        Registre_WriteKey_Env("DHC", DateTimeTools.DateTimeToISO(Now), False)


    End Sub

    ''' <summary>
    ''' Uses the same guard as MesureRow_Supprimer, applied to the environment's "CLG" branch. The
    ''' "\*" pattern removes the keys below the group root, and the DHG history stamp is shared with
    ''' GroupeRow_Enregistrer.
    ''' </summary>
    Public Sub GroupeRow_Supprimer(ByVal p_Row As dsMesureConfig.dtGroupeRow)
        If p_Row.RacineCle.StartsWith("CLG" & _Id_env & "\") = False Then
            MsgBox("Pour T23, suppression impossible du champ " & p_Row.RacineCle, MsgBoxStyle.Critical, "Erreur programme")
            Exit Sub
        End If

        oDataBase.Registre.DeleteKeysLike(p_Row.RacineCle & "\*")

        ' Historique
        Registre_WriteKey_Env("DHG", DateTimeTools.DateTimeToISO(Now), False)

    End Sub
    ''' <summary>
    ''' Writes each measure property to its own key under RacineCle, then stamps DHM with the
    ''' current time. The index goes under RacineCle &amp; "_V7", the suffix
    ''' Mesure_Config_Charger_Depuis_Registre strips off. Booleans are stored as True/False text for
    ''' MesureRow_Charger's CBool. FieldName and Generic are not stored; the loader rebuilds both.
    ''' </summary>
    Public Sub MesureRow_Enregistrer(ByVal p_Row As dsMesureConfig.dtMesureRow)
        Dim strRacineCle As String

        strRacineCle = p_Row.RacineCle & "_V7"
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Index), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Position), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.FieldCode, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.LongName, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.ShortName, False)

        strRacineCle = p_Row.RacineCle & "\Field"
        Registre_WriteKey_Env(strRacineCle, p_Row.GroupName, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Confidentiel), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.External), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Cube_Field), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.List_Field), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.List_SumVisible), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.List_Width), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.List_DecimalDigits), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Cube_DecimalDigits), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.id_Style), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Colorization), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.OperandA, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.OperandB, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.Operat, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.Expression, False)

        ' Historique
        Registre_WriteKey_Env("DHM", DateTimeTools.DateTimeToISO(Now), False)

    End Sub

    ''' <summary>
    ''' Writes the group's index, parent name, position and long name under its root, then updates
    ''' the DHG history stamp that group deletion also sets.
    ''' </summary>
    Public Sub GroupeRow_Enregistrer(ByVal p_Row As dsMesureConfig.dtGroupeRow)
        Dim strRacineCle As String

        strRacineCle = p_Row.RacineCle & "\Field"
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Index), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.ParentName, False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, CStr(p_Row.Position), False)

        strRacineCle = p_Row.RacineCle & ""
        Registre_WriteKey_Env(strRacineCle, p_Row.LongName, False)

        ' Historique
        Registre_WriteKey_Env("DHG", DateTimeTools.DateTimeToISO(Now), False)

    End Sub


End Class
