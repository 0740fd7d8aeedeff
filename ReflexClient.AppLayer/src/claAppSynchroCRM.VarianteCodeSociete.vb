Option Explicit On

Imports ReflexClient.Common.Tools
Imports ReflexClient.Common
Imports ReflexClient.DataLayer.Tools
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Déclarations"

    ''' <summary>
    ''' This Shadows the base member of the same name. It is passed to the export claDataSociete,
    ''' and its database name appears in conflict messages.
    ''' </summary>
    Private Shadows _srvDataBase As claDataBaseServeur
    ''' <summary>
    ''' It is only shown in the conflict message, to identify the base being processed.
    ''' </summary>
    Private _numGroupe As String

    ''' <summary>
    ''' It is compared with company ids modulo 1000: with 7, the id 12007 matches and 12008 does
    ''' not.
    ''' </summary>
    Private _tailleGroupe As Integer
    Private _dsSociete As dsSociete0
    ''' <summary>
    ''' _dataSoc writes ERP codes in the base being processed and _dataSocExport in the export base.
    ''' The latter is created on first use in ControleEtGenereCodeSociete.
    ''' </summary>
    Private _dataSoc As claDataSociete
    Private _dataSocExport As claDataSociete
    ''' <summary>
    ''' This is the metadata pair handed to SynchroniseMetaData for treatment type 50.
    ''' </summary>
    Private _mdSoc As dsMetaData0
    Private _mdSocExport As dsMetaData0

#End Region

