Imports CalreVo.Kernel

Partial Public Class ClaAppLayer


#Region "Propriétés Privées Base de Données"

    ''' <summary>
    ''' Objet Base de Données
    ''' </summary>
    Private aaq As ReflexClient.DataLayer.claDataBaseClient

    ''' <summary>
    ''' Nom de la base de données
    ''' </summary>
    Private aaw As String

    ''' <summary>
    ''' Ancienne base de données
    ''' </summary>
    Private aaz As String

    ''' <summary>
    ''' Nouvelle Base de donnée
    ''' </summary>
    Private aba As String

    ''' <summary>
    ''' Ancien Dossier Devise de Sauvegarde des Bases de Données
    ''' </summary>
    Private abb As String

    ''' <summary>
    ''' Dossier de Sauvegarde
    ''' </summary>
    Private abc As String

    ''' <summary>
    ''' identifiant BaseRefExterne Pour Export
    ''' </summary>
    Private abd As Integer

    ''' <summary>
    ''' identifiant Environnement
    ''' </summary>
    Private abe As Integer

    ''' <summary>
    ''' Devise de Sauvegarde Des Bases
    ''' </summary>
    Private abf As String

    ''' <summary>
    ''' Dossier de Sauvegarde
    ''' </summary>
    Private abg As String

    Private abh As Boolean
    Private abi As String

    Private abj As Boolean
    Private abk As Boolean

    ''' <summary>
    ''' Nom de la table des ETAT Perso existante dans le dossier choisi
    ''' </summary>
    Private abl As String

    ''' <summary>
    ''' Nom de la table des Dossiers Perso existante dans le dossier choisi
    ''' </summary>
    Private abm As String
    Private abn As Boolean
    Private abo As Boolean
    Private abs As String

    ''' <summary>
    ''' date derniere sauvegarde demandée
    ''' </summary>
    Private abt As Date

    ''' <summary>
    ''' date derniere sauvegarde effectuée
    ''' </summary>
    Private abu As Date

    ''' <summary>
    ''' Indique si la dernière sauvegarde demandée a été réalisée
    ''' </summary>
    Private abv As Boolean

    ''' <summary>
    ''' Date d'activation du Cryptage des Données
    ''' </summary>
    Private abw As Date

    Private abx As Boolean

#End Region

#Region "Propriétés Privées Utilisateur"

    '-- Utilisateur --
    Private acb As Common.claUserBaseSettings

#End Region

#Region "Propriétés Privées TypeCube"

    Private acd As List(Of eTypeCube)

#End Region

#Region "Propriétés Privées Base Consolidation"

    ''' <summary>
    ''' True si la base est une base de consolidation
    ''' </summary>
    Private ach As Boolean

    ''' <summary>
    ''' True si la prise en compte des droits est activé
    ''' </summary>
    Private aci As Boolean

    ''' <summary>
    ''' True si la base est initialisée
    ''' </summary>
    Private acj As Boolean

    ''' <summary>
    ''' True si la base est déverrouillée pour la modification des paramètres de consolidation
    ''' </summary>
    Private acl As Boolean

    ''' <summary>
    ''' Type de Base de Consolidation
    ''' </summary>
    Private acn As eTypeBaseConsolidation

    ''' <summary>
    ''' Libellé de la barre de progression
    ''' </summary>
    Private aco As String

    ''' <summary>
    ''' Dernière valeur de la PROGRESSION de la barre de progression
    ''' </summary>
    Private acp As String

#End Region

#Region "Propriétés Privées Synchronisation"

    ''' <summary>
    ''' True si les statistiques sont disponibles, false sinon
    ''' </summary>
    Private acs As Boolean

    ' 05-04-2011 - ajouter cet événement pour appeler le refresh de la form principale

