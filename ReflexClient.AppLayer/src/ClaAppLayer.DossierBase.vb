Imports CalreVo.Kernel

Partial Public Class ClaAppLayer


#Region "Propriétés Privées Base de Données"



    ''' <summary>
    ''' Ancienne base de données
    ''' </summary>
    Private m_AncienneBase As String

    ''' <summary>
    ''' Nouvelle Base de donnée
    ''' </summary>
    Private m_NouvelleBase As String

    ''' <summary>
    ''' Ancien Dossier Devise de Sauvegarde des Bases de Données
    ''' </summary>
    Private m_AncienneDeviseSauvegarde As String

    ''' <summary>
    ''' Dossier de Sauvegarde
    ''' </summary>
    Private abc As String



    ''' <summary>
    ''' Devise de Sauvegarde Des Bases
    ''' </summary>
    Private m_DeviseSauvegarde As String

    ''' <summary>
    ''' Dossier de Sauvegarde
    ''' </summary>
    Private abg As String

    Private abh As Boolean
    Private abi As String

    Private m_PasserelleConsolidation As Boolean


    Private abs As String

    ''' <summary>
    ''' date derniere sauvegarde demandée
    ''' </summary>
    Private m_DateDerniereSauvegardeDemandee As Date

    ''' <summary>
    ''' date derniere sauvegarde effectuée
    ''' </summary>
    Private m_DateDerniereSauvegardeEffectuee As Date

    ''' <summary>
    ''' Indique si la dernière sauvegarde demandée a été réalisée
    ''' </summary>
    Private m_DerniereSauvegardeRealisee As Boolean

    ''' <summary>
    ''' Date d'activation du Cryptage des Données
    ''' </summary>
    Private m_DateActivationCryptage As Date

    Private abx As Boolean

#End Region

#Region "Propriétés Privées Utilisateur"

    '-- Utilisateur --

#End Region

#Region "Propriétés Privées TypeCube"


#End Region

#Region "Propriétés Privées Base Consolidation"

    ''' <summary>
    ''' True si la base est une base de consolidation
    ''' </summary>
    Private m_EstBaseConsolidation As Boolean

    ''' <summary>
    ''' True si la prise en compte des droits est activé
    ''' </summary>
    Private m_PriseDroitsConsolidation As Boolean


    ''' <summary>
    ''' True si la base est déverrouillée pour la modification des paramètres de consolidation
    ''' </summary>
    Private m_ConsolidationDeverrouillee As Boolean




#End Region

#Region "Propriétés Privées Synchronisation"


    ' 05-04-2011 - ajouter cet événement pour appeler le refresh de la form principale

#End Region
#Region "Gestion des Dossiers Docs"
    Public Sub SupprimerDossiersMesDocuments(p_Nom_base As String)
        Try
            Dim Dossier As String
            Dossier = My.Computer.FileSystem.SpecialDirectories.MyDocuments & Utf8ToStr(57520) & Loc.GetText(Asy.IdRes, Utf8ToStr(60951), Utf8ToStr(62235), New String() {})
            Dim Chemin As String = Dossier
            Chemin = Chemin & Utf8ToStr(61676) & p_Nom_base
            If (My.Computer.FileSystem.DirectoryExists(Chemin)) Then
                My.Computer.FileSystem.DeleteDirectory(Chemin, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End If
        Catch
        End Try
    End Sub
#End Region

#Region "Progression"
    ''' <summary>
    ''' Met à jour la progression (plafonnée à 100) et son libellé, puis demande le rafraîchissement de la fenêtre de progression
    ''' </summary>
    ''' <param name="p_Progression">Valeur de la progression</param>
    ''' <param name="p_Libelle">Libellé de la progression</param>
    Private Sub Rafraichir_Progression(p_Progression As Integer, p_Libelle As String)
        If p_Progression > 100 Then
            p_Progression = 100
        End If
        m_PourcentageProgression = CStr(p_Progression)
        m_EtatProgression = p_Libelle
        RaiseEvent RafraichirFenetreProgression()
    End Sub
#End Region


