Option Strict On
Option Explicit On

Imports CalreVo.Kernel
Imports System.Xml
Imports System.IO

Imports ReflexClient.Common


Partial Public Class claAppCubeExternal
    Inherits claAppRoot

#Region "claAppCubeExternal"
    'Déclaration des variables
    Private _AppCube As claAppCubeAbstract
    Private _DatamartXML As claXMLCubeExternaldata                        'Listes (categories et dates et mesures)
    Protected _oDoc As claCubeDoc
    Private _oDoc_v4 As claCubeDoc_v4
    Private _ConfigTableau As claXMLCubeConfigTableau
    Private _dsDatamart As DataSet
    Private _Datamart_XML_isLoaded As Boolean
    Private _dsDatamart_isLoaded As Boolean
    Private _bModeImport As Boolean

    Private _Journal As claJournal

    Private _CompteRendu As String 'Compte-rendu de la lecture du fichier source
    'Constante
    Public Const _ctVersionFichier As Integer = 2
    Private Const c_SaltValueFormatExternaldata As String = "SALT_PLACEHOLDER"
    Private Const c_OldCryptoPasswrd As String = "PASSWORD_PLACEHOLDER"


    Private Property CompteRenduCourant() As String
        Get
            Return _CompteRendu
        End Get
        Set(ByVal Value As String)
            _CompteRendu = Value
        End Set
    End Property


    '***Public function New (Constructeur)
    '   Argument : - p_oBag : recevoir le client où on se trouve
    Public Sub New(ByVal p_oBag As claBag, ByVal p_Id_env As Integer, ByVal p_AppCube As claAppCubeAbstract)
        MyBase.New(p_oBag)
        _Datamart_XML_isLoaded = False              'Datamart XML non chargé
        _dsDatamart_isLoaded = False
        _bModeImport = False
        _Id_env = p_Id_env
        _AppCube = p_AppCube
    End Sub 'New

    Public Property Datamart_XML() As claXMLCubeExternaldata
        Get
            Return _DatamartXML
        End Get
        Set(ByVal Value As claXMLCubeExternaldata)
            _DatamartXML = Value
        End Set
    End Property 'Datamart_XML

    Public Property dsDatamart As DataSet
        Get
            Return _dsDatamart
        End Get
        Set(value As DataSet)
            _dsDatamart = value
        End Set
    End Property

    Public Property AppCube() As claAppCubeAbstract
        Get
            Return _AppCube
        End Get
        Set(ByVal Value As claAppCubeAbstract)
            _AppCube = Value
        End Set
    End Property

    Public ReadOnly Property Datamart_XML_isLoaded() As Boolean
        Get
            'Retourne l'état du datamart (chargé en mémoire par Charger_Magasin = True)
            Return _Datamart_XML_isLoaded
        End Get
    End Property

    Public ReadOnly Property TempTableName() As String
        Get
            If _oDoc_v4 Is Nothing Then
                If _oDoc Is Nothing Then
                    'le magasin est en cours de création
                    Return t.bdy("", 60726)
                End If
                Return t.bdy("", 61929) & CStr(_oDoc.Instance)
            End If
            Return t.bdy("", 61297) & CStr(_oDoc_v4.Instance)
        End Get
    End Property

    '=== Journal du cube ===
    Public Property Journal() As claJournal
        Get
            Return _Journal
        End Get
        Set(ByVal Value As claJournal)
            _Journal = Value
        End Set
    End Property 'Journal

    Public ReadOnly Property CompteRendu As String
        '----------------------------------------------------------------------------------
        'Objet : Pty Get CompteRendu de la lecture du fichier source
        '----------------------------------------------------------------------------------
        Get
            Return CompteRenduCourant
        End Get
    End Property
#End Region