#Region "Controle Données"

    ''' <summary>
    ''' Controle les données à exporter,
    ''' Créer le code pour les sociétés vers le CRM
    ''' </summary>
    Private Function ControleEtGenereCodeSociete(codeCrmSoc As String) As Boolean
        ' Only the first company row is checked. A null or empty ERP code means there is nothing
        ' to control, so the method returns True.
        Dim errorMsg As String = ""
        Dim ocrm As dsSociete0.crmd_societeRow = _dsSociete.crmd_societe(0)
        If ocrm.Iscod_societe_erpNull OrElse String.IsNullOrEmpty(ocrm.cod_societe_erp) Then
            Return True
        End If

        If _dataSocExport Is Nothing Then
            _dataSocExport = New claDataSociete(0, _oBag.UserInfo, _srvDataBase)
        End If
        Dim codeRfxSocExport As Integer = -1
        Dim doublon As Boolean = False
        ' The ERP code is looked up in the export base for the row's environment. A False return,
        ' or a match on the same id, means no conflict and returns True without changes.
        If Not _dataSocExport.Get_Societe_By_CodeERP(CInt(ocrm.id_env), ocrm.cod_societe_erp, codeRfxSocExport, doublon) Then
            Return True
        End If

        If codeRfxSocExport = ocrm.id_societe Then
            Return True
        End If

        ' Past this point another export company holds the same code. The conflict is settled by
        ' the first matching rule below.
        errorMsg = Loc.GetText(Asy.IdRes, "760", "Base traitée:") & " " & _numGroupe & " la société est en cours d'intégration dans la base de données: " & _srvDataBase.Srv_DataBaseName & "<br>"
        errorMsg &= Loc.GetText(Asy.IdRes, "564", "le code CRM {0} rattaché à la société {1} est aussi attribué a la société {2}", ocrm.cod_societe_erp, CStr(ocrm.id_societe), CStr(codeRfxSocExport))

        Dim msgLog As String = String.Format("740 le code CRM {0} est aussi le code ERP du compte:{1} code interne Reflex:{2}", ocrm.cod_societe_erp, ocrm.id_societe, codeRfxSocExport)
        ' A cancelled company gives its code up: the code is cleared in memory and in the base,
        ' and the other company keeps it.
        If ocrm.annule Then
            ocrm.cod_societe_erp = String.Empty
            If Not _dataSoc.Update_Code_ERP(ocrm.id_societe, String.Empty) Then
                ErreurControleDonnee(_dataSoc.ErrorMsg)
                _ErrorMsg = _dataSoc.ErrorMsg
                ControleEtGenereCodeSociete = False
                ' Setting the function name to False and exiting returns False, and every failing
                ' update below follows the same pattern.
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If
            msgLog &= String.Format("732 le code ERP de la société:{0} a été supprimé car il est identique au code ERP rattaché a la société:{1}", ocrm.id_societe, ocrm.id_societe)
            ErreurControleDonnee(msgLog)
            Return True
        End If

        ' When the lookup flagged a duplicate, the other company loses the code in both bases, and
        ' MapperSocToERP records the code under that company's id.
        If doublon Then
            If Not _dataSoc.Update_Code_ERP(codeRfxSocExport, String.Empty) Then
                ErreurControleDonnee(_dataSoc.ErrorMsg)
                _ErrorMsg = _dataSoc.ErrorMsg
                ControleEtGenereCodeSociete = False
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If
            If Not _dataSocExport.Update_Code_ERP(codeRfxSocExport, String.Empty) Then
                ErreurControleDonnee(_dataSocExport.ErrorMsg)
                _ErrorMsg = _dataSocExport.ErrorMsg
                ControleEtGenereCodeSociete = False
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If

            If Not MapperSocToERP(codeRfxSocExport, ocrm.cod_societe_erp) Then
                ControleEtGenereCodeSociete = False
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If

            errorMsg &= "<br>" & Loc.GetText(Asy.IdRes, "850", "Ext****: le code ERP a été supprimé dans la société source: {0}", CStr(codeRfxSocExport))
            errorMsg &= vbLf & Loc.GetText(Asy.IdRes, "850", "Dupliquée: cette société: {0} a été modifiée car le code ERP était déjà utilisé pour une société de la base source", CStr(codeRfxSocExport))
            msgLog &= String.Format("732 le code ERP de la société:{0} a été supprimé car il est identique au code ERP rattaché a la société:{1}", codeRfxSocExport, codeRfxSocExport)
            ErreurControleDonnee(msgLog)
            Return True
        End If

        ' When only this company's id falls in the group (id Mod 1000 equals _tailleGroupe), it
        ' keeps its code and the other company loses it. For example, with group 7, id 12007 keeps
        ' the code against 12008.
        If ocrm.id_societe Mod 1000 = _tailleGroupe AndAlso codeRfxSocExport Mod 1000 <> _tailleGroupe Then
            If Not _dataSoc.Update_Code_ERP(codeRfxSocExport, String.Empty) Then
                ErreurControleDonnee(_dataSoc.ErrorMsg)
                _ErrorMsg = _dataSoc.ErrorMsg
                ControleEtGenereCodeSociete = False
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If
            If Not _dataSocExport.Update_Code_ERP(codeRfxSocExport, String.Empty) Then
                ErreurControleDonnee(_dataSocExport.ErrorMsg)
                _ErrorMsg = _dataSocExport.ErrorMsg
                ControleEtGenereCodeSociete = False
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If

            If Not MapperSocToERP(codeRfxSocExport, ocrm.cod_societe_erp) Then
                ControleEtGenereCodeSociete = False
                If Not ControleEtGenereCodeSociete Then Exit Function
            End If

            errorMsg &= "<br>" & Loc.GetText(Asy.IdRes, "CodeERPConserve", "le code ERP de la société {0} a été conservé", CStr(ocrm.id_societe))
            errorMsg &= vbLf & Loc.GetText(Asy.IdRes, "850", "Dupliquée: cette société: {0} a été modifiée car le code ERP était déjà utilisé pour une société de la base source", CStr(codeRfxSocExport))
            msgLog &= String.Format("le code ERP de la société:{0} est conservé, il a été supprimé dans la société:{1}", ocrm.id_societe, codeRfxSocExport)
            ErreurControleDonnee(msgLog)
            Return True
        End If

        ' Otherwise this company takes the trimmed codeCrmSoc instead. A code longer than the
        ' column's MaxLength returns False before anything is written.
        codeCrmSoc = codeCrmSoc.TrimEnd()
        If codeCrmSoc.Length > _dsSociete.crmd_societe.cod_societe_erpColumn.MaxLength Then
            errorMsg = "le code ERP " & codeCrmSoc & " est trop long"
            ErreurControleDonnee(errorMsg)
            _ErrorMsg = errorMsg
            ControleEtGenereCodeSociete = False
            If Not ControleEtGenereCodeSociete Then Exit Function
        End If

        ocrm.cod_societe_erp = codeCrmSoc
        ' The in-memory row is updated before the base. If the base update fails, the row keeps
        ' the new code while the method returns False.
        If Not _dataSoc.Update_Code_ERP(ocrm.id_societe, ocrm.cod_societe_erp) Then
            ErreurControleDonnee(_dataSoc.ErrorMsg)
            _ErrorMsg = _dataSoc.ErrorMsg
            ControleEtGenereCodeSociete = False
            If Not ControleEtGenereCodeSociete Then Exit Function
        End If

        ' An empty codeCrmSoc clears this company's ERP code, and it is logged as a removal rather
        ' than a replacement.
        If codeCrmSoc.Length = 0 Then
            errorMsg &= "<br>" & Loc.GetText(Asy.IdRes, "850", "Dupliquée: cette société: {0} a été modifiée car le code ERP était déjà utilisé pour une société de la base source", CStr(ocrm.id_societe))
            msgLog &= String.Format("le code ERP de la société:{0} a été supprimé", ocrm.id_societe)
        Else
            errorMsg &= "<br>" & Loc.GetText(Asy.IdRes, "CodeERPRemplace", "le code ERP de la société {0} a été remplacé par {1}", CStr(ocrm.id_societe), codeCrmSoc)
            msgLog &= String.Format("le code ERP de la société:{0} a été remplacé par:{1}", ocrm.id_societe, codeCrmSoc)
        End If

        ErreurControleDonnee(msgLog)
        Return True
    End Function

    ''' <summary>
    ''' Lance la synchronisation selon le type de traitement
    ''' </summary>
    Private Function SynchroniseSelonType(typeTraitement As Byte, idSource As Integer, idCible As Integer) As Boolean
        ' Type 8 runs SynchroniseElement on the source id and returns True. Type 50 returns the
        ' metadata result. Any other type does nothing and returns True.
        Select Case typeTraitement
            Case 8
                SynchroniseElement(typeTraitement, idSource)
            Case 50
                Return SynchroniseMetaData(_mdSoc, _mdSocExport, typeTraitement, idSource, idCible)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Crée un nouveau code ERP à partir du code ERP d'origine CRM
    ''' </summary>
    ''' <param name="sourceCodeErp">la cible</param>
    ''' <param name="mapping">Table des mappings</param>
    ''' <returns>resultats : le code Erp sur lequel mappé</returns>
    Private Function TrouveMappingCorrespondant(sourceCodeErp As String, mapping As Hashtable) As String

        ' sourceCodeErp must be at least 11 characters long for the Substring calls. mapping must
        ' also hold an entry for its first character; otherwise correspondance is Nothing and the
        ' key search throws.
        Dim newCodeErp As String
        Dim correspondance As SortedList
        Dim bestFitKey As String
        Dim bestFitLength As Integer

        ' Get corresponding rooting
        correspondance = CType(mapping(sourceCodeErp.Substring(0, 1)), SortedList)
        ' The default key is the first two characters, so with no matching key a non-"I" code
        ' rebuilds to itself: "AB123456789" gives "AB" & "123456789".
        bestFitKey = sourceCodeErp.Substring(0, 2)
        bestFitLength = 0

        ChercheDernièreCorrespondance(sourceCodeErp, correspondance, bestFitLength, bestFitKey)

        ' Now with the corresponding bestfit key, build new code ERP
        If bestFitKey.Length > 0 Then
            Select Case sourceCodeErp.Substring(0, 1)

                Case "I"
                    ' Select corresponding distributor or indirect
                    Select Case sourceCodeErp.Substring(2, 1)

                        ' A third character "A" maps to the fixed OTHR form whatever the best key
                        ' is: "IXA12345678" gives "IAOTHR" & "2345678".
                        Case "A"
                            ' is an OTHR Code
                            newCodeErp = "IAOTHR" & sourceCodeErp.Substring(4, 11 - 4)
                        Case Else
                            ' Otherwise "I" is prefixed to the key. With the two-character
                            ' default, "IB123456789" gives "I" & "IB" & "23456789".
                            newCodeErp = "I" & bestFitKey & sourceCodeErp.Substring(3, 11 - 3)
                    End Select

                Case Else
                    ' A found key has the source's full length, so the result then holds the whole
                    ' key followed by the source from its third character on.
                    newCodeErp = bestFitKey & sourceCodeErp.Substring(2, 11 - 2)

            End Select
        Else
            newCodeErp = sourceCodeErp
        End If

        Return newCodeErp
    End Function

    ''' <summary>
    ''' Only keys as long as the source are scanned, counting identical leading characters. A key is
    ''' kept only when its match is strictly longer, so ties go to the first key in the SortedList's
    ''' sorted order, and a key sharing no leading character never replaces the default.
    ''' </summary>
    Private Shared Sub ChercheDernièreCorrespondance(sourceCodeErp As String, correspondance As SortedList, ByRef bestFitLength As Integer, ByRef bestFitKey As String)
        Dim currentLengthIdentical As Integer
        For Each key As String In correspondance.Keys
            If key.Length = sourceCodeErp.Length Then
                currentLengthIdentical = 0
                Dim i As Integer
                ' Find current length identical characters
                For i = 0 To key.Length - 1
                    If sourceCodeErp.Substring(i, 1) = key.Substring(i, 1) Then
                        currentLengthIdentical += 1
                    Else
                        Exit For
                    End If
                Next
                ' Find a better fit ?
                If currentLengthIdentical > bestFitLength Then
                    bestFitKey = key
                    bestFitLength = currentLengthIdentical
                End If
            End If
        Next
    End Sub