#Region "Méthodes Privées Base de Données"

    ''' <summary>
    ''' Sélectionne le dossier et lit ses paramètres de base de données
    ''' </summary>
    ''' <param name="p_Nom_Base"></param>
    Private Sub Selectionner_Dossier(p_Nom_Base As String)

        m_Nom_BaseClient = p_Nom_Base
        m_Stats_Dispo = m_DataBase.DetermineStatsDispo()

        Select Case p_Nom_Base
            Case Utf8ToStr(61464)

                m_AncienneBase = String.Empty 'ancienne base de données
                m_NouvelleBase = String.Empty
                m_AncienneDeviseSauvegarde = String.Empty
                abc = String.Empty
                m_Srv_Option_CRM = False
                m_Srv_Option_Consolidation = False
                m_Id_Env_Unique = CInt(Utf8ToStr(59604))
                m_DeviseSauvegarde = String.Empty
                abg = String.Empty
                abh = False
                abi = Utf8ToStr(58417)
                m_Cli_Sync_ERP = False
                m_PasserelleConsolidation = False
                m_Liste_Cube_Serveur = New List(Of eTypeCube)
                m_EstBaseConsolidation = False
                m_PriseDroitsConsolidation = False
                m_Base_Initialisee = False
                m_Type_Base_Consolidation = eTypeBaseConsolidation.Aucune
                m_Version_Base = Utf8ToStr(59604)
                m_Version_Base_Cube = Utf8ToStr(59604)
                abs = String.Empty
                m_Id_base = CInt(Utf8ToStr(59604))

            Case Else
                m_AncienneBase = m_DataBase.Registre.ReadKey(Utf8ToStr(58031), "")

                m_NouvelleBase = m_DataBase.Registre.ReadKey(Utf8ToStr(62146), Utf8ToStr(62597))

                m_AncienneDeviseSauvegarde = m_DataBase.Registre.ReadKey(Utf8ToStr(60922), "")

                abc = m_DataBase.Registre.ReadKey(Utf8ToStr(59861), "")

                m_Srv_Option_CRM = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(57789), Utf8ToStr(60384)))
                m_Srv_Option_Consolidation = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(59844), Utf8ToStr(58224)))

                If Me.m_ConsolidationDeverrouillee = False Then
                    Definir_Options_Cube_Serveur()
                End If

                m_Id_base = m_DataBase.Id_Base
                m_Id_Env_Unique = m_DataBase.Id_Env_Unique
                m_Version_Base = m_DataBase.Registre.ReadKey(Utf8ToStr(57428), Utf8ToStr(59604))
                m_Version_Base_Cube = m_DataBase.Registre.ReadKey(Utf8ToStr(58609), Utf8ToStr(59604))
                abs = m_DataBase.Registre.ReadKey(Utf8ToStr(59012), "")
                abg = m_DataBase.Registre.ReadKey(Utf8ToStr(58296), "")
                abh = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(61001), Utf8ToStr(58224)))
                abi = m_DataBase.Registre.ReadKey(Utf8ToStr(63217), Utf8ToStr(58417))
                m_DeviseSauvegarde = m_DataBase.Registre.ReadKey(Utf8ToStr(57479), "")
                If String.IsNullOrEmpty(m_DeviseSauvegarde) Then
                    m_DeviseSauvegarde = m_AncienneDeviseSauvegarde
                End If

                If m_Srv_Option_CRM Then
                    Dim ValeurRegistre As String
                    ValeurRegistre = m_DataBase.Registre.ReadKey(Utf8ToStr(60289), "")
                    If ValeurRegistre.Length > 0 Then
                        m_Cli_Sync_ERP = CBool(ValeurRegistre)
                    Else
                        m_Cli_Sync_ERP = m_UserBaseSettings.Pref_Synchronisation_ERP
                    End If
                Else
                    m_Cli_Sync_ERP = False
                End If

                If m_Srv_Option_Consolidation Then
                    m_PasserelleConsolidation = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(59395), Utf8ToStr(58224)))
                Else
                    m_PasserelleConsolidation = False
                End If

                If Me.m_ConsolidationDeverrouillee = False Then
                    Detecter_Base_Consolidee()
                    Determiner_Base_Consolidation()
                    Determiner_Prise_Droit_Consolidation()
                End If

                m_DateDerniereSauvegardeDemandee = CDate(m_DataBase.Registre.ReadKey(Utf8ToStr(63400), DateTimeTools.DateTimeToISO(Constantes.ctDATE_MIN)))
                m_DateDerniereSauvegardeEffectuee = CDate(m_DataBase.Registre.ReadKey(Utf8ToStr(62830), DateTimeTools.DateTimeToISO(Constantes.ctDATE_MIN)))
                m_DerniereSauvegardeRealisee = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(57803), Utf8ToStr(60384)))
                m_DateActivationCryptage = CDate(m_DataBase.Registre.ReadKey(Utf8ToStr(62692), DateTimeTools.DateTimeToISO(Constantes.ctDATE_MIN)))
                abx = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(58463), Utf8ToStr(60384)))

                m_Base_Initialisee = m_DataBase.Base_Initialisee
        End Select


    End Sub

    ''' <summary>
    ''' Lit les paramètres de base de donnée du dossier client
    ''' </summary>
    ''' <param name="p_Nom_Base">Nom de la base de données</param>
    Private Sub Lire_Base_Parametre_Client(p_Nom_Base As String)
        m_Nom_BaseClient = p_Nom_Base
        m_AncienneBase = m_DataBase.Registre.ReadKey(Utf8ToStr(58388), "")
        m_NouvelleBase = m_DataBase.Registre.ReadKey(Utf8ToStr(60883), Utf8ToStr(58694))
        abc = m_DataBase.Registre.ReadKey(Utf8ToStr(59561), "")
        m_Id_base = m_DataBase.Id_Base
        m_Id_Env_Unique = m_DataBase.Id_Env_Unique
        abg = m_DataBase.Registre.ReadKey(Utf8ToStr(57932), "")

        abh = CBool(m_DataBase.Registre.ReadKey(Utf8ToStr(57747), Utf8ToStr(60765)))
        m_Version_Base = m_DataBase.Registre.ReadKey(Utf8ToStr(61130), Utf8ToStr(60906))
        m_Version_Base_Cube = m_DataBase.Registre.ReadKey(Utf8ToStr(58594), Utf8ToStr(60906))
        abs = m_DataBase.Registre.ReadKey(Utf8ToStr(62540), "")
        abi = m_DataBase.Registre.ReadKey(Utf8ToStr(63317), Utf8ToStr(62946))
        m_DeviseSauvegarde = m_DataBase.Registre.ReadKey(Utf8ToStr(57802), "")

        If String.IsNullOrEmpty(m_DeviseSauvegarde) Then
            m_AncienneDeviseSauvegarde = m_DataBase.Registre.ReadKey(Utf8ToStr(59425), "")
            m_DeviseSauvegarde = m_AncienneDeviseSauvegarde
        End If

        m_Base_Initialisee = m_DataBase.Base_Initialisee
    End Sub
