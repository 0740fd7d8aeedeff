Imports VSData10
Imports ReflexClient.Common

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

    ''' <summary>
    ''' Prepares precomputed HS_SQLSelect, HS_SQLGroupBy and HS_SQLJoin text on schema rows for
    ''' special fields: day, date, row count, Excel year, hour, table keys and axes. AppendSelect
    ''' later reuses that text verbatim. The method also rebuilds mCubeReq as a comma-prefixed list
    ''' of output column names. It writes into the shared schema rows, so the values persist until
    ''' overwritten.
    ''' </summary>
    Private Sub BuildCubeReq()

        Dim lsCondSubReq2 As String = ""
        Dim lsnomTabCourant As String = ""
        Dim lsnomTab As String = ""
        Dim lsNewNomTabCourant As String = ""
        Dim lsNewNomTab As String = ""
        Dim lsnewNomTabCourantCalque As String = ""
        Dim lsnewNomTabCalque As String = ""
        Dim dtSource As dsCubeSchema.dtCubeChampRow
        Dim dtDest As dsCubeSchema.dtCubeChampRow
        Dim lscleCourante As String = ""
        Dim lsListeClesVirtuel As New List(Of eSchemaTable)
        Dim lsCondReqDimTemporelle As String

        ' Sorting runs before mCubeReq is reset and before any row is touched.
        SortDataCubeExtractor()

        ' Every later addition starts with ", ", so mCubeReq carries a leading separator once any
        ' field is added.
        mCubeReq = ""

        ' Each special field is handled only when it is actually selected and present in the
        ' schema; a missing row is skipped without error.
        If mCubeFieldsInSelect.Contains("jour") Then
            'le champ jour est sélectionné
            dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("jour")
            If Not (dtSource Is Nothing) Then
                dtSource.HS_SQLSelect = "Jour"
                dtSource.HS_SQLGroupBy = "Jour"
                ' Converting the date to varchar with style 112 (yyyymmdd) and back to datetime
                ' drops the time part, so rows of the same day group together.
                lsCondSubReq2 = "convert(datetime, convert(varchar(50), "
                lsCondSubReq2 = lsCondSubReq2 & gstrServerFieldDateBD & "" & gstrServerDateColumnBD
                lsCondSubReq2 = lsCondSubReq2 & ", 112), 112)"
                ' The trailing ", " lets AppendSelect's EndsWith check find the comma, so no
                ' second comma is added.
                dtSource.HS_SQLSelect = dtSource.HS_SQLSelect & lsCondSubReq2 & " as Jour, "
                dtSource.HS_SQLGroupBy = dtSource.HS_SQLGroupBy & lsCondSubReq2 & ", "
                mCubeReq = mCubeReq & ", Jour "
                lsCondReqDimTemporelle = "Jour"
                mCubeReq = mCubeReq & ""
                mCubeReq = mCubeReq & String.Format(", {0}", lsCondReqDimTemporelle)
            End If

        End If


        ' Clearing the fragments to empty makes AppendSelect ignore them and build the field from
        ' its Cube_CatStyle instead.
        If mCubeFieldsInSelect.Contains("date") Then
            'le champ date est sélectionné
            dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("date")
            If Not (dtSource Is Nothing) Then
                dtSource.HS_SQLSelect = ""
                dtSource.HS_SQLGroupBy = ""
                dtSource.HS_SQLJoin = ""
            End If
        End If

        ' A pure aggregate: count over the server count column, with empty group-by and join so
        ' the column is not grouped.
        If mCubeFieldsInSelect.Contains("nombreLignes") Then
            dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("nombreLignes")
            If Not (dtSource Is Nothing) Then
                dtSource.HS_SQLSelect = "count(" & gstrServerFieldCountBD & ")"
                dtSource.HS_SQLGroupBy = ""
                dtSource.HS_SQLJoin = ""
            End If

        End If

        If mCubeFieldsInSelect.Contains("AnneeExcel") Then
            dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("AnneeExcel")
            If Not (dtSource Is Nothing) Then
                dtSource.HS_SQLSelect = ""
                dtSource.HS_SQLGroupBy = ""
                dtSource.HS_SQLJoin = ""
            End If
        End If

        ' The hour column is selected from the server date field with no grouping entry. Its
        ' HS_SQLJoin is left as it was.
        If mCubeFieldsInSelect.Contains("Heure") Then
            'le champ heure est sélectionné
            dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("Heure")
            If Not (dtSource Is Nothing) Then
                dtSource.HS_SQLSelect = "" & gstrServerFieldDateBD & ""
                dtSource.HS_SQLGroupBy = ""
                mCubeReq = mCubeReq & ", Heure "
            End If
        End If

        ' A row with an empty field name gets the same treatment as Heure, but nothing is added to
        ' mCubeReq.
        If mCubeFieldsInSelect.Contains("") Then
            dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("")
            If Not (dtSource Is Nothing) Then
                dtSource.HS_SQLSelect = "" & gstrServerFieldDateBD & ""
                dtSource.HS_SQLGroupBy = ""
                mCubeReq = mCubeReq & ""
            End If
        End If


        ' Each listed table name is paired with a "rep_" variant, e.g. "REF_Client" and
        ' "rep_Client". Both must exist as schema rows for either to be prepared.
        For Each lsnomTabCourant In cstrListTable
            lsnomTab = lsnomTabCourant.Replace("REF_", "rep_")


            If mCubeFieldsInSelect.Contains(lsnomTabCourant) OrElse mCubeArtifFieldInSelect.Contains(lsnomTabCourant) _
            OrElse mCubeFieldsInSelect.Contains(lsnomTab) OrElse mCubeArtifFieldInSelect.Contains(lsnomTab) Then

                ' Substring(4) drops the four-character prefix, so both "REF_Client" and
                ' "rep_Client" give "del_Client". Names shorter than four characters would throw.
                lsNewNomTabCourant = "del_" & lsnomTabCourant.Substring(4)
                lsNewNomTab = "del_" & lsnomTab.Substring(4)

                dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName(lsnomTabCourant)
                If Not (dtSource Is Nothing) Then
                    dtDest = mData_CubeSchema.dtCubeChamp.FindByFieldName(lsnomTab)
                    If Not (dtDest Is Nothing) Then
                        lsnewNomTabCourantCalque = dtSource.DisplayAlias
                        lsnewNomTabCalque = dtDest.DisplayAlias

                        ' With table rep_Client and alias C, the select becomes "del_rep_Client as
                        ' del_C, <date field>=del_Client, ". The group-by becomes "del_rep_Client,
                        ' C", and mCubeReq gains ", C.del_del_rep_Client as del_C ".
                        If mCubeFieldsInSelect.Contains(lsnomTab) Then
                            lscleCourante = "del_" & lsnomTab
                            dtDest.HS_SQLSelect = lscleCourante & " as del_" & lsnewNomTabCalque & ", " & gstrServerFieldDateBD & "="
                            dtDest.HS_SQLSelect = dtDest.HS_SQLSelect & lsNewNomTab & ", "
                            dtDest.HS_SQLGroupBy = lscleCourante & ", " & lsnewNomTabCalque & ""
                            mCubeReq = mCubeReq & ", " & lsnewNomTabCalque & ".del_" & lscleCourante & " as del_" & lsnewNomTabCalque & " "
                        End If
                        If mCubeFieldsInSelect.Contains(lsnomTabCourant) Then

                            lscleCourante = "del_" & lsnomTabCourant
                            dtSource.HS_SQLSelect = lscleCourante & " as del_" & lsnewNomTabCourantCalque & ", " & gstrServerFieldDateBD & "="
                            dtSource.HS_SQLSelect = dtSource.HS_SQLSelect & lsNewNomTabCourant & ", "
                            dtSource.HS_SQLGroupBy = lscleCourante & ", " & lsnewNomTabCourantCalque & ""
                            mCubeReq = mCubeReq & ", " & lsnewNomTabCourantCalque & ".del_" & lscleCourante & " as del_" & lsnewNomTabCourantCalque & " "

                        End If
                    End If
                End If
            End If
        Next

        Dim iaxe As Integer
        ' Only axis 1 is handled. Real fields get schema fragments and names in mCubeReq, while
        ' artificial fields only add the Axe name.
        For iaxe = 1 To 1
            If mCubeFieldsInSelect.Contains("Axe" & iaxe) OrElse mCubeFieldsInSelect.Contains("AxeCalque" & iaxe) Then
                dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("Axe" & iaxe)
                If Not (dtSource Is Nothing) Then
                    ' With iaxe = 1 this yields "1.del_Libelle as Axe1". The extra format argument
                    ' has no placeholder and is ignored.
                    dtSource.HS_SQLSelect = String.Format("{0}.del_Libelle as Axe{0}", iaxe, gstrServerFieldSysDateBD)
                    dtSource.HS_SQLGroupBy = String.Format("{0}.del_Libelle", iaxe)
                End If
                mCubeReq = mCubeReq & String.Format(", Axe{0}", iaxe)
                mCubeReq = mCubeReq & String.Format("", iaxe)
                If mCubeFieldsInSelect.Contains("AxeCalque" & iaxe) Then
                    dtSource = mData_CubeSchema.dtCubeChamp.FindByFieldName("AxeCalque" & iaxe)
                    If Not (dtSource Is Nothing) Then
                        dtSource.HS_SQLSelect = String.Format("{0}.del_Libelle as AxeCalque{0}", iaxe, gstrServerFieldSysDateBD)
                        dtSource.HS_SQLGroupBy = String.Format("{0}.del_Libelle", iaxe)
                    End If
                    mCubeReq = mCubeReq & String.Format(", AxeCalque{0}", iaxe)
                End If
            ElseIf mCubeArtifFieldInSelect.Contains("Axe" & iaxe) OrElse mCubeArtifFieldInSelect.Contains("AxeCalque" & iaxe) Then
                mCubeReq = mCubeReq & String.Format(", Axe{0}", iaxe)
            End If
        Next iaxe
    End Sub

End Class
