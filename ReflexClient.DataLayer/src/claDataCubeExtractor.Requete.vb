' Builds the cube extraction SQL by rewriting the select and group-by expressions of rows in the
' shared __dsCubeSchema.dtCubeChamp table and concatenating condition fragments into SQLQuery.
' Which rows and fragments are touched depends on whether a field name appears in
' __ColHeaderOrder, __ColHeaderFieldName or ListeCat. Blocks run in a fixed order: reset, SSD/NAT,
' application date and time, SCGL, CAT, then the association fields of __DisplayListIN2. Each
' block appends after the previous one, so that order decides the order of fragments in SQLQuery.
Option Strict Off
Imports System.Data.SqlClient

Imports COMMON = ReflexClient.Common

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess
#Region "Méthodes privées"

#Region "Requête"

    Private Sub SqlConstruct()

        Dim fieldName As COMMON.dsCubeSchema.dtCubeChampRow
        Dim sFieldNameSens As COMMON.dsCubeSchema.dtCubeChampRow
        Dim sFieldNameRegroupement As COMMON.dsCubeSchema.dtCubeChampRow

        Dim tempGroupCodValueRegroupement As String = ""
        Dim sIN2 As String = ""
        Dim tempGroupByValueSens As String = ""
        Dim tempGroupCodValue As String = ""
        Dim tempGroupByValue As String = ""
        Dim tempGroupNomValue As String = ""
        Dim tempGroupByAliasSens As String = ""
        Dim tempGroupByAlias As String = ""
        Dim tempGroupByValueRegroupement As String = ""
        Dim tempConditionValue As String = ""

        'Réinitialisation de la requête
        sAllSql_Temp()
        ' Clearing SQLQuery keeps fragments from an earlier call from piling up, because every
        ' block below only appends with &=.
        SQLQuery = ""

        'Construction de la requête avec l'ajout des conditions de requête.
        If __ColHeaderOrder.Contains(constIdSSD) Then
            ' FindByFieldName can return Nothing; in that case neither the row expressions nor the
            ' SSD condition are set, so the condition depends on the schema row existing.
            fieldName = __dsCubeSchema.dtCubeChamp.FindByFieldName(constIdSSD)
            If Not fieldName Is Nothing Then
                fieldName.HS_SQLSelect = CST_SELECT_START & sStrSelect & CST_SELECT_END
                fieldName.HS_SQLGroupBy = ""
                ' With SSD selected, NAT gets no expression of its own: its row is given the
                ' literal "Not Selected" marker in both select and group by, rather than an empty
                ' string.
                SQLQuery &= CST_COND_NAT_SSD
                If __ColHeaderOrder.Contains(constIdNAT) Then
                    fieldName = __dsCubeSchema.dtCubeChamp.FindByFieldName(constIdNAT)
                    If Not fieldName Is Nothing Then
                        fieldName.HS_SQLSelect = "Not Selected"
                        fieldName.HS_SQLGroupBy = "Not Selected"
                    End If
                End If

            End If
        Else
            ' NAT is handled here when NAT is ordered, or when NAT or SSD is only listed among
            ' field names; the same condition is appended, but followed by vbCrLf, and only when
            ' the NAT row exists.
            If __ColHeaderOrder.Contains(constIdNAT) OrElse _
                __ColHeaderFieldName.Contains(constIdNAT) OrElse __ColHeaderFieldName.Contains(constIdSSD) Then
                fieldName = __dsCubeSchema.dtCubeChamp.FindByFieldName(constIdNAT)
                If Not fieldName Is Nothing Then
                    fieldName.HS_SQLSelect = "Not Selected"
                    fieldName.HS_SQLGroupBy = "Not Selected"
                    SQLQuery &= CST_COND_NAT_SSD & vbCrLf
                End If
            End If
        End If

        'Ajout du champ HEURCODALO
        If __ColHeaderOrder.Contains(constDateApplication) OrElse _
           __ColHeaderOrder.Contains(constHeureApplication) Then
            ' The select and group-by strings are each built in two halves from HEURCODALO and
            ' then the date/time condition; the select halves end with their own terminators,
            ' while each group-by half is closed with CST_CLOSE_PAR.
            If __ColHeaderOrder.Contains(constDateApplication) Then
                fieldName = __dsCubeSchema.dtCubeChamp.FindByFieldName(constDateApplication)
                If Not fieldName Is Nothing Then
                    tempConditionValue = HEURCODALO
                    fieldName.HS_SQLSelect = tempConditionValue & CST_COND_DATE_APP_SELECT
                    fieldName.HS_SQLGroupBy = tempConditionValue & CST_CLOSE_PAR
                    tempConditionValue = CST_COND_DATE_APP & sStrDateApplication & CST_COND_DATE_APP2 & sStrHeureApplication & CST_COND_DATE_APP3
                    fieldName.HS_SQLSelect &= tempConditionValue & CST_COND_DATE_APP_END
                    fieldName.HS_SQLGroupBy &= tempConditionValue & CST_CLOSE_PAR
                End If
            End If


            ' The time row embeds sStrDateApplication in its select, but its group-by is a fixed
            ' constant that does not depend on the chosen date.
            If __ColHeaderOrder.Contains(constHeureApplication) Then
                fieldName = __dsCubeSchema.dtCubeChamp.FindByFieldName(constHeureApplication)
                If Not fieldName Is Nothing Then
                    fieldName.HS_SQLSelect = CST_HEURE_APP_SELECT_START & sStrDateApplication & CST_HEURE_APP_SELECT_END
                    fieldName.HS_SQLGroupBy = CST_HEURE_APP_GROUPBY
                End If
            End If
            ' This fragment is appended once whenever either the date or the time field is
            ' ordered, even if neither schema row was found.
            SQLQuery &= CST_COND_DATE_APP_SQL
        ElseIf __ColHeaderFieldName.Contains(constHeureApplication) Then
            ' A time field that is only listed by field name, and not ordered, gets a different
            ' fragment and no row expressions.
            SQLQuery &= CST_COND_HEURE_APP_SQL
        End If

        ' SCGL expressions are delegated to SqlConstructSCGL, which runs after the date block and
        ' before CAT, so its additions land between them.
        If __ColHeaderOrder.Contains(constIdSCGL) Then
            SqlConstructSCGL()
        End If

        ' CAT is tested against ListeCat rather than the column header lists.
        If ListeCat.Contains(constIdCAT) Then
            fieldName = __dsCubeSchema.dtCubeChamp.FindByFieldName(constIdCAT)
            If Not fieldName Is Nothing Then
                fieldName.HS_SQLSelect = CST_CAT_SELECT
                fieldName.HS_SQLGroupBy = CST_CAT_GROUPBY
                SQLQuery &= CST_COND_CAT
            End If
        End If

        'Traitements des champs intervenant dans au moins une association
        For Each sIN2 In __DisplayListIN2
            ' Each entry is paired with a companion name by replacing CST_FIELD_IN2 with
            ' CST_FIELD_INF; a label name is derived by the opposite swap from CST_FIELD_INFLBL to
            ' CST_FIELD_IN2LBL.
            tempGroupCodValue = sIN2.Replace(CST_FIELD_IN2, CST_FIELD_INF)
            tempGroupNomValue = sIN2.Replace(CST_FIELD_INFLBL, CST_FIELD_IN2LBL)
            ' The pair is processed when either name appears in either header list.
            If __ColHeaderOrder.Contains(sIN2) OrElse __ColHeaderFieldName.Contains(sIN2) OrElse _
                __ColHeaderOrder.Contains(tempGroupCodValue) OrElse __ColHeaderFieldName.Contains(tempGroupCodValue) Then
                ' Substring(4) drops the first four characters to build the association keys; a
                ' name shorter than four characters throws ArgumentOutOfRangeException.
                tempGroupByValueSens = CST_COND_ASSO & sIN2.Substring(4)
                tempGroupByValue = CST_COND_ASSO & tempGroupCodValue.Substring(4)
                sFieldNameRegroupement = __dsCubeSchema.dtCubeChamp.FindByFieldName(sIN2)
                ' Both schema rows must exist; if either is missing, the pair adds nothing at all.
                If Not sFieldNameRegroupement Is Nothing Then
                    sFieldNameSens = __dsCubeSchema.dtCubeChamp.FindByFieldName(tempGroupCodValue)
                    If Not sFieldNameSens Is Nothing Then
                        tempGroupByAlias = sFieldNameRegroupement.DisplayAlias
                        tempGroupByAliasSens = sFieldNameSens.DisplayAlias
                        tempGroupByValueRegroupement = CST_APOS & tempGroupNomValue & CST_APOS2
                        tempGroupCodValueRegroupement = CST_APOS & sFieldNameSens.CodColumn
                        ' Three cases follow: the regroupement field is shown; only the companion
                        ' is ordered; or the companion is merely listed by field name, which
                        ' appends a join fragment without touching any row.
                        If __ColHeaderOrder.Contains(sIN2) OrElse __ColHeaderFieldName.Contains(sIN2) Then
                            sFieldNameRegroupement.HS_SQLSelect = CST_SELECT_START_ASSO & tempGroupByAlias & CST_COND_ASSO_2 & sStrSelect & ALIAS_ASSOCIATION & tempGroupByValueSens & CST_CLOSE_PAR
                            sFieldNameRegroupement.HS_SQLGroupBy = tempGroupByAlias & CST_COND_ASSO_3
                            If __ColHeaderOrder.Contains(tempGroupCodValue) Then
                                sFieldNameSens.HS_SQLSelect = CST_SELECT_START_ASSO & tempGroupByAliasSens & CST_COND_ASSO_4 & sIN2 & CST_COND_ASSO_5 & tempGroupByAliasSens & CST_COND_ASSO_6 & tempGroupCodValue & CST_COND_ASSO_5 & tempGroupByAliasSens & CST_COND_ASSO_7 & sStrSelect & ALIAS_ASSOCIATION & tempGroupByValue & CST_CLOSE_PAR
                                sFieldNameSens.HS_SQLGroupBy = tempGroupByAliasSens & CST_COND_GROUPBY & tempGroupByAliasSens & CST_COND_ASSO_8 & tempGroupByAliasSens & CST_COND_ASSO_9
                            Else
                                ' When the companion is not ordered, its alias expression is
                                ' folded into the regroupement row's select and group-by instead
                                ' of being set on its own row.
                                sFieldNameRegroupement.HS_SQLSelect &= CST_SELECT_START_ASSO & tempGroupByAliasSens & CST_COND_ASSO_4 & sIN2 & CST_CLOSE_PAR
                                sFieldNameRegroupement.HS_SQLGroupBy &= tempGroupByAliasSens & CST_COND_GROUPBY
                            End If
                            ' Each association adds a comma-prefixed join keyed on the companion
                            ' alias; this branch ends with CST_SQL_END and carries the
                            ' regroupement alias, while the other two end with CST_SQL_END_SENS.
                            SQLQuery &= CST_COMMA & tempGroupByAliasSens & CST_COLSELECT_REGROUP & tempGroupByValueRegroupement & tempGroupCodValueRegroupement & _
                                    CST_FROM_B & tempGroupByAliasSens & CST_INNER_GB & tempGroupCodValueRegroupement & _
                                    CST_WHERE_BC & tempGroupByAliasSens & CST_COLSELECT_SSREGROUP & tempGroupByAlias & _
                                    CST_COLSELECT_REGROUP & tempGroupByAliasSens & CST_DOT & tempGroupByAlias & CST_SQL_END

                        ElseIf __ColHeaderOrder.Contains(tempGroupCodValue) Then
                            ' With only the companion ordered, its select omits the sIN2 part
                            ' built in the full case, and its group-by drops the leading alias and
                            ' CST_COND_GROUPBY.
                            sFieldNameSens.HS_SQLSelect = CST_SELECT_START_ASSO & tempGroupByAliasSens & CST_COND_ASSO_6 & tempGroupCodValue & CST_COND_ASSO_5 & tempGroupByAliasSens & CST_COND_ASSO_7 & sStrSelect & ALIAS_ASSOCIATION & tempGroupByValue & CST_CLOSE_PAR
                            sFieldNameSens.HS_SQLGroupBy = tempGroupByAliasSens & CST_COND_ASSO_8 & tempGroupByAliasSens & CST_COND_ASSO_9

                            SQLQuery &= CST_COMMA & tempGroupByAliasSens & CST_COLSELECT_REGROUP & tempGroupByValueRegroupement & tempGroupCodValueRegroupement & _
                                    CST_FROM_B & tempGroupByAliasSens & CST_INNER_GB & tempGroupCodValueRegroupement & _
                                    CST_WHERE_BC & tempGroupByAliasSens & CST_SQL_END_SENS
                        Else
                            ' Reached only when the companion appears solely in
                            ' __ColHeaderFieldName; the same join as above is appended, but no
                            ' expression is set on either row.
                            SQLQuery &= CST_COMMA & tempGroupByAliasSens & CST_COLSELECT_REGROUP & tempGroupByValueRegroupement & tempGroupCodValueRegroupement & _
                                    CST_FROM_B & tempGroupByAliasSens & CST_INNER_GB & tempGroupCodValueRegroupement & _
                                    CST_WHERE_BC & tempGroupByAliasSens & CST_SQL_END_SENS
                        End If
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#End Region
End Class
