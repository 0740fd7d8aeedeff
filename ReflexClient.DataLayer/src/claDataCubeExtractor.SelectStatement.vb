Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports ReflexClient.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO.Compression
Imports ReflexClient.DataLayer.DimensionParent

#Region "cDataCubeExtractor: DataCube parameters"

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

#Region "Local variables"
    Private msSelect As String
    Private msFrom As String
    Private msWhere As String
    Private msOrderBy As String
    Private msGroupBy As String
    Private msOuter As String

#End Region

#Region "buildSQLSelectStatement"
    Private Sub buildSQLSelectStatement(ByVal areqMode As eDemandeRequeteSQL)

        'Lors d'une demande de count, on ne trie pas, on créé juste les tables à utiliser pour la clause Where
        If areqMode = eDemandeRequeteSQL.demandeCount Then
            msSelect = "SELECT count(*) as nombre FROM " & msFrom
        Else
            msSelect = "SELECT " & msSelect & " FROM " & msFrom
        End If

        ' Pour le cas particulier des tables temporaires qu'on créé via SELECT..INTO
        If areqMode = eDemandeRequeteSQL.demandeTempTable Then
            msSelect = msSelect & msIntoTempTable
        End If

        'il faut nécessairement un WHERE car on force le JOIN avec les dimensions
        msSelect = msSelect & msWhere

        If Len(msGroupBy) > 0 Then
            msSelect = msSelect & " GROUP BY " & msGroupBy
        End If

#If CLIENTWEB Then
        'Si aucun orderBy -> raise exception
        Dim sOrderBy As String = ""
        Dim ireqOrderBy As eRequeteSQLOrderBy
        Me.getOrdersParameter(VB6.GetItemData(eParamDatacubeLockedKey.ordersParam, 0), False, ireqOrderBy, sOrderBy)

        If String.IsNullOrEmpty(sOrderBy) Then
            Throw New Exception("Critical: OrderBy is empty (logged by client first chance exception handler)")
        Else
            msSelect = msSelect & " ORDER BY " & sOrderBy
        End If
#Else
        'BUG-15237 contournement du problème par l'ajout du ORDER BY CLIENT
        If (Len(msOrderBy) > 0) Then
            msSelect = msSelect & " ORDER BY " & msOrderBy
        Else
            Dim ireqOrderBy As eRequeteSQLOrderBy
            Throw New System.Exception("OrderBy is empty")
        End If

#End If


    End Sub
#End Region

#Region "SetSQLFullTables"
    Private Sub SetSQLFullTables(ByVal eLockedDatacube As eDatacubeLockedMode)


        msFrom = jointureTables()

        Select Case eLockedDatacube
            Case eDatacubeLockedMode.lockedForSort
                'Jointure des dimensions pour le cas du field er = service:equipe de la table des historiques de responsable
                ' ici oHistoFields a été chargé par listContrainteSQL et dans ce cas là seul la dimension Equipe est remontée
                remplirHistoFieldSort()
            Case eDatacubeLockedMode.lockedForData
                remplirHistoFieldSelecdField()
            Case eDatacubeLockedMode.lockedForFilter, eDatacubeLockedMode.lockedForTotal, eDatacubeLockedMode.lockedForDatum
                remplirHistoFieldFiltre()
        End Select



        'la lib peut être null si la table est associée à aucun champ mais seulement basée sur les filtres (cash imm)
        If msFrom = Nothing Then
            msFrom = "br_table_faits"
        End If

    End Sub
#End Region

