' Pushes one table's worth of CRM synchronisation changes to storage. A table-type code chooses
' which typed dataset and which data manager to use. Each table kind has two dataset fields and
' two manager fields: MajDatasetModifs_V0 writes the Imp set, after first running f_CorrigerDates
' on newly added rows and, for contacts and agenda-type tables, a column initialisation step.
' MajDatasetModifs_V writes the other set with no preparation. Both methods share one failure
' path: copy the manager's ErrorMsg into _ErrorMsg, prefix it, and pass the failing dataset to
' f_Dump_Dataset.
Imports ReflexClient._dal
Imports VSSync19
Imports VSWpf17
Imports System.Windows.Forms
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports <xmlns:w="http://schemas.microsoft.com/office/word/2003/wordml">
Imports ReflexClient.Common.claRessource


Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region "Variables locales a la classe"
    ''' <summary>
    ''' Each table kind below follows the same pattern: a dsTable_ field with its _dataMgr_ field is
    ''' used only by MajDatasetModifs_V, and a dsTableImp_ field with its _dataMgrImp_ field is used
    ''' only by MajDatasetModifs_V0, so the two halves are never mixed within one call.
    ''' </summary>
    Private dsTable_Societe0 As dsSociete0
    Private dsTableImp_Societe0 As dsSociete0

    ''' <summary>
    ''' Managers expose Update_Detail_* methods returning a Boolean, plus an ErrorMsg property that
    ''' this class reads only after a False return.
    ''' </summary>
    Private _dataMgr_Societe0 As claDataSociete
    Private _dataMgrImp_Societe0 As claDataSociete

    ''' <summary>
    ''' The fields for a table kind must be assigned before that table's code is passed to either
    ''' method, since each case dereferences them without a Nothing check.
    ''' </summary>
    Private dsTable_Contact0 As dsContact0
    Private dsTableImp_Contact0 As dsContact0

    Private _dataMgr_Contact0 As claDataContact
    Private _dataMgrImp_Contact0 As claDataContact

    Private dsTable_Etablis0 As dsEtablissement0
    Private dsTableImp_Etablis0 As dsEtablissement0

    Private _dataMgr_Etablis0 As claDataEtablis
    Private _dataMgrImp_Etablis0 As claDataEtablis

    Private dsTable_groupe0 As dsGroupe0
    Private dsTableImp_groupe0 As dsGroupe0

    Private _dataMgr_groupe0 As claDataGroupe
    Private _dataMgrImp_groupe0 As claDataGroupe

    Private dsTable_Filiale0 As dsFiliale0
    Private dsTableImp_Filiale0 As dsFiliale0

    Private _dataMgr_Filiale0 As claDataFiliale
    Private _dataMgrImp_Filiale0 As claDataFiliale

    Private dsTable_opport0 As dsOpport0
    Private dsTableImp_opport0 As dsOpport0

    Private _dataMgr_opport0 As claDataOpport
    Private _dataMgrImp_opport0 As claDataOpport

    Private dsTable_opportEtape0 As dsOpportEtape0
    Private dsTableImp_opportEtape0 As dsOpportEtape0

    Private _dataMgr_opportEtape0 As claDataOpportEtape
    Private _dataMgrImp_opportEtape0 As claDataOpportEtape

    Private dsTable_OpportProd0 As dsOpportProd0
    Private dsTableImp_OpportProd0 As dsOpportProd0

    Private _dataMgr_OpportProd0 As claDataOpportProd
    Private _dataMgrImp_OpportProd0 As claDataOpportProd

    Private dsTable_Opport_part0 As dsOpportPart0
    Private dsTableImp_Opport_part0 As dsOpportPart0

    Private _dataMgr_Opport_part0 As claDataOpportPart
    Private _dataMgrImp_Opport_part0 As claDataOpportPart

    Private dsTable_Opport_conc0 As dsOpportConc0
    Private dsTableImp_Opport_conc0 As dsOpportConc0

    Private _dataMgr_Opport_conc0 As claDataOpportConc
    Private _dataMgrImp_Opport_conc0 As claDataOpportConc

    Private dsTable_memo0 As dsMemo0
    Private dsTableImp_memo0 As dsMemo0

    Private _dataMgr_memo0 As claDataMemo
    Private _dataMgrImp_memo0 As claDataMemo

    Private dsTable_meta0 As dsMetaData0
    Private dsTableImp_meta0 As dsMetaData0

    Private _dataMgr_meta0 As claDataMeta
    Private _dataMgrImp_meta0 As claDataMeta

    Private dsTable_doc_header0 As dsDocHeader0
    Private dsTableImp_doc_header0 As dsDocHeader0

    Private _dataMgr_doc_header0 As claDataDoc
    Private _dataMgrImp_doc_header0 As claDataDoc

    Private dsTable_projet0 As dsProjet0
    Private dsTableImp_projet0 As dsProjet0

    Private _dataMgr_projet0 As claDataProjet
    Private _dataMgrImp_projet0 As claDataProjet

    ''' <summary>
    ''' One XML dataset and manager serve two type codes, table_doc_xml and table_doc_xml_part,
    ''' which call different update methods on the same dataset.
    ''' </summary>
    Private dsTable_xml0 As dsXmldoc0
    Private dsTableImp_xml0 As dsXmldoc0

    Private _dataMgr_xml0 As claDataXmldoc
    Private _dataMgrImp_xml0 As claDataXmldoc


    ''' <summary>
    ''' The rendezvous dataset and manager likewise serve both table_rdv and table_rdv_particip.
    ''' </summary>
    Private dsTable_Rdv0 As dsRdv0
    Private dsTableImp_Rdv0 As dsRdv0

    Private _dataMgr_Rdv0 As claDataRdv
    Private _dataMgrImp_Rdv0 As claDataRdv

    Private dsTable_Absence0 As dsAbsence0
    Private dsTableImp_Absence0 As dsAbsence0

    Private _dataMgr_Absence0 As claDataAbsence
    Private _dataMgrImp_Absence0 As claDataAbsence


    Private dsTable_Annonce0 As dsAnnonce0
    Private dsTableImp_Annonce0 As dsAnnonce0

    Private _dataMgr_Annonce0 As claDataAnnonce
    Private _dataMgrImp_Annonce0 As claDataAnnonce

    Private dsTable_Tache0 As dsTache0
    Private dsTableImp_Tache0 As dsTache0

    Private _dataMgr_Tache0 As claDataTache
    Private _dataMgrImp_Tache0 As claDataTache
