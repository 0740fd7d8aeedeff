' Rebuilds the join fragment gbFromAbs for the absence report and rewrites the HS_SQLSelect
' expression of rows in dsSchema.dtCubeChamp, driven by which field names strChampsExcReportAbs
' contains. It works in four passes: the join to cTblActiviteNonPrevisionnel, the Jour join for
' day, month or week grouping, the JourneeAbs join, and a loop over ChampsSelectionnes that pairs
' each numeric column with its label and datetime variants and appends a LEFT OUTER JOIN on
' cTblComValeurs. All passes share gbFromAbs and the schema rows, and every pass only appends to
' gbFromAbs, so the order of passes is the order of the joins.
Imports ReflexClient.Common

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

    Private Sub CreerRequeteAbsente()

        Dim row, rowColLb, rowColNum, rowColLbDateTime, rowColDateTime As dsCubeSchema.dtCubeChampRow

        Dim ChaineInserer As String = ""

        Dim ChaineFrom As String = ""
        Dim ChaineWhere As String = ""

        Dim CodColumn As String = ""
        Dim CodColumnDatime As String = ""
        Dim LbColumn As String = ""
        Dim LbColumnDatime As String = ""

        Dim TableName As String = ""
        Dim LbTableName As String = ""


        ' Runs before gbFromAbs is cleared, so anything this call leaves in gbFromAbs is discarded
        ' on the next line.
        InitialiserJoinReportSupp()

        ' Clearing here makes each call rebuild the fragment, so calling the method twice does not
        ' repeat joins.
        gbFromAbs = ""

        ' NumAgent takes precedence: when it is present the table is joined once on
        ' ChaineAbsenteAgent, and IdTitre and LbTitre reuse that join with only their select
        ' expressions changed.
        If strChampsExcReportAbs.Contains(cCodAffActNonPrevisionnel & ".NumAgent") Then
            row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffActNonPrevisionnel & ".NumAgent")
            If row IsNot Nothing Then
                row.HS_SQLSelect = "AGE." & numColumn & ""
                gbFromAbs &= " JOIN " & cTblActiviteNonPrevisionnel & " " & cCodAffActNonPrevisionnel & " ON " & ChaineAbsenteAgent

                If strChampsExcReportAbs.Contains(cCodAffActNonPrevisionnel & ".IdTitre") Then
                    row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffActNonPrevisionnel & ".IdTitre")
                    If row IsNot Nothing Then
                        row.HS_SQLSelect = ""
                    End If
                End If
                If strChampsExcReportAbs.Contains(cCodAffActNonPrevisionnel & ".LbTitre") Then
                    row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffActNonPrevisionnel & ".LbTitre")
                    If row IsNot Nothing Then
                        row.HS_SQLSelect = ""
                    End If
                End If
            End If
        Else
            ' Without NumAgent, IdTitre supplies the join on ChaineAbsenteCode. LbTitre is then
            ' checked only if the IdTitre row exists, so a listed IdTitre with no schema row
            ' leaves LbTitre untouched and adds no join.
            If strChampsExcReportAbs.Contains(cCodAffActNonPrevisionnel & ".IdTitre") Then
                row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffActNonPrevisionnel & ".IdTitre")
                If row IsNot Nothing Then
                    row.HS_SQLSelect = ""
                    gbFromAbs &= " JOIN " & cTblActiviteNonPrevisionnel & " " & cCodAffActNonPrevisionnel & " ON " & ChaineAbsenteCode

                    If strChampsExcReportAbs.Contains(cCodAffActNonPrevisionnel & ".LbTitre") Then
                        row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffActNonPrevisionnel & ".LbTitre")
                        If row IsNot Nothing Then
                            row.HS_SQLSelect = ""
                        End If
                    End If
                End If
            Else
                ' LbTitre adds its own ChaineAbsenteCode join only when IdTitre is not listed, so
                ' at most one join to this table is appended.
                If strChampsExcReportAbs.Contains(cCodAffActNonPrevisionnel & ".LbTitre") Then
                    row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffActNonPrevisionnel & ".LbTitre")
                    If row IsNot Nothing Then
                        row.HS_SQLSelect = ""
                        gbFromAbs &= " JOIN " & cTblActiviteNonPrevisionnel & " " & cCodAffActNonPrevisionnel & " ON " & ChaineAbsenteCode
                    End If
                End If
            End If
        End If


        ' Any of day, month or week makes the query group through the Jour table, so the Date
        ' field loses its own expression and one Jour join is added below, whatever the number of
        ' these fields.
        If strChampsExcReportAbs.Contains(cCodAffJour) OrElse strChampsExcReportAbs.Contains(cCodAffMois) OrElse strChampsExcReportAbs.Contains(cCodAffSemaine) Then

            If strChampsExcReportAbs.Contains(cCodAffDate) Then
                row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffDate)
                If row IsNot Nothing Then
                    row.HS_SQLSelect = ""
                End If
            End If
            If strChampsExcReportAbs.Contains(cCodAffJour) Then
                row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffJour)
                If row IsNot Nothing Then
                    row.HS_SQLSelect = "" & TablePrefixe & ""
                End If
            End If
            If strChampsExcReportAbs.Contains(cCodAffMois) Then
                row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffMois)
                If row IsNot Nothing Then
                    row.HS_SQLSelect = "Mois.Mois"
                End If
            End If

            If strChampsExcReportAbs.Contains(cCodAffSemaine) Then
                row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffSemaine)
                If row IsNot Nothing Then
                    ' The week number is taken from IdSemaine under TablePrefixe, converted to
                    ' VARCHAR(6) and aliased with DateSymbole.
                    row.HS_SQLSelect = "CONVERT(VARCHAR(6), " & TablePrefixe & "IdSemaine) AS " & DateSymbole & ""
                End If
            End If
            ' Joined once after all three checks, on the Jour column of the table aliased by
            ' cAliasTableAbsence.
            gbFromAbs &= " JOIN Jour ON " & cAliasTableAbsence & ".Jour = Jour.Jour "
        Else
            ' Reached only when no day, month or week field is listed, so the Date field stands
            ' alone without the Jour join.
            If strChampsExcReportAbs.Contains(cCodAffDate) Then
                row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffDate)
                If row IsNot Nothing Then
                    row.HS_SQLSelect = ""
                    gbFromAbs &= ""
                End If
            End If

        End If

        If strChampsExcReportAbs.Contains("") Then
            row = dsSchema.dtCubeChamp.FindByFieldName("")
            If row IsNot Nothing Then
                row.HS_SQLSelect = ""
            End If
        End If

        ' The day-slot field needs JourneeAbs, joined through TacheAbsence.IdJournee.
        If strChampsExcReportAbs.Contains(cCodAffJournee) Then
            row = dsSchema.dtCubeChamp.FindByFieldName(cCodAffJournee)
            If row IsNot Nothing Then
                row.HS_SQLSelect = "" & DateSymbole & ""
                gbFromAbs &= " JOIN JourneeAbs ON TacheAbsence.IdJournee = JourneeAbs.IdJournee "
            End If
        End If

        For Each ChaineInserer In ChampsSelectionnes
            ' The two Replace calls give both forms whichever form the selected name has. For
            ' example, "X._numColumn" gives LbColumn "X._LbColumn" and CodColumn "X._numColumn",
            ' and "X._LbColumn" gives the same pair.
            LbColumn = ChaineInserer.Replace("._numColumn", "._LbColumn")
            CodColumn = ChaineInserer.Replace("._LbColumn", "._numColumn")

            ' Each datetime name drops the first four characters and prefixes "CD", so "ABCDrest"
            ' becomes "CDrest". A name shorter than four characters makes Substring throw
            ' ArgumentOutOfRangeException.
            LbColumnDatime = "CD" & ChaineInserer.Substring(4)
            CodColumnDatime = "CD" & LbColumn.Substring(4)


            ' The field is handled if any of its four variants is listed, but the nested checks
            ' below need all four schema rows to exist. If any row is missing, this field gets no
            ' expressions and no join.
            If strChampsExcReportAbs.Contains(ChaineInserer) OrElse strChampsExcReportAbs.Contains(LbColumnDatime) OrElse strChampsExcReportAbs.Contains(LbColumn) OrElse strChampsExcReportAbs.Contains(CodColumnDatime) Then

                rowColNum = dsSchema.dtCubeChamp.FindByFieldName(ChaineInserer)
                If rowColNum IsNot Nothing Then
                    rowColLb = dsSchema.dtCubeChamp.FindByFieldName(LbColumn)
                    If rowColLb IsNot Nothing Then
                        rowColDateTime = dsSchema.dtCubeChamp.FindByFieldName(LbColumnDatime)
                        If rowColDateTime IsNot Nothing Then
                            rowColLbDateTime = dsSchema.dtCubeChamp.FindByFieldName(CodColumnDatime)
                            If rowColLbDateTime IsNot Nothing Then
                                ' The DisplayAlias values of the numeric and label rows are built
                                ' into both the select expressions and the join condition.
                                TableName = rowColNum.DisplayAlias
                                LbTableName = rowColLb.DisplayAlias
                                ChaineFrom = "CONVERT(DATETIME, " & CodColumn & ""
                                ChaineWhere = "CONVERT(DATETIME, " & rowColLb.CodColumn

                                ' Only the variants actually listed get a CV-based expression. The
                                ' unlisted ones keep whatever HS_SQLSelect they already had.
                                If strChampsExcReportAbs.Contains(ChaineInserer) Then
                                    rowColNum.HS_SQLSelect = "CV." & LbTableName & "" & ChaineInserer & ")"
                                End If
                                If strChampsExcReportAbs.Contains(LbColumnDatime) Then
                                    rowColDateTime.HS_SQLSelect = "CV." & TableName & "" & NumColumn & "" & LbColumnDatime & ")"
                                End If
                                If strChampsExcReportAbs.Contains(LbColumn) Then
                                    rowColLb.HS_SQLSelect = "CV." & LbTableName & "" & LbColumn & ")"
                                End If
                                If strChampsExcReportAbs.Contains(CodColumnDatime) Then
                                    rowColLbDateTime.HS_SQLSelect = "CV." & LbTableName & "" & NumColumn & "" & CodColumnDatime & ")"
                                End If

                                ' When the numeric column or its datetime variant is listed, the
                                ' join condition also carries the numeric row's TableName terms.
                                ' Otherwise the shorter condition with only label terms is
                                ' appended.
                                If (strChampsExcReportAbs.Contains(ChaineInserer) OrElse strChampsExcReportAbs.Contains(LbColumnDatime)) Then
                                    GbFromAbs &= " LEFT OUTER JOIN " & cTblComValeurs & " CV ON CV." & LbTableName & "" & ChaineFrom & ChaineWhere & "" & LbTableName & "" & ChaineWhere & "" & LbTableName & "" & TableName & "" & LbTableName & "" & TableName & ""
                                Else
                                    GbFromAbs &= " LEFT OUTER JOIN " & cTblComValeurs & " CV ON CV." & LbTableName & "" & ChaineFrom & ChaineWhere & "" & LbTableName & "" & ChaineWhere & "" & LbTableName & ""
                                End If


                            End If
                        End If
                    End If
                End If
            End If

        Next
    End Sub

End Class