#Region "Charger"
    '***Public sub Charger_Magasin : Charger le Datamart en mémoire
    '    Argument : - p_oDoc : Doc du Cube contenant le Datamart
    Public Sub Charger_Magasin(ByVal p_oDoc As claCubeDoc)
        '=== Objet ===
        _oDoc = p_oDoc
        _ConfigTableau = p_oDoc.ConfigTableau
        _Datamart_XML_isLoaded = False
        _DatamartXML = New claXMLCubeExternaldata
        f_Deserialiser_Magasin(p_oDoc.Serial_Data)
        If f_Version_Datamart_Valide() Then
            _Datamart_XML_isLoaded = True
        Else 'Erreur
            Throw New Exception(Me._ErrorMsg)
        End If
    End Sub 'Charger_Magasin

    Public Sub Charger_Magasin(ByVal p_oDoc As claCubeDoc_v4)
        _oDoc = Nothing
        _oDoc_v4 = p_oDoc
        _ConfigTableau = p_oDoc.ConfigTableau
        _Datamart_XML_isLoaded = False
        _DatamartXML = New claXMLCubeExternaldata
        f_Deserialiser_Magasin(p_oDoc.Serial_Data)
        If f_Version_Datamart_Valide() Then
            _Datamart_XML_isLoaded = True
        Else 'Erreur
            Throw New Exception(Me._ErrorMsg)
        End If
    End Sub 'Charger_Magasin

    'Objet : Décrypter et lire le datamart sauvegardé dans le doc (inverse de f_Serialiser_Magasin) ; un doc sans
    'données garde le datamart vide
    Private Sub f_Deserialiser_Magasin(ByVal p_Serial_Data As String)
        If String.IsNullOrWhiteSpace(p_Serial_Data) Then Exit Sub
        Dim xmlStreamMagasin As New claXmlStream
        Dim oXmlDoc As New XmlDocument()
        oXmlDoc.LoadXml(p_Serial_Data)
        Dim CrK As New ClaCryptographie(t.bdy("", 63055), t.bdy("", 61346))
        CrK.DecrypteXMLElement(oXmlDoc)
        Dim oObj As Object = _DatamartXML
        xmlStreamMagasin.Deserialiser(oXmlDoc.OuterXml, oObj)
        _DatamartXML = CType(oObj, claXMLCubeExternaldata)
    End Sub


    'Objet : Contrôle de la version du datamart chargé
    Private Function f_Version_Datamart_Valide() As Boolean
        If _DatamartXML.Header.Version <= _ctVersionFichier Then
            Return True
        End If
        Me._ErrorMsg = Loc.GetText(Asy.IdRes, t.bdy("", 61021), t.bdy("", 60891))
        Return False
    End Function

