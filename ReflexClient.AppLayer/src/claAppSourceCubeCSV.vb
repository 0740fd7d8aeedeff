Imports ReflexClient.DataLayer
''' <summary>
''' Global class App pour charger les fichiers Cube Module CSV
''' </summary>
''' <remarks></remarks>
Partial Public Class claAppSourceCubeCSV : Inherits claAppSourceCube

    ''' <summary>
    ''' Lecteur du fichier csv
    ''' </summary>
    ''' <remarks></remarks>
    Dim _LecteurCsv As CalreVo.Kernel.claCsvStreamReader

    ''' <summary>
    ''' Numéro de ligne courante
    ''' </summary>
    ''' <remarks></remarks>
    Dim _NumeroLigne As Integer


    ''' <summary>
    ''' Constrcuteur pour le chargement des modules cube avec fichier Csv
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_AppBaseFichier"></param>
    ''' <param name="p_Importer"></param>
    ''' <remarks></remarks>
    Sub New(ByVal p_oBag As ReflexClient.Common.claBag, ByVal p_AppBaseFichier As claAppBaseCubeFichier, ByVal p_Importer As Boolean)
        MyBase.new(p_oBag, p_AppBaseFichier, p_Importer)
    End Sub

    ''' <summary>
    ''' Charger le fichier csv dans ds_Source (une table du cube par fichier)
    ''' </summary>
    Public Overrides Function Importer_Fichier_Source(p_filepath As String) As Boolean
        f_Raz_indicateurs()
        _NomFichier = System.IO.Path.GetFileName(p_filepath)
        _ds_Source.Clear()
        Try
            _LecteurCsv = New CalreVo.Kernel.claCsvStreamReader(p_filepath, If(String.IsNullOrEmpty(_FileSeparator), ";"c, _FileSeparator(0)))
            Charger_oModule(p_filepath)
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        Finally
            If _LecteurCsv IsNot Nothing Then _LecteurCsv.Dispose()
            _LecteurCsv = Nothing
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Charger les données d'un module cube
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_oModule(ByVal p_Chemin As String)
        Dim nomTable As String
        Dim ligneLue As Boolean = True

        _oSchemaTable = Nothing
        _dic_columns = New Dictionary(Of Integer, String)
        Definir_Position(0, 0)

        nomTable = System.IO.Path.GetFileNameWithoutExtension(p_Chemin)

        If nomTable.IndexOf("_snapshot") > -1 Then
            'Récupérer le nom de la table
            nomTable = nomTable.Substring(0, nomTable.IndexOf("_snapshot"))
        End If

        'Récupérer le schéma de la table de données
        fa_Charger_Schema_Table(nomTable)

        If _oSchemaTable Is Nothing Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "La table cible n'a pas été trouvée", "Vérifier la technologie utilisée, le plus souvent 1 fichier pour 1 table, vérifier également le type de filière et le nom du fichier"))
        End If

        'Charger le fichier de données
        Ecrire_Phase(Loc.GetText(Asy.IdRes, "Chargement du fichier pour la table", "") & " : " & _oSchemaTable.Nom_Table, 1)
        If _ds_Source.Tables.Contains(_oSchemaTable.Nom_Table) = False Then
            fa_Add_Datatable_FromSchema(_ds_Source, _oSchemaTable.Nom_Table)
        End If

        _dt_Source = _ds_Source.Tables(_oSchemaTable.Nom_Table)

        'Charger la ligne d'entête
        Ecrire_Phase(Loc.GetText(Asy.IdRes, "Chargement des colonnes d'entête", ""), 1)
        ligneLue = _LecteurCsv.ReadLine()

        If ligneLue = False Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "", ""))
        End If

        Charger_Entete()

        If _flag_Importer = True Then

            Ecrire_Phase(Loc.GetText(Asy.IdRes, "Chargement des données du fichier", ""), 1)
            ligneLue = _LecteurCsv.ReadLine()

            While ligneLue

                'Charger les données ligne par ligne 
                Charger_Ligne_De_Donnees()
                ligneLue = _LecteurCsv.ReadLine()

            End While

            _AppBaseFichier.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, "Lignes de données chargées", "") & " : " & _NumeroLigne, 1)

        End If

    End Sub

    ''' <summary>
    ''' Charger l'entete du fichier csv
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Entete()
        Dim nbColonnes As Integer, colonne As Integer, nomColonne As String = String.Empty

        _NumeroLigne = 1
        Definir_Position(1, 0)
        'On parcourt la première ligne de données
        nbColonnes = _LecteurCsv.Row.Count
        For colonne = 1 To nbColonnes
            Definir_Position(_NumeroLigne, colonne)

            nomColonne = _LecteurCsv.GetStringValue(colonne - 1).ToLower()

            fa_Ajouter_Colonne(colonne, nomColonne)
        Next

        Definir_Position(0, 0)
        fa_Controler_Colonnes()
    End Sub

    ''' <summary>
    ''' Charger la ligne courante du fichier dans une nouvelle ligne de la table
    ''' </summary>
    Private Sub Charger_Ligne_De_Donnees()
        Dim dr As DataRow
        Dim dc As DataColumn

        _NumeroLigne += 1
        Definir_Position(_NumeroLigne, 0)
        dr = fa_Initialiser_New_Datarow()

        For Each colonne As KeyValuePair(Of Integer, String) In _dic_columns
            Definir_Position(_NumeroLigne, colonne.Key)
            dc = _dt_Source.Columns(colonne.Value)
            Select Case dc.DataType.ToString()
                Case "System.String"
                    dr.Item(dc) = Lire_Valeur_Chaine(_NumeroLigne, colonne.Key, dc.MaxLength)
                Case "System.Boolean"
                    dr.Item(dc) = Lire_Valeur_Booleen(_NumeroLigne, colonne.Key)
                Case "System.DateTime"
                    dr.Item(dc) = CDate(Lire_Valeur_Chaine(_NumeroLigne, colonne.Key, 0))
                Case Else
                    dr.Item(dc) = Lire_Valeur_Decimal(_NumeroLigne, colonne.Key)
            End Select
        Next

        Definir_Position(_NumeroLigne, 0)
        fa_Ajouter_Enregistrement(dr, True)
    End Sub

    ''' <summary>
    ''' Renseigner l'adresse (ligne, colonne) lue dans le fichier, pour les messages d'erreur
    ''' </summary>
    Private Sub Definir_Position(ByVal p_Ligne As Integer, ByVal p_Colonne As Integer)
        If p_Ligne = 0 AndAlso p_Colonne = 0 Then
            _Job_Adresse = ""
        ElseIf p_Colonne = 0 Then
            _Job_Adresse = Loc.GetText(Asy.IdRes, "AdresseLigne", "ligne {0}", CStr(p_Ligne))
        Else
            _Job_Adresse = Loc.GetText(Asy.IdRes, "AdresseCellule", "ligne {0}, colonne {1}", CStr(p_Ligne), CStr(p_Colonne))
        End If
    End Sub

    ''' <summary>
    ''' Renseigner la phase en cours et l'écrire dans le journal
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Ecrire_Phase(ByVal p_Phase As String, Optional ByVal p_Niveau As Integer = 0)
        _Job_Phase = p_Phase
        _AppBaseFichier.Ecrire_Info_Journal_Parse(p_Phase, p_Niveau)
    End Sub

    ''' <summary>
    ''' Lire une valeur texte dans la ligne courante
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Lire_Valeur_Chaine(ByVal p_Ligne As Integer, ByVal p_Colonne As Integer, ByVal p_Longueur As Integer) As String
        Dim valeur As String
        Try
            valeur = _LecteurCsv.GetStringValue(p_Colonne - 1)
        Catch ex As Exception
            valeur = String.Empty
        End Try

        If valeur.Length > p_Longueur AndAlso p_Longueur > 0 Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "", "", valeur, CStr(p_Longueur)))
        End If

        Return valeur
    End Function

    ''' <summary>
    ''' Lire une valeur booléenne dans la ligne courante
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Lire_Valeur_Booleen(ByVal p_Ligne As Integer, ByVal p_Colonne As Integer) As Boolean
        Dim valeur As Boolean
        Try
            valeur = _LecteurCsv.GetBooleanValue(p_Colonne - 1)
        Catch ex As Exception
            valeur = False
        End Try

        Return valeur
    End Function

    ''' <summary>
    ''' Lire une valeur décimale dans la ligne courante
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Lire_Valeur_Decimal(ByVal p_Ligne As Integer, ByVal p_Colonne As Integer) As Decimal
        Dim valeur As Decimal
        Try
            valeur = _LecteurCsv.GetDecimalValue(p_Colonne - 1)
        Catch ex As Exception
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "", "") & " : " & ex.Message)
        End Try

        Return valeur
    End Function

End Class