#End Region
#Region "Gestion des Dossiers Docs"
    Public Sub SupprimerDossiersMesDocuments(p_Nom_base As String)
        Try
            Dim Dossier As String
            Dossier = My.Computer.FileSystem.SpecialDirectories.MyDocuments & Utf8ToStr(57520) & ModTraduction.Textes.GetText(Asy.IdRes, Utf8ToStr(60951), Utf8ToStr(62235), New String() {})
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
        acp = CStr(p_Progression)
        aco = p_Libelle
        RaiseEvent RafraichirFenetreProgression()
    End Sub
#End Region


#Region "Méthodes Privées Base de Données"

    ''' <summary>
    ''' Sélectionne le dossier et lit ses paramètres de base de données
    ''' </summary>
    ''' <param name="p_Nom_Base"></param>
    Private Sub Selectionner_Dossier(p_Nom_Base As String)

        aaw = p_Nom_Base
        acs = aaq.DetermineStatsDispo()

        Select Case p_Nom_Base
            Case Utf8ToStr(61464)

                aaz = String.Empty 'ancienne base de données
                aba = String.Empty
                abb = String.Empty
                abc = String.Empty
                abn = False
                abo = False
                abe = CInt(Utf8ToStr(59604))
                abf = String.Empty
                abg = String.Empty
                abh = False
                abi = Utf8ToStr(58417)
                abj = False
                abk = False
                acd = New List(Of eTypeCube)
                ach = False
                aci = False
                acj = False
                acn = eTypeBaseConsolidation.Aucune
                abl = Utf8ToStr(59604)
                abm = Utf8ToStr(59604)
                abs = String.Empty
                abd = CInt(Utf8ToStr(59604))

            Case Else
                aaz = aaq.Registre.ReadKey(Utf8ToStr(58031), "")

                aba = aaq.Registre.ReadKey(Utf8ToStr(62146), Utf8ToStr(62597))

                abb = aaq.Registre.ReadKey(Utf8ToStr(60922), "")

                abc = aaq.Registre.ReadKey(Utf8ToStr(59861), "")

                abn = CBool(aaq.Registre.ReadKey(Utf8ToStr(57789), Utf8ToStr(60384)))
                abo = CBool(aaq.Registre.ReadKey(Utf8ToStr(59844), Utf8ToStr(58224)))

                If Me.acl = False Then
                    Definir_Options_Cube_Serveur()
                End If

                abd = aaq.Id_Base
                abe = aaq.Id_Env_Unique
                abl = aaq.Registre.ReadKey(Utf8ToStr(57428), Utf8ToStr(59604))
                abm = aaq.Registre.ReadKey(Utf8ToStr(58609), Utf8ToStr(59604))
                abs = aaq.Registre.ReadKey(Utf8ToStr(59012), "")
                abg = aaq.Registre.ReadKey(Utf8ToStr(58296), "")
                abh = CBool(aaq.Registre.ReadKey(Utf8ToStr(61001), Utf8ToStr(58224)))
                abi = aaq.Registre.ReadKey(Utf8ToStr(63217), Utf8ToStr(58417))
                abf = aaq.Registre.ReadKey(Utf8ToStr(57479), "")
                If String.IsNullOrEmpty(abf) Then
                    abf = abb
                End If

                If abn Then
                    Dim ValeurRegistre As String
                    ValeurRegistre = aaq.Registre.ReadKey(Utf8ToStr(60289), "")
                    If ValeurRegistre.Length > 0 Then
                        abj = CBool(ValeurRegistre)
                    Else
                        abj = acb.Pref_Synchronisation_ERP
                    End If
                Else
                    abj = False
                End If

                If abo Then
                    abk = CBool(aaq.Registre.ReadKey(Utf8ToStr(59395), Utf8ToStr(58224)))
                Else
                    abk = False
                End If

                If Me.acl = False Then
                    Detecter_Base_Consolidee()
                    Determiner_Base_Consolidation()
                    Determiner_Prise_Droit_Consolidation()
                End If

                abt = CDate(aaq.Registre.ReadKey(Utf8ToStr(63400), DateTimeTools.DateTimeToISO(Constantes.ctDATE_MIN)))
                abu = CDate(aaq.Registre.ReadKey(Utf8ToStr(62830), DateTimeTools.DateTimeToISO(Constantes.ctDATE_MIN)))
                abv = CBool(aaq.Registre.ReadKey(Utf8ToStr(57803), Utf8ToStr(60384)))
                abw = CDate(aaq.Registre.ReadKey(Utf8ToStr(62692), DateTimeTools.DateTimeToISO(Constantes.ctDATE_MIN)))
                abx = CBool(aaq.Registre.ReadKey(Utf8ToStr(58463), Utf8ToStr(60384)))

                acj = aaq.Base_Initialisee
        End Select


    End Sub

    ''' <summary>
    ''' Lit les paramètres de base de donnée du dossier client
    ''' </summary>
    ''' <param name="p_Nom_Base">Nom de la base de données</param>
    Private Sub Lire_Base_Parametre_Client(p_Nom_Base As String)
        aaw = p_Nom_Base
        aaz = aaq.Registre.ReadKey(Utf8ToStr(58388), "")
        aba = aaq.Registre.ReadKey(Utf8ToStr(60883), Utf8ToStr(58694))
        abc = aaq.Registre.ReadKey(Utf8ToStr(59561), "")
        abd = aaq.Id_Base
        abe = aaq.Id_Env_Unique
        abg = aaq.Registre.ReadKey(Utf8ToStr(57932), "")

        abh = CBool(aaq.Registre.ReadKey(Utf8ToStr(57747), Utf8ToStr(60765)))
        abl = aaq.Registre.ReadKey(Utf8ToStr(61130), Utf8ToStr(60906))
        abm = aaq.Registre.ReadKey(Utf8ToStr(58594), Utf8ToStr(60906))
        abs = aaq.Registre.ReadKey(Utf8ToStr(62540), "")
        abi = aaq.Registre.ReadKey(Utf8ToStr(63317), Utf8ToStr(62946))
        abf = aaq.Registre.ReadKey(Utf8ToStr(57802), "")

        If String.IsNullOrEmpty(abf) Then
            abb = aaq.Registre.ReadKey(Utf8ToStr(59425), "")
            abf = abb
        End If

        acj = aaq.Base_Initialisee
    End Sub