#Region "Fill dsDatamart"
    'Objet : Chargement du datamart de l'externaldata dans le dataset
    'Retour : 1. False : Aucune colonne à ajouter
    '         2. True : Le datamart de l'externaldata est chargé dans le dataset
    Public Function Fill_dsDatamart() As Boolean
        Dim odt As DataTable = Nothing
        Dim odr As DataRow
        Dim ocr As dsCubeSchema.dtCubeChampRow

        Dim bAjoutColonnes As Boolean = False
        Dim sNotFill_Cat As String
        Dim ocr_v4_g As dsCubeConfig.dtCubeMesureSelectRow
        Dim ld_Dim_Cat_Lib As New Dictionary(Of String, String) 'Nom de champ d'une catégorie d'une dimension 
        Dim ld_Dim_Temp_Lib As New List(Of String) 'Période
        Dim ld_Mes_Lib As New List(Of String) 'Mesure
        If _dsDatamart_isLoaded Then
            odt = _dsDatamart.Tables(0)
        End If

        For Each sColNameCat As String In _AppCube.ListeCat
            'Chargement seulement des colonnes qui sont présentes dans le schéma
            ocr = _AppCube.dsCubeSchema.dtCubeChamp.FindByFieldName(sColNameCat)
            If ocr Is Nothing Then Continue For
            If ocr.NotFilledCode = String.Empty Then
                If ocr.Cube_CatStyle = 0 Then
                    sNotFill_Cat = "ND"
                Else
                    sNotFill_Cat = ".."
                End If
            Else
                sNotFill_Cat = ocr.NotFilledCode
            End If
            ld_Dim_Cat_Lib.Add(sColNameCat.ToLower, sNotFill_Cat)
            ''*** Ajouter des colonnes à la condition que le dataset ne soit pas chargé ou que la colonne n'existe pas
            If Not Me._dsDatamart_isLoaded OrElse Not odt.Columns.Contains(sColNameCat.ToLower) Then
                bAjoutColonnes = True
            End If
        Next
        ld_Dim_Temp_Lib.Add(Me._ConfigTableau.AxeTemporelName)
        If Not Me._dsDatamart_isLoaded OrElse Not odt.Columns.Contains(Me._ConfigTableau.AxeTemporelName) Then
            bAjoutColonnes = True
        End If

        ''*** Chargement des mesures
        'Chargement des mesures sélectionnées de la config du doc (avec sum)
        For Each ocr_v4_g In _AppCube.dt_MesureSelectFull.Select("FieldValueSum Is Not NULL OR (FieldValueSum IS NULL AND FieldLabelSum IS NULL)", "FieldLabel ASC")
            If Not ld_Mes_Lib.Contains(ocr_v4_g.FieldName_Typ.ToLower) Then
                ld_Mes_Lib.Add(ocr_v4_g.FieldName_Typ.ToLower)
                If Not Me._dsDatamart_isLoaded OrElse Not odt.Columns.Contains(ocr_v4_g.FieldName_Typ.ToLower) Then
                    bAjoutColonnes = True
                End If
            End If
        Next

        ''*** Ajouter les colonnes à la table
        'S'il y a une ou plusieurs colonne à ajouter
        If Not bAjoutColonnes Then
            Return False
        End If

        For Each val As claXMLCubeExternaldataSchemaCat In _DatamartXML.Schema.Categories
            If Not ld_Dim_Cat_Lib.ContainsKey(val.FieldName) Then
                ld_Dim_Cat_Lib.Add(val.FieldName, val.NotFilledCode)
            End If
        Next
        For Each val As claXMLCubeExternaldataSchemaDate In _DatamartXML.Schema.Dates
            If Not ld_Dim_Temp_Lib.Contains(val.FieldName) AndAlso val.FieldName <> "Temps" Then
                ld_Dim_Temp_Lib.Add(val.FieldName)
            End If
        Next
        For Each val As claXMLCubeExternaldataSchemaMeasure In _DatamartXML.Schema.Mesures
            If Not ld_Mes_Lib.Contains(val.FieldName) Then
                ld_Mes_Lib.Add(val.FieldName)
            End If
        Next

        Me._dsDatamart_isLoaded = False

        'Charger le datamart dans le dataset
        Me._dsDatamart = New DataSet(t.bdy("", 60963))
        odt = _dsDatamart.Tables.Add(TempTableName)

        'Colonne du code de l'enveloppe
        odt.Columns.Add("Id_Env", Type.GetType(t.bdy("", 63006)))
        'Ajout des colonnes des catégories
        For Each sColumnName As String In ld_Dim_Cat_Lib.Keys
            odt.Columns.Add(sColumnName, Type.GetType(t.bdy("", 61372)))
        Next
        For Each val As String In ld_Dim_Temp_Lib
            odt.Columns.Add(val, Type.GetType("System.DateTime"))
        Next
        'Ajout des colonnes des mesures
        For Each sColumnName_G As String In ld_Mes_Lib
            odt.Columns.Add(sColumnName_G, Type.GetType("System.Decimal"))
        Next
        For Each ocr_v4_h As claXMLCubeExternaldataRow In _DatamartXML.Lignes
            For Each ocr_v4_i As claXMLCubeExternaldataColumn In ocr_v4_h.Colonnes
                'Remplir la table dataset avec les données
                odr = odt.NewRow
                odr("Id_Env") = _Id_env

                'Valeurs par défaut des catégories
                For Each kvp_LigneValues_No_Temp As KeyValuePair(Of String, String) In ld_Dim_Cat_Lib
                    odr(kvp_LigneValues_No_Temp.Key) = kvp_LigneValues_No_Temp.Value
                Next
                'Dates non remplies par défaut
                For Each sCol_ID As String In ld_Dim_Temp_Lib
                    odr(sCol_ID) = Convert.DBNull
                Next
                For Each sCol_ID2 As String In ld_Mes_Lib
                    odr(sCol_ID2) = 0
                Next

                'Mettre les colonnes et leurs données dans le datarow
                For Each ocr_v4_j As claXMLCubeExternaldataRowCat In ocr_v4_h.Categories
                    odr(ocr_v4_j.FieldName) = ocr_v4_j.Code
                Next
                For Each ocr_v4_k As claXMLCubeExternaldataColumnDate In ocr_v4_i.Dates
                    If ocr_v4_k.FieldName = "Temps" Then
                        odr(_ConfigTableau.AxeTemporelName) = ocr_v4_k.Value
                    Else
                        odr(ocr_v4_k.FieldName) = ocr_v4_k.Value
                    End If
                Next
                'Ajout de la mesure au dataset
                odr.Item(ocr_v4_i.Mesure.FieldName) = ocr_v4_i.Mesure.Value
                odt.Rows.Add(odr)
            Next ocr_v4_i
        Next ocr_v4_h
        'Valider le datatable
        Me._dsDatamart.AcceptChanges()
        Me._dsDatamart_isLoaded = True

        Return True
    End Function 'Fill_dsDatamart
