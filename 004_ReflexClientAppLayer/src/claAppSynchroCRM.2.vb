Imports ReflexClient.Common
Imports ReflexClient.Common.dsAgenda
Imports ReflexClient.Common.dsAgenda.tt_agendaDataTable
Imports ReflexClient.Common.dsAgenda.tt_agendaRow
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel
Imports ReflexClient.Common.dsCRM
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports ClosedXML
Imports ReflexClient.Common.dsBase
Imports ReflexClient.Common.dsPaiementFacture
Imports ReflexClient.Common.dsSynchroCRM


Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    Private atl As String


    Public Function Tester_Connexion_Serveur(ByVal p_Tester_Disponibilite As Boolean, ByVal p_Charger_Environnements As Boolean) As Boolean 'RRR

        agRAZ()

        While True

            'Connexion au serveur
            _oBag.AddTraceIn(HstrClsMembrName)

            Dim vMessage As String = Loc.GetText(Asy.IdRes, "", "La tentative de connexion au serveur SQL contenant la base de données CRM a échouée. Impossible de synchroniser avec ce serveur.", New String() {})

            'Test connexion au serveur
            If agTester_Connexion_Serveur_SQL() = False Then
                atl = Loc.GetText(Asy.IdRes, "", "Accès à la base d'échange", New String() {}) & vbLf & _ErrorMsg & vbLf
                _oBag.AddTrace(String.Format("Erreur : {0}", _ErrorMsg), eTraceMode.TraceError)
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            If Srv_Host.ToLower.StartsWith(My.Computer.Name.ToLower) = False Then

                'Test connexion au serveur
                If CalreVo.Kernel.SystemTools.IsNetworkAvailable() = False Then

                    atl = Loc.GetText(Asy.IdRes, "", "Le réseau n'est pas accessible depuis votre poste, votre connexion au serveur SQL contenant la base de données CRM a échouée. Impossible de synchroniser avec ce serveur.", New String() {})
                    _oBag.AddTrace(String.Format("Erreur : {0}", "Pas de réseau"), eTraceMode.TraceError)
                    _oBag.AddTraceOut(HstrClsMembrName)
                    Tester_Connexion_Serveur = False
                    If Tester_Connexion_Serveur = False Then Exit Function

                End If

            End If

            'Test connexion au Serveur => OK
            If agTester_Connexion_Serveur() = False Then
                atl = Loc.GetText(Asy.IdRes, "", "Accès à la base d'échange", New String() {}) & vbLf & Loc.GetText(Asy.IdRes, "", "La tentative de connexion au serveur {0} a échouée. Impossible de synchroniser avec ce serveur.", New String() {m_oReflexDbServeur.Srv_Machine})
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            'Connexion à la base distante
            If m_oReflexDbServeur.DetermineBaseServeurInitialisee() = False Then
                atl = Loc.GetText(Asy.IdRes, "", "La tentative de connexion à la base SQL a échouée. Impossible de synchroniser avec cette base.", New String() {})
                agDeconnecter_Serveur()
                _oBag.AddTrace(String.Format("Erreur : {0}", "Echec connexion" & m_oReflexDbServeur.ErrorMsg), eTraceMode.TraceError)
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            If p_Tester_Disponibilite AndAlso m_oReflexDbServeur.Srv_Enabled = False Then
                atl = Loc.GetText(Asy.IdRes, "", "Accès à la base d'échange", New String() {}) & vbLf & Loc.GetText(Asy.IdRes, "", "Cette base SQL en cours de synchronisation a été rendue non disponible par son administrateur, veuillez contacter votre administrateur informatique.", New String() {})
                agDeconnecter_Serveur()
                _oBag.AddTrace(String.Format("Erreur : {0}", "Datase non disponible"), eTraceMode.TraceError)
                _oBag.AddTraceOut(HstrClsMembrName)
                Tester_Connexion_Serveur = False
                If Tester_Connexion_Serveur = False Then Exit Function
            End If

            'Contrôle des versions SQL
            agControler_Versions()
            agInitialiser_Serveur()

            If p_Charger_Environnements Then agCharger_Environnements()

            'Déconnexion de la base
            agDeconnecter_Serveur()

            Exit While
        End While

        _oBag.AddTraceOut(HstrClsMembrName)

        'Test retour critère bon fonctionnement
        Return True

    End Function

    Public Function Controler_Version_Serveur() As Boolean

        agRAZ()

        While True

            If agControler_Version_Serveur() = False Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "La base SQL sur le serveur", New String() {}) & vbLf & _ErrorMsg
                Controler_Version_Serveur = False
                If Controler_Version_Serveur = False Then Exit Function
            End If

            If agControler_Version_Client() = False Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "ReflexMSC PocketPC ou une librairie système externe", New String() {}) & vbLf & _ErrorMsg
                Controler_Version_Serveur = False
                If Controler_Version_Serveur = False Then Exit Function
            End If

            If agMettre_A_Jour_Version_SQL() = False Then
                If m_oReflexDbServeur.Srv_Machine.ToLower <> Environment.MachineName.ToLower Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "Cette base {0} est sur un serveur {1} dont la version est plus récente que la votre, et que vous avez déclarée accessible.", New String() {m_oReflexDbServeur.Srv_DataBaseName, m_oReflexDbServeur.Srv_Machine})
                Else
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "La base de données SQL {0} est sur ce poste local, et la version détectée est plus récente que la votre, et que vous avez déclarée accessible", New String() {m_oReflexDbServeur.Srv_DataBaseName})
                End If
                _ErrorMsg &= Environment.NewLine & Loc.GetText(Asy.IdRes, "", "Pour mettre à jour il faut changer la déclaration d'accessibilité de vos bases SQL sur les postes des autres utilisateurs.", New String() {})
                agDeconnecter_Serveur()
                Controler_Version_Serveur = False
                If Controler_Version_Serveur = False Then Exit Function
            End If

            Exit While
        End While

        'Quitte scans fichiers
        agDeconnecter_Serveur()

        'Test retour critère bon fonctionnement
        Return True

    End Function


    Public Function Existe_Base_ERP() As Boolean

        Existe_Base_ERP = False

        Dim ldst_base0 As New dsBase0
        Call m_oReflexDbServeur.Fill_Liste_Base(ldst_base0)

        For Each l_row_base As dsBase0.crmx_baseRow In ldst_base0.crmx_base.Rows
            If l_row_base.type_client <> cst_base_client And l_row_base.actif Then
                Existe_Base_ERP = True
                Exit For
            End If
        Next

    End Function


End Class
