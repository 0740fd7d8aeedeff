Imports CalreVo.Kernel.StringTools
Imports CalreVo.Kernel.SqlTools
Imports System.Globalization


Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

#Region "Datamarts"
#Region "Push Measures in Datamart"
    Protected _oAppExternal As claAppCubeExternal
    Protected _ExternalPushKey As String

    '***********************************************************************************************
    '   Publication des indicateurs dans le magasin externe
    '***********************************************************************************************
    Public Function Push_Measures_in_Datamart() As Boolean
TestDebut:
        f_Raz_indicateurs()

        'aucune table à remplir
        If String.IsNullOrWhiteSpace(_ExternalPushKey) Then
            Push_Measures_in_Datamart = True
            Exit Function
        End If

        If _dsCubeSchema.dtExternalPush.Rows.Count = 0 Then
            Push_Measures_in_Datamart = True
            Exit Function
        End If

        'Appli externe : écriture dans le journal
        _oAppExternal.Ecrire_Info_Journal_Import( _
            Loc.GetText(Asy.IdRes, "Remplit le magasin commun", " : création de la table ", Array.Empty(Of String)()), 0)

        Dim ListeFields As New List(Of String)
        For Each Row As dsCubeSchema.dtExternalPushRow In _dsCubeSchema.dtExternalPush.Rows
            ListeFields.Add(Row.FieldName)
        Next
        Try
            _oDataExtractor.Push_Measures_in_Datamart(_oAppExternal.Datamart_XML, _ExternalPushKey, ListeFields)
        Catch ex As Exception
            If Not String.IsNullOrEmpty(_oDataExtractor.ErrorMsg) Then
                _ErrorMsg = _oDataExtractor.ErrorMsg
            Else
                _ErrorMsg = ex.Message
            End If
            _oAppExternal.Ecrire_Erreur_Journal( _
                "Erreur dans la création de la table" & Loc.GetText(Asy.IdRes, " commune", " des données du cube", Array.Empty(Of String)()) & " : " & _ErrorMsg)
            Exit Function
        End Try

        'Appli externe : écriture dans le journal
        _oAppExternal.Ecrire_Info_Journal( _
            Loc.GetText(Asy.IdRes, "Remplissage des données communes terminé", " : création de la table commune", Array.Empty(Of String)()))

TestFin:
        Push_Measures_in_Datamart = True

    End Function
#End Region 'Push Measures in Datamart

    Protected _oDoc As claCubeDoc
    Private _oDocNew As claCubeDoc_v4
    Private _oXMLCubeConfigTableau As claXMLCubeConfigTableau
#End Region 'Datamarts

