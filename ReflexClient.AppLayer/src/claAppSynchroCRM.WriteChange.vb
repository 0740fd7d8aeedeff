Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    ''' <summary>
    ''' After-values that Write_Change_For_Attributes copies into each history row; DBNull gives a
    ''' null column. They are read as they stand, so they must be set for the current modification
    ''' before that call.
    ''' </summary>
    Private m_ValEntiereApres As Object
    Private m_ValTextApres As Object
    Private m_ValDatetimeApres As Object
    ''' <summary>
    ''' Running number given to each history row this object writes; it is incremented before each
    ''' row is built, so numbering starts at 1 and a failed save still uses up a number.
    ''' </summary>
    Private m_NumModifSession As Integer

    ''' <summary>
    ''' Builds the attribute summary used in aza's remark. It fills the history sets for the row's
    ''' table and key with column 250; a failed fill gives an empty result, no header or no detail
    ''' row gives a fixed message, and otherwise the session, base, column and date of the first
    ''' header and detail rows are formatted.
    ''' </summary>
    Private Function Test_Create_Liste_Field_For_Attributes(ByVal ligne_modif As dsModif0.crms_modifRow) As String


        ' Remplissage de la table ds_crms_modif_histo avec tous les modifs_histo associés à la table client
        Dim ds_histo As New dsModifHisto2
        Dim rw As dsModifHisto2.crmx_modif_histo_eRow
        Dim rw2 As dsModifHisto2.crmx_modif_histo_dRow

        If Not m_oReflexDbServeur.Fill_Liste_Modif_Histo(ds_histo, 0, 0, ligne_modif.id_table, 250, ligne_modif.id_cle_table) Then
            Return ""
        End If

        If ds_histo.crmx_modif_histo_e.Count = 0 OrElse ds_histo.crmx_modif_histo_d.Count = 0 Then
            Return T.bdy(" aucun attribut(s) trouvé(s) ", 59748)
        End If

        rw = ds_histo.crmx_modif_histo_e.Rows(0)
        rw2 = ds_histo.crmx_modif_histo_d.Rows(0)

        Return String.Format(T.bdy("Tough 31745642-31060 Session:{0}, Base:{1} Attribut: {2}, Date: {3}", 59303), rw2.id_session, rw.id_base, rw2.id_colonne, rw2.date_modif)
    End Function

    ''' <summary>
    ''' Writes one crmx_modif_histo row for a modification. Get_Modif_Histo must succeed first, as
    ''' it provides Id_Modif_Histo; otherwise the function returns its default False without setting
    ''' _ErrorMsg. Before-values come from the crms_modif row, after-values from the m_Val*Apres
    ''' fields, and a null on either side becomes a null column. Returns False if the server update
    ''' fails.
    ''' </summary>
    Private Function Write_Change_For_Attributes(ByVal ligne_modif As dsModif0.crms_modifRow) As Boolean
        Dim ds_histo As dsModifHisto0
        Dim rw As dsModifHisto0.crmx_modif_histoRow

        If Not m_oReflexDbServeur.Get_Modif_Histo Then Exit Function

        m_NumModifSession += 1

        ds_histo = New dsModifHisto0()
        rw = ds_histo.crmx_modif_histo.Newcrmx_modif_histoRow

        With rw

            .id_table = ligne_modif.id_table
            .id_modif = ligne_modif.id_modif
            .id_cle_table = ligne_modif.id_cle_table
            .id_modif_histo = m_oReflexDbServeur.Id_Modif_Histo
            .id_session = m_oReflexDbServeur.Id_Session
            .date_modif = ligne_modif.date_modif

            .num_modif_session = m_NumModifSession

            .id_colonne = ligne_modif.id_colonne

            If ligne_modif.Isval_entiereNull Then
                .Setval_entiere_avantNull()
            Else
                .val_entiere_avant = ligne_modif.val_entiere
            End If

            ' IsDBNull is tested on the field itself, since the after-values are not part of the
            ' crms_modif row.
            If IsDBNull(m_ValEntiereApres) Then
                .Setval_entiere_apresNull()
            Else
                .val_entiere_apres = m_ValEntiereApres
            End If

            If ligne_modif.Isval_textNull Then
                .Setval_text_avantNull()
            Else
                .val_text_avant = ligne_modif.val_text
            End If

            If IsDBNull(m_ValTextApres) Then
                .Setval_text_apresNull()
            Else
                .val_text_apres = m_ValTextApres
            End If

            If ligne_modif.Isval_datetimeNull Then
                .Setval_datetime_avantNull()
            Else
                .val_datetime_avant = ligne_modif.val_datetime
            End If

            If IsDBNull(m_ValDatetimeApres) Then
                .Setval_datetime_apresNull()
            Else
                .val_datetime_apres = m_ValDatetimeApres
            End If

        End With


        ' The row reaches the server only through Update_Detail_Modif_Histo below.
        ds_histo.crmx_modif_histo.Addcrmx_modif_histoRow(rw)

        ' Update ds_crm_modif_histo
        If Not m_oReflexDbServeur.Update_Detail_Modif_Histo(ds_histo) Then
            Write_Change_For_Attributes = False
            Exit Function
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes a history row with column code 252 for a client record: no source modification
    ''' (id_modif 0), the time from NowInSeconds and every before and after value null. On either
    ''' server failure _ErrorMsg receives the server's message.
    ''' </summary>
    Private Function Write_Change_Client( _
    ByVal id_table As Integer, ByVal id_cle_table As Integer) As Boolean
        Dim ds_histo As dsModifHisto0
        Dim rw As dsModifHisto0.crmx_modif_histoRow

        If Not m_oReflexDbServeur.Get_Modif_Histo Then
            Write_Change_Client = False
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Exit Function
        End If

        ds_histo = New dsModifHisto0()
        rw = ds_histo.crmx_modif_histo.Newcrmx_modif_histoRow

        m_NumModifSession += 1

        With rw
            .id_table = id_table
            .id_modif_histo = m_oReflexDbServeur.Id_Modif_Histo
            .id_session = m_oReflexDbServeur.Id_Session
            .id_modif = 0
            .date_modif = CalreVo.Kernel.DateTimeTools.NowInSeconds()
            .id_cle_table = id_cle_table
            .id_colonne = 252

            .num_modif_session = m_NumModifSession

            .Setval_entiere_avantNull()
            .Setval_entiere_apresNull()
            .Setval_text_avantNull()
            .Setval_text_apresNull()
            .Setval_datetime_avantNull()
            .Setval_datetime_apresNull()
        End With

        ds_histo.crmx_modif_histo.Addcrmx_modif_histoRow(rw)

        ' Update ds_crm_modif_histo
        If Not m_oReflexDbServeur.Update_Detail_Modif_Histo(ds_histo) Then
            Write_Change_Client = False
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Exit Function
        End If

        Write_Change_Client = True
    End Function

    ''' <summary>
    ''' Same as Write_Change_Client but with column code 253 and the id of the modification it
    ''' answers; azb calls it after replaying a contact modification.
    ''' </summary>
    Private Function Write_Change_Modif( _
    ByVal id_table As Integer, ByVal id_cle_table As Integer, ByVal id_modif As Integer) As Boolean
        Dim ds_histo As dsModifHisto0
        Dim rw As dsModifHisto0.crmx_modif_histoRow

        If Not m_oReflexDbServeur.Get_Modif_Histo Then
            Write_Change_Modif = False
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Exit Function
        End If

        ds_histo = New dsModifHisto0()
        rw = ds_histo.crmx_modif_histo.Newcrmx_modif_histoRow

        m_NumModifSession += 1

        With rw
            .id_modif_histo = m_oReflexDbServeur.Id_Modif_Histo
            .id_session = m_oReflexDbServeur.Id_Session
            .num_modif_session = m_NumModifSession
            .id_modif = id_modif
            .id_table = id_table
            .id_cle_table = id_cle_table
            .id_colonne = 253
            .date_modif = CalreVo.Kernel.DateTimeTools.NowInSeconds()

            .Setval_entiere_avantNull()
            .Setval_entiere_apresNull()
            .Setval_text_avantNull()
            .Setval_text_apresNull()
            .Setval_datetime_avantNull()
            .Setval_datetime_apresNull()
        End With

        ds_histo.crmx_modif_histo.Addcrmx_modif_histoRow(rw)

        ' Update ds_crm_modif_histo
        If Not m_oReflexDbServeur.Update_Detail_Modif_Histo(ds_histo) Then
            Write_Change_Modif = False
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Exit Function
        End If

        Write_Change_Modif = True
    End Function

    ''' <summary>
    ''' Records a text change on column 1 of table 1 for a key. The crms_modif row is created from a
    ''' new dataset but never added to it, so it only carries values into
    ''' Write_Change_For_Attributes; the after-values still come from the m_Val*Apres fields.
    ''' </summary>
    Private Function Write_Document(ByVal id_cle_table As Integer, ByVal val_text As String) As Boolean
        Dim rw As dsModif0.crms_modifRow = New dsModif0().crms_modif.Newcrms_modifRow

        With rw
            .id_modif = 0
            .id_table = 1
            .id_colonne = 1
            .id_cle_table = id_cle_table
            .val_text = val_text
            .date_modif = Now
        End With

        If Not Write_Change_For_Attributes(rw) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Writes a history row with column code 250 on table 107 for the document id of the body row.
    ''' date_modif uses Today, a date at midnight, unlike the time used by the other writers.
    ''' Returns False when either server call fails, leaving _ErrorMsg as it was.
    ''' </summary>
    Private Function Write_Document_Body(ByVal ligne_doc_body As dsDocBody0.crmd_doc_bodyRow) As Boolean
        Dim W_Doc_Body As dsModifHisto0
        Dim rw_mh As dsModifHisto0.crmx_modif_histoRow

        If Not m_oReflexDbServeur.Get_Modif_Histo Then Exit Function

        m_NumModifSession += 1

        ' Ajout de la modification ds crmx_modif_histo
        W_Doc_Body = New dsModifHisto0
        rw_mh = W_Doc_Body.crmx_modif_histo.Newcrmx_modif_histoRow

        With rw_mh
            .id_modif_histo = m_oReflexDbServeur.Id_Modif_Histo
            .id_session = m_oReflexDbServeur.Id_Session
            .num_modif_session = m_NumModifSession
            .id_modif = 0
            .id_table = 107
            .id_cle_table = ligne_doc_body.id_doc
            .id_colonne = 250
            .date_modif = Today

            .Setval_entiere_avantNull()
            .Setval_entiere_apresNull()
            .Setval_text_avantNull()
            .Setval_text_apresNull()
            .Setval_datetime_avantNull()
            .Setval_datetime_apresNull()
        End With

        W_Doc_Body.crmx_modif_histo.Addcrmx_modif_histoRow(rw_mh)

        If Not m_oReflexDbServeur.Update_Detail_Modif_Histo(W_Doc_Body) Then Return False

        Return True
    End Function


    ''' <summary>
    ''' Registers a new client base. The server's Set_New_Id_Base reserves the id; a row initialised
    ''' by Init_Row_Base then gets that id and the given names and is saved with Update_Detail_Base.
    ''' Only after both succeed is the id copied into m_ID_Base_Attribue and True returned; on
    ''' failure _ErrorMsg gets the server's message and the default False is returned.
    ''' </summary>
    Private Function Set_New_Id_Base(ByVal nom_base As String, ByVal nom_machine As String, ByVal nom_proprietaire As String) As Boolean
        Dim ligne_base As dsBase0.crmx_baseRow

        If Not m_oReflexDbServeur.Set_New_Id_Base Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Exit Function
        End If

        ' m_ds_Base is replaced on each call, so it holds only the row of the latest registration.
        m_ds_Base = New dsBase0
        ligne_base = m_ds_Base.crmx_base.Newcrmx_baseRow
        m_oReflexDbServeur.Init_Row_Base(ligne_base)
        ligne_base.id_base = m_oReflexDbServeur.ID_Base_Attribue
        ligne_base.nom_base = nom_base
        ligne_base.nom_machine = nom_machine
        ligne_base.nom_proprietaire = nom_proprietaire
        ligne_base.type_client = T.bdy("fr", 61798) ' renseigné a l'init du client
        ligne_base.type_moteur = T.bdy("Access 2000", 60601) ' renseigné a l'init du client
        m_ds_Base.crmx_base.Addcrmx_baseRow(ligne_base)
        If Not m_oReflexDbServeur.Update_Detail_Base(m_ds_Base) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Exit Function
        End If
        m_ID_Base_Attribue = m_oReflexDbServeur.ID_Base_Attribue
        Set_New_Id_Base = True

    End Function

End Class
