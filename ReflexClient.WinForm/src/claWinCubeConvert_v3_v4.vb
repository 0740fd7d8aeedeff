Imports ReflexClient.AppLayer
Imports ReflexClient.Common

''' <summary>
''' Migre un modèle de cube de la version 3 (disposition lue par claCubeDoc : mesures
''' sélectionnées dans la section MESURESSELECT, section MESURES clé/valeur, filtres en triplets de
''' la section CONFIGURATION, graphique sous ses anciennes clés) vers la version 4 (disposition
''' de claCubeDoc_v4). Les étapes alternent avec les lectures courantes de claWinCube : elles
''' remplissent le formulaire du cube à la place des lectures v4, puis le document est réécrit.
''' </summary>
Public Class claWinCubeConvert_v3_v4

    Private ReadOnly _frmCube As frmCube
    Private ReadOnly _oDoc As claCubeDoc

    Public Sub New(ByVal p_frmCube As frmCube, ByVal p_oBag As claBag, ByVal p_App_Cube As claAppCubeAbstract, ByVal p_oDoc As claCubeDoc)
        _frmCube = p_frmCube
        _oDoc = p_oDoc
    End Sub

    ''' <summary>Les lignes de la section MESURESSELECT (v3) deviennent les mesures sélectionnées du cube.</summary>
    Public Sub Mesure_Selectionnees_DeSerialiser_v3()
        _frmCube._dt_MesureSelect = New dsCubeConfig.dtCubeMesureSelectDataTable
        _frmCube._dt_MesureSelect.TableName = "_dt_MesureSelect"
        _frmCube._dt_MesureSelect.Deserialiser(_oDoc.tab_Mesures)
    End Sub

    ''' <summary>
    ''' En v3 la section MESURES (lue dans tab_cat) garde aussi les comparatifs : une mesure
    ''' sélectionnée comme clé, "mesure A;mesure B" comme valeur. Ils deviennent des mesures
    ''' calculées sur ces deux opérandes, et sortent de tab_cat où ne restent que les catégories.
    ''' </summary>
    Public Sub Mesure_Comparatif_DeSerialiser_v3()
        For Each l_Cle As String In New List(Of String)(_oDoc.tab_cat.Keys)
            Dim l_Row As dsCubeConfig.dtCubeMesureSelectRow = _frmCube._dt_MesureSelect.FindByCubeName(l_Cle)
            If l_Row Is Nothing Then Continue For
            Dim l_Operandes() As String = _oDoc.tab_cat(l_Cle).Split(";"c)
            l_Row.IsCalc = True
            l_Row.CubeName_OperandA = l_Operandes(0)
            l_Row.CubeName_OperandB = If(l_Operandes.Length > 1, l_Operandes(1), "")
            _oDoc.tab_cat.Remove(l_Cle)
        Next
    End Sub

    ''' <summary>Les filtres v3 (triplets de la section CONFIGURATION) remplissent les zones de filtre du cube.</summary>
    Public Sub Filtres_DeSerialiser_v3()
        For i As Integer = 0 To _oDoc.tab_txt_filtre.GetUpperBound(0)
            _frmCube._tab_txt_Filtre(i).Tag = ""
            _frmCube._tab_txt_Filtre(i).LabelText = ""
            _frmCube._tab_txt_Filtre(i).BoxText = ""
            If Not String.IsNullOrEmpty(_oDoc.tab_txt_filtre(i).Key) Then
                _frmCube.Selection_Remplir_FilterTextBox(i, _oDoc.tab_txt_filtre(i).Key, _oDoc.tab_txt_filtre(i).Value)
            End If
        Next
    End Sub

    ''' <summary>Les réglages du graphique v3 passent aux options du graphique du cube.</summary>
    Public Sub Fichier_XML_Migrer_Graphique_v3()
        With _oDoc.ConfigGraphique
            If Not _frmCube._dt_MesureSelect.Exists_CubeName(.Mesure1) Then .Mesure1 = ""
            If Not _frmCube._dt_MesureSelect.Exists_CubeName(.Mesure2) Then .Mesure2 = ""
            _frmCube.chk_Graph_Interpol.Checked = .chk_Graph_Interpol
            _frmCube.chk_Graph_Etiquettes.Checked = .chk_Graph_Etiquettes
            _frmCube.chk_Graph_EtiquettesDetail.Checked = .chk_Graph_EtiquettesDetail
            _frmCube.chk_Graph_Total.Checked = .chk_Graph_Total
            _frmCube.chk_Graph_Groupement.Checked = .chk_Graph_Groupement
            _frmCube.chk_Graph_Pourcentages.Checked = .chk_Graph_Pourcentages
            _frmCube.chk_Graph_IgnorerAutres.Checked = .IgnorerAutres
        End With
    End Sub

    ''' <summary>Réécrit le modèle dans la disposition de la version 4 (claCubeDoc_v4), dans le XML du document.</summary>
    Public Sub Fichier_XML_Migrer_v3()
        Dim l_Doc As New claCubeDoc_v4(_oDoc.TypeCube)
        With l_Doc
            .Id_Doc = _oDoc.Id_Doc
            .Nom_Doc = _oDoc.Nom_Doc
            .Serial_Data = _oDoc.Serial_Data
            .Version_data = _oDoc.Version_data
            .Date_maj_data = _oDoc.Date_maj_data
            .Onglet_Ouvert = _oDoc.Onglet_Ouvert
            .tab_txt_filtre = _oDoc.tab_txt_filtre
            .tab_Mesures = _frmCube._dt_MesureSelect.Serialiser()
            .tab_cat = _oDoc.tab_cat
            .tab_sources = _oDoc.tab_sources
            .Tableau = _oDoc.Tableau
            .AxeCol.Cat = _oDoc.AxeCol
            .AxeRow.Cat = _oDoc.AxeRow
            .ConfigTableau = _oDoc.ConfigTableau
            .ConfigGraphique = _oDoc.ConfigGraphique
            .Tableau_PrintSettings = _oDoc.Tableau_PrintSettings
            .Graph_PrintSettings = _oDoc.Graph_PrintSettings
            .Fichier_XML_Ecrire()
        End With
        _oDoc.tab_Mesures = l_Doc.tab_Mesures
        _oDoc.XmlManager.Deserialiser(l_Doc.XmlManager.Serialiser())
        _oDoc.Version_Fichier = l_Doc.Version_Fichier
    End Sub

End Class