#End Region

#Region "Méthodes Base Consolidation"

    ''' <summary>
    ''' Détermine le type de base de consolidation
    ''' </summary>
    Public Sub Detecter_Base_Consolidee()
        If abo Then
            If abk Then
                acn = eTypeBaseConsolidation.Avancee
            Else
                acn = eTypeBaseConsolidation.Standard
            End If
        Else
            If Registre_Lire_Cle_ENV(Utf8ToStr(59821), Utf8ToStr(59304)) = Utf8ToStr(63436) Then
                acn = eTypeBaseConsolidation.Standard
            Else
                acn = eTypeBaseConsolidation.Aucune
            End If
        End If
    End Sub

    ''' <summary>
    ''' Détermine si la base est une base de consolidation
    ''' </summary>
    Private Sub Determiner_Base_Consolidation()
        ach = False
        If Table_Existe(eSchemaTable.CONSO_PARAMETRE) AndAlso Table_Existe(eSchemaTable.CONSO_SOCIETE) Then
            ach = True
        End If
    End Sub

    ''' <summary>
    ''' Détermine si la prise en compte des droits est activée
    ''' </summary>
    Private Sub Determiner_Prise_Droit_Consolidation()
        aci = False
        If Table_Existe(eSchemaTable.CONSO_DROIT_UTILISATEUR) AndAlso Table_Existe(eSchemaTable.CONSO_DROIT) AndAlso Table_Existe(eSchemaTable.CONSO_DROIT_GROUPE) AndAlso Table_Existe(eSchemaTable.CONSO_DROIT_SOCIETE) Then
            aci = True
        End If
    End Sub
#End Region


End Class