#End Region

    '***Function Ouvrir_Magasin : ouvrir le journal du magasin du doc (import ou vérification), puis charger le datamart
    Public Function Ouvrir_Magasin(ByVal p_oDoc As claCubeDoc, ByVal p_Importer As Boolean) As Boolean
        _ErrorMsg = ""
        Fermer_Magasin()
        _bModeImport = p_Importer
        Try
            System.IO.Directory.CreateDirectory(_AppCube.RepertoireSauvegardeCube_TypeCube)
            _Journal = New claJournal(Get_Path_Journal(p_oDoc, p_Importer), False)
            Charger_Magasin(p_oDoc)
        Catch ex As Exception
            If String.IsNullOrEmpty(_ErrorMsg) Then _ErrorMsg = ex.Message
            Fermer_Magasin()
            Return False
        End Try
        Return True
    End Function

    '***Sub Fermer_Magasin : fermer le journal du magasin créé en mémoire
    Public Sub Fermer_Magasin()
        If Me._Journal Is Nothing Then Return
        'Fermer le magasin 
        Me._Journal.Dispose()
        'Enlever la ref
        Me._Journal = Nothing
    End Sub 'Fermer_Magasin
#End Region

#Region "Source contents surimposant"

#Region "Importation du source"
    '*** Public function Importer_Fichier_Source : Charger dans le datamart de mémoire le fichier selon le path choisi
    '   Argument : - Path du fichier de la source
    '              - Type du fichier de la source
    Public Function Importer_Fichier_Source(ByVal p_filepath As String, ByVal p_filetype As String) As Boolean


        Dim ioAppMagasinCube As claAppMagasinCube = Nothing
        Dim bLectureSource As Boolean

        f_Raz_indicateurs()
        Me.CompteRenduCourant = ""
        Me.Ecrire_Info_Journal(Loc.GetText(Asy.IdRes, t.bdy("", 61560), t.bdy("", 62702)) & t.bdy("", 61258) & p_filepath)

        '1) Déserialiser suivant le type de fichier
        Select Case p_filetype
            Case "xlsx"                         'Excel
                ioAppMagasinCube = New claAppMagasinCubeXLSX(Me._oBag, Me)
            Case Else
                Me.Ecrire_Erreur_Journal(Loc.GetText(Asy.IdRes, t.bdy("", 61052), t.bdy("", 61966), p_filetype))
                Return False
        End Select


        '2) Lire le fichier
        bLectureSource = ioAppMagasinCube.Importer_Fichier_Source(p_filepath)
        If bLectureSource Then
            If _bModeImport Then
                '3) Afficher le compte-rendu de l'importation du fichier dans le journal
                Me.Ecrire_Info_Journal_Import(ioAppMagasinCube.Rapport_Import, 1)
                Me.CompteRenduCourant = Loc.GetText(Asy.IdRes, t.bdy("", 63352), t.bdy("", 60829))
                Me.Ecrire_Info_Journal(Me.CompteRenduCourant)
                f_Ecrire_Schema_Journal()
            Else
                Me.CompteRenduCourant = Loc.GetText(Asy.IdRes, t.bdy("", 60507), t.bdy("", 59471))
                Me.Ecrire_Info_Journal(Me.CompteRenduCourant)
            End If
        Else
            Me.CompteRenduCourant = Loc.GetText(Asy.IdRes, t.bdy("", 62905), t.bdy("", 58449))
            Me.Ecrire_Info_Journal(Me.CompteRenduCourant)
            Me.CompteRenduCourant = Me.CompteRenduCourant & t.bdy("", 58675) & Loc.GetText(Asy.IdRes, t.bdy("", 59282), t.bdy("", 59916))
            Me.CompteRenduCourant = Me.CompteRenduCourant & t.bdy("", 58675) & ioAppMagasinCube.ErrorMsg
        End If
        Return bLectureSource
    End Function 'Importer_Fichier_Source

    'Objet : Ecrire dans le journal le schéma (catégories, dates, mesures) et le nombre de lignes du datamart
    Private Sub f_Ecrire_Schema_Journal()
        Dim sListe As String = ""
        For Each oCat As claXMLCubeExternaldataSchemaCat In _DatamartXML.Schema.Categories
            If Not String.IsNullOrEmpty(sListe) Then
                sListe &= t.bdy("", 61082)
            End If
            sListe &= oCat.FieldName
        Next
        Me.Ecrire_Info_Journal_Import(Loc.GetText(Asy.IdRes, t.bdy("", 62981), t.bdy("", 58304)) & t.bdy("", 60320) & sListe, 1)
        sListe = ""
        For Each oDate As claXMLCubeExternaldataSchemaDate In _DatamartXML.Schema.Dates
            If Not String.IsNullOrEmpty(sListe) Then
                sListe &= t.bdy("", 61082)
            End If
            sListe &= oDate.FieldName
        Next
        Me.Ecrire_Info_Journal_Import(Loc.GetText(Asy.IdRes, t.bdy("", 59653), t.bdy("", 62686)) & t.bdy("", 60966) & sListe, 1)
        sListe = ""
        For Each oMesure As claXMLCubeExternaldataSchemaMeasure In _DatamartXML.Schema.Mesures
            If Not String.IsNullOrEmpty(sListe) Then
                sListe &= t.bdy("", 61082)
            End If
            sListe &= oMesure.FieldName
        Next
        Me.Ecrire_Info_Journal_Import(Loc.GetText(Asy.IdRes, t.bdy("", 62549), t.bdy("", 58277)) & t.bdy("", 62404) & sListe, 1)
        Me.Ecrire_Info_Journal_Import(Loc.GetText(Asy.IdRes, t.bdy("", 57468), t.bdy("", 60471)) & t.bdy("", 60320) & CStr(_DatamartXML.Lignes.Count), 1)
    End Sub