#End Region

#Region "Tables de la base"

    ''' <summary>La table existe dans la base client courante (elle peut être comptée).</summary>
    Private Function Table_Existe(ByVal p_Table As eSchemaTable) As Boolean
        Dim l_Nom As String = m_DataBase.Schema.Get_NomTable(p_Table)
        If String.IsNullOrEmpty(l_Nom) Then Return False
        Return New DataLayer.claDataGenerique(0, m_DataBase).Count_NbEnr_Table(l_Nom)
    End Function

#End Region

#Region "Méthodes Base Consolidation"

    ''' <summary>
    ''' Détermine le type de base de consolidation
    ''' </summary>
    Public Sub Detecter_Base_Consolidee()
        If m_Srv_Option_Consolidation Then
            If m_PasserelleConsolidation Then
                m_Type_Base_Consolidation = eTypeBaseConsolidation.Avancee
            Else
                m_Type_Base_Consolidation = eTypeBaseConsolidation.Standard
            End If
        Else
            If Registre_Lire_Cle_ENV(Utf8ToStr(59821), Utf8ToStr(59304)) = Utf8ToStr(63436) Then
                m_Type_Base_Consolidation = eTypeBaseConsolidation.Standard
            Else
                m_Type_Base_Consolidation = eTypeBaseConsolidation.Aucune
            End If
        End If
    End Sub

    ''' <summary>
    ''' Détermine si la base est une base de consolidation
    ''' </summary>
    Private Sub Determiner_Base_Consolidation()
        m_EstBaseConsolidation = False
        If Table_Existe(eSchemaTable.CONSO_PARAMETRE) AndAlso Table_Existe(eSchemaTable.CONSO_SOCIETE) Then
            m_EstBaseConsolidation = True
        End If
    End Sub

    ''' <summary>
    ''' Détermine si la prise en compte des droits est activée
    ''' </summary>
    Private Sub Determiner_Prise_Droit_Consolidation()
        m_PriseDroitsConsolidation = False
        If Table_Existe(eSchemaTable.CONSO_DROIT_UTILISATEUR) AndAlso Table_Existe(eSchemaTable.CONSO_DROIT) AndAlso Table_Existe(eSchemaTable.CONSO_DROIT_GROUPE) AndAlso Table_Existe(eSchemaTable.CONSO_DROIT_SOCIETE) Then
            m_PriseDroitsConsolidation = True
        End If
    End Sub
#End Region


End Class
