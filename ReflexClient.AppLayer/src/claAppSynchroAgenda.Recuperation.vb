Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports CalreVo.Kernel
Imports CalreVo.Sync

Partial Public Class claAppSynchroAgenda
     Inherits claAppRoot


#Region "Declaration des variables"

    ''' <summary>
    ''' Events searched by organiser uid and by date window below. It must be filled before these
    ''' methods run, since Find or FindAll on Nothing throws.
    ''' </summary>
    Private _lstEvtPurge As List(Of CalreVo.Sync.CalendarEvent)
    ''' <summary>
    ''' AjouterRdvOutlook appends Rdv_Recur events here, and ReccupererEvtAgenda searches it by
    ''' ICalUid when the purged list gives no date match.
    ''' </summary>
    Private _lstEvtMAJ As List(Of CalreVo.Sync.CalendarEvent)
#End Region



#Region "Récupération d'un événement Reflex dans la liste des événements purgés par Outlook"

    ''' <summary>
    ''' Récupération d'un événement Reflex dans la liste des événements purgés par Outlook
    ''' </summary>
    Private Function ReccupererEvtPurge(ByVal x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow) As CalreVo.Sync.CalendarEvent

        Dim giObjet As CalreVo.Sync.CalendarEvent

        ' Matching is case-insensitive through ToUpper on both sides, and the first event whose
        ' organiser uid equals the row's agenda_uid_orga is taken. A log line is written whether
        ' or not it is found. When it is not found and ModeTrace_Agenda is on, that message also
        ' carries the uid.
        giObjet = _lstEvtPurge.Find(Function(oObjet As CalreVo.Sync.CalendarEvent) oObjet.IcalUidOrganisateur.ToUpper = x.agenda_uid_orga.ToUpper)

        If giObjet Is Nothing Then
            If _oBag.GlobalInfo.ModeTrace_Agenda Then
                m_Journal.AjouterInfo(t.bdy("", 59199) & ObjetEtatennuiAffichageCourt(x) + String.Format(t.bdy("", 63375), m_libelle_source, x.agenda_uid_orga))
            Else
                m_Journal.AjouterInfo(t.bdy("", 59199) & ObjetEtatennuiAffichageCourt(x) + String.Format(t.bdy("", 62205), m_libelle_source))
            End If
        Else
            m_Journal.AjouterInfo(t.bdy("", 59199) & ObjetEtatennuiAffichageCourt(x) + String.Format(t.bdy("", 59495), m_libelle_source))
        End If

        Return giObjet

    End Function

#End Region

#Region "Récupération d'un participant dans la liste des participants de la réunion"

    ''' <summary>
    ''' Récupération d'un participant dans la liste des participants de la réunion
    ''' </summary>
    Private Function ReccupererParticipant(ByVal x As CalreVo.Sync.CalendarEvent, ByVal strAdrMailParticipant As String) As CalreVo.Sync.claParticipant

        ' Case-insensitive match on the email address through ToUpper. Returns the first matching
        ' participant, or Nothing when none matches.
        Return x.ListeParticipant.Find(Function(oObjet As CalreVo.Sync.claParticipant) oObjet.AdresseEmail.ToUpper = strAdrMailParticipant.ToUpper)

    End Function

#End Region