#Region "getDataCubeSelectValueParameter"
    ' get parameter in DataCube paramter form for rqSelect
    ' Assigns : 
    '   msSelect 
    '   msGroupBy 
    ' Returns false
    Private Function getDataCubeSelectValueParameter(ByVal teqlLstSelect As ecapsulationTEQL) As Boolean
        getDataCubeSelectValueParameter = False

        msSelect = ""
        msGroupBy = ""

        Dim sFieldDate As String
        If Me.PeriodeAvant Then
            sFieldDate = "cle_calendrier_avant"
        ElseIf Me.PeriodeN2 Then
            sFieldDate = "cle_calendrier_N2"
        ElseIf Me.PeriodeN1 Then
            sFieldDate = "cle_calendrier_N1"
        ElseIf Me.PeriodeStockN Then
            sFieldDate = "cle_calendrier_stock_N"
        ElseIf Me.PeriodeStockN1 Then
            sFieldDate = "cle_calendrier_stock_N1"
        Else
            sFieldDate = "cle_calendrier"
        End If

        Select Case teqlLstSelect.ieTypeSelectionH1
            Case eTypeSelection.egaliteStrict, eTypeSelection.egaliteString _
                    , eTypeSelection.differentStrict, eTypeSelection.differentString _
                    , eTypeSelection.differentNotNull
                Select Case teqlLstSelect.ieModeTraitementH2
                    Case eModeTraitementTEQL.tdCommeAgregatCalcule
                        msSelect = sFieldDate & ", '" & teqlLstSelect.iIDTypeData & "|" & teqlLstSelect.sLibelleTD _
                            & "' as TYPE_DATA, 0 as DATA_TYPENUM"
                        msGroupBy = sFieldDate
                    Case Else
                        msSelect = sFieldDate & ", " & teqlLstSelect.sNomDataTable & "." & teqlLstSelect.sNomColHTML & " as " & teqlLstSelect.sLibelleTD & ", " & teqlLstSelect.sNomDataTable & "." & teqlLstSelect.sNomColONU & " as DATA_TYPENUM"
                        msGroupBy = sFieldDate & ", " & teqlLstSelect.sNomDataTable & "." & teqlLstSelect.sNomColHTML
                End Select
            Case eTypeSelection.egaliteContexte
                msSelect = sFieldDate & ", param_typedoc.libelle_br" _
                & " as id_br"
                msGroupBy = sFieldDate
            Case eTypeSelection.Aucune_Selection
                msSelect = sFieldDate & ", " & teqlLstSelect.sNomDataTable & ".CLE_TABLE as NUMDATA, " & teqlLstSelect.sNomDataTable & ".LIBELLE_TABLE as VALDATA"
                msGroupBy = sFieldDate & ", " & teqlLstSelect.sNomDataTable & ".CLE_TABLE, " & teqlLstSelect.sNomDataTable & ".LIBELLE_TABLE"
            Case eTypeSelection.egaliteDate _
                , eTypeSelection.differentDate _
                , eTypeSelection.intervalleDate
                msSelect = sFieldDate & ", " & teqlLstSelect.sNomDataTable & "." & teqlLstSelect.sNomColHTML
                msGroupBy = sFieldDate & ", " & teqlLstSelect.sNomDataTable & "." & teqlLstSelect.sNomColHTML
        End Select

    End Function
#End Region

