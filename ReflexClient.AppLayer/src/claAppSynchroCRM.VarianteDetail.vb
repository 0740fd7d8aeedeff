' Loads one record, chosen by a table code and an entity id, from two databases side by side so
' that the copies can be compared before a sync. For each supported table it builds a fresh typed
' dataset per side and fills it through a data-layer object for that side. It then records in
' CrmDat_Have_Value and CrmDev_Have_Value whether each side returned any row. For the Dat side it
' calls IdentifyColumns on the filled table. For a few tables it may also run a preview step on
' the Dat data. All results are left in class fields for the callers that run next, and only a
' Boolean plus _ErrorMsg comes back.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.Tools
Imports VSSync19
Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Detail"
#Region "Fill"

    ''' <summary>
    ''' Returns True once both sides are filled, and False at the first failure with _ErrorMsg set.
    ''' The datasets and flags for the chosen table are only valid after a True return. A failure on
    ''' the Dev side leaves CrmDat_Have_Value already updated. CrmDev_Have_Value and the Dev dataset
    ''' field then still hold whatever an earlier call left there. A fill that succeeds but finds no
    ''' row is not a failure; only the flag records that absence.
    ''' </summary>
    Private Function Fill_dsDetail(ByVal Id_Xxxxx As Byte, ByVal Id_Entite As Integer) As Boolean
        ' Id_Xxxxx is a Byte matched against eSchemaTable members. Every branch follows the same
        ' order: Dat dataset, Dat fill, Dat flag, Dev dataset, Dev fill, Dev flag, then
        ' IdentifyColumns on the Dat table.
        Select Case Id_Xxxxx

            Case eSchemaTable.crmd_societe
                ' A new dataset is built on every call, so rows from an earlier entity are never
                ' mixed into this one; the previous instance is simply replaced in the field.
                dsSociete_Dat = New Common.dsSociete0
                ' The data object is created only the first time it is needed and then reused by
                ' later calls. The database info it receives is therefore the value at that first
                ' creation.
                If oDataSociete_Dat Is Nothing Then
                    oDataSociete_Dat = New DataLayer.claDataSociete(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info)
                End If
                ' The Dat side is filled first. If it fails, the method returns at once and the
                ' Dev side is not queried at all. The message combines a t.bdy result with the
                ' data object's own ErrorMsg.
                If oDataSociete_Dat.Fill_Detail_Societe(dsSociete_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataSociete_Dat.ErrorMsg
                    Return False
                End If
                ' Worked example: if Dat returns 1 row and Dev returns 0, this flag becomes True
                ' and the Dev flag below becomes False. Callers can then tell that the record
                ' exists on one side only.
                CrmDat_Have_Value = dsSociete_Dat.crmd_societe.Rows.Count <> 0
                dsSociete_Dev = New Common.dsSociete0
                If oDataSociete_Dev Is Nothing Then
                    ' The Dev object is built with the same arguments as the Dat one, including
                    ' eTypeBase.crmDat, and differs only in receiving _data_base_dev_info.
                    oDataSociete_Dev = New DataLayer.claDataSociete(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info)
                End If
                ' A Dev failure uses a different t.bdy number from a Dat failure, so the two sides
                ' can be told apart in _ErrorMsg.
                If oDataSociete_Dev.Fill_Detail_Societe(dsSociete_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataSociete_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsSociete_Dev.crmd_societe.Rows.Count <> 0
                ' Only the Dat table gets IdentifyColumns. It runs before the preview check below,
                ' so Preview_societe receives the table after that call.
                dsSociete_Dat.crmd_societe.IdentifyColumns()
                ' AndAlso short-circuits: with the send-preview option off, or with zero Dat rows,
                ' Preview_societe is never called. Example: option on and 1 Dat row calls the
                ' preview; option on and 0 rows skips it and the case succeeds.
                If Id_Env_View_Before_Send AndAlso CrmDat_Have_Value AndAlso Not Preview_societe(dsSociete_Dat) Then
                    ' The prefix is put in front of whatever _ErrorMsg already holds, so it relies
                    ' on the preview having set its own message before returning False.
                    Me._ErrorMsg = t.bdy("", 58290) + _ErrorMsg
                    Return False
                End If

            Case eSchemaTable.crmd_contact
                ' Same sequence as the societe branch, applied to the contact datasets and data
                ' objects, with its own preview step at the end.
                dsContact_Dat = New Common.dsContact0
                If oDataContact_Dat Is Nothing Then
                    oDataContact_Dat = New DataLayer.claDataContact(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info)
                End If
                If oDataContact_Dat.Fill_Detail_Contact(dsContact_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataContact_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsContact_Dat.crmd_contact.Rows.Count <> 0
                dsContact_Dev = New Common.dsContact0
                If oDataContact_Dev Is Nothing Then
                    oDataContact_Dev = New DataLayer.claDataContact(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataContact_Dev.Fill_Detail_Contact(dsContact_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataContact_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsContact_Dev.crmd_contact.Rows.Count <> 0
                dsContact_Dat.crmd_contact.IdentifyColumns()
                If Id_Env_View_Before_Send AndAlso CrmDat_Have_Value AndAlso Not Preview_contact(dsContact_Dat) Then
                    ' The contact preview failure has its own t.bdy number, distinct from the
                    ' societe and etablissement ones.
                    Me._ErrorMsg = t.bdy("", 62990) + _ErrorMsg
                    Return False
                End If


            Case eSchemaTable.crmd_etablissement
                ' The etablissement branch is the last of the three that include a preview step.
                dsEtablissement_Dat = New Common.dsEtablissement0
                If oDataEtablis_Dat Is Nothing Then
                    oDataEtablis_Dat = New DataLayer.claDataEtablis(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info)
                End If
                If oDataEtablis_Dat.Fill_Detail_Etablis(dsEtablissement_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataEtablis_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsEtablissement_Dat.crmd_etablissement.Rows.Count <> 0
                dsEtablissement_Dev = New Common.dsEtablissement0
                If oDataEtablis_Dev Is Nothing Then
                    oDataEtablis_Dev = New DataLayer.claDataEtablis(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataEtablis_Dev.Fill_Detail_Etablis(dsEtablissement_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataEtablis_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsEtablissement_Dev.crmd_etablissement.Rows.Count <> 0
                dsEtablissement_Dat.crmd_etablissement.IdentifyColumns()
                ' Same condition as the other previews: the option must be on and the Dat side
                ' must have at least one row.
                If Id_Env_View_Before_Send AndAlso CrmDat_Have_Value AndAlso Not Preview_Etablissement(dsEtablissement_Dat) Then
                    Me._ErrorMsg = t.bdy("", 58336) + _ErrorMsg
                    Return False
                End If

            Case eSchemaTable.crmd_groupe
                ' From here to the end, no branch calls a preview; each finishes after
                ' IdentifyColumns, so Id_Env_View_Before_Send has no effect on these tables.
                dsGroupe_Dat = New Common.dsGroupe0
                If oDataGroupe_Dat Is Nothing Then
                    oDataGroupe_Dat = New DataLayer.claDataGroupe(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info)
                End If
                If oDataGroupe_Dat.Fill_Detail_groupe(dsGroupe_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataGroupe_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsGroupe_Dat.crmd_groupe.Rows.Count <> 0
                dsGroupe_Dev = New Common.dsGroupe0
                If oDataGroupe_Dev Is Nothing Then
                    oDataGroupe_Dev = New DataLayer.claDataGroupe(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataGroupe_Dev.Fill_Detail_groupe(dsGroupe_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataGroupe_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsGroupe_Dev.crmd_groupe.Rows.Count <> 0
                ' The groupe branch ends here with no preview, even when Id_Env_View_Before_Send
                ' is set.
                dsGroupe_Dat.crmd_groupe.IdentifyColumns()

            Case eSchemaTable.crmd_filiale
                ' The filiale branch has the same shape as groupe, using its own dataset and
                ' data-object fields.
                dsFiliale_Dat = New Common.dsFiliale0
                If oDataFiliale_Dat Is Nothing Then
                    oDataFiliale_Dat = New DataLayer.claDataFiliale(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info)
                End If
                If oDataFiliale_Dat.Fill_Detail_Filiale(dsFiliale_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataFiliale_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsFiliale_Dat.crmd_filiale.Rows.Count <> 0
                dsFiliale_Dev = New Common.dsFiliale0
                If oDataFiliale_Dev Is Nothing Then
                    oDataFiliale_Dev = New DataLayer.claDataFiliale(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataFiliale_Dev.Fill_Detail_Filiale(dsFiliale_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataFiliale_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsFiliale_Dev.crmd_filiale.Rows.Count <> 0
                dsFiliale_Dat.crmd_filiale.IdentifyColumns()

            Case eSchemaTable.crmd_projet
                dsProjet_Dat = New Common.dsProjet0
                If oDataProjet_Dat Is Nothing Then
                    ' Unlike the branches above, claDataProjet is built without _oBag.UserInfo,
                    ' taking only the base type and database info.
                    oDataProjet_Dat = New DataLayer.claDataProjet(eTypeBase.crmDat, _data_base_info)
                End If
                If oDataProjet_Dat.Fill_Detail_projet(dsProjet_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataProjet_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsProjet_Dat.crmd_projet.Rows.Count <> 0
                dsProjet_Dev = New Common.dsProjet0
                If oDataProjet_Dev Is Nothing Then
                    oDataProjet_Dev = New DataLayer.claDataProjet(eTypeBase.crmDat, _data_base_dev_info)
                End If
                If oDataProjet_Dev.Fill_Detail_projet(dsProjet_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataProjet_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsProjet_Dev.crmd_projet.Rows.Count <> 0
                dsProjet_Dat.crmd_projet.IdentifyColumns()

            Case eSchemaTable.crmd_opport_info
                ' The table code is crmd_opport_info, and the row check and IdentifyColumns both
                ' read the crmd_opport_info table inside dsOpport0.
                dsOpport_Dat = New Common.dsOpport0
                If oDataOpport_Dat Is Nothing Then
                    oDataOpport_Dat = New DataLayer.claDataOpport(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info)
                End If
                If oDataOpport_Dat.Fill_Detail_opport(dsOpport_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataOpport_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsOpport_Dat.crmd_opport_info.Rows.Count <> 0
                dsOpport_Dev = New Common.dsOpport0
                If oDataOpport_Dev Is Nothing Then
                    oDataOpport_Dev = New DataLayer.claDataOpport(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataOpport_Dev.Fill_Detail_opport(dsOpport_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataOpport_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsOpport_Dev.crmd_opport_info.Rows.Count <> 0
                dsOpport_Dat.crmd_opport_info.IdentifyColumns()

            Case eSchemaTable.crmd_opport_etape
                dsOpportEtape_Dat = New Common.dsOpportEtape0
                If oDataOpportEtape_Dat Is Nothing Then
                    ' claDataOpportEtape is also built without UserInfo, like the projet,
                    ' opport_prod, opport_part and opport_conc objects that follow.
                    oDataOpportEtape_Dat = New DataLayer.claDataOpportEtape(eTypeBase.crmDat, _data_base_info)
                End If
                If oDataOpportEtape_Dat.Fill_Detail_opport_etape(dsOpportEtape_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataOpportEtape_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsOpportEtape_Dat.crmd_opport_etape.Rows.Count <> 0
                dsOpportEtape_Dev = New Common.dsOpportEtape0
                If oDataOpportEtape_Dev Is Nothing Then
                    oDataOpportEtape_Dev = New DataLayer.claDataOpportEtape(eTypeBase.crmDat, _data_base_dev_info)
                End If
                If oDataOpportEtape_Dev.Fill_Detail_opport_etape(dsOpportEtape_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataOpportEtape_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsOpportEtape_Dev.crmd_opport_etape.Rows.Count <> 0
                dsOpportEtape_Dat.crmd_opport_etape.IdentifyColumns()

            Case eSchemaTable.crmd_opport_prod
                dsOpportProd_Dat = New Common.dsOpportProd0
                If oDataOpportProd_Dat Is Nothing Then
                    ' The product lines of an opportunity are loaded by Fill_Detail_opport_prod
                    ' and checked on crmd_opport_prod.
                    oDataOpportProd_Dat = New DataLayer.claDataOpportProd(eTypeBase.crmDat, _data_base_info)
                End If
                If oDataOpportProd_Dat.Fill_Detail_opport_prod(dsOpportProd_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataOpportProd_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsOpportProd_Dat.crmd_opport_prod.Rows.Count <> 0
                dsOpportProd_Dev = New Common.dsOpportProd0
                If oDataOpportProd_Dev Is Nothing Then
                    oDataOpportProd_Dev = New DataLayer.claDataOpportProd(eTypeBase.crmDat, _data_base_dev_info)
                End If
                If oDataOpportProd_Dev.Fill_Detail_opport_prod(dsOpportProd_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataOpportProd_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsOpportProd_Dev.crmd_opport_prod.Rows.Count <> 0
                dsOpportProd_Dat.crmd_opport_prod.IdentifyColumns()

            Case eSchemaTable.crmd_opport_part
                dsOpportPart_Dat = New Common.dsOpportPart0
                If oDataOpportPart_Dat Is Nothing Then
                    ' The opport_part data object likewise takes only the base type and database
                    ' info.
                    oDataOpportPart_Dat = New DataLayer.claDataOpportPart(eTypeBase.crmDat, _data_base_info)
                End If
                If oDataOpportPart_Dat.Fill_Detail_Opport_Part(dsOpportPart_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataOpportPart_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsOpportPart_Dat.crmd_opport_part.Rows.Count <> 0
                dsOpportPart_Dev = New Common.dsOpportPart0
                If oDataOpportPart_Dev Is Nothing Then
                    oDataOpportPart_Dev = New DataLayer.claDataOpportPart(eTypeBase.crmDat, _data_base_dev_info)
                End If
                If oDataOpportPart_Dev.Fill_Detail_Opport_Part(dsOpportPart_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataOpportPart_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsOpportPart_Dev.crmd_opport_part.Rows.Count <> 0
                dsOpportPart_Dat.crmd_opport_part.IdentifyColumns()

            Case eSchemaTable.crmd_opport_conc
                dsOpportConc_Dat = New Common.dsOpportConc0
                If oDataOpportConc_Dat Is Nothing Then
                    ' The opport_conc branch follows the same pattern, with the crmd_opport_conc
                    ' table used for both flags.
                    oDataOpportConc_Dat = New DataLayer.claDataOpportConc(eTypeBase.crmDat, _data_base_info)
                End If
                If oDataOpportConc_Dat.Fill_Detail_Opport_Conc(dsOpportConc_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataOpportConc_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsOpportConc_Dat.crmd_opport_conc.Rows.Count <> 0
                dsOpportConc_Dev = New Common.dsOpportConc0
                If oDataOpportConc_Dev Is Nothing Then
                    oDataOpportConc_Dev = New DataLayer.claDataOpportConc(eTypeBase.crmDat, _data_base_dev_info)
                End If
                If oDataOpportConc_Dev.Fill_Detail_Opport_Conc(dsOpportConc_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataOpportConc_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsOpportConc_Dev.crmd_opport_conc.Rows.Count <> 0
                dsOpportConc_Dat.crmd_opport_conc.IdentifyColumns()

            Case eSchemaTable.crmd_memo
                dsMemo_Dat = New Common.dsMemo0
                If oDataMemo_Dat Is Nothing Then
                    ' claDataMemo takes a fourth argument, eSchemaTable.none, passed the same way
                    ' on both sides.
                    oDataMemo_Dat = New DataLayer.claDataMemo(eTypeBase.crmDat, _oBag.UserInfo, _data_base_info, eSchemaTable.none)
                End If
                If oDataMemo_Dat.Fill_Detail_Memo(dsMemo_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataMemo_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsMemo_Dat.crmd_memo.Rows.Count <> 0
                dsMemo_Dev = New Common.dsMemo0
                If oDataMemo_Dev Is Nothing Then
                    oDataMemo_Dev = New DataLayer.claDataMemo(eTypeBase.crmDat, _oBag.UserInfo, _data_base_dev_info, eSchemaTable.none)
                End If
                If oDataMemo_Dev.Fill_Detail_Memo(dsMemo_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataMemo_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsMemo_Dev.crmd_memo.Rows.Count <> 0
                dsMemo_Dat.crmd_memo.IdentifyColumns()

            Case eSchemaTable.crmd_meta_data
                dsMetaData_Dat = New Common.dsMetaData0
                If oDataMeta_Dat Is Nothing Then
                    ' claDataMeta takes eSchemaTable.none in second position, before the database
                    ' info. The fill method here loads by id.
                    oDataMeta_Dat = New DataLayer.claDataMeta(eTypeBase.crmDat, eSchemaTable.none, _data_base_info)
                End If
                If oDataMeta_Dat.Fill_Detail_Meta_Data_ById(dsMetaData_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataMeta_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsMetaData_Dat.crmd_meta_data.Rows.Count <> 0
                dsMetaData_Dev = New Common.dsMetaData0
                If oDataMeta_Dev Is Nothing Then
                    oDataMeta_Dev = New DataLayer.claDataMeta(eTypeBase.crmDat, eSchemaTable.none, _data_base_dev_info)
                End If
                If oDataMeta_Dev.Fill_Detail_Meta_Data_ById(dsMetaData_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataMeta_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsMetaData_Dev.crmd_meta_data.Rows.Count <> 0
                dsMetaData_Dat.crmd_meta_data.IdentifyColumns()

            Case eSchemaTable.crmd_doc_header
                dsDocHeader_Dat = New Common.dsDocHeader0
                If oDataDoc_Dat Is Nothing Then
                    ' claDataDoc uses the same argument order as claDataMeta, with the
                    ' schema-table value second.
                    oDataDoc_Dat = New DataLayer.claDataDoc(eTypeBase.crmDat, eSchemaTable.none, _data_base_info)
                End If
                If oDataDoc_Dat.Fill_Detail_Doc_Header(dsDocHeader_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataDoc_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsDocHeader_Dat.crmd_doc_header.Rows.Count <> 0
                dsDocHeader_Dev = New Common.dsDocHeader0
                If oDataDoc_Dev Is Nothing Then
                    oDataDoc_Dev = New DataLayer.claDataDoc(eTypeBase.crmDat, eSchemaTable.none, _data_base_dev_info)
                End If
                If oDataDoc_Dev.Fill_Detail_Doc_Header(dsDocHeader_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataDoc_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsDocHeader_Dev.crmd_doc_header.Rows.Count <> 0
                dsDocHeader_Dat.crmd_doc_header.IdentifyColumns()

            Case eSchemaTable.crmd_xmldoc
                dsXmldoc_Dat = New Common.dsXmldoc0
                If oDataXmldoc_Dat Is Nothing Then
                    ' The xmldoc object receives _Id_env as its first argument instead of
                    ' eTypeBase.crmDat. The rdv, absence, annonce and tache objects below do the
                    ' same.
                    oDataXmldoc_Dat = New DataLayer.claDataXmldoc(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                If oDataXmldoc_Dat.Fill_Detail_Xmldoc(dsXmldoc_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataXmldoc_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsXmldoc_Dat.crmd_xmldoc.Rows.Count <> 0
                dsXmldoc_Dev = New Common.dsXmldoc0
                If oDataXmldoc_Dev Is Nothing Then
                    oDataXmldoc_Dev = New DataLayer.claDataXmldoc(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataXmldoc_Dev.Fill_Detail_Xmldoc(dsXmldoc_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataXmldoc_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsXmldoc_Dev.crmd_xmldoc.Rows.Count <> 0
                dsXmldoc_Dat.crmd_xmldoc.IdentifyColumns()

            Case eSchemaTable.crmd_xmldoc_part
                ' crmd_xmldoc_part reuses the dsXmldoc_Dat and dsXmldoc_Dev fields and the same
                ' data objects as crmd_xmldoc. A call for either code replaces the dataset loaded
                ' by a previous call for the other.
                dsXmldoc_Dat = New Common.dsXmldoc0
                If oDataXmldoc_Dat Is Nothing Then
                    oDataXmldoc_Dat = New DataLayer.claDataXmldoc(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                ' The data object is shared with the xmldoc branch; only the fill method differs,
                ' loading into the crmd_xmldoc_part table.
                If oDataXmldoc_Dat.Fill_Detail_Xmldoc_part(dsXmldoc_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataXmldoc_Dat.ErrorMsg
                    Return False
                End If
                ' The flag is based on crmd_xmldoc_part, not crmd_xmldoc, so rows in the other
                ' table of the same dataset do not count.
                CrmDat_Have_Value = dsXmldoc_Dat.crmd_xmldoc_part.Rows.Count <> 0
                dsXmldoc_Dev = New Common.dsXmldoc0
                If oDataXmldoc_Dev Is Nothing Then
                    oDataXmldoc_Dev = New DataLayer.claDataXmldoc(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataXmldoc_Dev.Fill_Detail_Xmldoc_part(dsXmldoc_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataXmldoc_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsXmldoc_Dev.crmd_xmldoc_part.Rows.Count <> 0
                dsXmldoc_Dat.crmd_xmldoc_part.IdentifyColumns()


            Case eSchemaTable.crmd_rdv
                dsRdv_Dat = New Common.dsRdv0
                If oDataRdv_Dat Is Nothing Then
                    ' The rdv data objects are built with _Id_env, like the xmldoc ones.
                    oDataRdv_Dat = New DataLayer.claDataRdv(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                If oDataRdv_Dat.Fill_Detail_Rdv(dsRdv_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataRdv_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsRdv_Dat.crmd_rdv.Rows.Count <> 0
                dsRdv_Dev = New Common.dsRdv0
                If oDataRdv_Dev Is Nothing Then
                    oDataRdv_Dev = New DataLayer.claDataRdv(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataRdv_Dev.Fill_Detail_Rdv(dsRdv_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataRdv_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsRdv_Dev.crmd_rdv.Rows.Count <> 0
                dsRdv_Dat.crmd_rdv.IdentifyColumns()

            Case eSchemaTable.crmd_rdv_particip
                ' crmd_rdv_particip shares dsRdv_Dat, dsRdv_Dev and the rdv data objects with
                ' crmd_rdv. Loading participants replaces any rdv dataset filled earlier.
                dsRdv_Dat = New Common.dsRdv0
                If oDataRdv_Dat Is Nothing Then
                    oDataRdv_Dat = New DataLayer.claDataRdv(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                If oDataRdv_Dat.Fill_Detail_Rdv_particip(dsRdv_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataRdv_Dat.ErrorMsg
                    Return False
                End If
                ' The presence check reads the crmd_rdv_particip table, so a filled crmd_rdv table
                ' from another call would not affect it.
                CrmDat_Have_Value = dsRdv_Dat.crmd_rdv_particip.Rows.Count <> 0
                dsRdv_Dev = New Common.dsRdv0
                If oDataRdv_Dev Is Nothing Then
                    oDataRdv_Dev = New DataLayer.claDataRdv(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataRdv_Dev.Fill_Detail_Rdv_particip(dsRdv_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataRdv_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsRdv_Dev.crmd_rdv_particip.Rows.Count <> 0
                dsRdv_Dat.crmd_rdv_particip.IdentifyColumns()

            Case eSchemaTable.crmd_absence
                ' The absence branch follows the _Id_env constructor form used by the rdv
                ' branches.
                dsAbsence_Dat = New Common.dsAbsence0
                If oDataAbsence_Dat Is Nothing Then
                    oDataAbsence_Dat = New DataLayer.claDataAbsence(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                If oDataAbsence_Dat.Fill_Detail_Absence(dsAbsence_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataAbsence_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsAbsence_Dat.crmd_absence.Rows.Count <> 0
                dsAbsence_Dev = New Common.dsAbsence0
                If oDataAbsence_Dev Is Nothing Then
                    oDataAbsence_Dev = New DataLayer.claDataAbsence(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataAbsence_Dev.Fill_Detail_Absence(dsAbsence_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataAbsence_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsAbsence_Dev.crmd_absence.Rows.Count <> 0
                dsAbsence_Dat.crmd_absence.IdentifyColumns()

            Case eSchemaTable.crmd_annonce
                ' The annonce branch follows the same pattern and constructor form.
                dsAnnonce_Dat = New Common.dsAnnonce0
                If oDataAnnonce_Dat Is Nothing Then
                    oDataAnnonce_Dat = New DataLayer.claDataAnnonce(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                If oDataAnnonce_Dat.Fill_Detail_Annonce(dsAnnonce_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataAnnonce_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsAnnonce_Dat.crmd_annonce.Rows.Count <> 0
                dsAnnonce_Dev = New Common.dsAnnonce0
                If oDataAnnonce_Dev Is Nothing Then
                    oDataAnnonce_Dev = New DataLayer.claDataAnnonce(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataAnnonce_Dev.Fill_Detail_Annonce(dsAnnonce_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataAnnonce_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsAnnonce_Dev.crmd_annonce.Rows.Count <> 0
                dsAnnonce_Dat.crmd_annonce.IdentifyColumns()

            Case eSchemaTable.crmd_tache
                ' The tache branch is the last supported table; its Dat table gets IdentifyColumns
                ' like every other branch.
                dsTache_Dat = New Common.dsTache0
                If oDataTache_Dat Is Nothing Then
                    oDataTache_Dat = New DataLayer.claDataTache(_Id_env, _oBag.UserInfo, _data_base_info)
                End If
                If oDataTache_Dat.Fill_Detail_Tache(dsTache_Dat, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 63249) + oDataTache_Dat.ErrorMsg
                    Return False
                End If
                CrmDat_Have_Value = dsTache_Dat.crmd_tache.Rows.Count <> 0
                dsTache_Dev = New Common.dsTache0
                If oDataTache_Dev Is Nothing Then
                    oDataTache_Dev = New DataLayer.claDataTache(_Id_env, _oBag.UserInfo, _data_base_dev_info)
                End If
                If oDataTache_Dev.Fill_Detail_Tache(dsTache_Dev, Id_Entite) = False Then
                    Me._ErrorMsg = t.bdy("", 61024) + oDataTache_Dev.ErrorMsg
                    Return False
                End If
                CrmDev_Have_Value = dsTache_Dev.crmd_tache.Rows.Count <> 0
                dsTache_Dat.crmd_tache.IdentifyColumns()

            ' Any code without a branch fails without touching any dataset or flag.
            Case Else
                ' CStr turns the Byte into its decimal text. Example: an Id_Xxxxx of 200 appends
                ' "200" to the message.
                Me._ErrorMsg = t.bdy("", 62829) + CStr(Id_Xxxxx)
                Return False
        End Select
        ' This point is reached only after a matched branch finished all of its steps.
        Return True
    End Function
#End Region

#End Region

End Class
