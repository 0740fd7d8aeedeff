Option Strict On
Option Explicit On
Imports ReflexClient.Common
Imports ReflexClient.DataLayer


Public Class claAppSchemaBase


    '---------------------------------------------------------------------------------------------------------------------------------------
    '   Constructeur
    '---------------------------------------------------------------------------------------------------------------------------------------
    Public Sub New()

        InitLibellesDefautDesTablesCube()

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------
    '   Définition des propriétés
    '---------------------------------------------------------------------------------------------------------------------------------------

    Private tTablesCube As Dictionary(Of Short, String)                 ' Dictionnaire Id_Table -> Nom_Table
    Private tLibellesTablesCube As Dictionary(Of Short, String)         ' Contient les tables à selectionner avec leur libellé personnalisable
    Private tLibellesTablesCubeDefaut As Dictionary(Of Short, String)   ' Contient les libellés par défaut des tables
    ReadOnly Property Tables As Dictionary(Of Short, String)

        Get
            Return Me.tTablesCube

        End Get

    End Property

    ReadOnly Property LibellesTables As Dictionary(Of Short, String)

        Get
            Return Me.tLibellesTablesCube

        End Get

    End Property
    '---------------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>Tables du cube (principales et annexes), sans les tables jumelles.</summary>
    Public Sub Init_TablesCube()

        Me.tTablesCube = New Dictionary(Of Short, String)

        For Each taSchemaTable As claSchemaTable In oDataBase.Schema.Tables.Values
            Select Case taSchemaTable.Domaine
                Case eSchemaDomaineBase.CUBE_Principal, eSchemaDomaineBase.CUBE_Annexe
                    Me.tTablesCube.Add(taSchemaTable.Id_Table, taSchemaTable.Nom_Table)
            End Select
        Next

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Init_TablesCube_Avec_Jumelles()

        ' ----- Initialisation de la table alimentée par le schéma

        Me.tTablesCube = New Dictionary(Of Short, String)

        Dim taSchemaTable As claSchemaTable

        For Each taSchemaTable In oDataBase.Schema.Tables.Values

            Select Case taSchemaTable.Domaine  'tous sauf fact et autres

                Case eSchemaDomaineBase.CUBE_Principal, eSchemaDomaineBase.CUBE_Annexe, eSchemaDomaineBase.CUBE_Jumelle

                    Me.tTablesCube.Add(taSchemaTable.Id_Table, taSchemaTable.Nom_Table)

            End Select

        Next

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Init_TablesCube_Annexes()

        Dim taSchemaTable As claSchemaTable

        ' ----- Initialisation de la table alimentée par le schéma

        Me.tTablesCube = New Dictionary(Of Short, String)

        For Each taSchemaTable In oDataBase.Schema.Tables.Values

            Select Case taSchemaTable.Domaine

                Case eSchemaDomaineBase.CUBE_Annexe

                    Me.tTablesCube.Add(taSchemaTable.Id_Table, taSchemaTable.Nom_Table)

            End Select

        Next

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Init_TablesCube_Annexes_Consolidables()

        Dim taSchemaTable As claSchemaTable

        ' ----- Initialisation de la table alimentée par le schéma

        Me.tTablesCube = New Dictionary(Of Short, String)

        For Each taSchemaTable In oDataBase.Schema.Tables.Values

            Select Case taSchemaTable.Domaine

                Case eSchemaDomaineBase.CUBE_Annexe

                    If Not taSchemaTable.Consolidable Then Continue For

                    Me.tTablesCube.Add(taSchemaTable.Id_Table, taSchemaTable.Nom_Table)

            End Select

        Next

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Init_TablesCube_Libelles_Annexes_Consolidables()

        Init_TablesCube_Annexes_Consolidables()

        tLibellesTablesCube = TrierLesTables(tTablesCube)

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------------------
    Private Sub InitLibellesDefautDesTablesCube()

        tLibellesTablesCubeDefaut = New Dictionary(Of Short, String)

        'edition fiche signa
        'personnalisation du libellé dans la liste déroulante
        'ajout du interdits ; bloquage ; alerte
        tLibellesTablesCubeDefaut.Add(57, Loc.GetText(Asy.IdRes, "Code Nom Table", ""))                   '"Szt_Code"
        tLibellesTablesCubeDefaut.Add(58, Loc.GetText(Asy.IdRes, "Intitulé Nom Table", ""))               '"Szt_Libelle"
        tLibellesTablesCubeDefaut.Add(59, Loc.GetText(Asy.IdRes, "Interdits Nom Table", ""))                   '"Interdits"
        tLibellesTablesCubeDefaut.Add(60, Loc.GetText(Asy.IdRes, "Blocages Nom Table", ""))                    '"Blocages"
        tLibellesTablesCubeDefaut.Add(61, Loc.GetText(Asy.IdRes, "Alertes Nom Table", ""))                      '"Alertes"
        tLibellesTablesCubeDefaut.Add(62, Loc.GetText(Asy.IdRes, "Ratios interdits Nom Table", ""))            '"Ratios interdits"
        tLibellesTablesCubeDefaut.Add(63, Loc.GetText(Asy.IdRes, "Ratios blocages Nom Table", ""))            '"Ratios blocages"
        tLibellesTablesCubeDefaut.Add(64, Loc.GetText(Asy.IdRes, "Ratios alertes Nom Table", ""))              '"Ratios alertes"
        tLibellesTablesCubeDefaut.Add(65, Loc.GetText(Asy.IdRes, "Devise Conso Nom Table", ""))             '"Devise de Consolidation"
        tLibellesTablesCubeDefaut.Add(66, Loc.GetText(Asy.IdRes, "Commentaire ICC Nom Table", ""))         '"Commentaire lié à l'ICC"
        tLibellesTablesCubeDefaut.Add(67, Loc.GetText(Asy.IdRes, "Ecart lié à l'ICC Nom Table", ""))        '"Valeurs des Ecarts d'ICC"
        tLibellesTablesCubeDefaut.Add(68, Loc.GetText(Asy.IdRes, "Champ nbre vers Nom Table", ""))           '"Champs de type Nombre provenant de VCD"
        tLibellesTablesCubeDefaut.Add(69, Loc.GetText(Asy.IdRes, "Champ tx vers Nom Table", ""))            '"Champs de type Tauc provenant de VCD"
        tLibellesTablesCubeDefaut.Add(70, Loc.GetText(Asy.IdRes, "Champs libres Nom Table", ""))             '"Champs libres (Texte) provenant de VCD"
        tLibellesTablesCubeDefaut.Add(71, Loc.GetText(Asy.IdRes, "% de détention Nom Table", ""))           '"% de Detention (TPC)"
        tLibellesTablesCubeDefaut.Add(72, Loc.GetText(Asy.IdRes, "Méthode de conso Nom Table", ""))        '"Méthode de conso (TPC)"
        tLibellesTablesCubeDefaut.Add(73, Loc.GetText(Asy.IdRes, "Totaux Nom Table", ""))                    '"Totaux"
        tLibellesTablesCubeDefaut.Add(74, Loc.GetText(Asy.IdRes, "Taux de Clôture Nom Table", ""))           '"Taux de Clôture (Tfi)"
        tLibellesTablesCubeDefaut.Add(79, Loc.GetText(Asy.IdRes, "Pourcentages Nom Table", ""))            '"Pourcentages (TCF)"
        tLibellesTablesCubeDefaut.Add(80, Loc.GetText(Asy.IdRes, "Groupe Fiscal Nom Table", ""))           '"Groupe Fiscal (TGF)"
        tLibellesTablesCubeDefaut.Add(81, Loc.GetText(Asy.IdRes, "Audit Nom Table", ""))                     '"Audit (TAU)"
        tLibellesTablesCubeDefaut.Add(82, Loc.GetText(Asy.IdRes, "Interco Nom Table", ""))                   '"Interco (TIC)"
        tLibellesTablesCubeDefaut.Add(83, Loc.GetText(Asy.IdRes, "Champs Libres Nom Table", "", CStr(1)))          '"Champs Libres 1..5 (Td)"
        tLibellesTablesCubeDefaut.Add(123, Loc.GetText(Asy.IdRes, "Champs Libres Nom Table", "", CStr(2)))            '"Champs Libres 1..5 (Td)"
        tLibellesTablesCubeDefaut.Add(124, Loc.GetText(Asy.IdRes, "Champs Libres Nom Table", "", CStr(3)))            '"Champs Libres 1..5 (Td)"
        tLibellesTablesCubeDefaut.Add(84, Loc.GetText(Asy.IdRes, "Postes coeff négatif Nom Table", ""))   '"Postes à coeff négatif (TFM)"
        tLibellesTablesCubeDefaut.Add(85, Loc.GetText(Asy.IdRes, "Termes des formules Nom Table", ""))    '"Termes des formules signa"
        tLibellesTablesCubeDefaut.Add(86, Loc.GetText(Asy.IdRes, "Interdits Nom Table", ""))              '"Interdits"
        tLibellesTablesCubeDefaut.Add(87, Loc.GetText(Asy.IdRes, "Blocages Nom Table", ""))               '"Blocages"
        tLibellesTablesCubeDefaut.Add(88, Loc.GetText(Asy.IdRes, "Alertes Nom Table", ""))                 '"Alertes"
        tLibellesTablesCubeDefaut.Add(89, Loc.GetText(Asy.IdRes, "Format de saisie Nom Table", ""))        '"Format de saisie"
        tLibellesTablesCubeDefaut.Add(90, Loc.GetText(Asy.IdRes, "Type de saisie Nom Table", ""))          '"Type de saisie"
        tLibellesTablesCubeDefaut.Add(91, Loc.GetText(Asy.IdRes, "Zéro plancher Nom Table", ""))          '"Zéro plancher"
        tLibellesTablesCubeDefaut.Add(92, Loc.GetText(Asy.IdRes, "Zéro plafond Nom Table", ""))           '"Zéro plafond"
        tLibellesTablesCubeDefaut.Add(93, Loc.GetText(Asy.IdRes, "Réévaluation Nom Table", ""))           '"Réévaluation"
        tLibellesTablesCubeDefaut.Add(94, Loc.GetText(Asy.IdRes, "Mode de calcul Nom Table", ""))         '"Mode de calcul"
        tLibellesTablesCubeDefaut.Add(95, Loc.GetText(Asy.IdRes, "Saisie par Nom Table", ""))             '"Saisie par"
        tLibellesTablesCubeDefaut.Add(96, Loc.GetText(Asy.IdRes, "Postes spéciaux Nom Table", ""))        '"Postes spéciaux"
        tLibellesTablesCubeDefaut.Add(97, Loc.GetText(Asy.IdRes, "Formules Nom Table", ""))               '"Formules signa"
        tLibellesTablesCubeDefaut.Add(98, Loc.GetText(Asy.IdRes, "Type du poste Nom Table", ""))         '"Type du poste"
        tLibellesTablesCubeDefaut.Add(99, Loc.GetText(Asy.IdRes, "Socles interdits Nom Table", ""))       '"Socles interdits"
        tLibellesTablesCubeDefaut.Add(110, Loc.GetText(Asy.IdRes, "Seuils significatifs Nom Table", ""))      '"Seuils significatifs"
        tLibellesTablesCubeDefaut.Add(111, Loc.GetText(Asy.IdRes, "Poste affectation Nom Table", ""))         '"Poste d'affectation"
        tLibellesTablesCubeDefaut.Add(112, Loc.GetText(Asy.IdRes, "Poste pouvoir conso Nom Table", ""))         '"Poste pouvoir de conso"
        tLibellesTablesCubeDefaut.Add(113, Loc.GetText(Asy.IdRes, "Répartition Nom Table", ""))                '"Répartition"
        tLibellesTablesCubeDefaut.Add(114, Loc.GetText(Asy.IdRes, "Catégorie Nom Table", ""))                 '"Catégorie"
        tLibellesTablesCubeDefaut.Add(115, Loc.GetText(Asy.IdRes, "Opération Nom Table", ""))                 '"Opération"
        tLibellesTablesCubeDefaut.Add(116, Loc.GetText(Asy.IdRes, "Totaux Nom Table", ""))                   '"Montants des TOTAUX"
        tLibellesTablesCubeDefaut.Add(117, Loc.GetText(Asy.IdRes, "Montants des tx clôture Nom Table", ""))     '"Montants des taux de clôture (fi)"
        tLibellesTablesCubeDefaut.Add(118, Loc.GetText(Asy.IdRes, "Pourcentages Nom Table", ""))            '"Pourcentages (CF)"
        tLibellesTablesCubeDefaut.Add(119, Loc.GetText(Asy.IdRes, "Groupes fiscaux Nom Table", ""))         '"Groupes fiscaux (TGF)"
        tLibellesTablesCubeDefaut.Add(120, Loc.GetText(Asy.IdRes, "Audit (TAU) Nom Table", ""))                '"Audit (TAU)"
        tLibellesTablesCubeDefaut.Add(121, Loc.GetText(Asy.IdRes, "Interco Nom Table", ""))                   '"Interco (TIC)"
        tLibellesTablesCubeDefaut.Add(122, Loc.GetText(Asy.IdRes, "Champs libres Nom Table", ""))           '"Champs libres 1..5 (Td)"
        tLibellesTablesCubeDefaut.Add(127, Loc.GetText(Asy.IdRes, "Poste d'impact Nom Table", ""))           '"Poste d'impact"
        tLibellesTablesCubeDefaut.Add(128, Loc.GetText(Asy.IdRes, "Sens du retraitement Nom Table", ""))      '"Sens du retraitement"
        tLibellesTablesCubeDefaut.Add(129, Loc.GetText(Asy.IdRes, "Type de COP Nom Table", "", CStr(1)))             '"Type de C.O.P (1/2)"
        tLibellesTablesCubeDefaut.Add(130, Loc.GetText(Asy.IdRes, "Type de COP Nom Table", "", CStr(2)))             '"Type de C.O.P (1/2)"
        tLibellesTablesCubeDefaut.Add(134, Loc.GetText(Asy.IdRes, "Poste contrôle Nom Table", ""))          '"Poste de controle"
        tLibellesTablesCubeDefaut.Add(135, Loc.GetText(Asy.IdRes, "Compte autorisé Nom Table", ""))          '"Compte autorisé"
        tLibellesTablesCubeDefaut.Add(136, Loc.GetText(Asy.IdRes, "Intitulé Nom Table", ""))               '"Intitulé"
        tLibellesTablesCubeDefaut.Add(137, Loc.GetText(Asy.IdRes, "Total des contreparties Nom Table", ""))  '"Total des contreparties"
        tLibellesTablesCubeDefaut.Add(138, Loc.GetText(Asy.IdRes, "Codes COP Nom Table", ""))               '"Codes COP"
        tLibellesTablesCubeDefaut.Add(139, Loc.GetText(Asy.IdRes, "Postes inter Nom Table", ""))             '"Postes interco"
        tLibellesTablesCubeDefaut.Add(140, Loc.GetText(Asy.IdRes, "Intitulé Poste inter Nom Table", ""))      '"Intitulé Poste Interco"
        tLibellesTablesCubeDefaut.Add(141, Loc.GetText(Asy.IdRes, "Sens Poste inter Nom Table", ""))          '"Sens Poste Interco"
        tLibellesTablesCubeDefaut.Add(142, Loc.GetText(Asy.IdRes, "Type de filiale Nom Table", ""))         '"Type de filiale"
        tLibellesTablesCubeDefaut.Add(143, Loc.GetText(Asy.IdRes, "Contreparties Nom Table", ""))           '"Contreparties"
        tLibellesTablesCubeDefaut.Add(144, Loc.GetText(Asy.IdRes, "Ecart de change Nom Table", ""))          '"Ecart de change"
        tLibellesTablesCubeDefaut.Add(145, Loc.GetText(Asy.IdRes, "Structure Nom Table", ""))              '"Structure"
        tLibellesTablesCubeDefaut.Add(151, Loc.GetText(Asy.IdRes, "Sous-totaux par Nom Table", ""))
        tLibellesTablesCubeDefaut.Add(152, Loc.GetText(Asy.IdRes, "Sur-totaux par Nom Table", ""))
        tLibellesTablesCubeDefaut.Add(75, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(1)))            '"Taux de Détention (axe Axx_1)"
        tLibellesTablesCubeDefaut.Add(76, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(2)))            '"Taux de Détention (axe Axx_2)"
        tLibellesTablesCubeDefaut.Add(77, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(3)))            '"Taux de Détention (axe Axx_3)"
        tLibellesTablesCubeDefaut.Add(78, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(4)))            '"Taux de Détention (axe Axx_4)"
        tLibellesTablesCubeDefaut.Add(154, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(5)))            '"Taux de Détention (axe Axx_5)"
        tLibellesTablesCubeDefaut.Add(155, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(6)))            '"Taux de Détention (axe Axx_6)"
        tLibellesTablesCubeDefaut.Add(156, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(7)))            '"Taux de Détention (axe Axx_7)"
        tLibellesTablesCubeDefaut.Add(157, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(8)))            '"Taux de Détention (axe Axx_8)"
        tLibellesTablesCubeDefaut.Add(158, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(9)))            '"Taux de Détention (axe Axx_9)"
        tLibellesTablesCubeDefaut.Add(159, Loc.GetText(Asy.IdRes, "Taux de détention Nom Table", "", CStr(10)))           '"Taux de Détention (axe Axx_10)"
        tLibellesTablesCubeDefaut.Add(146, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(1)))            '"Méthode de consolidation (axe Axx_1)"
        tLibellesTablesCubeDefaut.Add(147, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(2)))            '"Méthode de consolidation (axe Axx_2)"
        tLibellesTablesCubeDefaut.Add(148, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(3)))            '"Méthode de consolidation (axe Axx_3)"
        tLibellesTablesCubeDefaut.Add(149, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(4)))            '"Méthode de consolidation (axe Axx_4)"
        tLibellesTablesCubeDefaut.Add(160, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(5)))            '"Méthode de consolidation (axe Axx_5)"
        tLibellesTablesCubeDefaut.Add(161, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(6)))            '"Méthode de consolidation (axe Axx_6)"
        tLibellesTablesCubeDefaut.Add(162, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(7)))            '"Méthode de consolidation (axe Axx_7)"
        tLibellesTablesCubeDefaut.Add(163, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(8)))            '"Méthode de consolidation (axe Axx_8)"
        tLibellesTablesCubeDefaut.Add(164, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(9)))            '"Méthode de consolidation (axe Axx_9)"
        tLibellesTablesCubeDefaut.Add(165, Loc.GetText(Asy.IdRes, "Méthodes de conso Nom Table", "", CStr(10)))           '"Méthode de consolidation (axe Axx_10)"
        tLibellesTablesCubeDefaut.Add(167, Loc.GetText(Asy.IdRes, "Interdits Nom Table", ""))             '"Interdits"
        tLibellesTablesCubeDefaut.Add(168, Loc.GetText(Asy.IdRes, "Base Amortissable Nom Table", ""))      '"Base Amortissable"
        tLibellesTablesCubeDefaut.Add(169, Loc.GetText(Asy.IdRes, "Ecart sur montant Nom Table", ""))      '"Ecarts sur montant"
        tLibellesTablesCubeDefaut.Add(170, Loc.GetText(Asy.IdRes, "Ecart sur % d'intérêts Nom Table", ""))   '"Ecarts sur % d'intérêts"
        tLibellesTablesCubeDefaut.Add(171, Loc.GetText(Asy.IdRes, "Stock Titre Consolidé Nom Table", ""))  '"Stock Titre Consolidé"
        tLibellesTablesCubeDefaut.Add(172, Loc.GetText(Asy.IdRes, "Eliminations Nom Table", ""))           '"Eliminations"
        tLibellesTablesCubeDefaut.Add(173, Loc.GetText(Asy.IdRes, "Portage Nom Table", ""))               '"Portage"
        tLibellesTablesCubeDefaut.Add(174, Loc.GetText(Asy.IdRes, "Motif de passage Nom Table", ""))       '"Motif de passage"
        tLibellesTablesCubeDefaut.Add(175, Loc.GetText(Asy.IdRes, "Date de pivot Nom Table", ""))           '"Date de Pivot"
        tLibellesTablesCubeDefaut.Add(177, Loc.GetText(Asy.IdRes, "Constante Nom Table", ""))             '"Constante"
        tLibellesTablesCubeDefaut.Add(178, Loc.GetText(Asy.IdRes, "Dettes et créances Nom Table", ""))      '"Dettes et créances"
        tLibellesTablesCubeDefaut.Add(179, Loc.GetText(Asy.IdRes, "Nom fichier Nom Table", ""))            '"Nom fichier"
        tLibellesTablesCubeDefaut.Add(180, Loc.GetText(Asy.IdRes, "Donnée Nom Table", ""))                 '"Donnée"
        tLibellesTablesCubeDefaut.Add(181, Loc.GetText(Asy.IdRes, "Type de taux et devise Nom Table", ""))          '"Type de Taux et Devise"
        tLibellesTablesCubeDefaut.Add(182, Loc.GetText(Asy.IdRes, "Sous-totaux Nom Table", "", CStr(1)))         '"Sous-totaux 1..3"
        tLibellesTablesCubeDefaut.Add(183, Loc.GetText(Asy.IdRes, "Sous-totaux Nom Table", "", CStr(2)))         '"Sous-totaux 1..3"
    End Sub
    '---------------------------------------------------------------------------------------------------------------------------------------
    Private Function TrierLesTables(ByRef y_Tables As Dictionary(Of Short, String)) As Dictionary(Of Short, String)

        Dim laListeDeTrieTable As ListOfElement
        Dim laElement As claElement
        Dim laElement1 As KeyValuePair(Of Short, String)
        Dim aLibelleRef As String = Nothing
        Dim roRes As Dictionary(Of Short, String)
        Dim aformatNomLib As String

        ' ----- Initialisation de la table de trie
        laListeDeTrieTable = New ListOfElement
        ' ----- Initialisation de la table de retour
        roRes = New Dictionary(Of Short, String)
        aformatNomLib = ""

        For Each laElement1 In y_Tables

            If Not tLibellesTablesCubeDefaut.TryGetValue(laElement1.Key, aLibelleRef) Then
                aLibelleRef = laElement1.Value
            End If
            laListeDeTrieTable.Add(aLibelleRef, laElement1.Key.ToString, False)

        Next
        ' tri par libellé
        laListeDeTrieTable.Sort()

        ' chargement de la liste triée dans dictionnaire d'origine 
        For Each laElement In laListeDeTrieTable
            roRes.Add(CShort(Val(laElement.Libelle)), laElement.Code)
        Next

        Return roRes

    End Function


End Class