#End Region

#Region "Construction"

    ''' <summary>
    ''' CRM targets are refused with a console message. CSV and ODBC, and any other value, go on to
    ''' the format checks.
    ''' </summary>
    Private Function CodeSocieteValideVersCRM(cibleDBType As dsSociete.typbase, code_interne As Integer, codeSocieteVersCRM As String, ByRef modifCodeERP As Boolean) As Boolean
        Dim msgLog As String = ""

        Select Case cibleDBType
            Case dsSociete.typbase.CSV, dsSociete.typbase.ODBC
            ' aucune exigence
            Case dsSociete.typbase.CRM
                WriteLineInGConsole(gDicResPlug(ModuleName, "116 La base cible n'accepte pas de type {0}").Inject(cibleDBType.ToString))
                Return False
        End Select

        ' The code must be exactly 10 characters and numeric. "12345" fails only the length test
        ' and "ABCDEFGHIJ" only the numeric test, and each failed test adds its text to the log.
        If Not codeSocieteVersCRM.Length = 10 Then
            ' longueur incorrecte
            modifCodeERP = True
            msgLog &= gDicResPlug(ModuleName, "229 Le format du code ERP Reflex ou longueur trop  courte:") & codeSocieteVersCRM
        End If
        If Not IsNumeric(codeSocieteVersCRM) Then
            modifCodeERP = True
            msgLog &= gDicResPlug(ModuleName, "230 Le format du code ERP Reflex n'est pas numérique ou longueur trop  courte:") & codeSocieteVersCRM

        End If

        ' modifCodeERP is only ever set to True here, never cleared, so a True passed in by the
        ' caller also leads to logging and a False result.
        If modifCodeERP Then
            msgLog &= gDicResPlug(ModuleName, "231 Le code ERP ne sera pas exporté: ") & codeSocieteVersCRM
            ErreurCohérenceDonnées(msgLog)
            Return False
        End If
        Return True

    End Function

#End Region

#Region "contrôle existence fichier mappe"

    ''' <summary>
    ''' Vérifie l'existence du fichier de mapping code ERP
    ''' </summary>
    ''' <param name="strFileName">chemin complet du fichier</param>
    ''' <returns>vraie si existe sauf erreur</returns>
    Private Function AccesFile(strFileName As String) As Boolean

        ' The path is split at its last separator to get the folder. A path with no separator
        ' gives LastIndexOf -1, and Substring then throws.
        Dim strfolder As String
        Dim lastIndex As Integer

        lastIndex = strFileName.LastIndexOf(StringEnum.gC_STR_SLASH_REVERSE)
        strfolder = strFileName.Substring(0, lastIndex)
        ' And evaluates both checks even when the folder is absent, and the result is True only
        ' when both the folder and the file exist.
        If VerifExistFolder(strfolder) And VerifExistFile(strFileName) Then
            AccesFile = True
        Else
            AccesFile = False
        End If
    End Function

#End Region

End Class