#End Region

#Region "Serialisation du dataset dans le datamart"
    '***Public function Serialiser_Magasin : Centraliser la linéarisation, le cryptage du magasin
    Public Function Serialiser_Magasin() As Boolean
        f_Raz_indicateurs()
        Try
            Me.f_Serialiser_Magasin()
            Serialiser_Magasin = True
        Catch ex As Exception
            Me._ErrorMsg = ex.Message
            Me.Ecrire_Erreur_Journal(ex.Message)
            Serialiser_Magasin = False
        End Try
    End Function 'Serialiser_Magasin


    '***Private Sub f_Serialiser_Magasin : Linéariser et crypter le datamart, puis le sauvegarder dans le doc
    '   Called by :
    '   - Serialiser_Magasin ci-dessus
    Private Sub f_Serialiser_Magasin()
        Dim conversionString As String 'Linéarisation
        Dim oXmlDoc As XmlDocument
        Dim oObjDoc As Object

        f_Raz_indicateurs()
        If _DatamartXML Is Nothing Then
            Throw New Exception(t.bdy("", 61675))
        End If

        ' Créer XmlStream qui gère la linéarisation
        Dim xmlStreamMagasin As claXmlStream
        xmlStreamMagasin = New claXmlStream

        '--- ETAPE 1 : Linéarisation du datamart
        conversionString = xmlStreamMagasin.Serialiser_brut(_DatamartXML)
        '--- ETAPE 2 : Chargement dans un document XML
        oXmlDoc = New XmlDocument()
        oObjDoc = oXmlDoc
        xmlStreamMagasin.Deserialiser(conversionString, oObjDoc)
        oXmlDoc = CType(oObjDoc, XmlDocument)

        '--- ETAPE 3 : Cryptage
        Dim CrK As New ClaCryptographie(t.bdy("", 63055), t.bdy("", 61346))

        Try
            CrK.EncrypteXMLElement(oXmlDoc, t.bdy("", 61756))
        Catch ex As Exception
            Throw New Exception(t.bdy("", 57376) & ex.Message)
        End Try

        '--- ETAPE 4 : Sauvegarde et Version et Date de version du datamart dans le doc
        If _oDoc Is Nothing Then
            _oDoc_v4.Serial_Data = xmlStreamMagasin.Serialiser_brut(oXmlDoc)
            _oDoc_v4.Version_data = _ctVersionFichier
            _oDoc_v4.Date_maj_data = DateTimeTools.NowInMinutes()
        Else
            _oDoc.Serial_Data = xmlStreamMagasin.Serialiser_brut(oXmlDoc)
            _oDoc.Version_data = _ctVersionFichier
            _oDoc.Date_maj_data = DateTimeTools.NowInMinutes()
        End If
    End Sub

