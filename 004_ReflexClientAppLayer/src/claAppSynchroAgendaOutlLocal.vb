Imports ReflexClient.Common
Imports CalreVo.Kernel
Imports CalreVo.Sync
Imports CalreVo.Sync.Outlook_Local

Partial Public Class claAppSynchroAgenda
    Inherits claAppRoot

#Region "Champs privés"

    Private _ISourceSyncAgendaAss As ISourceSyncAgenda
    Private _codeAccountExt As String

#End Region

#Region "Méthodes privés"

    Private Function ImporterPartic_Evt(ByVal pEvtSynchro As dsAgendaEvt2.dtEvenement_participRow, ByVal pCodeContactExt As String) As Boolean

        Dim bRet As Boolean

        If Not String.IsNullOrWhiteSpace(pCodeContactExt) Then

            Try

                If _ISourceSyncAgendaAss.SupprimerParticEvt(pEvtSynchro.dtEvenementRowParent.agenda_uid, pCodeContactExt, True) Then

                    _journal.AjouterInfo(vbCrLf & "Synchro agenda " & Obt_InfoEvt(pEvtSynchro.dtEvenementRowParent) & String.Format(" Suppr. particip. {0} dans Rdv {1} ({2})", pCodeContactExt, pEvtSynchro.id_rdv_particip, _codeAccountExt))

                Else

                    _journal.AjouterInfo(vbCrLf & "Synchro agenda " & Obt_InfoEvt(pEvtSynchro.dtEvenementRowParent) & String.Format(" Ajout suppr. Rdv {1} avec contact {0}", pCodeContactExt, pEvtSynchro.id_rdv_particip))

                    _journal.AjouterInfo(_ISourceSyncAgendaAss.MsgLog)

                    bRet = False

                    Return bRet

                End If

            Catch ex As Exception

                _journal.AjouterInfo(vbCrLf & "Synchro agenda " & Obt_InfoEvt(pEvtSynchro.dtEvenementRowParent) & String.Format(" Ajout suppr. Rdv {1} avec contact {0}", pCodeContactExt, pEvtSynchro.id_rdv_particip))

                _journal.AjouterInfo(_ISourceSyncAgendaAss.MsgLog)

                bRet = False

                Return bRet

            End Try

            If String.IsNullOrWhiteSpace(_ISourceSyncAgendaAss.MsgLog) = False Then

                _journal.AjouterInfo(vbCrLf & "Synchro agenda " & _ISourceSyncAgendaAss.MsgLog)

            End If

            bRet = True

        Else

            _journal.AjouterInfo(vbCrLf & "Synchro agenda " & Obt_InfoEvt(pEvtSynchro.dtEvenementRowParent) & String.Format(" identification contact impossible {0}", pEvtSynchro.id_rdv_particip))

            bRet = False

        End If

        Return bRet

    End Function

    ''' <summary>Obtient le type d'événement en fonction du type carnet d'adresse</summary>
    ''' <param name="pIDFonction">ID de la fonction</param>
    ''' <param name="pIsInitEvt">Prend la valeur True si c'est un initiateur de l'événement</param>
    ''' <returns>Type d'événement</returns>
    Private Function ObtListTypeEvt(ByVal pIDFonction As Int16, ByVal pIsInitEvt As Boolean) As eTypeEvt

        Select Case pIDFonction

            Case eSchemaTable.PERSO

                Return If(pIsInitEvt, eTypeEvt.Event_Particip_perso, eTypeEvt.Event_perso)

            Case eSchemaTable.STRUCTURE_JUR

                Return eTypeEvt.Event_struct_jur

            Case eSchemaTable.GROUPEMENT

                Return eTypeEvt.Event_groupement

            Case eSchemaTable.STRUCTURE_PHYSIK

                Return eTypeEvt.Event_struct_physik

            Case Else

                Return eTypeEvt.aucun

        End Select

    End Function

    ''' <summary>Obtient le type de fonction en fonction du type d'événement </summary>
    ''' <param name="pTypeEvt">Type d'événement</param>
    ''' <param name="pIsInitEvt">Prend la valeur True si c'est un initiateur de l'événement</param>
    ''' <returns>ID fonction</returns>
    Private Function ObtbTypeFonction(ByVal pTypeEvt As eTypeEvt, ByRef pIsInitEvt As Boolean) As Int16

        Dim typeFonc As eSchemaTable

        pIsInitEvt = False

        Select Case pTypeEvt

            Case eTypeEvt.Event_perso

                typeFonc = eSchemaTable.PERSO

            Case eTypeEvt.Event_Particip_perso

                typeFonc = eSchemaTable.PERSO

                pIsInitEvt = True

            Case eTypeEvt.Event_struct_jur

                typeFonc = eSchemaTable.STRUCTURE_JUR

            Case eTypeEvt.Event_groupement

                typeFonc = eSchemaTable.GROUPEMENT

            Case eTypeEvt.Event_struct_physik

                typeFonc = eSchemaTable.STRUCTURE_PHYSIK

            Case Else

                typeFonc = CInt(eTypeEvt.aucun)

        End Select

        Return typeFonc

    End Function

