Imports CalreVo.Data

''' <summary>
''' Noms de claDataDoc : tables crmd_doc_header / crmd_doc_body et colonnes des datasets dsDocHeader* / dsDocBody0
''' que remplissent et lisent les appelants ; les noms sans équivalent dans ces datasets restent ceux du code.
''' </summary>
Partial Public Class claDataDoc

    ''' <summary>
    ''' The header table is named by four constants (TBL_CAI_DOC, TBL_CRM_DOC_ENTITE, PRM_CAI_DOC,
    ''' PRM_DOC_HEADER2), and the body table by two. Because the PRM_ table names are built from the
    ''' TBL_ constants, renaming a table here also renames the DataTable mapping that callers read.
    ''' </summary>
    Private Const TBL_CAI_DOC As String = "crmd_doc_header"
    Private Const TBL_CAI_BODY As String = "crmd_doc_body"
    Private Const TBL_CRM_DOC_ENTITE As String = "crmd_doc_header"
    Private Const TBL_DOC_MOTIF As String = "doc_motif"
    Private Const TBL_CRA_DOC As String = "cra_doc"
    Private Const TBL_DOC_QUOTATION As String = "doc_quotation"
    Private Const TBL_DOC_RUBENES_VIEW As String = "doc_rubenes_view"
    Private Const PRM_CAI_DOC As String = TBL_CAI_DOC
    Private Const PRM_DOC_HEADER2 As String = TBL_CAI_DOC
    Private Const PRM_CAI_BODY As String = TBL_CAI_BODY

    ''' <summary>
    ''' DOM_ID is the same column as PRM_ID_DOC, so both constants must keep naming id_doc.
    ''' </summary>
    Private Const PRM_ID_DOC As String = "id_doc"
    Private Const DOM_ID As String = PRM_ID_DOC
    Private Const PRM_ID_MEMO As String = "id_memo"
    ''' <summary>
    ''' Several constant names do not describe their columns (PRM_PERI_YEAR is id_table,
    ''' PRM_NUM_TIERS is id_user_creation), so the string value is what counts in SQL and dataset
    ''' column lookups.
    ''' </summary>
    Private Const PRM_PERI_YEAR As String = "id_table"
    Private Const PRM_NUM_ENTITE As String = "id_cle_table"
    Private Const PRM_NUM_TIERS As String = "id_user_creation"
    Private Const PRM_DATETRANS As String = "date_creation"
    Private Const PRM_DATE_UPDATE As String = "date_consultation"
    Private Const PRM_BODY_MANQUANT_CLIENT As String = "body_epure"
    ''' <summary>
    ''' taille_ori holds the original size, which the header query divides by 1024 to report it as
    ''' taille_ori_ko: 3072 gives 3.
    ''' </summary>
    Private Const PRM_CALC_CUMUL_BODYID_DOC As String = "taille_ori"
    Private Const PRM_CALC_SUM_MONTANT_GLOBAL_DOC As String = "calc_sum_montant_global_doc"
    Private Const PRM_FLAG_DOC_DEFINITIF As String = "flag_doc_definitif"
    Private Const PRM_NUM_ENTITE_PART As String = "num_entite_part"
    Private Const PRM_NUM_PAIE As String = "num_paie"
    Private Const PRM_NUM_BA As String = "num_ba"
    Private Const PRM_ID_BODY As String = "id_body"
    Private Const PRM_USAGE As String = "usage"
    Private Const PRM_RUBEN1 As String = "ruben1"
    Private Const PRM_RUBEN2 As String = "ruben2"
    Private Const PRM_TVA_TAUX_NORMAL As String = "tva_taux_normal"
    Private Const PRM_TVA_TAUX_INTERMEDIAIRE As String = "tva_taux_intermediaire"
    Private Const PRM_TVA_TAUX_REDUIT As String = "tva_taux_reduit"
    Private Const PRM_LIBELLE As String = "libelle"
    Private Const PRM_ID_DEVISE As String = "id_devise"

    Private Const MTH_FILL_DETAIL_DOC_HEADER1_ENTITE As String = "Fill_Detail_Doc_Header1_Entite_ByIdDoc"
    Private Const MTH_FILL_LISTE_DOC_HEADER_BYIDMEMO As String = "Fill_Liste_Doc_Header_ByIdMemo"
    Private Const MTH_FILL_DETAIL_DOC_HEADER As String = "Fill_Detail_Doc_Header"
    Private Const TRS_UPDATE_DOC_HEADER_BY_IDDOC As String = "Update_Detail_Doc_Header, id_doc "
    Private Const MTH_FILL_DETAIL_DOC_BODY As String = "Fill_Detail_Doc_Body"
    Private Const MTH_UPDATE_DETAIL_DOC_BODY As String = "Update_Detail_Doc_Body"
    Private Const MTH_ACTUALISER_DATE_CONSULTATION_DOC As String = "Actualiser_Date_Consultation_Doc"
    Private Const MTH_REMOVE_DOC_HEADER As String = "Remove_Doc_Header"
    Private Const MTH_EPURER_DOC_HEADER As String = "Epurer_Doc_Header"
    Private Const MTH_FILL_LISTE_ID_BODY_MANQUANT_CLIENT As String = "Fill_Liste_Id_Body_Manquant_Client"

    ''' <summary>
    ''' The message text ends with a space so that more text can be appended directly after it.
    ''' </summary>
    Private NotInheritable Class DataEx
        Public Const INVALID_TABLE_RUBENES As String = "Table de documents non gérée. "
    End Class

    ''' Lecture des en-têtes de dsDocHeader1 (taille en Ko, taille du corps compressé, auteur), par mémo ou par document
    Private Sub CreateAdaptersSelectHeader()
        ' Both adapters run the same query and differ only in the filtering column. The one by
        ' id_memo returns every header of a memo, and the one by id_doc is meant for a single
        ' document.
        _Adp_Select_Header_By_IdMemo = f_Adapter_Header1(PRM_ID_MEMO)
        _Adp_Select_Header1_By_IdDoc = f_Adapter_Header1(PRM_ID_DOC)
    End Sub

    Private Function f_Adapter_Header1(ByVal p_Colonne As String) As claDataAdapter
        Dim l_Adp As claDataAdapter = _oProvider.NewDataAdapter
        ' Rows are filled into a DataTable named crmd_doc_header, which is the name callers read
        ' from the dataset.
        l_Adp.AddTableMappings(PRM_CAI_DOC)
        l_Adp.AddSelectParameter(p_Colonne, p_Colonne, eDataType.Integer, False)
        ' The LEFT JOINs keep headers that have no matching user or body row. A missing body gives
        ' a taille_zip_body of 0 through ISNULL, and a missing user makes lib_user_creation NULL.
        l_Adp.SelectText = "SELECT h.id_doc, h.id_memo, h.nom_fichier, h.extension_doc, h.date_creation, h.id_user_creation," &
            " u.prenom + ' ' + u.nom AS lib_user_creation, h.taille_ori / 1024 AS taille_ori_ko, ISNULL(b.taille_zip, 0) AS taille_zip_body" &
            " FROM " & TBL_CAI_DOC & " h LEFT JOIN crmp_user u ON u.id_user = h.id_user_creation" &
            " LEFT JOIN " & TBL_CAI_BODY & " b ON b.id_doc = h.id_doc WHERE h." & p_Colonne & " = @" & p_Colonne
        Return l_Adp
    End Function

End Class