#Region "Récupération du périmètre correspondant au titre d'un événement"

    ''' <summary>
    ''' Récupération du périmètre correspondant au titre d'un événement
    ''' </summary>
    Private Function ReccupererPerimetreEvt(ByVal x As CalreVo.Sync.CalendarEvent, ByVal eTypeEvtSync As eTypeEvt, ByVal oListPerim As List(Of Tuple(Of Integer, String, Byte))) As Integer

        ' Returns Item1 of the first tuple whose key matches the title, or -1. Title and key are
        ' both trimmed, lower-cased and passed through Remplacer_Caracteres_Accentues before any
        ' comparison.
        Dim giIndex As Integer = -1
        Dim gbFlagPerimOK As Boolean

        Dim gsSujet As String = x.Titre.Trim.ToLower

        gsSujet = StringTools.Remplacer_Caracteres_Accentues(gsSujet)

        For Each item As Tuple(Of Integer, String, Byte) In oListPerim

            ' Both are reset for each tuple, so a previous tuple's match or delimiter flag never
            ' carries into the next.
            giIndex = -1
            gbFlagPerimOK = False

            Dim gsKeyPerim As String
            gsKeyPerim = item.Item2.Trim.ToLower
            gsKeyPerim = StringTools.Remplacer_Caracteres_Accentues(gsKeyPerim)

            ' When the key both starts and ends with the same fixed text, one character is cut
            ' from each end and the rest is used as a regular-expression fragment. For example, a
            ' 5-character key keeps its middle 3. Keys shorter than 3 characters, or blank inside,
            ' are skipped.
            If gsKeyPerim.StartsWith(t.bdy("", 59813)) Then
                If gsKeyPerim.EndsWith(t.bdy("", 59813)) Then
                    If gsKeyPerim.Length < 3 Then Continue For
                    gsKeyPerim = gsKeyPerim.Substring(1, gsKeyPerim.Length - 2)
                    If gsKeyPerim.Trim.Length = 0 Then Continue For
                    gbFlagPerimOK = True
                End If
            End If

            ' Item3 picks the mode: 1 starts-with, 2 contains, 3 ends-with. Undelimited keys use
            ' plain string tests, while delimited ones use a Regex built from the key between two
            ' fixed texts. Any other Item3 value leaves giIndex at -1, so that tuple never
            ' matches.
            Select Case item.Item3
                Case 1 ' Exacte
                    If gbFlagPerimOK Then
                        Dim gsFiltreExacte = t.bdy("", 63589) & gsKeyPerim & t.bdy("", 60018)
                        Dim oRegex_Exacte = New System.Text.RegularExpressions.Regex(gsFiltreExacte)
                        giIndex = If(oRegex_Exacte.IsMatch(gsSujet), item.Item1, -1)
                    Else
                        If (gsSujet.StartsWith(gsKeyPerim)) Then giIndex = item.Item1
                    End If
                Case 2 ' Tout contient 
                    If gbFlagPerimOK Then
                        Dim gsFiltreTout = t.bdy("", 58120) & gsKeyPerim & t.bdy("", 60018)
                        Dim oRegex_Perimetre = New System.Text.RegularExpressions.Regex(gsFiltreTout)
                        giIndex = If(oRegex_Perimetre.IsMatch(gsSujet), item.Item1, -1)
                    Else
                        If (gsSujet.Contains(gsKeyPerim)) Then giIndex = item.Item1
                    End If
                Case 3 ' Finit par
                    If gbFlagPerimOK Then
                        Dim gsFiltreEndWith = t.bdy("", 58120) & gsKeyPerim & t.bdy("", 63462)
                        Dim oRegex_Perimetre = New System.Text.RegularExpressions.Regex(gsFiltreEndWith)
                        giIndex = If(oRegex_Perimetre.IsMatch(gsSujet), item.Item1, -1)
                    Else
                        If (gsSujet.EndsWith(gsKeyPerim)) Then giIndex = item.Item1
                    End If
            End Select

            ' The first matching tuple ends the loop either way. A recurring event whose type is
            ' not Rdv, or one that Evt_SansImportSansExport flags, returns -1 with a log line
            ' rather than trying later tuples.
            If giIndex > -1 Then

                If x.EstRecurrence AndAlso (eTypeEvtSync <> eTypeEvt.Rdv) Then
                    AjouterInfo_Journal(t.bdy("", 57638) & ObjetEtatennuiAffichageCourt(x) & String.Format(t.bdy("", 62991), eTypeEvtSync.ToString))
                    Return -1

                Else
                    Dim gbNullable As Boolean = False
                    Dim giTypeEvt = ObtbTypeFonction(eTypeEvtSync, gbNullable)

                    If Evt_SansImportSansExport(giTypeEvt, x) Then
                        m_Journal.AjouterInfo(t.bdy("", 57638) & ObjetEtatennuiAffichageCourt(x) & String.Format(t.bdy("", 58830), eTypeEvtSync.ToString))
                        Return -1
                    End If
                End If

                Return giIndex
            End If
        Next

        Return -1

    End Function

#End Region

#Region "Récupération d'un événement Outlook"

    ''' <summary>
    ''' Récupération d'un événement Outlook
    ''' </summary>
    Private Function ReccupererEvtAgenda(ByVal x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow, ByVal strAdrMailResponsable As String, ByRef oEvt As CalreVo.Sync.CalendarEvent) As Boolean

        Dim gbRet As Boolean = False
        Dim grcListeEvts As List(Of CalreVo.Sync.CalendarEvent)

        ' oEvt is reset first, so it stays Nothing unless it is assigned below.
        oEvt = Nothing
        strAdrMailResponsable = strAdrMailResponsable.ToLower

        ' Only purged events lying wholly inside the row's window count. For a row from 9:00 to
        ' 11:00, an event from 9:30 to 10:30 qualifies but one from 8:30 to 10:00 does not.
        grcListeEvts = _lstEvtPurge.FindAll(Function(oObjet As CalreVo.Sync.CalendarEvent) oObjet.DateDebUtc >= x.date_debut AndAlso oObjet.DateFinUtc <= x.date_fin)

        ' Returns True whenever the window holds any event, even if evt_Find already knows every
        ' one of them and oEvt stays Nothing. Only when the window is empty is _lstEvtMAJ searched
        ' by organiser uid; that search sets just the Boolean and never oEvt.
        If grcListeEvts.Count > 0 Then
            gbRet = True
            For Each goEvt As CalreVo.Sync.CalendarEvent In grcListeEvts
                If evt_Find(goEvt.ICalUid) Is Nothing Then
                    oEvt = goEvt
                    Exit For
                End If
            Next
        Else
            grcListeEvts = _lstEvtMAJ.FindAll(Function(oObjet As CalreVo.Sync.CalendarEvent) oObjet.ICalUid = x.agenda_uid_orga)
            If grcListeEvts.Count > 0 Then gbRet = True
        End If

        Return gbRet

    End Function

