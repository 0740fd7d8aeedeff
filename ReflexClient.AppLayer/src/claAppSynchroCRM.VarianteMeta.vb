Option Strict Off
Option Explicit On

Imports System
Imports ReflexClient.Common
Imports ReflexClient.DataLayer



Partial Public Class claAppSynchroCRM
    Inherits claAppRoot
#Region "property in"

#Region "connection Id_Env"
#End Region

#Region "table in data"
    ''' <summary>
    ''' The in_ds* fields hold the records of the current synchronization item, one dataset per CRM
    ''' table; has_id_Env reads the id_env of the first row of whichever dataset matches the table
    ''' being checked.
    ''' </summary>
    Private in_dsSociete As dsSociete0
    Private in_dsContact As dsContact0
    Private in_dsEtablissement As dsEtablissement0
    Private in_dsGroupe As dsGroupe0
    Private in_dsFiliale As dsFiliale0
    Private in_dsOpport As dsOpport0
    ''' <summary>
    ''' Source and destination step sets: Load_Meta_Table reads the first source row and fills a
    ''' fresh destination set, which has_id_Env then checks for crmd_opport_etape.
    ''' </summary>
    Private in_dsEtape_Source As dsOpportEtape0
    Private in_dsEtape_Destination As dsOpportEtape0
    ''' <summary>
    ''' Created on first use by Load_Meta_Table on the server connection m_oReflexDbServeur, then
    ''' reused by later calls.
    ''' </summary>
    Private in_claOpportEtape As claDataOpportEtape
    Private in_dsProduit As dsOpportProd0
    Private in_dsParticipant As dsOpportPart0
    Private in_dsConcurrent As dsOpportConc0
    Private in_dsMemo As dsMemo0
    ''' <summary>
    ''' in_dsFieldMeta supplies the first row read by Load_Meta_Table for section 50;
    ''' in_dsValeurMeta receives the rows it loads and supplies the row that has_id_Env passes to
    ''' in_claDataMeta.
    ''' </summary>
    Private in_dsFieldMeta As dsMetaData0
    Private in_dsValeurMeta As dsMetaData0
    Private in_claDataMeta As claDataMeta
    Private in_dsDocHeader As dsDocHeader0
    Private in_dsProjet As dsProjet0
    Private in_dsXmlDoc As dsXmldoc0
    Private in_dsRdv As ReflexClient.Common.dsRdv0
    Private in_dsAbsence As ReflexClient.Common.dsAbsence0
    Private in_dsAnnonce As ReflexClient.Common.dsAnnonce0
    Private in_dsTache As ReflexClient.Common.dsTache0
#End Region

#End Region

