' Reads the settings of one remote environment from a key store in which every key sits under a
' root built from the environment id. The constructor builds that root once. The overridden
' methods then read parameter flags and labels, the ERP version per cube type, the company code
' and name, and the ERP environment id into inherited fields, and report through their return
' values whether anything was found. The environment label is the exception: it comes from a
' scalar database query instead of the store. f_MesureRow_Charger fills a measure row from a store
' the caller supplies, using that row's own key root.
Option Explicit On
Option Strict On

Imports CalreVo.Data
Imports ReflexClient.Common


Partial Public Class claDataERPPasserelle
    Inherits claDataERPAbstract

    ''' <summary>
    ''' Prefix placed in front of every key suffix this class reads from _oRegistre; it is set only
    ''' in the constructor.
    ''' </summary>
    Private RACINE_ERP_PASSERELLE As String

    Public Sub New(ByVal p_Id_Env_Distant As Integer)
        MyBase.New(p_Id_Env_Distant)
        ' The root is two looked-up text pieces placed around the environment id, so each remote
        ' environment reads its own subtree. For id 7 the root is the first piece, then "7", then
        ' the second piece.
        RACINE_ERP_PASSERELLE = TextLookup.GetString("", 59470) & CStr(p_Id_Env_Distant) & TextLookup.GetString("", 61590)
        ' Sets the inherited _keyFilterDisabled flag to True for every instance of this class.
        _keyFilterDisabled = True
    End Sub

    Public Overrides Function Get_Libelle_Parametre(ByVal p_ParametreERP As eParametreERP, ByVal p_Indice As Integer) As Boolean
        ' Both outputs are reset before the lookup, so an unhandled kind, or a case that reads
        ' only a label, leaves nothing from an earlier call.
        _parameterActive = False
        _parameterLabel = ""
        Select Case p_ParametreERP
            ' Only a label is read here, so _parameterActive stays False for this kind.
            Case eParametreERP.Param_IsEnvoyerTypePieces
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 62760), "")
            Case eParametreERP.Param_Standard
                ' In the indexed cases (Standard, ParamAffaire, Document, ParamComptes), p_Indice
                ' is formatted into both key names, so index 3 and index 4 read separate keys; all
                ' other cases ignore p_Indice. CBool throws on stored text that is neither Boolean
                ' nor numeric, and nothing here catches it.
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 59556), p_Indice), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 58997), p_Indice), "")
            Case eParametreERP.Param_IsEnvoyerMouvements
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 61428), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 63335), "")
            Case eParametreERP.Param_IsEnvoyerParamReferenceUtilisateur
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 62825), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 59186), "")
            Case eParametreERP.Param_IsEnvoyerParamUtilisateur
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 59087), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 63560), "")
            Case eParametreERP.Param_IsEnvoyerParamModeReglement
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 59368), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 58969), "")
            Case eParametreERP.Param_IsEnvoyerParamStandard
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 62320), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 61329), "")
            Case eParametreERP.Param_IsEnvoyerAffaires
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 62896), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 59053), "")
            Case eParametreERP.Param_IsIntegrerPieces
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 62610), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 63540), "")
            Case eParametreERP.Param_IsIntegrerEcheances
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 57800), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 61368), "")
            Case eParametreERP.Param_IsEnvoyerModeReglements
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 63571), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 59793), "")
            Case eParametreERP.Param_IsIntegrerDocuments
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 62180), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 57894), "")
            Case eParametreERP.Param_IsIntegrerTypePieces
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 58975), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 58969), "")
            Case eParametreERP.Param_IsIntegrerTiers
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 58442), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 58334), "")
            Case eParametreERP.Param_IsEnvoyerParamAffaire
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 62023), p_Indice), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 57947), p_Indice), "")
            Case eParametreERP.Param_IsEnvoyerDocument
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 61977), p_Indice), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 58095), p_Indice), "")
            Case eParametreERP.Param_IsEnvoyerParamComptes
                _parameterActive = CBool(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 62052), p_Indice), TextLookup.GetString("", 61114)))
                _parameterLabel = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & String.Format(TextLookup.GetString("", 63025), p_Indice), "")
            ' Unhandled kinds return False with the reset values. Handled kinds return True even
            ' when their keys are missing, because the defaults then apply.
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Reads from p_ds rather than _oRegistre, and every key is the row's RacineCle plus a suffix,
    ''' so RacineCle must be set before the call. FieldName is cleared, not read. Each field falls
    ''' back to a default when its key is absent.
    ''' </summary>
    Public Sub f_MesureRow_Charger(ByRef p_ds As dsRegistre0, ByRef p_Row As dsMesureConfig.dtMesureRow)
        With p_Row
            .FieldName = ""
            Dim idxstr As String = .RacineCle & TextLookup.GetString("", 63003)
            ' Position goes through CInt with no Val, so non-numeric stored text raises an
            ' exception instead of becoming 0.
            .Position = CInt(p_ds.ReadKey(idxstr, TextLookup.GetString("", 57608)))
            idxstr = .RacineCle & TextLookup.GetString("", 59169)
            .FieldCode = p_ds.ReadKey(idxstr, "")
            idxstr = .RacineCle & TextLookup.GetString("", 58534)
            .LongName = p_ds.ReadKey(idxstr, "")
            idxstr = .RacineCle & TextLookup.GetString("", 59738)
            .ShortName = p_ds.ReadKey(idxstr, "")
            idxstr = .RacineCle & TextLookup.GetString("", 58583)
            .GroupName = p_ds.ReadKey(idxstr, "")
            idxstr = .RacineCle & TextLookup.GetString("", 62376)
            ' The three Boolean fields share one default and throw through CBool on text that is
            ' neither Boolean nor numeric.
            .Cube_Field = CBool(p_ds.ReadKey(idxstr, TextLookup.GetString("", 63724)))
            idxstr = .RacineCle & TextLookup.GetString("", 61292)
            .List_Field = CBool(p_ds.ReadKey(idxstr, TextLookup.GetString("", 63724)))
            idxstr = .RacineCle & TextLookup.GetString("", 58964)
            .List_SumVisible = CBool(p_ds.ReadKey(idxstr, TextLookup.GetString("", 63724)))
            idxstr = .RacineCle & TextLookup.GetString("", 61399)
            ' Val reads leading digits and stops at the first character that is not part of a
            ' number, so "12px" gives 12 and "abc" gives 0. CShort then overflows for values above
            ' 32767.
            .List_Width = CShort(Val(p_ds.ReadKey(idxstr, TextLookup.GetString("", 60975))))
            idxstr = .RacineCle & TextLookup.GetString("", 62927)
            .List_DecimalDigits = CShort(Val(p_ds.ReadKey(idxstr, TextLookup.GetString("", 59928))))
            idxstr = .RacineCle & TextLookup.GetString("", 62073)
            .Cube_DecimalDigits = CShort(Val(p_ds.ReadKey(idxstr, TextLookup.GetString("", 57608))))
            idxstr = .RacineCle & TextLookup.GetString("", 58156)
            .id_Style = CShort(Val(p_ds.ReadKey(idxstr, TextLookup.GetString("", 62313))))
            idxstr = .RacineCle & TextLookup.GetString("", 62230)
            .Colorization = CInt(Val(p_ds.ReadKey(idxstr, TextLookup.GetString("", 62313))))
            idxstr = .RacineCle & TextLookup.GetString("", 63418)
            .OperandA = p_ds.ReadKey(idxstr, "")
            idxstr = .RacineCle & TextLookup.GetString("", 58148)
            .OperandB = p_ds.ReadKey(idxstr, "")
            idxstr = .RacineCle & TextLookup.GetString("", 58422)
            ' Unlike the two operands, Operat has a non-empty default.
            .Operat = p_ds.ReadKey(idxstr, TextLookup.GetString("", 58394))
            idxstr = .RacineCle & TextLookup.GetString("", 61115)
            .Expression = p_ds.ReadKey(idxstr, "")
        End With
    End Sub

    Public Overrides Function Init_Version_ERP(ByVal p_TypeCube As eTypeCube) As Boolean
        ' The version is stored per cube type, with the cube type converted by CStr and appended
        ' to the key name. A missing key yields an empty string, so the method returns False.
        _versionErp(p_TypeCube) = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 61947) & CStr(p_TypeCube), "")
        Return (_versionErp(p_TypeCube).Length > 0)
    End Function

    Public Overrides Function Init_Societe_ERP(ByVal p_Cod_Societe_ERP As String) As Boolean
        ' Code and name come from fixed keys under the root. Success depends only on the code
        ' being non-empty, so the name may still be empty when True is returned.
        _societeCode = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 57530), "")
        _companyName = _oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 57803), "")
        Return (_societeCode.Length > 0)
    End Function

    Public Overrides Function Init_Libelle_Environnement() As Boolean
        Dim IsClee As Boolean = False
        Dim oDataCommand As claDataCommand = Nothing
        ' Init_Erreur runs first. The label is then emptied, so any failure path returns with an
        ' empty _envDistantLabel.
        Init_Erreur()

        _envDistantLabel = ""
        oDataCommand = _oDataObjectProvider.NewDataCommand()
        ' The query text is two looked-up fragments placed around the environment id. Three
        ' outcomes follow: execution failure, no row, or a scalar result.
        oDataCommand.CommandText = TextLookup.GetString("", 62535) & _idEnvDistant.ToString() & TextLookup.GetString("", 62273)
        If oDataCommand.ExecuteScalar() Then
            If oDataCommand.NotFound Then
                ' No row is not treated as an error: nothing is passed to f_Catch_Error and the
                ' label stays empty.
                IsClee = False
            Else
                _envDistantLabel = oDataCommand.Result.ToString()
                IsClee = True
            End If
        Else
            ' A failed execution hands the command's error message, its query text, a looked-up
            ' text and the environment id to f_Catch_Error, then returns False.
            f_Catch_Error(oDataCommand.ErrorMsg, oDataCommand.CommandText, TextLookup.GetString("", 61114), _idEnvDistant.ToString())
            IsClee = False
        End If
        Return IsClee
    End Function

    Public Overrides Function Initialize_Cube(ByVal p_BaseInfo As claDataBaseInfo) As Boolean
        ' The base initialization runs first. The ERP environment id is read only when that
        ' succeeds.
        Dim IsInitialized As Boolean = MyBase.Initialize_Cube(p_BaseInfo)
        If IsInitialized Then
            Try
                _idEnvErp = CInt(_oRegistre.ReadKey(RACINE_ERP_PASSERELLE & TextLookup.GetString("", 57389), TextLookup.GetString("", 62969)))
            Catch
                ' Any exception, whether from the read or from CInt on non-numeric text, leaves
                ' -1. The return value still reflects only the base result, so a bad id never
                ' fails initialization.
                _idEnvErp = -1
            End Try
        End If
        Return IsInitialized
    End Function


End Class