#End Region

#Region "Ajouter une reunion Reflex dans Outlook"

    ''' <summary>
    ''' Ajouter une reunion Reflex dans Outlook
    ''' </summary>
    Private Function AjouterRdvOutlook(ByVal x As ReflexClient.Common.dsAgendaEvt2.dtEvenementRow, ByVal strAdrMailRespoDeRDV As String) As Boolean

        Dim gsMsgErr As String = ""
        Dim goEvt As New CalreVo.Sync.CalendarEvent
        Dim giTypeEnvoi = eTypeEvt.Rdv
        ' The send type defaults to Rdv, and a row whose occurrence flag is False switches it to
        ' Rdv_Recur. This choice only changes the final step after a successful add.
        If Not x.occurrence Then giTypeEnvoi = eTypeEvt.Rdv_Recur

        Dim gbRet As Boolean
        ' Both dates are relabelled as UTC with DateTime.SpecifyKind, which changes the Kind
        ' without converting the value.
        gbRet = goEvt.Initialiser(Nothing, evt_txtSujet(x), x.description, DateTime.SpecifyKind(x.date_debut, DateTimeKind.Utc), DateTime.SpecifyKind(x.date_fin, DateTimeKind.Utc), x.lieu, x.journee_entiere, ObtListTypeEvt(x.id_table, x.occurrence), True, gsMsgErr, strAdrMailRespoDeRDV, Nothing, Nothing, False)
        If Not gbRet Then
            ' Initialiser's own message is logged only when it is not blank, and a generic failure
            ' line always follows it.
            If Not gsMsgErr Is Nothing AndAlso Not String.IsNullOrWhiteSpace(gsMsgErr) Then
                m_Journal.AjouterInfo(gsMsgErr)
            End If
            m_Journal.AjouterInfo(t.bdy("", 61167) & ObjetEtatennuiAffichageCourt(x) & String.Format(t.bdy("", 59425), m_libelle_source))
            Return False
        End If

        If x.id_table = eSchemaTable.crmd_rdv Then

            Dim gList As New List(Of claParticipant)
            ' Participants are copied only for crmd_rdv rows. Failing to copy them aborts the
            ' whole send, whereas a single participant refused by AjouterParticipant is only
            ' logged and skipped.
            If Not evt_Copier_Participants(x, gList) Then
                m_Journal.AjouterInfo(t.bdy("", 61167) & ObjetEtatennuiAffichageCourt(x) & t.bdy("", 57428))
                Return False
            Else
                If gList.Count > 0 Then
                    For Each oParticipant In gList
                        If Not goEvt.AjouterParticipant(oParticipant) Then
                            m_Journal.AjouterInfo(t.bdy("", 61167) & ObjetEtatennuiAffichageCourt(x) & String.Format(t.bdy("", 63705), oParticipant.AdresseEmail))
                            Continue For
                        End If
                    Next
                End If
            End If

        End If

        Try
            ' When AjouterEvt returns False, MsgLog is logged and the method stops before
            ' MAJAgendaRDV, so the row is not updated.
            If Not m_synchroAgenda.AjouterEvt(goEvt, True) Then
                m_Journal.AjouterInfo(t.bdy("", 61167) & ObjetEtatennuiAffichageCourt(x) & t.bdy("", 61689))
                m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
                Return False
            End If

            MAJAgendaRDV(x, goEvt)

            ' Rdv sends are logged at once. Rdv_Recur events are instead appended to _lstEvtMAJ,
            ' where ReccupererEvtAgenda can later find them by ICalUid.
            Select Case giTypeEnvoi
                Case eTypeEvt.Rdv
                    m_Journal.AjouterInfo(t.bdy("", 58828) & ObjetEtatennuiAffichageCourt(x) & String.Format(t.bdy("", 59361), m_libelle_source))
                Case eTypeEvt.Rdv_Recur
                    _lstEvtMAJ.Add(goEvt)
            End Select

        Catch ex As Exception
            m_Journal.AjouterInfo(ex.Message)
            AjouterInfo_Journal(t.bdy("", 61167) & String.Format(t.bdy("", 59497), x.id_enreg))
            Return False
        Finally
            ' Finally runs on every exit from the Try, including the Return False paths and the
            ' Catch, so a non-blank MsgLog is written in each case.
            If Not String.IsNullOrWhiteSpace(m_synchroAgenda.MsgLog) Then
                m_Journal.AjouterInfo(m_synchroAgenda.MsgLog)
            End If
        End Try
        Return True


    End Function


#End Region
    
End Class