#Region "jointureTables"
    Private Function jointureTables() As String


        Dim sTableTemp() As String = Strings.Split(msKeyFrom, "+_+")
        Dim ssTableAuto = Split(sTableTemp(0), "-_-")

        Dim iNbobjDim As Integer = sTableTemp.Length - 1 'On se positionne sur la dernière dimension mise dans msKeyFrom dont on a besoin comme table minimale
        'determination la table minimale = la liste des tables + lestables obligatoires sans sélectivités
        'lorsque le book est mixte 
        Dim eReqOrderBy As eRequeteSQLOrderBy
        Me.getOrdersParameter(VB6.GetItemData(eParamDatacubeLockedKey.ordersParam, 0), False, eReqOrderBy)
        If msKeyFrom = "" Or Me.ModeGraphique.bIsPieGray Or eReqOrderBy = eRequeteSQLOrderBy.ordreCategorieCroissant Then
            'affectation par defaut de  la table minimale pour un modele graphique gris
            iNbobjDim = -1
            msKeyFrom = ""
        End If


        Dim sTableTempPreMaxi() As String = Strings.Split(Me.mssTableAGarderPourRequeteSQL, "+_+")
        Dim sTableTempMaxi() As String = Strings.Split(sTableTempPreMaxi(0), "£_-")
        Dim iMaxi As Integer = 0
        iMaxi = sTableTempMaxi.Length - 1



        Dim iReBoucle As Integer
        If iMaxi > iNbobjDim Then
            iReBoucle = 1
        Else
            iReBoucle = iNbobjDim - iMaxi
        End If



        'Determination des tables minimales puis maximales
        Dim ssTableCourante() As String
        Dim sTableMini As String = ""
        Dim sTableMaxi As String = ""
        Dim ssTable() As String

        For j = 0 To (ssTableAuto.Length() - 1)
            ssTableCourante = Split(ssTableAuto(j), "£_-")


            If sTableMini <> "" Then sTableMini = sTableMini & "-_-"
            If sTableMaxi <> "" Then sTableMaxi = sTableMaxi & "-_-"

            For i = 1 To iReBoucle
                'affectation de la table minimale pour un modele graphique gris
                If iNbobjDim <> -1 Then
                    sTableMini = sTableMini & "£_-" & ssTableCourante(iNbobjDim + i)

                End If
                'check if this is ERP specific table
                If ssTableCourante(Me.mixteBook) <> "" Then
                    sTableMaxi = sTableMaxi & "£_-" & ssTableCourante(Me.mixteBook)
                End If
            Next

        Next

        Dim keyFrom As List(Of String) = sTableMini.Split(New String() {"-_-"}, StringSplitOptions.RemoveEmptyEntries).Where(Function(s) s.Length > 0).ToList()
        'general function that return true or false if the list was modified. the list need to be implement from idatacosntraint to avoid cicular import
        Me.mixteBook = getListAndTestDimensionMixte(keyFrom, sTableMaxi)

        ' rempalcer les D par F dans le cas d'un book mixte et d'une dimension remontée  (effet perso)

        sTableMini = Join(keyFrom.ToArray, "-_-")

        'Recuperation des tables minimales et maximales 
        ssTable = Split(sTableMini, "-_-")
        msSignatureTablePourNatureTable = Split(ssTable(Me.mixteBook), "&_-")(1)


        Dim ssTempTable As String()
        sTableMini = ""
        Dim comma = ", "

        For tableCounter = 0 To ssTable.Length - 1
            ssTempTable = ssTable(tableCounter).Split(New String() {"£_-"}, System.StringSplitOptions.None)
            sTableMini = sTableMini & ", br_" & ssTempTable(iNbobjDim + 1)
        Next

        Return Mid(sTableMini, 2)

    End Function
#End Region


    'Cette fonction remonte tous les champs de dimension autorisés qui constitueront le GroupBy