#End Region
#End Region

#Region "Journal"
    'Objet : Chemin du fichier journal d'un doc du cube
    Public Function Get_Path_Journal(ByVal p_oDoc As claCubeDoc, ByVal p_Importer As Boolean) As String
        Dim sPath As String = Path.Combine(_AppCube.RepertoireSauvegardeCube_TypeCube, p_oDoc.Nom_Doc)
        If p_Importer Then
            Return sPath & t.bdy("", 59680)
        End If
        Return sPath & t.bdy("", 58523)
    End Function

    Public Function Get_Path_Journal(ByVal p_oDoc As claCubeDoc_v4, ByVal p_Importer As Boolean) As String
        Dim sPath As String = Path.Combine(_AppCube.RepertoireSauvegardeCube_TypeCube, p_oDoc.Nom_Doc)
        If p_Importer Then
            Return sPath & t.bdy("", 57620)
        End If
        Return sPath & t.bdy("", 57967)
    End Function

    Public Sub Ecrire_Info_Journal(ByVal p_Message As String)
        _Journal.AjouterInfo(p_Message)
    End Sub

    Public Sub Ecrire_Erreur_Journal(ByVal p_Message As String)
        _Journal.AjouterWarning(p_Message)
    End Sub

    Public Sub Ecrire_Info_Journal_Parse(ByVal p_Message As String, Optional ByVal p_retrait As Integer = 0)
        If _bModeImport Then Return
        If p_retrait > 0 Then
            p_Message = Space(p_retrait * 4) & p_Message
        End If
        _Journal.AjouterInfo(p_Message)
    End Sub

    Public Sub Ecrire_Info_Journal_Import(ByVal p_Message As String, Optional ByVal p_retrait As Integer = 0)
        If Not _bModeImport Then Return
        If p_retrait > 0 Then
            p_Message = Space(p_retrait * 4) & p_Message
        End If
        _Journal.AjouterInfo(p_Message)
    End Sub
#End Region

End Class ' claAppCubeExternal