#End Region


#Region "Méthodes partagé"

    Public Shared Function Initialiser_Source_Syncronisation_Agenda(ByVal p_typeSource As eAgendaSource,
                                                                    ByVal p_configAgenda As claAppConfigSynchroAgenda,
                                                                    ByRef p_ret_sourceSync As ISourceSyncAgenda,
                                                                    ByRef p_ret_msgErr As String,
                                                                    Optional ByVal p_dateDebutHorizon As DateTime? = Nothing,
                                                                    Optional ByVal p_dateFinHorizon As DateTime? = Nothing,
                                                                    Optional ByVal p_dateDebutHorizonRec As DateTime? = Nothing,
                                                                    Optional ByVal p_dateFinHorizonRec As DateTime? = Nothing) As Boolean

        Dim strPrefixCategMail As String

        Try

            'Nouvelle source de synchronisation

            p_ret_sourceSync = Nothing

            p_ret_msgErr = ""

            Select Case p_typeSource

                Case eAgendaSource.google

                    'Google

                    If String.IsNullOrWhiteSpace(p_configAgenda.Email) Then

                        p_ret_msgErr = "Aucune adresse e-mail configurée pour la synchronisation de l'agenda"

                        Return False

                    End If

                    Dim sourceGoogle As Google.claSourceGoogle

                    If String.IsNullOrWhiteSpace(p_configAgenda.Id_Calend) Then

                        sourceGoogle = New Google.claSourceGoogle(p_configAgenda.Email)

                    Else

                        Dim clCalendGoogle = New CalreVo.Sync.claCalend(p_configAgenda.Id_Calend, p_configAgenda.Nom_Calend, p_configAgenda.est_Principal)

                        sourceGoogle = New Google.claSourceGoogle(p_configAgenda.Email, clCalendGoogle)

                        Dim listAttribCouleurGoogle = New List(Of Google.claAttributEvtCouleurGoogle)

                        listAttribCouleurGoogle.Add(New Google.claAttributEvtCouleurGoogle(Google.eCouleurEvtGoogle.peacock, eTypeEvt.Event_perso))

                        listAttribCouleurGoogle.Add(New Google.claAttributEvtCouleurGoogle(Google.eCouleurEvtGoogle.blueberry, eTypeEvt.Event_Particip_perso))

                        listAttribCouleurGoogle.Add(New Google.claAttributEvtCouleurGoogle(Google.eCouleurEvtGoogle.sage, eTypeEvt.Event_struct_physik))

                        listAttribCouleurGoogle.Add(New Google.claAttributEvtCouleurGoogle(Google.eCouleurEvtGoogle.flamingo, eTypeEvt.Event_struct_jur))

                        listAttribCouleurGoogle.Add(New Google.claAttributEvtCouleurGoogle(Google.eCouleurEvtGoogle.banana, eTypeEvt.Event_groupement))

                        sourceGoogle.ListAttribCouleur = listAttribCouleurGoogle

                    End If

                    If Not p_dateDebutHorizon Is Nothing AndAlso Not p_dateFinHorizon Is Nothing AndAlso Not p_dateDebutHorizonRec Is Nothing AndAlso Not p_dateFinHorizonRec Is Nothing Then

                        sourceGoogle.SetDatesHorizon(CDate(p_dateDebutHorizon), CDate(p_dateFinHorizon), CDate(p_dateDebutHorizonRec), CDate(p_dateFinHorizonRec))

                    End If

                    sourceGoogle.NomAppCli = "Reflex Client"

                    sourceGoogle.IdAppCli = "YOUR_GOOGLE_CLIENT_ID"

                    sourceGoogle.SecretAppCli = "YOUR_GOOGLE_CLIENT_SECRET"

                    sourceGoogle.TimeOutMsAuthUser = 120000

                    sourceGoogle.CheminStockageTokens = claXmlIniManager.Get_UserAppData_Path

                    p_ret_sourceSync = sourceGoogle


                Case eAgendaSource.outlook_local

                    'Outlook local

                    Dim sourceOutlookLocal As claSourceOutlookLocal

                    If String.IsNullOrWhiteSpace(p_configAgenda.Id_Mailbox) = False AndAlso String.IsNullOrWhiteSpace(p_configAgenda.Id_Calend) = False Then

                        Dim compteMail = New claCompteMailOutlook(p_configAgenda.Email, p_configAgenda.Id_Mailbox)

                        Dim calend = New claCalend(p_configAgenda.Id_Calend, p_configAgenda.Nom_Calend, p_configAgenda.est_Principal)

                        sourceOutlookLocal = New claSourceOutlookLocal(compteMail, calend)

                        Dim listCategMail = New List(Of claCategOutlookLocal)

                        strPrefixCategMail = "Reflex - "

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_bleu", "Bleu", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorBlue, eTypeEvt.Event_perso))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_violet", "Violet", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorPurple, eTypeEvt.Event_Particip_perso))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_vert", "Vert", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorGreen, eTypeEvt.Event_struct_physik))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_orange", "Orange", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorRed, eTypeEvt.Event_struct_jur))

                        listCategMail.Add(New claCategOutlookLocal(strPrefixCategMail & Loc.GetText(Asy.IdRes, "synch_catg_jaune", "Jaune", New String() {}), Microsoft.Office.Interop.Outlook.OlCategoryColor.olCategoryColorYellow, eTypeEvt.Event_groupement))

                        sourceOutlookLocal.ListeCateg = listCategMail

                    Else

                        'Outlook local - Pas de source mail associée définie - Utilisation du compte principal

                        sourceOutlookLocal = New claSourceOutlookLocal

                    End If

                    If Not p_dateDebutHorizon Is Nothing AndAlso Not p_dateFinHorizon Is Nothing AndAlso Not p_dateDebutHorizonRec Is Nothing AndAlso Not p_dateFinHorizonRec Is Nothing Then

                        sourceOutlookLocal.SetDatesHorizon(CDate(p_dateDebutHorizon), CDate(p_dateFinHorizon), CDate(p_dateDebutHorizonRec), CDate(p_dateFinHorizonRec))

                    End If

                    p_ret_sourceSync = sourceOutlookLocal

                Case Else

                    p_ret_sourceSync = Nothing

                    Return False

            End Select

            Return True


        Catch ex As Exception

            p_ret_msgErr = String.Format("Erreur de paramétrage de la synchronisation : {0}", ex.Message)

        End Try
    End Function

#End Region


End Class
