' Fills in the per-field SQL fragments (select, group-by and sometimes join) on the rows of
' oADOManager.dtCubeChamp for the hub adherent fields that appear in colChamps_Select or
' colChamps_Where. It also collects the matching join text in the shared field
' sJOIN_LIB_CHAMP_BASE. Pivot SQL is built first, then fixed fields, status fields and pivot
' fields are handled in that order. The finished table and join string are then passed twice to
' claDataMeta_VB.Construire_SQL_Extraction_Cube. The join string is only complete after every
' block has run, so those two calls must stay last.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports ReflexClient.Common.dsCubeSchema


Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

    Private Sub a19_Construire_SQL_Hub_Adherent()
        Dim oRow As dtCubeChampRow
        Dim oChamp_Base_Statut_IB_Cube As dtCubeChampRow
        Dim oChamp_Base_Statut_Cube As dtCubeChampRow

        Dim sSQL_Champ_Base As String = ""
        Dim sNom_Champ_Base_Statut As String = ""
        Dim sNom_Table_Champ_Base_Statut As String = ""
        Dim sNom_Champ_Base_Statut_IB As String = ""
        Dim sNom_Table_Champ_Base_Statut_IB As String = ""
        Dim sAlias_Statut_IB As String = ""
        Dim sAlias_Statut As String = ""
        Dim sSQL_Statut As String = ""
        Dim s As String = ""

        Dim Col_CHAMP_BASE_CHR As New List(Of eSchemaTable)

        Dim i As Integer
        Dim dtCubeChampRowBase As dtCubeChampDataTable

        ' Runs before any field fragment is written, so the pivot SQL exists ahead of the fields
        ' that read sTable_Pivot further down.
        Me.Construire_SQL_Pivots_ADH()

        ' Resets the shared join accumulator, so each run starts from an empty join list instead
        ' of adding to joins left over from an earlier run.
        sJOIN_LIB_CHAMP_BASE = ""

        ' HP_COT_FCT's select and group-by are first assigned and then receive the same text built
        ' around sTable_Contrat_IB, so both clauses carry the same expression.
        If colChamps_Select.Contains("HP_COT_FCT") Then
            oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("HP_COT_FCT")
            If Not oRow Is Nothing Then
                s = ""
                oRow.HS_SQLSelect = s & ""
                oRow.HS_SQLGroupBy = s & ""
                s = "" & sTable_Contrat_IB & ""
                oRow.HS_SQLSelect &= s & ""
                oRow.HS_SQLGroupBy &= s & ""
                sJOIN_LIB_CHAMP_BASE &= ""
            End If
        End If

        If colChamps_Select.Contains("") Then
            oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("")
            If Not oRow Is Nothing Then
                oRow.HS_SQLSelect = ""
                oRow.HS_SQLGroupBy = ""
                oRow.HS_SQLJoin = ""
            End If
        End If

        If colChamps_Select.Contains("") Then
            oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("")
            If Not oRow Is Nothing Then
                oRow.HS_SQLSelect = "" & sTable_Contrat & ""
                oRow.HS_SQLGroupBy = ""
                oRow.HS_SQLJoin = ""
            End If
        End If

        If colChamps_Select.Contains("") Then
            oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("")
            If Not oRow Is Nothing Then
                oRow.HS_SQLSelect = ""
                oRow.HS_SQLGroupBy = ""
                oRow.HS_SQLJoin = ""
            End If
        End If

        ' This If/ElseIf chain stops at the first matching case. The nested field is only checked
        ' inside the first branch. The last branch applies when a field is only filtered on, and
        ' it adds join text without writing any select.
        If colChamps_Select.Contains("") Then
            oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("")
            If Not oRow Is Nothing Then
                oRow.HS_SQLSelect = "" & sTable_Extraction & ""
                oRow.HS_SQLGroupBy = ""
                sJOIN_LIB_CHAMP_BASE &= ""
                If colChamps_Select.Contains("") Then
                    oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("")
                    If Not oRow Is Nothing Then
                        oRow.HS_SQLSelect = ""
                        oRow.HS_SQLGroupBy = ""
                    End If
                End If
            End If
        ElseIf colChamps_Select.Contains("") Then
            oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("")
            If Not oRow Is Nothing Then
                oRow.HS_SQLSelect = ""
                oRow.HS_SQLGroupBy = ""
                sJOIN_LIB_CHAMP_BASE &= ""
            End If
        ElseIf colChamps_Where.Contains("") OrElse colChamps_Where.Contains("") Then
            sJOIN_LIB_CHAMP_BASE &= ""
        End If

        ' Each status field is handled when the field itself or its IB counterpart appears in
        ' either the select list or the where list.
        For Each sNom_Champ_Base_Statut In colChamps_Statut
            sNom_Champ_Base_Statut_IB = sNom_Champ_Base_Statut.Replace("", "")
            If colChamps_Select.Contains(sNom_Champ_Base_Statut) OrElse colChamps_Where.Contains(sNom_Champ_Base_Statut) OrElse colChamps_Select.Contains(sNom_Champ_Base_Statut_IB) OrElse colChamps_Where.Contains(sNom_Champ_Base_Statut_IB) Then
                ' Substring(4) removes the first four characters of the field name, so every
                ' status name must have at least four characters. For example, a ten-character
                ' name keeps its last six characters.
                sNom_Table_Champ_Base_Statut = "" & sNom_Champ_Base_Statut.Substring(4)
                sNom_Table_Champ_Base_Statut_IB = "" & sNom_Champ_Base_Statut_IB.Substring(4)
                ' Both the status row and its IB row must exist. If either lookup returns Nothing,
                ' that status contributes no fragments and no join at all.
                oChamp_Base_Statut_Cube = Me.oADOManager.dtCubeChamp.FindByFieldName(sNom_Champ_Base_Statut)
                If Not oChamp_Base_Statut_Cube Is Nothing Then
                    oChamp_Base_Statut_IB_Cube = Me.oADOManager.dtCubeChamp.FindByFieldName(sNom_Champ_Base_Statut_IB)
                    If Not oChamp_Base_Statut_IB_Cube Is Nothing Then
                        sAlias_Statut = oChamp_Base_Statut_Cube.DisplayAlias
                        sAlias_Statut_IB = oChamp_Base_Statut_IB_Cube.DisplayAlias
                        sSQL_Statut = ""
                        ' The IB row's Cube_SQLSelect is used as the join source when it is set.
                        ' Otherwise the source is built from the row's JoinAlias.
                        If Not String.IsNullOrEmpty(oChamp_Base_Statut_IB_Cube.Cube_SQLSelect) Then
                            sSQL_Champ_Base = oChamp_Base_Statut_IB_Cube.Cube_SQLSelect
                        Else
                            sSQL_Champ_Base = oChamp_Base_Statut_IB_Cube.JoinAlias & ""
                        End If
                        ' There are three cases: the status itself is requested (in select or
                        ' where), only the IB field is selected, or the IB field is only filtered
                        ' on. Every case appends a join keyed on the IB alias.
                        If colChamps_Select.Contains(sNom_Champ_Base_Statut) OrElse colChamps_Where.Contains(sNom_Champ_Base_Statut) Then
                            oChamp_Base_Statut_Cube.HS_SQLSelect = "" & sAlias_Statut & "" & sTable_Extraction & "" & sNom_Table_Champ_Base_Statut & ""
                            oChamp_Base_Statut_Cube.HS_SQLGroupBy = sAlias_Statut & ""
                            ' When both fields are selected, the IB row gets its own select and
                            ' group-by. Otherwise the IB-alias columns are added to the status
                            ' row's own clauses.
                            If colChamps_Select.Contains(sNom_Champ_Base_Statut_IB) Then
                                oChamp_Base_Statut_IB_Cube.HS_SQLSelect = "" & sAlias_Statut_IB & "" & sNom_Champ_Base_Statut & "" & sAlias_Statut_IB & "" & sNom_Champ_Base_Statut_IB & "" & sAlias_Statut_IB & "" & sTable_Extraction & "" & sNom_Table_Champ_Base_Statut_IB & ""
                                oChamp_Base_Statut_IB_Cube.HS_SQLGroupBy = sAlias_Statut_IB & "" & sAlias_Statut_IB & "" & sAlias_Statut_IB & ""
                            Else
                                oChamp_Base_Statut_Cube.HS_SQLSelect &= "" & sAlias_Statut_IB & "" & sNom_Champ_Base_Statut & ""
                                oChamp_Base_Statut_Cube.HS_SQLGroupBy &= sAlias_Statut_IB & ""
                            End If
                            ' This join also refers to sAlias_Statut, so here the IB join is tied
                            ' to the status alias as well as its own.
                            sJOIN_LIB_CHAMP_BASE &= "" & sAlias_Statut_IB & "" & sSQL_Statut & sSQL_Champ_Base & "" & sAlias_Statut_IB & "" & sAlias_Statut & "" & sAlias_Statut_IB & "" & sAlias_Statut & ""
                        ElseIf colChamps_Select.Contains(sNom_Champ_Base_Statut_IB) Then
                            oChamp_Base_Statut_IB_Cube.HS_SQLSelect = "" & sAlias_Statut_IB & "" & sNom_Champ_Base_Statut_IB & "" & sAlias_Statut_IB & "" & sTable_Extraction & "" & sNom_Table_Champ_Base_Statut_IB & ""
                            oChamp_Base_Statut_IB_Cube.HS_SQLGroupBy = sAlias_Statut_IB & "" & sAlias_Statut_IB & ""
                            sJOIN_LIB_CHAMP_BASE &= "" & sAlias_Statut_IB & "" & sSQL_Statut & sSQL_Champ_Base & "" & sAlias_Statut_IB & ""
                        Else
                            ' The IB field appears only in the where list, so only the join is
                            ' added. That lets the filter refer to the IB alias without selecting
                            ' it.
                            sJOIN_LIB_CHAMP_BASE &= "" & sAlias_Statut_IB & "" & sSQL_Statut & sSQL_Champ_Base & "" & sAlias_Statut_IB & ""
                        End If
                    End If
                End If
            End If
        Next

        ' The loop runs exactly once, with i = 1, so it handles only HP_ADH_SPE1 and HP_ADH_COT1.
        For i = 1 To 1
            ' Selecting the COT field also triggers the SPE select and its two joins, so the COT
            ' fragments always come after the SPE ones.
            If colChamps_Select.Contains("HP_ADH_SPE" & CStr(i)) OrElse colChamps_Select.Contains("HP_ADH_COT" & CStr(i)) Then
                oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("HP_ADH_SPE" & CStr(i))
                If Not oRow Is Nothing Then
                    ' The index i and sTable_Pivot are passed as format arguments for the select.
                    ' The group-by receives only i.
                    oRow.HS_SQLSelect = String.Format("", i, sTable_Pivot)
                    oRow.HS_SQLGroupBy = String.Format("", i)
                End If
                sJOIN_LIB_CHAMP_BASE &= String.Format("", i)
                sJOIN_LIB_CHAMP_BASE &= String.Format("", i)

                If colChamps_Select.Contains("HP_ADH_COT" & CStr(i)) Then
                    oRow = Me.oADOManager.dtCubeChamp.FindByFieldName("HP_ADH_COT" & CStr(i))
                    If Not oRow Is Nothing Then
                        oRow.HS_SQLSelect = String.Format("", i, sTable_Pivot)
                        oRow.HS_SQLGroupBy = String.Format("", i)
                    End If
                    sJOIN_LIB_CHAMP_BASE &= String.Format("", i)
                End If
            ElseIf colChamps_Where.Contains("HP_ADH_SPE" & CStr(i)) OrElse colChamps_Where.Contains("HP_ADH_COT" & CStr(i)) Then
                sJOIN_LIB_CHAMP_BASE &= String.Format("", i)
            End If
        Next

        ' The same dtCubeChamp table and the finished join string are handed to the extraction
        ' builder twice, first with 7 and then with 1.
        dtCubeChampRowBase = Me.oADOManager.dtCubeChamp
        claDataMeta_VB.Construire_SQL_Extraction_Cube(dtCubeChampRowBase, sJOIN_LIB_CHAMP_BASE, 7, "", colChamps_Select)
        dtCubeChampRowBase = Me.oADOManager.dtCubeChamp
        claDataMeta_VB.Construire_SQL_Extraction_Cube(dtCubeChampRowBase, sJOIN_LIB_CHAMP_BASE, 1, "", colChamps_Select)

    End Sub

End Class