#Region "remplirHistoFieldSort"
#Region "Remplir la collection oHistoFields"
    Private Sub remplirHistoFieldSort()
        '1 chargement des champs historisés
        Dim processDimension As Boolean = False

        Dim bChampDimensionHistoNatif As Boolean
        Dim ssTableAuto() As String
        Dim sTableTemp() As String = Strings.Split(msKeyFrom, "+_+")

        'A small trick to avoid leaving in the String an exercic 12 month after other
        Dim exercicPromoted As String

        ' -----------------------------------------------------------------------------------
        ' WARNING comparison FieldID.abrege = "scope_definition" moved to listeDesChampsparent: hist ref is exported etc
        ' Hist ref is not present on document and should not be part of the datacube (because it would implied to be part of the trigger tables)
        ' It is still important to not remove comparison FieldID ~ "Score_definition" in this function
        ' -----------------------------------------------------------------------------------

        If Me.msKeyFrom = "" Then
            'Collection sélectionnée totalement
            Dim oDims = Me.oCaracListSelect.getEnumerator_Dimensions
            While oDims.MoveNext
                Me.dimHistoFields.Add(oDims.Current, DatacubeFieldIden.sLevelZero)
            End While
        Else
            Dim ssTableTemp() As String
            Dim iNb As Integer
            Dim sTableAGarderPourRequeteSQL As String = mssTableAGarderPourRequeteSQL
            Dim nextTable As String
            Dim needToForceExercic As Boolean

            For index = 0 To sTableTemp.Length - 1
                ssTableAuto = Split(sTableTemp(index), "-_-")

                'Collection sélectionnée partiellement
                On Error GoTo errGestion
                'Bug 6911
                If ssTableAuto.Length > 0 Then

                    ssTableAuto = ssTableAuto(0).Split(New String() {"£_-"}, StringSplitOptions.None)

                    For Each oCar As idDimension In Me.oCaracListSelect.getEnumerator_Dimensions
                        processDimension = False
                        bChampDimensionHistoNatif = False

                        'BICS-282
                        'If mixteBook > -1 then we have to take nature table in account
                        If oCar.iIdHistorique > 0 Then
                            Dim found = False
                            nextTable = ssTableAuto(oCar.iSigne)
                            'Exercice bug 22210
                            needToForceExercic = (sTableAGarderPourRequeteSQL.Contains("param_exercice") = False)
                            exercicPromoted = Nothing

                            If mixteBook > -1 Then
                                For tableCount = 0 To Me.nbreternaire
                                    If ssTableAuto.Length >= tableCount Then
                                        If ssTableAuto(tableCount) = nextTable Then
                                            processDimension = True
                                            Exit For
                                        ElseIf needToForceExercic = True Then
                                            If nextTable.Contains("_R1_") Then
                                                Dim nextValue As String = ssTableAuto(tableCount)
                                                Select Case True
                                                    Case nextValue.Contains("_R3_")
                                                        exercicPromoted = ssTableAuto(tableCount)
                                                        Exit For
                                                    Case nextValue.Contains("_R2_")
                                                        exercicPromoted = ssTableAuto(tableCount)
                                                    Case nextValue.Contains("_R1_")
                                                        If exercicPromoted Is Nothing OrElse exercicPromoted.Contains("_R2_") = False Then
                                                            exercicPromoted = ssTableAuto(tableCount)
                                                        End If
                                                End Select
                                            End If
                                        End If
                                    End If
                                Next
                            Else
                                processDimension = True
                            End If

                            For Each periode In oCar.Periodes
                                If processDimension OrElse exercicPromoted IsNot Nothing Then
                                    Me.dimHistoFields.Add(eTableDeJointure.br_table_date, New DimensionPeriode(processDimension, periode, If(useOrganisationalDate, "_DATE_ORGA", ""), If(String.IsNullOrWhiteSpace(exercicPromoted), nextTable, exercicPromoted)), DatacubeFieldIden.sLevelZero, nextTable)
                                End If
                            Next

                            If processDimension AndAlso String.IsNullOrWhiteSpace(exercicPromoted) = False AndAlso exercicPromoted.Contains("_R3_") AndAlso oCar.PeriodeF2 Then
                                Me.dimHistoFields.Add(eTableDeJointure.br_table_date, New DimensionPeriode(processDimension, oCar.NumPeriode, If(useOrganisationalDate, "_DATE_ORGA", "")), DatacubeFieldIden.sLevelZero, nextTable)
                            End If
                        Else 'champs historisés sélectionnables
                            Me.dimHistoFields.Add(oCar, processDimension, DatacubeFieldIden.sLevelZero, nextTable)
                        End If
                    Next oCar
                End If
            Next
        End If
        'on remplit le champs des champs historisés avec les champs d'exercice glissant. Ceux ci sont identiques au champHisto dans ce cas

        For Each oPeriode As eNumPeriode In Me.PeriodesDemandees 'echelle mois ou annee ou rolling
            If Me.oCaracListSelect.item(eTableDeJointure.br_table_date, CInt(oPeriode)) Is Nothing Then

                Me.dimHistoFields.Add(eTableDeJointure.br_table_date, oPeriode, DatacubeFieldIden.sLevelZero, Nothing, Me.msTableDate)
            Else
                'Dans ce cas il est inutile de demander au planificateur une duplication de dimgraphique . Full date / parisComptable etc...
            End If
        Next oPeriode

        Exit Sub