#End Region

    ''' <summary>
    ''' Writes the import-side dataset for the given table-type code through its import manager and
    ''' returns True only when that manager's update succeeded. For most tables, newly added rows
    ''' first have their dates reset by f_CorrigerDates. Contact, rdv, absence, annonce and tache
    ''' tables also have their synchro columns initialised before the update. An unknown code
    ''' returns False with a message from st519 and no dump.
    ''' </summary>
    Private Function MajDatasetModifs_V0(ByVal TypeTable As Byte) As Boolean
        ' Starts False; every case assigns it, so the final check only sees the result of the
        ' branch taken.
        Dim bRet As Boolean
        ' Stays Nothing unless a known table's update fails; a non-Nothing value here is what
        ' triggers the prefixed message and the dump after the Select.
        Dim dsTableImport As DataSet = Nothing

        Select Case TypeTable

#Region "Update_Detail_societe"
            Case TypeExportFichier.table_societe
                ' The date reset on Added rows runs before the update, so those rows reach the
                ' manager with date_modif already set to ctDATE_MIN.
                f_CorrigerDates(dsTableImp_Societe0.crmd_societe)
                bRet = _dataMgrImp_Societe0.Update_Detail_Societe(dsTableImp_Societe0)
                ' On failure the manager's own message is copied so the caller sees it through
                ' _ErrorMsg, and the dataset is kept for the dump below.
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Societe0.ErrorMsg
                    dsTableImport = dsTableImp_Societe0
                End If
#End Region

#Region "Contact"
            Case TypeExportFichier.table_contact
                f_CorrigerDates(dsTableImp_Contact0.crmd_contact)
                ' Column initialisation comes after the date reset and before the update, so the
                ' update sees both changes.
                dsTableImp_Contact0.crmd_contact.Initialiser_Colonnes_Synchro_contact()
                bRet = _dataMgrImp_Contact0.Update_Detail_Contact(dsTableImp_Contact0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Contact0.ErrorMsg
                    dsTableImport = dsTableImp_Contact0
                End If
#End Region

#Region "Update_Detail_Etablis"
            Case TypeExportFichier.table_etablissement
                f_CorrigerDates(dsTableImp_Etablis0.crmd_etablissement)
                bRet = _dataMgrImp_Etablis0.Update_Detail_Etablis(dsTableImp_Etablis0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Etablis0.ErrorMsg
                    dsTableImport = dsTableImp_Etablis0
                End If
#End Region

#Region "Update_Detail_Groupe"
            Case TypeExportFichier.table_groupe
                f_CorrigerDates(dsTableImp_groupe0.crmd_groupe)
                bRet = _dataMgrImp_groupe0.Update_Detail_groupe(dsTableImp_groupe0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_groupe0.ErrorMsg
                    dsTableImport = dsTableImp_groupe0
                End If
#End Region


#Region "Update_DetailFiliale"
            ' Filiale rows go straight to the update with no date reset, as do the opportunity
            ' stage, product, participant, competitor, meta-data, projet, xml part and rdv
            ' participant cases.
            Case TypeExportFichier.table_filiale
                bRet = _dataMgrImp_Filiale0.Update_Detail_Filiale(dsTableImp_Filiale0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Filiale0.ErrorMsg
                    dsTableImport = dsTableImp_Filiale0
                End If
#End Region

#Region "Update_Detail_opport"
            Case TypeExportFichier.table_opportunity
                f_CorrigerDates(dsTableImp_opport0.crmd_opport_info)
                bRet = _dataMgrImp_opport0.Update_Detail_opport(dsTableImp_opport0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_opport0.ErrorMsg
                    dsTableImport = dsTableImp_opport0
                End If
#End Region


#Region "Update_Detail_opport_etape"
            Case TypeExportFichier.table_oppo_etap   'OK
                bRet = _dataMgrImp_opportEtape0.Update_Detail_opport_etape(dsTableImp_opportEtape0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_opportEtape0.ErrorMsg
                    dsTableImport = dsTableImp_opportEtape0
                End If
#End Region

#Region "Update_Detail_opport_prod"
            Case TypeExportFichier.table_oppo_prod  'OK
                bRet = _dataMgrImp_OpportProd0.Update_Detail_opport_prod(dsTableImp_OpportProd0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_OpportProd0.ErrorMsg
                    dsTableImport = dsTableImp_OpportProd0
                End If
#End Region

#Region "Update_Detail_Opport_Part"
            Case TypeExportFichier.table_oppo_part  'OK
                bRet = _dataMgrImp_Opport_part0.Update_Detail_Opport_Part(dsTableImp_Opport_part0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Opport_part0.ErrorMsg
                    dsTableImport = dsTableImp_Opport_part0
                End If
#End Region

#Region "Update_Detail_Opport_conc"
            Case TypeExportFichier.table_oppo_conc  'OK
                bRet = _dataMgrImp_Opport_conc0.Update_Detail_Opport_Conc(dsTableImp_Opport_conc0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Opport_conc0.ErrorMsg
                    dsTableImport = dsTableImp_Opport_conc0
                End If
#End Region

#Region "Update_Detail_Memo"
            Case TypeExportFichier.table_memo
                f_CorrigerDates(dsTableImp_memo0.crmd_memo)
                bRet = _dataMgrImp_memo0.Update_Detail_Memo(dsTableImp_memo0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_memo0.ErrorMsg
                    dsTableImport = dsTableImp_memo0
                End If
#End Region

#Region "Update_Detail_meta_data "
            Case TypeExportFichier.table_meta_data
                bRet = _dataMgrImp_meta0.Update_Detail_Meta_Data(dsTableImp_meta0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_meta0.ErrorMsg
                    dsTableImport = dsTableImp_meta0
                End If
#End Region

#Region "Projet"
            Case TypeExportFichier.table_projet
                bRet = _dataMgrImp_projet0.Update_Detail_projet(dsTableImp_projet0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_projet0.ErrorMsg
                    dsTableImport = dsTableImp_projet0
                End If
#End Region

#Region "Doc_Header"
            Case TypeExportFichier.table_doc_header
                f_CorrigerDates(dsTableImp_doc_header0.crmd_doc_header)
                bRet = _dataMgrImp_doc_header0.Update_Detail_Doc_Header(dsTableImp_doc_header0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_doc_header0.ErrorMsg
                    dsTableImport = dsTableImp_doc_header0
                End If
#End Region

#Region "xmldoc"
            Case TypeExportFichier.table_doc_xml
                f_CorrigerDates(dsTableImp_xml0.crmd_xmldoc)
                bRet = _dataMgrImp_xml0.Update_Detail_xmldoc(dsTableImp_xml0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_xml0.ErrorMsg
                    dsTableImport = dsTableImp_xml0
                End If

            ' Shares dataset and manager with table_doc_xml but calls the part update and skips
            ' the date reset; a failure here dumps the same dsTableImp_xml0 dataset.
            Case TypeExportFichier.table_doc_xml_part
                bRet = _dataMgrImp_xml0.Update_Detail_xmldoc_part(dsTableImp_xml0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_xml0.ErrorMsg
                    dsTableImport = dsTableImp_xml0
                End If
#End Region

#Region "RDV"
            ' Rendezvous rows get the date reset and the agenda column initialisation before the
            ' update; absence, annonce and tache follow the same three steps on their own tables.
            Case TypeExportFichier.table_rdv
                f_CorrigerDates(dsTableImp_Rdv0.crmd_rdv)
                dsTableImp_Rdv0.crmd_rdv.Initialiser_Colonnes_Synchro_agenda()
                bRet = _dataMgrImp_Rdv0.Update_Detail_rdv(dsTableImp_Rdv0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Rdv0.ErrorMsg
                    dsTableImport = dsTableImp_Rdv0
                End If
#End Region

#Region "Rdv Particip"
            Case TypeExportFichier.table_rdv_particip
                ' Reuses the rendezvous dataset prepared for table_rdv; unlike that case, no date
                ' reset or column initialisation happens here.
                bRet = _dataMgrImp_Rdv0.Update_Detail_rdv_particip(dsTableImp_Rdv0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Rdv0.ErrorMsg
                    dsTableImport = dsTableImp_Rdv0
                End If
#End Region

#Region "Absence"
            Case TypeExportFichier.table_absence
                f_CorrigerDates(dsTableImp_Absence0.crmd_absence)
                dsTableImp_Absence0.crmd_absence.Initialiser_Colonnes_Synchro_agenda()
                bRet = _dataMgrImp_Absence0.Update_Detail_absence(dsTableImp_Absence0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Absence0.ErrorMsg
                    dsTableImport = dsTableImp_Absence0
                End If
#End Region

#Region "Annonce"
            ' The table_todo code maps to the annonce dataset and manager.
            Case TypeExportFichier.table_todo
                f_CorrigerDates(dsTableImp_Annonce0.crmd_annonce)
                dsTableImp_Annonce0.crmd_annonce.Initialiser_Colonnes_Synchro_agenda()
                bRet = _dataMgrImp_Annonce0.Update_Detail_Annonce(dsTableImp_Annonce0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Annonce0.ErrorMsg
                    dsTableImport = dsTableImp_Annonce0
                End If
#End Region

#Region "Tache"
            Case TypeExportFichier.table_tache
                f_CorrigerDates(dsTableImp_Tache0.crmd_tache)
                dsTableImp_Tache0.crmd_tache.Initialiser_Colonnes_Synchro_agenda()
                bRet = _dataMgrImp_Tache0.Update_Detail_tache(dsTableImp_Tache0)
                If Not bRet Then
                    _ErrorMsg = _dataMgrImp_Tache0.ErrorMsg
                    dsTableImport = dsTableImp_Tache0
                End If
#End Region

#Region "Autres"
            ' Any code without a case lands here; dsTableImport stays Nothing, so the message is
            ' only st519's result and nothing is dumped.
            Case Else
                _ErrorMsg = st519("")
                bRet = False
#End Region

        End Select

        ' Error path for a known table: st520's result goes in front of the manager's message. The
        ' dataset is dumped under a name made from the numeric code plus st522's result. For
        ' example, a TypeTable of 5 gives the text 5 followed by that suffix, because
        ' Byte.ToString yields the decimal digits.
        If Not bRet Then
            If dsTableImport IsNot Nothing Then
                _ErrorMsg = st520("") & _ErrorMsg
                f_Dump_Dataset(dsTableImport, TypeTable.ToString & st522(""))
            End If
        End If
        ' True only when the selected manager's update reported success; _ErrorMsg is not touched
        ' on that path.
        Return bRet
    End Function

    ''' <summary>
    ''' Prepares an imported table for writing. Only rows in the Added state are changed, so
    ''' modified, unchanged and deleted rows pass through untouched. Each such row gets date_modif
    ''' set to ctDATE_MIN, and the optional columns named by st523 and st525 are set to ctDATE_MIN
    ''' and False when the table has them. Changing these values leaves an Added row in the Added
    ''' state.
    ''' </summary>
    Private Sub f_CorrigerDates(ByVal tblImport As DataTable)
        Dim rowImport As DataRow
        Dim bImmediateSynchro As Boolean
        Dim bIndicateurSynchro As Boolean

        ' Column presence is checked once, before the loop, so each row only pays for the
        ' assignments. The date_modif column itself is not checked and must exist, or the DataRow
        ' indexer throws.
        bImmediateSynchro = tblImport.Columns.Contains(st523(""))
        bIndicateurSynchro = tblImport.Columns.Contains(st525(""))

        With tblImport
            For Each rowImport In .Rows
                ' Example: a table with one Added row and one Modified row ends with only the
                ' first row's date_modif at ctDATE_MIN.
                If rowImport.RowState = DataRowState.Added Then
                    rowImport.Item("date_modif") = Constantes.ctDATE_MIN
                    If bImmediateSynchro Then
                        rowImport.Item(st523("")) = Constantes.ctDATE_MIN
                    End If
                    If bIndicateurSynchro Then
                        ' Cleared to False for the same Added rows only.
                        rowImport.Item(st525("")) = False
                    End If
                End If
            Next

        End With

    End Sub


    ''' <summary>
    ''' Same dispatch as MajDatasetModifs_V0, but on the non-import datasets and managers, with no
    ''' date reset or column initialisation before any update. The return value, error prefix and
    ''' dump rules are identical.
    ''' </summary>
    Private Function MajDatasetModifs_V(ByVal TypeTable As Byte) As Boolean
        Static iNbAppels As Integer = -1
        Dim bRet As Boolean
        Dim dsTableImport As DataSet = Nothing

        Select Case TypeTable

#Region "Societe"
            ' Each case hands its whole dataset to the matching manager and records the manager's
            ' ErrorMsg and the dataset only when the update returns False.
            Case TypeExportFichier.table_societe
                bRet = _dataMgr_Societe0.Update_Detail_Societe(dsTable_Societe0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Societe0.ErrorMsg
                    dsTableImport = dsTable_Societe0
                End If

#End Region

#Region "Contact"
            Case TypeExportFichier.table_contact
                bRet = _dataMgr_Contact0.Update_Detail_Contact(dsTable_Contact0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Contact0.ErrorMsg
                    dsTableImport = dsTable_Contact0
                End If
#End Region

#Region "Etablissement"
            Case TypeExportFichier.table_etablissement
                bRet = _dataMgr_Etablis0.Update_Detail_Etablis(dsTable_Etablis0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Etablis0.ErrorMsg
                    dsTableImport = dsTable_Etablis0
                End If
#End Region

#Region "Groupe"
            Case TypeExportFichier.table_groupe
                bRet = _dataMgr_groupe0.Update_Detail_groupe(dsTable_groupe0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_groupe0.ErrorMsg
                    dsTableImport = dsTable_groupe0
                End If
#End Region

#Region "Filiale"
            Case TypeExportFichier.table_filiale
                bRet = _dataMgr_Filiale0.Update_Detail_Filiale(dsTable_Filiale0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Filiale0.ErrorMsg
                    dsTableImport = dsTable_Filiale0
                End If
#End Region

#Region "Opportunity"
            Case TypeExportFichier.table_opportunity
                bRet = _dataMgr_opport0.Update_Detail_opport(dsTable_opport0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_opport0.ErrorMsg
                    dsTableImport = dsTable_opport0
                End If
#End Region

            Case TypeExportFichier.table_oppo_etap   'OK
                bRet = _dataMgr_opportEtape0.Update_Detail_opport_etape(dsTable_opportEtape0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_opportEtape0.ErrorMsg
                    dsTableImport = dsTable_opportEtape0
                End If

            Case TypeExportFichier.table_oppo_prod  'OK
                bRet = _dataMgr_OpportProd0.Update_Detail_opport_prod(dsTable_OpportProd0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_OpportProd0.ErrorMsg
                    dsTableImport = dsTable_OpportProd0
                End If

            Case TypeExportFichier.table_oppo_part  'OK
                bRet = _dataMgr_Opport_part0.Update_Detail_Opport_Part(dsTable_Opport_part0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Opport_part0.ErrorMsg
                    dsTableImport = dsTable_Opport_part0
                End If


            Case TypeExportFichier.table_oppo_conc  'OK
                bRet = _dataMgr_Opport_conc0.Update_Detail_Opport_Conc(dsTable_Opport_conc0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Opport_conc0.ErrorMsg
                    dsTableImport = dsTable_Opport_conc0
                End If


            Case TypeExportFichier.table_memo
                bRet = _dataMgr_memo0.Update_Detail_Memo(dsTable_memo0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_memo0.ErrorMsg
                    dsTableImport = dsTable_memo0
                End If


            Case TypeExportFichier.table_meta_data
                bRet = _dataMgr_meta0.Update_Detail_Meta_Data(dsTable_meta0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_meta0.ErrorMsg
                    dsTableImport = dsTable_meta0
                End If

#Region "Projet"
            Case TypeExportFichier.table_projet
                bRet = _dataMgr_projet0.Update_Detail_projet(dsTable_projet0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_projet0.ErrorMsg
                    dsTableImport = dsTable_projet0
                End If
#End Region


#Region "Doc_Header"
            Case TypeExportFichier.table_doc_header
                bRet = _dataMgr_doc_header0.Update_Detail_Doc_Header(dsTable_doc_header0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_doc_header0.ErrorMsg
                    dsTableImport = dsTable_doc_header0
                End If
#End Region

#Region "xmldoc"
            ' Both xml codes share one case here and pick the update method by TypeTable, whereas
            ' MajDatasetModifs_V0 keeps them as separate cases; failure handling is the same for
            ' both.
            Case TypeExportFichier.table_doc_xml,
                 TypeExportFichier.table_doc_xml_part
                If TypeTable = TypeExportFichier.table_doc_xml Then
                    bRet = _dataMgr_xml0.Update_Detail_xmldoc(dsTable_xml0)
                Else
                    bRet = _dataMgr_xml0.Update_Detail_xmldoc_part(dsTable_xml0)
                End If


                If Not bRet Then
                    _ErrorMsg = _dataMgr_xml0.ErrorMsg
                    dsTableImport = dsTable_xml0
                End If
#End Region

#Region "RDV"
            Case TypeExportFichier.table_rdv
                bRet = _dataMgr_Rdv0.Update_Detail_rdv(dsTable_Rdv0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Rdv0.ErrorMsg
                    dsTableImport = dsTable_Rdv0
                End If
#End Region


#Region "Rdv Particip"
            ' Same dataset and manager as table_rdv, updated through the participant method.
            Case TypeExportFichier.table_rdv_particip
                bRet = _dataMgr_Rdv0.Update_Detail_rdv_particip(dsTable_Rdv0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Rdv0.ErrorMsg
                    dsTableImport = dsTable_Rdv0
                End If
#End Region

#Region "Absence"
            Case TypeExportFichier.table_absence
                bRet = _dataMgr_Absence0.Update_Detail_absence(dsTable_Absence0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Absence0.ErrorMsg
                    dsTableImport = dsTable_Absence0
                End If
#End Region

#Region "Annonce"
            Case TypeExportFichier.table_todo
                bRet = _dataMgr_Annonce0.Update_Detail_Annonce(dsTable_Annonce0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Annonce0.ErrorMsg
                    dsTableImport = dsTable_Annonce0
                End If

#End Region

#Region "Tache"
            Case TypeExportFichier.table_tache
                bRet = _dataMgr_Tache0.Update_Detail_tache(dsTable_Tache0)
                If Not bRet Then
                    _ErrorMsg = _dataMgr_Tache0.ErrorMsg
                    dsTableImport = dsTable_Tache0
                End If

#End Region

#Region "Autres"
            ' Unknown codes end here with bRet False and no dataset, so neither the prefix nor the
            ' dump is applied.
            Case Else
                _ErrorMsg = st519("")
                bRet = False

#End Region

        End Select

        ' Only failures on a known table reach the dump; on success _ErrorMsg keeps whatever value
        ' it had before the call.
        If Not bRet Then
            If dsTableImport IsNot Nothing Then
                _ErrorMsg = st520("") & _ErrorMsg
                f_Dump_Dataset(dsTableImport, TypeTable.ToString & st522(""))
            End If
        End If
        Return bRet
    End Function

End Class
