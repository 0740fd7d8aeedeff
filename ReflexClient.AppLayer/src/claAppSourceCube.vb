' Base class for loading one source file into an in-memory copy of a cube table, checking the
' file's column headers and rows against the client database schema. The methods are meant to be
' called in order: fa_Charger_Schema_Table resolves the target schema, fa_Add_Datatable_FromSchema
' builds an empty table with the database structure, fa_Ajouter_Colonne records each header into
' _dic_columns, fa_Controler_Colonnes checks that required columns are present, and then each line
' goes through fa_Initialiser_New_Datarow and fa_Ajouter_Enregistrement. _dt_Source and
' _dic_columns must be assigned before these methods run. Every failure is raised through
' f_Generer_Exception, which adds the file name, job phase and address to the message.
Option Explicit On
Imports ReflexClient.Common.dsCubeSchema


''' <summary>
''' Classe d'import Source pour Cube
''' </summary>
Public Class claAppSourceCube
    Inherits claAppRoot

#Region "Variables"
    ''' <summary>
    ''' File-level helper that receives the level 2 journal entries written when a column name
    ''' passes validation.
    ''' </summary>
    Protected _AppBaseFichier As claAppBaseCubeFichier

    Protected _ds_Source As DataSet
    Protected _dt_Source As DataTable
    Protected _App_Schema As New claAppSchemaBase
    ''' <summary>
    ''' Set by fa_Charger_Schema_Table. It is Nothing when the table is unknown or its Domaine is
    ''' not 5, 6 or 8. Later methods read Domaine without a null check, so the schema must be loaded
    ''' first.
    ''' </summary>
    Protected _oSchemaTable As ReflexClient.Common.claSchemaTable
    Protected _NomFichier As String

    ''' <summary>
    ''' Maps a source file column number to its validated column name. fa_Ajouter_Colonne fills it
    ''' and fa_Controler_Colonnes searches it by value.
    ''' </summary>
    Protected _dic_columns As Dictionary(Of Integer, String)

    ''' <summary>
    ''' Searched by table name in fa_Controler_Colonnes to find the measure and time fields required
    ''' for domain 5 tables.
    ''' </summary>
    Protected _dt_CubeInfoConfigures As Common.dsCubeSchema.dtCubeInfoDataTable

    Protected _FileSeparator As String

    ''' <summary>
    ''' The phase and address are copied into every error message. The address appears only when it
    ''' is not blank.
    ''' </summary>
    Protected _Job_Phase As String
    Protected _Job_Adresse As String
    Protected _flag_Importer As Boolean


#End Region

    ''' <summary>
    ''' Conteneur de données PROVISOIRE contenant les différents champs
    ''' </summary>
    Public ReadOnly Property ds_Source As DataSet
        Get
            Return _ds_Source
        End Get
    End Property

    ''' <summary>
    ''' Tableau qui contient l'ensemble des infos Configurés sur la TABLE_CUBE_INFO
    ''' </summary>
    Public Property dt_CubeInfoConfigures As dtCubeInfoDataTable
        Get
            Return _dt_CubeInfoConfigures
        End Get
        Set(value As dtCubeInfoDataTable)
            _dt_CubeInfoConfigures = value
        End Set
    End Property

    Public Property FileSeparator As String
        Get
            Return _FileSeparator
        End Get
        Set(ByVal value As String)
            _FileSeparator = value
        End Set
    End Property

