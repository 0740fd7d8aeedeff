Imports ReflexClient.Common
Imports ReflexClient.Common.dsAgendaEvt2
Imports ReflexClient.Common.dsIcal
Imports ReflexClient.Common.dsFamRdv0
Imports ReflexClient.Common.dsTypeTache0
Imports ReflexClient.Common.dsMotifAbsence0
Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports ReflexClient.Common.dsUserTable0
Imports System.ServiceModel
Imports ReflexClient.DataLayer
Imports ReflexClient.AppLayer.claAppConfigSynchroAgenda
Imports ReflexClient.AppLayer.claAppSynchroContact
Imports ReflexClient.AppLayer.claAppRoot.eTypeSynchro

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Declarations"

#End Region ' Declarations

#Region "Proprietes"
    ''' <summary>
    ''' Each tuple holds a row id, a lower-cased keyword and its position: 1 for the start list, 2
    ''' for the middle list and 3 for the end list. The lists cover appointment families, absence
    ''' reasons and task types respectively, and each holds keywords for all three positions.
    ''' </summary>
    Private _ListeMotsCles_FAM_Debut As List(Of Tuple(Of Integer, String, Byte))
    Private _ListeMotsCles_Motif_Debut As List(Of Tuple(Of Integer, String, Byte))
    Private _ListeMotsCles_Type_Debut As List(Of Tuple(Of Integer, String, Byte))

    ''' <summary>
    ''' Rebuilds the three keyword lists from the cached reference tables. Clear is called directly,
    ''' so the lists must have been created before this runs.
    ''' </summary>
    Private Sub f_LoadListeMotsCles()

        _ListeMotsCles_FAM_Debut.Clear()
        _ListeMotsCles_Motif_Debut.Clear()
        _ListeMotsCles_Type_Debut.Clear()

        ' An empty filter and sort select every cached row in the table's default order.
        Dim vRowsFam() As DataRow = m_bd.Cache.ds_FamRdv.crmp_fam_rdv.Select("", "")

        Dim vRowFam As dsFamRdv0.crmp_fam_rdvRow
        For i As Integer = 0 To vRowsFam.Length - 1

            vRowFam = DirectCast(vRowsFam(i), dsFamRdv0.crmp_fam_rdvRow)
            f_LoadSynonymes(vRowFam.id_fam_rdv, vRowFam.mots_cles_debut, vRowFam.mots_cles_milieu, vRowFam.mots_cles_fin, _ListeMotsCles_FAM_Debut)

        Next

        Dim vRows() As DataRow = m_bd.Cache.ds_MotifAbsence.crmp_motif_absence.Select("", "")
        Dim vRow As dsMotifAbsence0.crmp_motif_absenceRow
        For i As Integer = 0 To vRows.Length - 1

            vRow = DirectCast(vRows(i), dsMotifAbsence0.crmp_motif_absenceRow)
            f_LoadSynonymes(vRow.id_motif_absence, vRow.mots_cles_debut, vRow.mots_cles_milieu, vRow.mots_cles_fin, _ListeMotsCles_Motif_Debut)

        Next

        Dim vRows_TypeTache() As DataRow = m_bd.Cache.ds_TypeTache.crmp_type_tache.Select("", "")

        Dim vRow_TypetACHE As dsTypeTache0.crmp_type_tacheRow
        For i As Integer = 0 To vRows_TypeTache.Length - 1

            vRow_TypetACHE = DirectCast(vRows_TypeTache(i), dsTypeTache0.crmp_type_tacheRow)
            f_LoadSynonymes(vRow_TypetACHE.id_type_tache, vRow_TypetACHE.mots_cles_debut, vRow_TypetACHE.mots_cles_milieu, vRow_TypetACHE.mots_cles_fin, _ListeMotsCles_Type_Debut)

        Next

        ' In trace mode every loaded tuple is traced, so the journal shows exactly which keywords
        ' will be used for matching.
        If _oBag.GlobalInfo.ModeTrace_Agenda = True Then
            For Each tuple As Tuple(Of Integer, String, Byte) In _ListeMotsCles_FAM_Debut
                AjouterInfo_Trace(String.Format(t.bdy("", 63680), tuple.Item1, tuple.Item2, tuple.Item3))
            Next

            For Each tuple As Tuple(Of Integer, String, Byte) In _ListeMotsCles_Motif_Debut
                AjouterInfo_Trace(String.Format(t.bdy("", 57476), tuple.Item1, tuple.Item2, tuple.Item3))
            Next

            For Each tuple As Tuple(Of Integer, String, Byte) In _ListeMotsCles_Type_Debut
                AjouterInfo_Trace(String.Format(t.bdy("", 58543), tuple.Item1, tuple.Item2, tuple.Item3))
            Next

            m_Journal.AjouterInfo("")
        End If

    End Sub

    ''' <summary>
    ''' Splits each non-blank keyword string on semicolons after lower-casing it, dropping empty
    ''' entries, and appends one tuple per word tagged 1, 2 or 3. For example, a start list
    ''' "Réunion;;RDV" adds (id, "réunion", 1) and (id, "rdv", 1). Spaces around words are kept and
    ''' duplicates are not removed.
    ''' </summary>
    Private Sub f_LoadSynonymes(ByVal p_id As Integer, ByVal p_mots_cles_debut As String, ByVal p_mots_cles_milieu As String, ByVal p_mots_cles_fin As String, ByRef p_listeMotsCles As List(Of Tuple(Of Integer, String, Byte)))

        If String.IsNullOrWhiteSpace(p_mots_cles_debut) = False Then
            Dim distinctMots As String() = p_mots_cles_debut.ToLower().Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To distinctMots.Length - 1
                p_listeMotsCles.Add(New Tuple(Of Integer, String, Byte)(p_id, distinctMots(i), 1))
            Next
        End If

        If String.IsNullOrWhiteSpace(p_mots_cles_milieu) = False Then
            Dim distinctMots As String() = p_mots_cles_milieu.ToLower().Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To distinctMots.Length - 1
                p_listeMotsCles.Add(New Tuple(Of Integer, String, Byte)(p_id, distinctMots(i), 2))
            Next
        End If

        If String.IsNullOrWhiteSpace(p_mots_cles_fin) = False Then
            Dim distinctMots As String() = p_mots_cles_fin.ToLower().Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To distinctMots.Length - 1
                p_listeMotsCles.Add(New Tuple(Of Integer, String, Byte)(p_id, distinctMots(i), 3))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Computes the window from Today minus p_nbJoursPasse to Today plus p_nbJoursFutur, and gives
    ''' the recurrence pair identical values. For example, 30 and 90 give a start 30 days back and
    ''' an end 90 days ahead, both at midnight.
    ''' </summary>
    Public Shared Sub f_CalcDatesHorizon(ByVal p_nbJoursPasse As Short, ByVal p_nbJoursFutur As Short, ByRef p_dateDebutHorizon As Date, ByRef p_dateFinHorizon As Date, ByRef p_dateDebutHorizonRec As Date, ByRef p_dateFinHorizonRec As Date)

        p_dateDebutHorizon = Today.AddDays(-p_nbJoursPasse)
        p_dateFinHorizon = Today.AddDays(p_nbJoursFutur)

        p_dateDebutHorizonRec = Today.AddDays(-p_nbJoursPasse)
        p_dateFinHorizonRec = Today.AddDays(p_nbJoursFutur)

        'Mantis 55011: Mettre l'ensemble des dates avec un horaire zulu (gmt+0) vu que l'on fait des comparaisons de date.
        p_dateDebutHorizon = DateTime.SpecifyKind(p_dateDebutHorizon, DateTimeKind.Utc)
        ' SpecifyKind relabels the local midnight values as UTC without shifting the clock time.
        p_dateFinHorizon = DateTime.SpecifyKind(p_dateFinHorizon, DateTimeKind.Utc)
        p_dateDebutHorizonRec = DateTime.SpecifyKind(p_dateDebutHorizonRec, DateTimeKind.Utc)
        p_dateFinHorizonRec = DateTime.SpecifyKind(p_dateFinHorizonRec, DateTimeKind.Utc)

    End Sub

    ''' <summary>
    ''' Runs only when the Rdv type is configured, and returns True otherwise. It creates
    ''' m_dataAgenda for Agenda_Evenement, then passes every row of two filtered views of the event
    ''' table to f_IsSynchronize. A failed row makes the result False, but the remaining rows are
    ''' still processed.
    ''' </summary>
    Private Function f_IsOutrloook() As Boolean

        If m_config_synchro.TypeEvt.HasFlag(eTypeEvt.Rdv) Then

            ' A disabled recurrence setting is only journaled; it does not stop the
            ' synchronisation.
            If m_config_synchro.Synchroniser_Rdv_Rec = False Then
                m_Journal.AjouterInfo(t.bdy("", 63369))
            End If

            Dim returnValue As Boolean = True
            m_dataAgenda = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, oDataBase, eSchemaTable.Agenda_Evenement)
            m_Journal.AjouterInfo(t.bdy("", 57758))
            Dim vDataviewIcalToReflex As New DataView(m_synchroEvtArray.dtEvenement)
            vDataviewIcalToReflex.RowFilter = String.Format(t.bdy("", 62668), m_synchroEvtArray.dtEvenement.id_tableColumn.ColumnName, CShort(eSchemaTable.Agenda_Evenement))

            vDataviewIcalToReflex.Sort = t.bdy("", 61043)

            For Each dvrow As DataRowView In vDataviewIcalToReflex
                If Not f_IsSynchronize(DirectCast(dvrow.Row, dtEvenementRow)) Then
                    returnValue = False
                End If
            Next

            m_Journal.AjouterInfo(t.bdy("", 59702))

            ' Only the filter changes for the second pass; the sort set earlier still applies.
            vDataviewIcalToReflex.RowFilter = String.Format(t.bdy("", 57417), m_synchroEvtArray.dtEvenement.id_tableColumn.ColumnName, CShort(eSchemaTable.Agenda_Evenement))
            For Each dvrow As DataRowView In vDataviewIcalToReflex

                If Not f_IsSynchronize(DirectCast(dvrow.Row, dtEvenementRow)) Then
                    returnValue = False
                End If
            Next

            ' m_dataAgenda exists only while the loops run and is cleared before returning.
            m_dataAgenda = Nothing
            Return returnValue

        End If
        m_Journal.AjouterInfo(t.bdy("", 57624))
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as f_IsOutrloook, for the Tache type and Agenda_Evenement_Travail, with a
    ''' single filtered pass. A failed row makes the result False without stopping the loop, and the
    ''' method returns True when the type is not configured.
    ''' </summary>
    Private Function f_EDT() As Boolean
        If m_config_synchro.TypeEvt.HasFlag(eTypeEvt.Tache) Then

            Dim returnValue As Boolean = True
            m_dataAgenda = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, oDataBase, eSchemaTable.Agenda_Evenement_Travail)
            m_Journal.AjouterInfo(t.bdy("", 59263))
            Dim vDataviewIcalToReflex As New DataView(m_synchroEvtArray.dtEvenement)
            vDataviewIcalToReflex.RowFilter = String.Format(t.bdy("", 63681), m_synchroEvtArray.dtEvenement.id_tableColumn.ColumnName, CShort(eSchemaTable.Agenda_Evenement_Travail))

            vDataviewIcalToReflex.Sort = t.bdy("", 62204)

            For Each dvrow As DataRowView In vDataviewIcalToReflex
                If Not f_IsSynchronize(DirectCast(dvrow.Row, dtEvenementRow)) Then
                    returnValue = False
                End If
            Next

            m_dataAgenda = Nothing
            Return returnValue

        End If
        m_Journal.AjouterInfo(t.bdy("", 58133))
        Return True
    End Function
#End Region '     Proprietes
End Class