errGestion:
        MsgBox(Erreur.getRessource(0))
    End Sub

#End Region
#End Region

#Region "remplirHistoFieldSelectedField"
    ''' <summary>
    '''  This function add every dimension represented by a systemName in cache. add a bool concearning the state (visible or not)
    ''' </summary>
    Private Sub remplirHistoFieldSelecdField()

        For Each oCar As DimensionParent In Me.oCaracListSelect.getEnumerator_Dimensions
            'pour traiter l'historisation de responsable et de trigger
            If oCar.iIdHistorique > 0 Then
                'If not done when no period is asked, datacubeService is not built as required: field is missing
                For Each periode In oCar.Periodes
                    Me.dimHistoFields.Add(eTableDeJointure.br_table_date, New DimensionPeriode(True, periode, If(useOrganisationalDate, "_DATE_ORGA", "")), DatacubeFieldIden.sLevelZero, msTableDate)
                Next
            ElseIf Not oCar.bIsMeasure Then
                Me.dimHistoFields.Add(oCar, True, sLevelZero)
            End If
        Next

    End Sub

#End Region
#Region "remplirHistoFieldFiltre"
    ''' <summary>
    '''  This function add every dimension represented by a systemName in cache. add a bool concerning the state (visible or not)
    ''' </summary>
    Private Sub remplirHistoFieldFiltre()


        Dim bChampDimensionHistoNatif As Boolean
        Dim oSelectionDimension As ClassedElement
        oSelectionDimension = Me.oCaracListSelect
        For Each oCar In oSelectionDimension.getEnumerator_Selected_Dimensions

            'pour traiter l'historisation de responsable et de trigger

            'Bug 31829

            If oCar.iIdHistorique > 0 Then
                'champs historisés 
                'If not done when no period is asked, datacubeService is not built as required: field is missing
                For Each periode In oCar.Periodes
                    Me.dimHistoFields.Add(eTableDeJointure.br_table_date, New DimensionPeriode(True, periode, If(useOrganisationalDate, "_DATE_ORGA", "")), DatacubeFieldIden.sLevelZero, msTableDate)
                Next
            ElseIf Not oCar.bIsMeasure Then
                Me.dimHistoFields.Add(oCar, True, sLevelZero)
            End If
        Next
    End Sub
#End Region
#Region "fonctionnalités mémorisation des requetes SQL"
    Private msSqlSelect As String
    Private msSqlFrom As String
    Private msSqlWhere As String
    Private msSqlOuter As String
    Private msSqlOrderBy As String
    Private msSqlGroupBy As String
    Private msSqlString As String
    ' Fonction de mémorisation des requetes SQL la liste des paramètres retourne une requete vide
    ' Mode demandecount : on rqselect que les tables necessaires 'Mode demandeData la requete Sql demandée
    Private Sub GetsSQLString(ByVal areqMode As eDemandeRequeteSQL)

        'Une demande de count ne tient pas compte des orders
        If areqMode <> eDemandeRequeteSQL.demandeCount Then
            msSqlSelect = msSelect
        End If
        msSqlFrom = msFrom
        msSqlWhere = msWhere
        msSqlGroupBy = "GROUP BY " & msGroupBy
        msSqlOrderBy = "ORDER BY " & msOrderBy

        If areqMode = eDemandeRequeteSQL.demandeCount Then
            msSqlString = "SELECT count(*) as nombre FROM " & msFrom & msWhere
        ElseIf areqMode = eDemandeRequeteSQL.demandeTempTable Then
            msSqlString = "SELECT " & msSelect & " INTO " & msIntoTempTable & msFrom & msWhere & " GROUP BY " & msGroupBy ' pas d'ordre by avec select into
        Else
            msSqlString = "SELECT " & msSelect & " FROM " & msFrom & msWhere & " GROUP BY " & msGroupBy
        End If


    End Sub
#End Region


End Class

#End Region