#Region "function has_id_Env"

    ''' <summary>
    ''' Decides whether the current record belongs to this client's environment. While no meta
    ''' records are loaded, every table is accepted. For a listed table, id_env 0 is accepted as
    ''' common to all environments; any other value must equal Id_Env_Unique of the local client, so
    ''' 3 against 3 gives True and 5 against 3 gives False. The four tables in the last listed case,
    ''' and any table not listed, give False.
    ''' </summary>
    Private Function has_id_Env(ByVal x As eSchemaTable) As Boolean
        ' -1 is kept only when the meta_data lookup fails, and it then reaches the final
        ' comparison instead of the 0 test.
        Dim id_env As Int16 = -1

        If in_f_meta_init = False Then
            has_id_Env = True
            Exit Function
        End If

        Select Case x
            Case eSchemaTable.crmd_societe
                id_env = in_dsSociete.crmd_societe.FirstRow().id_env
            Case eSchemaTable.crmd_contact
                id_env = in_dsContact.crmd_contact.FirstRow().id_env
            Case eSchemaTable.crmd_etablissement
                id_env = in_dsEtablissement.crmd_etablissement.FirstRow().id_env
            Case eSchemaTable.crmd_groupe
                id_env = in_dsGroupe.crmd_groupe.FirstRow().id_env
            Case eSchemaTable.crmd_filiale
                id_env = in_dsFiliale.crmd_filiale.FirstRow().id_env
            Case eSchemaTable.crmd_opport_info
                id_env = in_dsOpport.crmd_opport_info.FirstRow().id_env
            Case eSchemaTable.crmd_opport_etape
                id_env = in_dsEtape_Destination.crmd_opport_etape.FirstRow().id_env
            Case eSchemaTable.crmd_opport_prod
                id_env = in_dsProduit.crmd_opport_prod.FirstRow().id_env
            Case eSchemaTable.crmd_opport_part
                id_env = in_dsParticipant.crmd_opport_part.FirstRow().id_env
            Case eSchemaTable.crmd_opport_conc
                id_env = in_dsConcurrent.crmd_opport_conc.FirstRow().id_env
            Case eSchemaTable.crmd_memo
                id_env = in_dsMemo.crmd_memo.FirstRow().id_env
            Case eSchemaTable.crmd_meta_data
                ' Unlike the other tables, the environment of a meta_data row is resolved by
                ' in_claDataMeta; if Get_Id_Env returns False, id_env keeps -1.
                If in_claDataMeta.Get_Id_Env(in_dsValeurMeta.crmd_meta_data.FirstRow()) Then
                    id_env = in_claDataMeta.Result_Id
                End If
            Case eSchemaTable.crmd_doc_header
                id_env = in_dsDocHeader.crmd_doc_header.FirstRow().id_env
            Case eSchemaTable.crmd_xmldoc
                id_env = in_dsXmlDoc.crmd_xmldoc.FirstRow().id_env
            Case eSchemaTable.crmd_xmldoc_part
                id_env = in_dsXmlDoc.crmd_xmldoc_part.FirstRow().id_env
            Case eSchemaTable.crmd_projet
                id_env = in_dsProjet.crmd_projet.FirstRow().id_env
            Case eSchemaTable.crmd_rdv
                id_env = in_dsRdv.crmd_rdv.FirstRow().id_env
            Case eSchemaTable.crmd_rdv_particip
                id_env = in_dsRdv.crmd_rdv_particip.FirstRow().id_env
            Case eSchemaTable.crmd_absence
                id_env = in_dsAbsence.crmd_absence.FirstRow().id_env
            Case eSchemaTable.crmd_annonce
                id_env = in_dsAnnonce.crmd_annonce.FirstRow().id_env
            Case eSchemaTable.crmd_tache
                id_env = in_dsTache.crmd_tache.FirstRow().id_env
            Case eSchemaTable.crmd_adresse, eSchemaTable.crmd_email_bloque, eSchemaTable.crmd_email_envoye, eSchemaTable.crmd_absence_type
                has_id_Env = False
                Exit Function

            Case Else
                has_id_Env = False
                Exit Function
        End Select

        ' 0 is read as a record shared by all environments.
        If id_env = 0 Then
            has_id_Env = True
            Exit Function
        End If

        has_id_Env = (id_env = m_oReflexDbClientLocale.Id_Env_Unique)

    End Function
#End Region

#Region "Charge meta"
    ''' <summary>
    ''' True only after Load_Meta_Table, for section 8 or 50, found at least one row; has_id_Env
    ''' skips its check while it is False.
    ''' </summary>
    Private in_f_meta_init As Boolean

    ''' <summary>
    ''' Loads the meta records for one section before has_id_Env runs. The flag is cleared first, so
    ''' a call for any other section, or one that loads no rows, leaves has_id_Env accepting every
    ''' table. False comes only from a failed fill, with _ErrorMsg copied from the data class; a
    ''' section not listed returns True.
    ''' </summary>
    Private Function Load_Meta_Table(ByVal Id_Section As Byte) As Boolean
        Dim Id_Origine_Meta As Integer
        Dim Id_Section_Meta As Integer
        Dim Lg_Content As Integer
        Dim id_etape_vente As Integer
        Dim id_etape As Integer

        in_f_meta_init = False

        Select Case Id_Section
            Case 8
                ' Reads from the first source row, so in_dsEtape_Source must hold at least one row
                ' or Rows(0) throws.
                id_etape_vente = CInt(in_dsEtape_Source.crmd_opport_etape.Rows(0)(""))
                id_etape = CInt(in_dsEtape_Source.crmd_opport_etape.Rows(0)(""))
                ' A new set on each call, so rows of an earlier item never remain in the
                ' destination.
                in_dsEtape_Destination = New dsOpportEtape0

                If in_claOpportEtape Is Nothing Then
                    in_claOpportEtape = New claDataOpportEtape(0, m_oReflexDbServeur)
                End If

                If in_claOpportEtape.Fill_Detail_opport_etape_By_id_etape_vente(in_dsEtape_Destination, id_etape_vente, id_etape) = False Then
                    _ErrorMsg = in_claOpportEtape.ErrorMsg
                    Return False
                End If

                ' An empty result is not an error: the call returns True but meta checking stays
                ' off.
                in_f_meta_init = (in_dsEtape_Destination.crmd_opport_etape.Rows.Count <> 0)

            Case 50
                Id_Origine_Meta = CInt(in_dsFieldMeta.crmd_meta_data.Rows(0)(""))
                Id_Section_Meta = CInt(in_dsFieldMeta.crmd_meta_data.Rows(0)(""))
                Lg_Content = CInt(in_dsFieldMeta.crmd_meta_data.Rows(0)(""))
                ' Same reset as for section 8, here for the value rows.
                in_dsValeurMeta = New dsMetaData0

                If in_claDataMeta Is Nothing Then
                    in_claDataMeta = New claDataMeta(0, 0, m_oReflexDbServeur)
                End If

                If in_claDataMeta.Fill_Detail_Meta_Data_ByCleParent(in_dsValeurMeta, CByte(Id_Origine_Meta), Id_Section_Meta, Lg_Content) = False Then
                    _ErrorMsg = in_claDataMeta.ErrorMsg
                    Return False
                End If

                in_f_meta_init = (in_dsValeurMeta.crmd_meta_data.Rows.Count <> 0)

            Case Else
                Return True
        End Select

        Return True

    End Function

#End Region

End Class
