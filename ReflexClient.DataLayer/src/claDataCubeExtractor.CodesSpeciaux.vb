' Sets the SQL select expression (HS_SQLSelect) of special analysis fields in the cube's field
' table, collects the join text those expressions need in strSQLJoinAnalyse, then passes both to
' claDataMeta_VB.Construire_SQL_Extraction_Cube. A field is changed only when its name is in
' hashChampsAnalyse and dtCubeChamp.FindByFieldName returns its row. The work runs in passes: the
' fixed fields $$etat and $$rupture_cible, one chain of mutually exclusive branches, the list
' fields of colChampsListes handled as groups of four rows, and three numbered characteristic
' parameters. The join text is emptied at the start and only appended to after that, so the order
' of the passes is the order of the joins in the built SQL.
#Region " Imports "
Imports System
Imports ReflexClient.Common.dsCubeSchema
#End Region

Partial Public Class claDataCubeExtractor
    Inherits ReflexClient.DataLayer.claDataAccess

#Region " Codes spéciaux "

    ''' <summary>
    ''' Must run before the SQL is built, because it writes the HS_SQLSelect values and the join
    ''' text that the two build calls at the end read.
    ''' </summary>
    Private Sub Construire_Champs_Codes_Speciaux()
        ' lrowChamp is reused for every single-field lookup. The other four rows hold one group of
        ' list fields for the current pass of the loop.
        Dim lrowChamp, lrowChampLibelle, lrowChampId, lrowChampLibelleDetail, lrowChampIdDetail As dtCubeChampRow
        Dim strChampId As String = ""
        Dim strChampIdDetail As String = ""
        Dim strChampLibelle As String = ""
        Dim strChampLibelleDetail As String = ""
        Dim strTable As String = ""
        Dim strAlias As String = ""
        Dim strAliasId As String = ""
        Dim strSelectLibelle As String = ""
        Dim strTableJointure As String = ""

        ' Runs before the join text is reset, so any join text left in strSQLJoinAnalyse before
        ' this point is discarded by the next line.
        Construire_Champs_Analyse_Base()

        ' Every later step appends with &=, so without this reset a second call would repeat the
        ' joins of the first.
        strSQLJoinAnalyse = String.Empty

        ' $$etat
        If hashChampsAnalyse.Contains("$$etat") Then
            ' FindByFieldName returns Nothing when no row has that name, so a name that is
            ' requested but has no row is skipped without error.
            lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("$$etat")
            If Not lrowChamp Is Nothing Then
                ' CODE SPECIAL CREE pour gestion qui facilite l'affichage des champs calculés
                lrowChamp.HS_SQLSelect = "T0.CREE"
                ' Clearing the join means this column reads T0 directly and needs no extra table.
                lrowChamp.HS_SQLJoin = ""
            End If
        End If

        ' $$rupture_cible
        If hashChampsAnalyse.Contains("$$rupture_cible") Then
            lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("$$rupture_cible")
            If Not lrowChamp Is Nothing Then
                ' CODE SPECIAL CREE pour gestion qui facilite l'affichage des champs calculés
                lrowChamp.HS_SQLSelect = "NULL"
                ' No join is needed for a constant column.
                lrowChamp.HS_SQLJoin = ""
            End If
        End If

        ' Only the first branch of this If/ElseIf chain whose key is requested runs. Later
        ' branches are skipped even if their keys are also in hashChampsAnalyse.
        If hashChampsAnalyse.Contains("") Then
            lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
            If Not lrowChamp Is Nothing Then
                ' strContexteId is concatenated straight into the SQL text.
                lrowChamp.HS_SQLSelect = "" & strContexteId & ""
                strSQLJoinAnalyse &= ""
                ' These inner lookups run only when the outer row was found, so they depend on the
                ' outer field being present.
                If hashChampsAnalyse.Contains("") Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = ""
                    End If
                End If
                If hashChampsAnalyse.Contains("") Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = ""
                    End If
                End If
                If hashChampsAnalyse.Contains("") Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = ""
                    End If
                End If
            End If
        ElseIf hashChampsAnalyse.Contains("") Then
            lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
            If Not lrowChamp Is Nothing Then
                lrowChamp.HS_SQLSelect = ""
                strSQLJoinAnalyse &= ""
                If hashChampsAnalyse.Contains("") Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = ""
                    End If
                End If
                If hashChampsAnalyse.Contains("") Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = ""
                    End If
                End If
            End If
        ElseIf hashChampsAnalyse.Contains("") Then
            lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
            If Not lrowChamp Is Nothing Then
                lrowChamp.HS_SQLSelect = ""
                strSQLJoinAnalyse &= ""
            End If
            ' Unlike the branches above, this lookup sits outside the outer Nothing check, so it
            ' runs even when the outer row is missing.
            If hashChampsAnalyse.Contains("") Then
                lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
                If Not lrowChamp Is Nothing Then
                    lrowChamp.HS_SQLSelect = ""
                End If
            End If
        ElseIf hashChampsAnalyse.Contains("") Then
            lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("")
            If Not lrowChamp Is Nothing Then
                lrowChamp.HS_SQLSelect = ""
                strSQLJoinAnalyse &= ""
            End If
        End If

        ' Each entry must be at least four characters long, and so must its derived label name, or
        ' Substring(4) throws ArgumentOutOfRangeException.
        For Each strChampId In colChampsListes
            strChampLibelle = strChampId.Replace("", "")
            strTable = strChampId.Replace("", "")
            ' Keeps only the part of the name after its first four characters. For example, a
            ' 10-character name leaves a 6-character tail.
            strChampIdDetail = "" & strChampId.Substring(4)
            strChampLibelleDetail = "" & strChampLibelle.Substring(4)
            ' Any one of the four names being requested is enough to enter the block. After that,
            ' all four rows must exist, because each lookup is nested in the previous one's
            ' Nothing check.
            If hashChampsAnalyse.Contains(strChampId) OrElse hashChampsAnalyse.Contains(strChampIdDetail) OrElse hashChampsAnalyse.Contains(strChampLibelle) OrElse hashChampsAnalyse.Contains(strChampLibelleDetail) Then
                lrowChampId = objDSCube.dtCubeChamp.FindByFieldName(strChampId)
                If Not lrowChampId Is Nothing Then
                    lrowChampLibelle = objDSCube.dtCubeChamp.FindByFieldName(strChampLibelle)
                    If Not lrowChampLibelle Is Nothing Then
                        lrowChampIdDetail = objDSCube.dtCubeChamp.FindByFieldName(strChampIdDetail)
                        If Not lrowChampIdDetail Is Nothing Then
                            lrowChampLibelleDetail = objDSCube.dtCubeChamp.FindByFieldName(strChampLibelleDetail)
                            If Not lrowChampLibelleDetail Is Nothing Then
                                ' Aliases come from the id row and the label row. The detail rows
                                ' only receive select expressions.
                                strAliasId = lrowChampId.DisplayAlias
                                strAlias = lrowChampLibelle.DisplayAlias
                                strTableJointure = "" & strTable & ""
                                ' The label expression is chosen in order: List_SQLSelect, then
                                ' Cube_SQLSelect, then JoinAlias with a suffix. For example, if
                                ' List_SQLSelect is empty and Cube_SQLSelect is set,
                                ' Cube_SQLSelect is used.
                                If Not String.IsNullOrEmpty(lrowChampLibelle.List_SQLSelect) Then
                                    strSelectLibelle = lrowChampLibelle.List_SQLSelect
                                ElseIf Not String.IsNullOrEmpty(lrowChampLibelle.Cube_SQLSelect) Then
                                    strSelectLibelle = lrowChampLibelle.Cube_SQLSelect
                                Else
                                    strSelectLibelle = lrowChampLibelle.JoinAlias & ""
                                End If
                                If hashChampsAnalyse.Contains(strChampId) Then
                                    lrowChampId.HS_SQLSelect = "" & strAlias & "" & strChampId & ""
                                End If
                                If hashChampsAnalyse.Contains(strChampIdDetail) Then
                                    ' Only the id detail expression uses the id alias. The other
                                    ' three use the label alias.
                                    lrowChampIdDetail.HS_SQLSelect = "" & strAliasId & "" & strContexteId & "" & strChampIdDetail & ""
                                End If
                                If hashChampsAnalyse.Contains(strChampLibelle) Then
                                    lrowChampLibelle.HS_SQLSelect = "" & strAlias & "" & strChampLibelle & ""
                                End If
                                If hashChampsAnalyse.Contains(strChampLibelleDetail) Then
                                    lrowChampLibelleDetail.HS_SQLSelect = "" & strAlias & "" & strContexteId & "" & strChampLibelleDetail & ""
                                End If
                                ' When an id or id detail is requested, the join fragment also
                                ' includes strAliasId twice. When only labels are requested, the
                                ' shorter fragment without the id alias is appended.
                                If hashChampsAnalyse.Contains(strChampId) OrElse hashChampsAnalyse.Contains(strChampIdDetail) Then
                                    strSQLJoinAnalyse &= "" & strAlias & "" & strTableJointure & strSelectLibelle & "" & strAlias & "" & strAliasId & "" & strAlias & "" & strAliasId & ""
                                Else
                                    strSQLJoinAnalyse &= "" & strAlias & "" & strTableJointure & strSelectLibelle & "" & strAlias & ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Dim i As Integer
        ' Handles exactly three numbered parameters. The loop index is appended to each field name
        ' and used in each format string.
        For i = 1 To 3
            ' The first branch takes priority. The ElseIf below runs only when none of these three
            ' keys is requested.
            If hashChampsAnalyse.Contains("" & i) OrElse hashChampsAnalyse.Contains("" & i) OrElse hashChampsAnalyse.Contains("" & i) Then
                If hashChampsAnalyse.Contains("$$parametre_caracteristique_" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("$$parametre_caracteristique_" & i)
                    If Not lrowChamp Is Nothing Then
                        ' The index picks the joined alias, so i = 2 gives PREF2.VALEUR.
                        lrowChamp.HS_SQLSelect = String.Format("PREF{0}.VALEUR", i)
                    End If
                End If
                If hashChampsAnalyse.Contains("" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("" & i)
                    If Not lrowChamp Is Nothing Then
                        ' strLangueId is passed as the second format argument, which makes this
                        ' column depend on the language.
                        lrowChamp.HS_SQLSelect = String.Format("", i, strLangueId)
                    End If
                End If
                If hashChampsAnalyse.Contains("" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("" & i)
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = String.Format("", i)
                    End If
                End If
                If hashChampsAnalyse.Contains("" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("" & i)
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = String.Format("", i)
                    End If
                End If
                ' In this branch, two join fragments are appended for each index whether or not a
                ' field lookup succeeded.
                strSQLJoinAnalyse &= String.Format("", i)
                strSQLJoinAnalyse &= String.Format("", i)
                If hashChampsAnalyse.Contains("" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("" & i)
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = String.Format("", i, strLangueId)
                    End If
                    ' This extra join is appended only when its field is requested, even if the
                    ' row lookup returned Nothing.
                    strSQLJoinAnalyse &= String.Format("", i)
                End If
            ElseIf hashChampsAnalyse.Contains("$$parametre_caracteristique_" & i) OrElse hashChampsAnalyse.Contains("" & i) Then
                ' Repeats the PREFn.VALEUR mapping for when only the parameter fields are
                ' requested, with a single join appended below.
                If hashChampsAnalyse.Contains("$$parametre_caracteristique_" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("$$parametre_caracteristique_" & i)
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = String.Format("PREF{0}.VALEUR", i)
                    End If
                End If
                If hashChampsAnalyse.Contains("" & i) Then
                    lrowChamp = objDSCube.dtCubeChamp.FindByFieldName("" & i)
                    If Not lrowChamp Is Nothing Then
                        lrowChamp.HS_SQLSelect = String.Format("", i)
                    End If
                End If
                strSQLJoinAnalyse &= String.Format("", i)
            End If
        Next

        ' Both calls get the same field table, join text, alias DATA0 and requested set, and
        ' differ only in the numeric argument. They must come after every HS_SQLSelect and join
        ' above has been set.
        claDataMeta_VB.Construire_SQL_Extraction_Cube(objDSCube.dtCubeChamp, strSQLJoinAnalyse, 7, "DATA0", hashChampsAnalyse)
        claDataMeta_VB.Construire_SQL_Extraction_Cube(objDSCube.dtCubeChamp, strSQLJoinAnalyse, 1, "DATA0", hashChampsAnalyse)
    End Sub

#End Region

End Class