#Region "Manage Datasets and filters"
    Private _NomMesureDefaut As String
    Private _ExpressionTestMesure As String
    Private _ListeCat As New List(Of String)
    Private _dt_MesureSelectFull As dsCubeConfig.dtCubeMesureSelectDataTable

    Private _flag_Calcul_Fusionner_Magasin_Externe As Boolean

    ''' <summary>Les mesures externes du magasin sont fusionnées au calcul du cube.</summary>
    Public Property flag_Calcul_Fusionner_Magasin_Externe As Boolean
        Get
            Return _flag_Calcul_Fusionner_Magasin_Externe
        End Get
        Set(value As Boolean)
            _flag_Calcul_Fusionner_Magasin_Externe = value
        End Set
    End Property

    '****************************************************************
    '*      Propriétés
    '****************************************************************
    'Filtres par groupe
    Public list_Filtre_Selection As New List(Of claElement)
    Protected Filtre_Specifique As String
    'Filtres par critère
    Dim _criteresDate As New claStrCriteresDate
    Private _Date_Reference As Date = Today
    Private _Exercice_Mois As Integer

    Public Property ListeCat As List(Of String)
        Get
            Return _ListeCat
        End Get
        Set(value As List(Of String))
            _ListeCat = value
        End Set
    End Property

    Public Property dt_MesureSelectFull As dsCubeConfig.dtCubeMesureSelectDataTable
        Get
            Return _dt_MesureSelectFull
        End Get
        Set(value As dsCubeConfig.dtCubeMesureSelectDataTable)
            _dt_MesureSelectFull = value
        End Set
    End Property

    Public Property NomMesureDefaut As String
        Get
            Return _NomMesureDefaut
        End Get
        Set(value As String)
            _NomMesureDefaut = value
        End Set
    End Property

    Public Property ExpressionTestMesure As String
        Get
            Return _ExpressionTestMesure
        End Get
        Set(value As String)
            _ExpressionTestMesure = value
        End Set
    End Property

    Public Property Criteres_Date As claStrCriteresDate
        Get
            Return _criteresDate
        End Get
        Set(value As claStrCriteresDate)
            _criteresDate = value
        End Set
    End Property

    Public Property Exercice_Mois As Integer
        Get
            Return _Exercice_Mois
        End Get
        Set(value As Integer)
            _Exercice_Mois = value
        End Set
    End Property

    Public ReadOnly Property Date_Reference As Date
        Get
            Return _Date_Reference
        End Get
    End Property

    Public Property Doc_v4 As claCubeDoc_v4
        Get
            Return _oDocNew
        End Get
        Set(value As claCubeDoc_v4)
            _oDocNew = value
        End Set
    End Property

    Public Property Doc As claCubeDoc
        Get
            Return _oDoc
        End Get
        Set(value As claCubeDoc)
            _oDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Le document du cube et sa date de référence : la date du jour de la base, reculée de n mois (choix 1) ou
    ''' de n années (choix 2), ou la date fixée (choix 3).
    ''' </summary>
    Public Sub Set_Date_Reference(ByVal p_Doc As claCubeDoc, ByVal p_Date_Jour As Date)
        _oDoc = p_Doc
        Set_Date_Reference(p_Doc.ConfigTableau, p_Date_Jour)
    End Sub

    ''' <summary>
    ''' Le même, pour le document v4 de la fenêtre cube WPF (ses magasins externes sont chargés quand aucun document
    ''' v3 n'est posé).
    ''' </summary>
    Public Sub Set_Date_Reference(ByVal p_Doc As claCubeDoc_v4, ByVal p_Date_Jour As Date)
        _oDocNew = p_Doc
        Set_Date_Reference(p_Doc.ConfigTableau, p_Date_Jour)
    End Sub

    Private Sub Set_Date_Reference(ByVal p_ConfigTableau As claXMLCubeConfigTableau, ByVal p_Date_Jour As Date)
        _oXMLCubeConfigTableau = p_ConfigTableau
        With p_ConfigTableau
            Select Case .DateRef_Choix
                Case 1 : _Date_Reference = p_Date_Jour.AddMonths(-.DateRef_Nombre)
                Case 2 : _Date_Reference = p_Date_Jour.AddYears(-.DateRef_Nombre)
                Case 3 : _Date_Reference = .DateRef_Date
                Case Else : _Date_Reference = p_Date_Jour
            End Select
        End With
    End Sub

#End Region 'Manage Datasets and filters

#Region "Fill Cube"
    Public Overridable Sub Fill_Cube(ByVal ds As DataSet, ByVal p_demande_requete As eDemandeRequeteSQL)
TestDebut:
        If p_demande_requete <> eDemandeRequeteSQL.None Then
            _flag_Calcul_Fusionner_Magasin_Externe = False
        End If

        'Restriction de la table externe pour ne conserver que les données dans la période d'analyse
        If _flag_Calcul_Fusionner_Magasin_Externe Then
            Restreindre_Magasin_Externe_a_la_Periode()
        End If

        With _oDataExtractor
            'Passage des paramètres
            .DateFactory.Exercice_Mois = _Exercice_Mois
            .NomMesureDefaut = _NomMesureDefaut
            .ExpressionTestMesure = _ExpressionTestMesure
            .Text_Aucun = Loc.GetText(Asy.IdRes, "Aucun", " indicateur sélectionné", Array.Empty(Of String)()) & "."
            .Text_Inconnu = "Le jour est inconnu." & Loc.GetText(Asy.IdRes, "Pour information, ce n'est généralement pas un problème.", "", Array.Empty(Of String)()) & " A ce stade, seules les données ""mois"" sont calculées correctement."
            .Text_NonRenseigne = "Un ou plusieurs jours ne sont pas renseignés." & Loc.GetText(Asy.IdRes, "Pour information, ce n'est généralement pas un problème.", "", Array.Empty(Of String)()) & " A ce stade, seules les données ""mois"" sont calculées correctement."
            .Text_NonCloture = Loc.GetText(Asy.IdRes, "Exercice non clôturé", " : pas de données", Array.Empty(Of String)())
            .Text_Groupe = Loc.GetText(Asy.IdRes, "Groupe", " sélectionné", Array.Empty(Of String)())

            .ListeCat = _ListeCat
            .ListeCatFilter = New List(Of String)

            .dt_MesureSelectFull = _dt_MesureSelectFull

            .DateFactory.Date_Reference = _Date_Reference
            .flag_Calcul_Fusionner_Magasin_Externe = _flag_Calcul_Fusionner_Magasin_Externe

            If _flag_Calcul_Fusionner_Magasin_Externe Then
                'Prise en compte des données externes
                .Schema_Magasin_Externe = _oAppExternal.Datamart_XML.Schema
            End If

            .TempTableName = _oAppExternal.TempTableName
            .DateFactory.Criteres = _criteresDate

            'Le filtre spécifique au cube
            Me.Restreindre_Donnees_Selection()

            If p_demande_requete = eDemandeRequeteSQL.None Then
                'véritable fill cube : ds converti en cube
                ds.Clear()
                .Fill_Cube(ds, eDemandeRequeteSQL.None)
            Else
                'la demandeFillCube demande une requete SQL particuliere (2012040935 chargement du hint)
                .Fill_Cube(Nothing, p_demande_requete)
                Exit Sub
            End If
        End With

TestMois:
        If _criteresDate.Filtre_SemaineDeb <= 0 AndAlso _criteresDate.Filtre_SemaineFin <= 0 Then GoTo TestJour
        If _criteresDate.Filtre_JourSemDeb > 0 OrElse _criteresDate.Filtre_JourSemFin > 0 Then
            '..............................................................
            FiltrerParJour(ds)

            Exit Sub
        End If
        '..............................................................
        Restreindre_ds_Temporel_a_Periode_Semaine(ds)
        Exit Sub

TestJour:
        If _criteresDate.Filtre_JourSemDeb <= 0 AndAlso _criteresDate.Filtre_JourSemFin <= 0 Then GoTo F1
        '..............................................................
        Restreindre_ds_Temporel_a_Periode_Jour(ds)
F1:
    End Sub

#Region "Restrictions"
    Private Sub Restreindre_Magasin_Externe_a_la_Periode()
TestCharge:
        If _oAppExternal.Datamart_XML_isLoaded = False Then
            If _oDoc Is Nothing Then
                _oAppExternal.Charger_Magasin(_oDocNew)
            Else
                _oAppExternal.Charger_Magasin(_oDoc)
            End If
        End If

Suite:
        If _oAppExternal.Fill_dsDatamart() = False Then Exit Sub

        '******************************************************
        'Pour avoir les données uniquement pour la période d'analyse :
        'c'est upper_date et month_num qui expriment la dimension temps
        _oDataExtractor.Creer_Table_Temporaire_Donnees_Externes(_oAppExternal.dsDatamart, _oAppExternal.TempTableName)

        Dim where_critere_date As String = Registre_ReadKey_Env(_CodeCube & ".critere_date", "", False)
        If _oDataExtractor.Restreindre_Table_Temporaire_Donnees_Externes(where_critere_date) Then Exit Sub

        Throw New Exception(Loc.GetText(Asy.IdRes, "Une erreur est survenue dans la création du magasin de données", " du cube", Array.Empty(Of String)()) & ", sur la table temporaire de restriction : " & _oDataExtractor.ErrorMsg)
    End Sub

    '***********************************************************************************************
    '
    '   E p u r e m e n t   d e s   d o n n é e s   d e s   g r o u p e s   n o n   s é l e c t i o n n é s 
    '
    'construction de la partie du sql commune aux différentes mesures
    '**********************************************************************************************
    Private Sub Restreindre_Donnees_Selection()
TestDebut:
        _oDataExtractor.Filtre_Specifique = Filtre_Specifique

TestGroupe:
        ' 2013041727 : refonte : j'initialise toujours _oDataExtractor.Filtre_Selection et je prends les catégories du filtre pour faire le filtre d'import 
        '                           sur la base externe
        _oDataExtractor.Filtre_Selection = String.Empty
        'list_Filtre_Selection vient de la formulaire de sélection de l'univers
        If list_Filtre_Selection.Count = 0 Then GoTo Suite

        For Each item As claElement In list_Filtre_Selection
            addAnd(_oDataExtractor.Filtre_Selection, item.Libelle)
            'pour restriction aux catégories pour import de données catégories
            If Not ListeCat.Contains(item.Code) Then
                If Not _oDataExtractor.ListeCatFilter.Contains(item.Code) Then
                    _oDataExtractor.ListeCatFilter.Add(item.Code)
                End If
            End If

            If _flag_Calcul_Fusionner_Magasin_Externe = False Then GoTo Fcat

            'ajouté le 20091102
            'la catégorie n'est pas dans le magasin externe
            '2009051719 : qu'elles soient utilisées ou non, on doit les filtrer
            If _oAppExternal.Datamart_XML.Schema.ContainsCategorie(item.Code) Then GoTo Fcat
            _flag_Calcul_Fusionner_Magasin_Externe = False
            _oDataExtractor.flag_Calcul_Fusionner_Magasin_Externe = False
Fcat:
        Next

Suite:
TestComplement:
        If _oXMLCubeConfigTableau.Activer_ComplementSQL = False Then GoTo F1
        If _oXMLCubeConfigTableau.Filtre_ComplementSQL.Length > 0 Then GoTo Suite2
F1:
        _oDataExtractor.Filtre_Avance = String.Empty
        Exit Sub

Suite2:
        _oDataExtractor.Filtre_Avance = Retirer_Lignes_Commentaire(_oXMLCubeConfigTableau.Filtre_ComplementSQL, "--")

TestFin:
    End Sub

    'Supression des éléments de ds hors période de calcul
    '  ds provient d'un datareader
    '********************************************************************************************************
    '
    '   p e r i o d e   c o n t i n u e   d e   j o u r s   s é l e c t i o n n é s  ()
    '
    '********************************************************************************************************
    Private Sub Restreindre_ds_Temporel_a_Periode_Jour(ByVal ds As DataSet)
        With _criteresDate
TestRows:
            Dim rows() As DataRow = ds.Tables(0).Select
            Dim row As DataRow
            Dim date_releve_val As Date
            Dim JourSem As Integer
            Dim i As Integer
            Dim Filtre_JourSemFin As Integer

            Filtre_JourSemFin = .Filtre_JourSemFin
            If Filtre_JourSemFin = 0 Then Filtre_JourSemFin = 99

TestItem:
            While i < rows.Length
                row = rows(i)
                date_releve_val = CType(row.Item(_oDataExtractor.DateFactory.DelegateDate), Date)
                JourSem = date_releve_val.DayOfWeek
                If JourSem = 0 Then JourSem = 7
                If JourSem < .Filtre_JourSemDeb Then GoTo Suppression
                If JourSem > Filtre_JourSemFin Then GoTo Suppression
                GoTo Suite 'on garde cet enregistrement
Suppression:
                ds.Tables(0).Rows.Remove(row)
Suite:
                i += 1
            End While
        End With
F1:
    End Sub

    '********************************************************************************************************
    '
    '   p é r i o d e   c o n t i n u e   d e   s e m a i n e s   s é l e c t i o n n é e s
    '
    'Supression des éléments de ds hors période 
    '  ds provient d'un datareader
    '********************************************************************************************************
    Private Sub Restreindre_ds_Temporel_a_Periode_Semaine(ByVal ds As DataSet)
        Dim cal_europe As New GregorianCalendar

        With _criteresDate
TestRows:
            Dim rows() As DataRow = ds.Tables(0).Select
            Dim row As DataRow
            Dim semaine_annee_cour As Integer
            Dim date_releve_val As Date
            Dim i As Integer
            Dim Filtre_SemaineFin As Integer

            Filtre_SemaineFin = .Filtre_SemaineFin
            If Filtre_SemaineFin = 0 Then Filtre_SemaineFin = 99

TestItem:
            While i < rows.Length
TestDecoupage:
                row = rows(i)
                date_releve_val = CType(row.Item(_oDataExtractor.DateFactory.DelegateDate), Date)
                semaine_annee_cour = cal_europe.GetWeekOfYear(date_releve_val, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
                '2011072019
                If semaine_annee_cour <> 53 Then GoTo TestSup
                If date_releve_val.Month <> 1 Then GoTo TestSup

BlocJanv:
                'semaine 53 en janvier
                If .Filtre_SemaineDeb <= 0 Then GoTo Suivant
                If .Filtre_SemaineDeb <> 53 Then GoTo Suppression
                If Filtre_SemaineFin = 53 Then GoTo Suivant
                GoTo Suppression

TestSup:
                If semaine_annee_cour < .Filtre_SemaineDeb Then GoTo Suppression
                If semaine_annee_cour > Filtre_SemaineFin Then GoTo Suppression
                GoTo Suivant

Suppression:
                ds.Tables(0).Rows.Remove(row)
Suivant:
                i += 1
            End While
        End With
F1:
    End Sub
#End Region 'Restrictions

#End Region 'Fill Cube

#Region "Chargement du document xml"


#End Region 'Chargement du document xml

#Region "Mesures sur 1 mois, moyennes sur N mois"

#End Region '\Mesures sur 1 mois, moyennes sur N mois
End Class 'claAppCubeAbstract
