Imports ReflexClient.Common
Imports System.Runtime.InteropServices
Imports ReflexClient.DataLayer
Imports ClosedXML.Excel

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    ''' <summary>
    ''' This flag is set to True once CrmSynchroServeurCtrlDestination has controlled table 100.
    ''' bDocHeaderSrc plays the same role for CrmSynchroServeurCtrlSource.
    ''' </summary>
    Private bDocHeaderDst As Boolean
    Private bDocHeaderSrc As Boolean

    ''' <summary>
    ''' These count the records validated on each side. Each is incremented only after the matching
    ''' Valider call returned True, and AppliquerModif also increments nNbSource.
    ''' </summary>
    Private nNbSource As Integer
    Private nNbDestination As Integer

    ''' <summary>
    ''' The Ctrl methods use one source and one destination dataset per table id. The xmldoc and rdv
    ''' pairs each serve two table ids, told apart by the table name passed along.
    ''' </summary>
    Private dsSocieteSrc As dsSociete0
    Private dsSocieteDst As dsSociete0
    Private dsContactSrc As dsContact0
    Private dsContactDst As dsContact0
    Private dsEtablissementSrc As dsEtablissement0
    Private dsEtablissementDst As dsEtablissement0
    Private dsGroupeSrc As dsGroupe0
    Private dsGroupeDst As dsGroupe0
    Private dsFilialeSrc As dsFiliale0
    Private dsFilialeDst As dsFiliale0
    Private dsOpportSrc As dsOpport0
    Private dsOpportDst As dsOpport0
    Private dsOpportEtapeSrc As dsOpportEtape0
    Private dsOpportEtapeDst As dsOpportEtape0
    Private dsOpportProdSrc As dsOpportProd0
    Private dsOpportProdDst As dsOpportProd0
    Private dsOpportPartSrc As dsOpportPart0
    Private dsOpportPartDst As dsOpportPart0
    Private dsOpportConcSrc As dsOpportConc0
    Private dsOpportConcDst As dsOpportConc0
    Private dsMemoSrc As dsMemo0
    Private dsMemoDst As dsMemo0
    Private dsMetaDataSrc As dsMetaData0
    Private dsMetaDataDst As dsMetaData0
    Private dsDocHeaderSrc As dsDocHeader0
    Private dsDocHeaderDst As dsDocHeader0
    Private dsProjetSrc As dsProjet0
    Private dsProjetDst As dsProjet0
    Private dsXmldocSrc As dsXmldoc0
    Private dsXmldocDst As dsXmldoc0
    Private dsRdvSrc As dsRdv0
    Private dsRdvDst As dsRdv0
    Private dsAbsenceSrc As dsAbsence0
    Private dsAbsenceDst As dsAbsence0
    Private dsAnnonceSrc As dsAnnonce0
    Private dsAnnonceDst As dsAnnonce0
    Private dsTacheSrc As dsTache0
    Private dsTacheDst As dsTache0

                    ''' <summary>
                    ''' One server modification is applied to the local record column by column.
                    ''' Each changed column is passed to AppliquerUnModif and traced, and the source
                    ''' is validated once if anything changed. Once the loop ends without error, the
                    ''' realisation trace and journal line are written.
                    ''' </summary>
                    Private Function AppliquerModif(ByRef xModif As DataSet, ByRef xDetail As DataSet, ByVal table As Byte, ByVal idCleTable As Integer, ByVal id_modif As Integer) As Boolean
                        Dim modif As ReflexClient.Common.dsModif0.crms_modifRow
                        Dim bEffectue As Boolean
                        Dim dtsModif As dsModif0
                        Dim id_table_locale As Integer
                        Dim val As Object
                        Dim cmd As String
                        Dim oSt As claSchemaTable
                        Dim bValeurColModifiee As Boolean
                        bValeurColModifiee = False

                        ' Récupérer l'Id coté Client
                        oSt = db_client.Schema.Find_Schema(table)
                        ' The local key is read from the first row of dsMetaDataDst using the
                        ' schema's key column, so that dataset must already hold the destination
                        ' metadata row. idCleTable remains the server-side key.
                        id_table_locale = dsMetaDataDst.Tables(0).Rows(0).Item(oSt.Col_Cle)

                        bEffectue = False
                        dtsModif = New dsModif0
                        val = Nothing

                        ' A single trace row is reused for every column; only its column id and
                        ' value fields change between iterations.
                        modif = dtsModif.crms_modif.Newcrms_modifRow

                            modif.id_table = table
                            modif.id_cle_table = id_table_locale
                            modif.id_modif = id_modif
                            ' Today carries no time part, so every modification made on the same
                            ' day is traced with the same date.
                            modif.date_modif = Today

                            ' The columns of xModif drive the loop, and each value is read by the
                            ' same column name from the first row of xDetail, so both must share
                            ' column names.
                            For Each col As DataColumn In xModif.Tables(0).Columns

                                ' The column id comes from the column's extended properties, and
                                ' an id of 0 is skipped as the key.
                                modif.id_colonne = col.ExtendedProperties(t.bdy("", 59634))

                                If modif.id_colonne = 0 Then
                                    Continue For ' on passe la clé primaire car déja traitée
                                End If

                                ' Rechercher cette colonne dans les données à modifier
                                modif.Setval_textNull()

                                ' Récupération de la valeur
                                val = xDetail.Tables(0).Rows(0).Item(col.ColumnName)

                                ' The three value fields are reset on every pass so that a value
                                ' left from the previous column never reaches this column's trace.
                                ' A DBNull value leaves all three null.
                                modif.Setval_datetimeNull()
                                modif.Setval_entiereNull()

                                ' Exactly one branch stores the value: one in val_text, five in
                                ' val_entiere through CInt, one in val_datetime, and the last
                                ' splits a DateTimeOffset.
                                If col.DataType Is System.Type.GetType(t.bdy("", 60666)) Then
                                    If Not (IsDBNull(val)) Then
                                        modif.val_text = CStr(val)
                                    End If

                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 59463)) Then
                                    If Not (IsDBNull(val)) Then
                                        modif.val_entiere = CInt(val)
                                    End If

                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 60785)) Then
                                    If Not (IsDBNull(val)) Then
                                        modif.val_entiere = CInt(val)
                                    End If

                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 60959)) Then
                                    If Not (IsDBNull(val)) Then
                                        modif.val_entiere = CInt(val)
                                    End If

                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 63633)) Then
                                    If Not (IsDBNull(val)) Then
                                        modif.val_entiere = CInt(val)
                                    End If

                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 59427)) Then

                                    If Not (IsDBNull(val)) Then
                                        modif.val_entiere = CInt(val)
                                    End If

                                    ' date
                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 57605)) Then
                                    If Not (IsDBNull(val)) Then
                                        modif.val_datetime = (CType(val, Date))
                                    End If

                                    ' datetimeoffset
                                ElseIf col.DataType Is System.Type.GetType(t.bdy("", 60394)) Then

                                    If Not (IsDBNull(val)) Then
                                        Dim dateTof As DateTimeOffset
                                        dateTof = CType(val, DateTimeOffset)
                                        ' The offset is kept in minutes in val_entiere. A value at
                                        ' +02:00 stores its DateTime and 120.
                                        modif.val_datetime = dateTof.DateTime
                                        modif.val_entiere = CInt(dateTof.Offset.TotalMinutes)
                                    End If
                                Else

                                    ' An unmatched column type stops the whole method, but columns
                                    ' handled earlier in the loop have already been applied and
                                    ' traced.
                                    _ErrorMsg = "Type de colonne non géré par la synchro"
                                    Return False

                                End If

                                ' The flag is reset before each call because
                                ' CrmSynchroServeurImportRecord reports through this ByRef flag
                                ' whether the column's value differs.
                                bValeurColModifiee = False

                                'check si les données a importer existe dans le schéma 
                                If CrmSynchroServeurImportRecord(xModif, xDetail, col.ColumnName, bValeurColModifiee) = False Then Return False

                                ' Unchanged columns are skipped without any write. bEffectue is
                                ' only raised past this point, so a record whose columns all
                                ' compare equal is left untouched.
                                If bValeurColModifiee = False Then Continue For

                                bEffectue = True


                                ' The call uses the local key and the current session id. A
                                ' failure returns False, and no trace is written for this column.
                                If AppliquerUnModif(table, id_table_locale, modif.id_colonne, m_oReflexDbServeur.Id_Session, id_modif) Then

                                Else
                                    Return False
                                End If


                                ' The trace is written only after AppliquerUnModif succeeded, so
                                ' it lists exactly the columns that were written.
                                InsertTraceRealisationModif(modif)


                            Next col

                        ' The source is validated and counted only when at least one column was
                        ' applied.
                        If bEffectue = True Then
                            If CrmSynchroServeurValiderSource(table) = False Then Return False
                            nNbSource += 1
                        End If

                        ' This is written whether or not a column changed, as long as the loop
                        ' finished without error.
                        InsertTraceRealisation(table, idCleTable)

                        ' The journal text is formatted with the table name, the server key and
                        ' the local key, in that order.
                        cmd = String.Format(t.bdy("", 59029), oSt.Nom_Table, idCleTable.ToString(), id_table_locale.ToString())
                        AjouterJournal(cmd)

                        Return True

                    End Function

    ''' <summary>
    ''' A table id is mapped to its source/destination dataset pair, and the source is controlled
    ''' against the destination. The ids are not contiguous (125 sits among the low ids), and any id
    ''' not listed is rejected with an error naming it.
    ''' </summary>
    Private Function CrmSynchroServeurCtrlSource(ByVal x As Byte) As Boolean
        Select Case x

            Case 1
                ' Tables held alone in their dataset pass an empty name. The ids from 184 on pass
                ' the table name because one dataset class holds several tables.
                If CrmSynchroServeurCtrlDLL(dsSocieteSrc, dsSocieteDst, "") = False Then Return False

            Case 2
                If CrmSynchroServeurCtrlDLL(dsContactSrc, dsContactDst, "") = False Then Return False

            Case 3
                If CrmSynchroServeurCtrlDLL(dsEtablissementSrc, dsEtablissementDst, "") = False Then Return False

            Case 4
                If CrmSynchroServeurCtrlDLL(dsGroupeSrc, dsGroupeDst, "") = False Then Return False

            Case 5
                If CrmSynchroServeurCtrlDLL(dsFilialeSrc, dsFilialeDst, "") = False Then Return False

            Case 125
                If CrmSynchroServeurCtrlDLL(dsProjetSrc, dsProjetDst, "") = False Then Return False

            Case 7
                If CrmSynchroServeurCtrlDLL(dsOpportSrc, dsOpportDst, "") = False Then Return False

            Case 8
                If CrmSynchroServeurCtrlDLL(dsOpportEtapeSrc, dsOpportEtapeDst, "") = False Then Return False

            Case 9
                If CrmSynchroServeurCtrlDLL(dsOpportProdSrc, dsOpportProdDst, "") = False Then Return False

            Case 10
                If CrmSynchroServeurCtrlDLL(dsOpportPartSrc, dsOpportPartDst, "") = False Then Return False

            Case 11
                If CrmSynchroServeurCtrlDLL(dsOpportConcSrc, dsOpportConcDst, "") = False Then Return False

            Case 45
                If CrmSynchroServeurCtrlDLL(dsMemoSrc, dsMemoDst, "") = False Then Return False

            Case 50
                If CrmSynchroServeurCtrlDLL(dsMetaDataSrc, dsMetaDataDst, "") = False Then Return False

            Case 100
                If CrmSynchroServeurCtrlDLL(dsDocHeaderSrc, dsDocHeaderDst, "") = False Then Return False
                ' The flag is only set after the control succeeded, since a failure returns first.
                bDocHeaderSrc = True

            Case 184
                If CrmSynchroServeurCtrlDLL(dsXmldocSrc, dsXmldocDst, dsXmldocSrc.crmd_xmldoc.TableName) = False Then Return False

            Case 185
                If CrmSynchroServeurCtrlDLL(dsXmldocSrc, dsXmldocDst, dsXmldocSrc.crmd_xmldoc_part.TableName) = False Then Return False

            Case 188
                If CrmSynchroServeurCtrlDLL(dsRdvSrc, dsRdvDst, dsRdvSrc.crmd_rdv.TableName) = False Then Return False

            Case 189
                If CrmSynchroServeurCtrlDLL(dsRdvSrc, dsRdvDst, dsRdvSrc.crmd_rdv_particip.TableName) = False Then Return False

            Case 190
                If CrmSynchroServeurCtrlDLL(dsAbsenceSrc, dsAbsenceDst, dsAbsenceSrc.crmd_absence.TableName) = False Then Return False

            Case 192
                If CrmSynchroServeurCtrlDLL(dsAnnonceSrc, dsAnnonceDst, dsAnnonceSrc.crmd_annonce.TableName) = False Then Return False

            Case 193
                If CrmSynchroServeurCtrlDLL(dsTacheSrc, dsTacheDst, dsTacheSrc.crmd_tache.TableName) = False Then Return False


            Case Else
                _ErrorMsg = "Type de table non prise en compte en synchro CRM : " & CStr(x)
                Return False
        End Select

        ' Validation and the nNbSource increment happen only when the control for the id returned
        ' True.
        If CrmSynchroServeurValiderSource(x) = False Then Return False

        nNbSource += 1

        Return True
    End Function
    ''' <summary>
    ''' This mirrors CrmSynchroServeurCtrlSource with the arguments swapped, destination first. The
    ''' table names are still read from the source datasets, whose typed tables carry the same
    ''' names.
    ''' </summary>
    Private Function CrmSynchroServeurCtrlDestination(ByVal x As Byte) As Boolean
        Select Case x
            Case 1
                If CrmSynchroServeurCtrlDLL(dsSocieteDst, dsSocieteSrc, "") = False Then Return False

            Case 2
                If CrmSynchroServeurCtrlDLL(dsContactDst, dsContactSrc, "") = False Then Return False

            Case 3
                If CrmSynchroServeurCtrlDLL(dsEtablissementDst, dsEtablissementSrc, "") = False Then Return False

            Case 4
                If CrmSynchroServeurCtrlDLL(dsGroupeDst, dsGroupeSrc, "") = False Then Return False

            Case 5
                If CrmSynchroServeurCtrlDLL(dsFilialeDst, dsFilialeSrc, "") = False Then Return False

            Case 125
                If CrmSynchroServeurCtrlDLL(dsProjetDst, dsProjetSrc, "") = False Then Return False

            Case 7
                If CrmSynchroServeurCtrlDLL(dsOpportDst, dsOpportSrc, "") = False Then Return False

            Case 8
                If CrmSynchroServeurCtrlDLL(dsOpportEtapeDst, dsOpportEtapeSrc, "") = False Then Return False

            Case 9
                If CrmSynchroServeurCtrlDLL(dsOpportProdDst, dsOpportProdSrc, "") = False Then Return False

            Case 10
                If CrmSynchroServeurCtrlDLL(dsOpportPartDst, dsOpportPartSrc, "") = False Then Return False

            Case 11
                If CrmSynchroServeurCtrlDLL(dsOpportConcDst, dsOpportConcSrc, "") = False Then Return False

            Case 45
                If CrmSynchroServeurCtrlDLL(dsMemoDst, dsMemoSrc, "") = False Then Return False

            Case 50
                If CrmSynchroServeurCtrlDLL(dsMetaDataDst, dsMetaDataSrc, "") = False Then Return False

            Case 100
                If CrmSynchroServeurCtrlDLL(dsDocHeaderDst, dsDocHeaderSrc, "") = False Then Return False
                ' The flag is set only after a successful control of table 100 on the destination
                ' side.
                bDocHeaderDst = True

            Case 184
                If CrmSynchroServeurCtrlDLL(dsXmldocDst, dsXmldocSrc, dsXmldocSrc.crmd_xmldoc.TableName) = False Then Return False

            Case 185
                If CrmSynchroServeurCtrlDLL(dsXmldocDst, dsXmldocSrc, dsXmldocSrc.crmd_xmldoc_part.TableName) = False Then Return False

            Case 188
                If CrmSynchroServeurCtrlDLL(dsRdvDst, dsRdvSrc, dsRdvSrc.crmd_rdv.TableName) = False Then Return False

            Case 189
                If CrmSynchroServeurCtrlDLL(dsRdvDst, dsRdvSrc, dsRdvSrc.crmd_rdv_particip.TableName) = False Then Return False

            Case 190
                If CrmSynchroServeurCtrlDLL(dsAbsenceDst, dsAbsenceSrc, dsAbsenceSrc.crmd_absence.TableName) = False Then Return False

            Case 192
                If CrmSynchroServeurCtrlDLL(dsAnnonceDst, dsAnnonceSrc, dsAnnonceSrc.crmd_annonce.TableName) = False Then Return False

            Case 193
                If CrmSynchroServeurCtrlDLL(dsTacheDst, dsTacheSrc, dsTacheSrc.crmd_tache.TableName) = False Then Return False


            Case Else
                _ErrorMsg = "Type de table non prise en compte en synchro CRM : " & CStr(x)

                Return False
        End Select

        ' The destination counter moves only after both the control and the validation succeed.
        If CrmSynchroServeurValiderDestination(x) = False Then Return False

        nNbDestination += 1
        Return True

    End Function


End Class