#Region "Constructeurs"

    ''' <summary>
    ''' Constructeur du données Brutes
    ''' </summary>
    Public Sub New(ByVal p_oBag As ReflexClient.Common.claBag, p_AppBaseFichier As claAppBaseCubeFichier, p_Importer As Boolean)
        MyBase.New(p_oBag)

        _AppBaseFichier = p_AppBaseFichier
        _dt_CubeInfoConfigures = New dtCubeInfoDataTable
        ' Les tables gardent leur structure (lue une fois dans la base client) d'un fichier à l'autre
        _ds_Source = New DataSet

        _FileSeparator = ""
        _NomFichier = ""
        _Job_Phase = ""
        _Job_Adresse = ""
        _flag_Importer = False
        _flag_Importer = p_Importer

        _App_Schema.Init_TablesCube()

    End Sub

#End Region


#Region "Fonctions Importer"

    ''' <summary>
    ''' Import_Fichier_Source
    ''' </summary>
    ''' <param name="p_filepath"></param>
    Public Overridable Function Importer_Fichier_Source(p_filepath As String) As Boolean
        ' The base version imports nothing and returns False. Derived importers override it.
        Return False
    End Function

#End Region

#Region "Fonctions Protected"

    Protected Sub fa_Charger_Schema_Table(p_NomTable As String)
        ' The prefix is added only when it is missing, so "VENTES" and gc_CubePrefixe + "VENTES"
        ' resolve to the same schema.
        If Not p_NomTable.StartsWith(gc_CubePrefixe) Then
            p_NomTable = gc_CubePrefixe + p_NomTable
        End If

        Dim oSchema As ReflexClient.Common.claSchemaTable
        oSchema = oDataBase.Schema.Find_Schema(p_NomTable)

        _oSchemaTable = oSchema

        ' Tables whose Domaine is anything other than 5, 6 or 8 are treated as if they were not
        ' found.
        If _oSchemaTable IsNot Nothing AndAlso _oSchemaTable.Domaine <> 5 AndAlso _oSchemaTable.Domaine <> 6 AndAlso _oSchemaTable.Domaine <> 8 Then
            _oSchemaTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Création d'un nouveau DataRow pour le dt_Source selon son type
    ''' </summary>
    Protected Function fa_Initialiser_New_Datarow() As DataRow
        Dim dr As DataRow = _dt_Source.NewRow()
        ' Each column gets a default that matches its type, so the row has no unset values.
        ' Strings get "", dates get ctDATE_MIN, Booleans get False, and all other types get 0.
        For Each col As DataColumn In _dt_Source.Columns

            Select Case col.DataType.ToString
                Case GetType(String).ToString
                    If col.MaxLength >= 3 Then
                        dr.Item(col) = ""
                    Else
                        dr.Item(col) = ""
                    End If

                Case GetType(Date).ToString

                    dr.Item(col) = Constantes.ctDATE_MIN

                Case GetType(Boolean).ToString

                    dr.Item(col) = False

                Case Else

                    dr.Item(col) = 0

            End Select
        Next

        ' Columns specific to each domain are then reset to DBNull. This throws
        ' NullReferenceException if no schema was loaded.
        Select Case _oSchemaTable.Domaine

            Case 5
                ' Clears the ten columns named gc_Begin_Column_Standard_Cube followed by 1 to 10.
                For i = 1 To 10
                    dr.Item(gc_Begin_Column_Standard_Cube & i) = DBNull.Value
                Next

                If _dt_Source.Columns.Contains("") Then
                    For i = 1 To 5
                        dr.Item(gc_Begin_Column_MultiClient_Cube & i) = DBNull.Value
                    Next
                End If

            Case 6
                dr.Item("") = DBNull.Value

            Case 8
                ' Clears one hundred columns named "VAL" followed by i formatted with
                ' cst_Format_2chifres.
                For i = 1 To 100
                    dr.Item("VAL" & i.ToString(cst_Format_2chifres)) = DBNull.Value
                Next

        End Select

        Return dr
    End Function

    ''' <summary>
    ''' Val;ider et Ajouter la colonne du fichier Source à la collection 
    ''' </summary>
    ''' <param name="p_ColumnNumber"></param>
    ''' <param name="p_ColumnName"></param>
    Protected Sub fa_Ajouter_Colonne(p_ColumnNumber As Integer, p_ColumnName As String)
        ' f_Generer_Exception always throws, so validation stops at the first check that fails.
        ' The message for a blank name carries the column number.
        If String.IsNullOrWhiteSpace(p_ColumnName) Then

            Dim l_err As String = Loc.GetText(Asy.IdRes, "Err_146", "Le nom de colonne au numéro {0} est vide.", p_ColumnNumber.ToString())
            f_Generer_Exception(l_err)

        End If

        If Not _dt_Source.Columns.Contains(p_ColumnName) Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "Err_143", "La colonne '{0}' n'existe pas dans la table.", p_ColumnName))
        End If

        ' These names are reserved. The origin key, for example, is filled by
        ' fa_Ajouter_Enregistrement from _Id_env rather than from the file.
        If p_ColumnName = gc_Col_Cle_Cube_DBOrigine OrElse p_ColumnName = gc_Col_ID_Utilisateur OrElse p_ColumnName = "" Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "Err_144", "La colonne '{0}' constitue une clé reservée, elle ne peut etre utilisée par l'utilisateur.", p_ColumnName))
        End If

        ' Any name starting with the standard or multi-client prefix is also reserved, because new
        ' rows reset those columns to DBNull.
        If p_ColumnName.StartsWith(gc_Begin_Column_Standard_Cube) OrElse p_ColumnName.StartsWith(gc_Begin_Column_MultiClient_Cube) Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "Err_144", "La colonne '{0}' constitue une clé reservée, elle ne peut etre utilisée par l'utilisateur.", p_ColumnName))
        End If

        ' A duplicate name is caught by searching the values. A duplicate column number would
        ' instead make Dictionary.Add throw ArgumentException.
        If _dic_columns.ContainsValue(p_ColumnName) Then
            f_Generer_Exception(Loc.GetText(Asy.IdRes, "Err_145", "Le lancement de l'import de la table a échoué: 2 ou plusieurs colonnes du fichier source porte le meme nom que la clé {0}.", p_ColumnName))
        End If

        _dic_columns.Add(p_ColumnNumber, p_ColumnName)

        ' The journal entry is written only after every check has passed and the column has been
        ' recorded.
        _AppBaseFichier.Ecrire_Info_Journal_Parse(Loc.GetText(Asy.IdRes, "Info_147", "Le nom de la colonne '{0}' a été validé.", p_ColumnName), 2)

    End Sub

    ''' <summary>
    ''' Controler les colonnes du fichier source et s'assurer que toutes les colonnes sont renseignés
    ''' </summary>
    Protected Sub fa_Controler_Colonnes()
        Dim Cols As DataColumn()
        ' Every primary key column except the origin key must appear in the header, because the
        ' origin key is filled by code.
        Cols = _dt_Source.PrimaryKey
        For Each col In Cols
            If Not col.ColumnName.ToLower() = gc_Col_Cle_Cube_DBOrigine Then
                ' Matching uses the lower-cased column name against the header names as they were
                ' stored.
                If _dic_columns.ContainsValue(col.ColumnName.ToLower()) Then
                    'ok
                Else
                    'ko
                    Dim l_err As String = Loc.GetText(Asy.IdRes, "Err_139", "N'arrive pas à trouver la colonne '{0}' dans le fichier source.", col.ColumnName)
                    f_Generer_Exception(l_err)
                End If
            End If
        Next

        ' The gc_Col_Id_Bag column is required for every table, whether or not it is part of the
        ' key.
        If _dic_columns.ContainsValue(gc_Col_Id_Bag) Then
            'ok
        Else
            'ko
            Dim l_err As String = Loc.GetText(Asy.IdRes, "Err_139", "N'arrive pas à trouver la colonne '{0}' dans le fichier source.", gc_Col_Id_Bag)
            f_Generer_Exception(l_err)
        End If

        ' For a domain 5 table that has a configuration row, the time field is always required.
        ' The measure field is required only when the target table has a column with that name. If
        ' it has none, the measure field's absence is accepted.
        If _oSchemaTable.Domaine = 5 Then

            Dim rowInfo As dtCubeInfoRow = _dt_CubeInfoConfigures.FindByNomTable(_oSchemaTable.Nom_Table)
            If rowInfo IsNot Nothing Then


                If _dic_columns.ContainsValue(rowInfo.Def_Measure_FieldName) Then
                    'ok   

                ElseIf _dt_Source.Columns.Contains(rowInfo.Def_Measure_FieldName) Then
                    Dim l_err As String = Loc.GetText(Asy.IdRes, "Err_139", "N'arrive pas à trouver la colonne '{0}' dans le fichier source.", rowInfo.Def_Measure_FieldName)
                    f_Generer_Exception(l_err)
                End If

                If _dic_columns.ContainsValue(rowInfo.Def_Time_FieldName) Then
                    'ok   
                Else
                    Dim l_err As String = Loc.GetText(Asy.IdRes, "Err_139", "N'arrive pas à trouver la colonne '{0}' dans le fichier source.", rowInfo.Def_Time_FieldName)
                    f_Generer_Exception(l_err)
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Ajout d'un enregistrement du fichier source dans _dt_SOURCE
    ''' </summary>
    ''' <param name="p_row"></param>
    ''' <param name="p_exception_si_doublon"></param>
    Protected Sub fa_Ajouter_Enregistrement(p_row As DataRow, p_exception_si_doublon As Boolean)

        ''*******************************
        ''     Générer la clé Primaire
        ''*******************************
        Dim iList As New List(Of Object)

        ' The origin key is set before the key values are collected, so it takes part in the
        ' duplicate lookup.
        p_row.Item(gc_Col_Cle_Cube_DBOrigine) = _Id_env

        ''*** DONNEE STANDARD ***
        If _oSchemaTable.Domaine = 5 Then

            If CallByName(p_row.Item(_oSchemaTable.Col_Cle), "", CallType.Get) > 5 Then
                p_row.Item("") = CallByName(p_row.Item(_oSchemaTable.Col_Cle), "", CallType.Method, 0, 5)
            Else
                p_row.Item("") = ""
            End If

        End If

        ' Key values are gathered in PrimaryKey order, which Rows.Contains needs for a composite
        ' key. Any empty key value raises Err_141 before the lookup.
        Dim KeyCols As DataColumn() = _dt_Source.PrimaryKey()
        For Each colKey As DataColumn In KeyCols
            iList.Add(p_row(colKey))

            If String.IsNullOrEmpty(p_row(colKey)) Then
                Dim l_err As String = Loc.GetText(Asy.IdRes, "Err_141", "La clé {0} est vide.", colKey.ColumnName)
                f_Generer_Exception(l_err)
            End If
        Next

        ' For a duplicate, the caller chooses between an exception and silently dropping the row.
        ' Dropping keeps the first occurrence.
        If Not _dt_Source.Rows.Contains(iList.ToArray()) Then

        Else
            If p_exception_si_doublon Then
                f_Generer_Exception(Loc.GetText(Asy.IdRes, "Err_142", "L'enregistrement positionné sur la ligne {0} du fichier source est en doublon."))
            Else
                Exit Sub
            End If
        End If

        ' Rows.Add can still fail on a column constraint such as MaxLength. That failure is
        ' rethrown with the standard context prefix.
        Try
            _dt_Source.Rows.Add(p_row)
        Catch ex As Exception
            f_Generer_Exception("Erreur LoadDatarow: " + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Ajouter au dataset une table vide ayant les colonnes (types, tailles, clé primaire) de la table de la base client
    ''' </summary>
    Protected Sub fa_Add_Datatable_FromSchema(p_ds As DataSet, p_NomTable As String)
        Dim l_Adapter As CalreVo.Data.claDataAdapter = oDataBase.Provider.NewDataAdapter
        ' No row meets the condition 1 = 0, so only the structure is read: columns, types, sizes
        ' and primary key. FillSchema returns False on failure and reports ErrorMsg.
        l_Adapter.SelectText = "SELECT * FROM " & p_NomTable & " WHERE 1 = 0"
        If Not l_Adapter.FillSchema(p_ds, p_NomTable) Then
            f_Generer_Exception(l_Adapter.ErrorMsg)
        End If
    End Sub

    ''' <summary>
    ''' Builds the message as localized "Erreur", then " : Fichier: ", the file name, ". ETAPE: ",
    ''' the phase, and then either ", ADRESSE: " with the address or ". ", followed by p_Msg. With
    ''' the default text, file "a.csv", phase "PARSE", a blank address and "X", the result is
    ''' "Erreur : Fichier: a.csv. ETAPE: PARSE. X". The method always throws.
    ''' </summary>
    Protected Sub f_Generer_Exception(p_Msg As String)
        Dim l_msgErr As String = Loc.GetText(Asy.IdRes, "Err_151", "Erreur") & " : "
        l_msgErr = l_msgErr & "Fichier: " & _NomFichier & ". "
        l_msgErr = l_msgErr & "ETAPE: " & _Job_Phase
        If Not String.IsNullOrWhiteSpace(_Job_Adresse) Then
            l_msgErr = l_msgErr & ", ADRESSE: " & _Job_Adresse & ". "
        Else
            l_msgErr = l_msgErr & ". "
        End If
        l_msgErr = l_msgErr & p_Msg

        Throw New Exception(l_msgErr)

    End Sub

#End Region

End Class
