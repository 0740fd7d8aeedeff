' Builds and runs SQL extractions of cube data against a database table, and manages a temporary
' table filled from an external dataset. The constructor stores the cube info row, date factory
' and schema helper that the later steps read. Creer_Table_Temporaire_Donnees_Externes keeps its
' bulk copy object so that the restriction and drop methods reach the same temporary table
' afterwards. Push_Measures_in_Datamart fills blank categories of an external datamart from base
' table rows, found through their push key. Fill_Cube assembles a query from shared clause fields,
' optionally rebuilding them for the external merge, before running the extraction.
Imports CalreVo.Data
Imports ReflexClient.Common


Partial Public Class claDataCubeExtractor
    Inherits ReflexClient.DataLayer.claDataAccess

    ''' <summary>
    ''' Created in the constructor and used to find the primary key table of the base table.
    ''' </summary>
    Private _oSchemaBase As ReflexClient.Common.claSchemaBase
    Private _dsCubeSchema As ReflexClient.Common.dsCubeSchema
    ''' <summary>
    ''' First row of dtCubeInfo, taken once in the constructor. Its TypeCube picks the select
    ''' builder in f_Construire_SQL_Extraction_Externe.
    ''' </summary>
    Private _CubeInfoRow As ReflexClient.Common.dsCubeSchema.dtCubeInfoRow
    ''' <summary>
    ''' Base table name, used with alias CAT2 in the push query and as the key for the primary key
    ''' table lookup.
    ''' </summary>
    Private _NomTableBase As String = ""
    Private _TempTableName As String = ""
    Private _NomMesureDefaut As String = ""
    Private _ExpressionTestMesure As String = ""
    ''' <summary>
    ''' When True, Fill_Cube rebuilds the query clauses for the external merge after the database
    ''' build.
    ''' </summary>
    Private _flag_Calcul_Fusionner_Magasin_Externe As Boolean = False
    Private _Schema_Magasin_Externe As ReflexClient.Common.claXMLCubeExternaldataSchema
    ''' <summary>
    ''' Set only by Creer_Table_Temporaire_Donnees_Externes and Nothing until then.
    ''' Detruire_Table_Temporaire checks for Nothing, while
    ''' Restreindre_Table_Temporaire_Donnees_Externes reads its temp table name directly.
    ''' </summary>
    Private _oBulkCopy As CalreVo.Data.claDataBulkCopy
    Private _Filtre_Specifique As String = ""
    ''' <summary>
    ''' Overwritten in place by f_Construire_SQL_Extraction_Externe with its time axis replaced
    ''' form, so any later read sees the replaced text.
    ''' </summary>
    Private _Filtre_Selection As String = ""
    Private _Filtre_Interne As String = ""
    Private _Filtre_Avance As String = ""
    Private _Text_Defaut As String = ""
    Private _Text_Aucun As String = ""
    Private _Text_Inconnu As String = ""
    Private _Text_NonRenseigne As String = ""
    Private _Text_NonCloture As String = ""
    Private _Text_Groupe As String = ""
    Private _ListeCat As List(Of String) = New List(Of String)
    Private _ListeCatFilter As List(Of String) = New List(Of String)
    Private _dt_MesureSelectFull As ReflexClient.Common.dsCubeConfig.dtCubeMesureSelectDataTable
    Private _aListeChampsSelect As ArrayList = New ArrayList
    Private _aListeChampsGroupBy As ArrayList = New ArrayList
    Private _DateFactory As claDataCubeDateFactory
    ''' <summary>
    ''' Clause fields shared by the builders. f_Construire_SQL_Extraction_Externe clears all of them
    ''' except _SQL_OrderBy and _SQL_From_Base, and Fill_Cube clears _SQL_OrderBy.
    ''' </summary>
    Private _SQL_Select As String = ""
    Private _SQL_From As String = ""
    Private _SQL_Where As String = ""
    Private _SQL_GroupBy As String = ""
    Private _SQL_Having As String = ""
    Private _SQL_OrderBy As String = ""
    ''' <summary>
    ''' Prefix placed in front of the cleaned FROM list. It is not reset by the builders in this
    ''' class.
    ''' </summary>
    Private _SQL_From_Base As String = ""


    ''' <summary>
    ''' dtCubeInfo must hold at least one row, because Rows(0) is read directly. f_Initialiser runs
    ''' last, after the schema, table name, cube info row, date factory and schema helper are set.
    ''' </summary>
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Base As claDataBase, ByVal p_dsCubeSchema As ReflexClient.Common.dsCubeSchema, ByVal p_NomTableBase As String)
        MyBase.New(p_Id_env, p_Base)

        _dsCubeSchema = p_dsCubeSchema
        _NomTableBase = p_NomTableBase
        _CubeInfoRow = CType(_dsCubeSchema.dtCubeInfo.Rows(0), ReflexClient.Common.dsCubeSchema.dtCubeInfoRow)
        _DateFactory = New claDataCubeDateFactory(p_Base)
        _oSchemaBase = New ReflexClient.Common.claSchemaBase()

        f_Initialiser()

    End Sub

#Region "Propriétés annexes"

    Public Property flag_Calcul_Fusionner_Magasin_Externe() As Boolean
        Get
            Return _flag_Calcul_Fusionner_Magasin_Externe
        End Get
        Set(value As Boolean)
            _flag_Calcul_Fusionner_Magasin_Externe = value
        End Set
    End Property


    Public Property Schema_Magasin_Externe() As claXMLCubeExternaldataSchema
        Get
            Return _Schema_Magasin_Externe
        End Get
        Set(value As claXMLCubeExternaldataSchema)
            _Schema_Magasin_Externe = value
        End Set
    End Property


    ''' <summary>
    ''' Can be replaced after construction. Both the time axis WHERE condition and the SQL name used
    ''' when rewriting filters come from this object.
    ''' </summary>
    Public Property DateFactory() As claDataCubeDateFactory
        Get
            Return _DateFactory
        End Get
        Set(value As claDataCubeDateFactory)
            _DateFactory = value
        End Set
    End Property


    Public Property TempTableName() As String
        Get
            Return _TempTableName
        End Get
        Set(value As String)
            _TempTableName = value
        End Set
    End Property


    Public Property NomMesureDefaut() As String
        Get
            Return _NomMesureDefaut
        End Get
        Set(value As String)
            _NomMesureDefaut = value
        End Set
    End Property


    Public Property ExpressionTestMesure() As String
        Get
            Return _ExpressionTestMesure
        End Get
        Set(value As String)
            _ExpressionTestMesure = value
        End Set
    End Property


    Public Property Filtre_Specifique() As String
        Get
            Return _Filtre_Specifique
        End Get
        Set(value As String)
            _Filtre_Specifique = value
        End Set
    End Property


    Public Property Filtre_Selection() As String
        Get
            Return _Filtre_Selection
        End Get
        Set(value As String)
            _Filtre_Selection = value
        End Set
    End Property


    Public Property Filtre_Avance() As String
        Get
            Return _Filtre_Avance
        End Get
        Set(value As String)
            _Filtre_Avance = value
        End Set
    End Property


    Public Property Text_Aucun() As String
        Get
            Return _Text_Aucun
        End Get
        Set(value As String)
            _Text_Aucun = value
        End Set
    End Property


    Public Property Text_Inconnu() As String
        Get
            Return _Text_Inconnu
        End Get
        Set(value As String)
            _Text_Inconnu = value
        End Set
    End Property


    Public Property Text_NonRenseigne() As String
        Get
            Return _Text_NonRenseigne
        End Get
        Set(value As String)
            _Text_NonRenseigne = value
        End Set
    End Property


    Public Property Text_NonCloture() As String
        Get
            Return _Text_NonCloture
        End Get
        Set(value As String)
            _Text_NonCloture = value
        End Set
    End Property


    Public Property Text_Groupe() As String
        Get
            Return _Text_Groupe
        End Get
        Set(value As String)
            _Text_Groupe = value
        End Set
    End Property


    Public Property ListeCat() As List(Of String)
        Get
            Return _ListeCat
        End Get
        Set(value As List(Of String))
            _ListeCat = value
        End Set
    End Property


    Public Property ListeCatFilter() As List(Of String)
        Get
            Return _ListeCatFilter
        End Get
        Set(value As List(Of String))
            _ListeCatFilter = value
        End Set
    End Property


    Public Property dt_MesureSelectFull() As ReflexClient.Common.dsCubeConfig.dtCubeMesureSelectDataTable
        Get
            Return _dt_MesureSelectFull
        End Get
        Set(value As ReflexClient.Common.dsCubeConfig.dtCubeMesureSelectDataTable)
            _dt_MesureSelectFull = value
        End Set
    End Property


#End Region

#Region "10. Extraction des données externes - gestion table temporaire"

    ''' <summary>
    ''' Writes the first table of ds_ext into a new temporary table named p_TempTableName, through a
    ''' bulk copy kept in _oBulkCopy. A failed write is raised through f_Throw_Error with the bulk
    ''' copy's message. This method must run before the restriction and drop methods.
    ''' </summary>
    Public Sub Creer_Table_Temporaire_Donnees_Externes(ds_ext As DataSet, ByVal p_TempTableName As String)

        f_Raz_Result()

        _oBulkCopy = Me._oDataObjectProvider.NewBulkCopy()

        With _oBulkCopy

            ' The bulk write gets a timeout of 180.
            .TimeOut = 180
            'la taille du lot n'a aucune incidence sur la performance, mais tout de meme au moins 1000 par sécurité
            .BatchSize = 1000

            'Création de la table temporaire
            If Not .Write_New_dbTempTable(ds_ext.Tables(0), p_TempTableName) Then

                f_Throw_Error(.ErrorMsg, "", "", "")

            End If

        End With

    End Sub


    '15/02/2012 - Ajout de la restriction TR 
    Public Function Restreindre_Table_Temporaire_Donnees_Externes(p_Select_Restriction As String) As Boolean

        ' An empty or blank restriction does nothing and counts as success. Otherwise the command
        ' text is the temp table name followed by the restriction wrapped as subquery ET. The text
        ' is kept in _LastRequest before it runs, and a failed ExecuteScalar copies the command's
        ' message to _ErrorMsg and returns False.
        f_Raz_Result()

        If String.IsNullOrWhiteSpace(p_Select_Restriction) Then Return True

        Dim oCmd As CalreVo.Data.claDataCommand = Me._oDataObjectProvider.NewDataCommand()

        With oCmd

            .CommandText = "" & _oBulkCopy.dbTempTableName

            'Ajout de la sous requete de restriction TT
            .CommandText &= "SELECT ET.* FROM (" & p_Select_Restriction & ") ET"

            Me._LastRequest = .CommandText

            If Not .ExecuteScalar() Then

                Me._ErrorMsg = .ErrorMsg

                Return False

            End If

        End With

        oCmd = Nothing

        Return True

    End Function


    ''' <summary>
    ''' Loads ds_ext through a generic fill adapter built from its own first table.
    ''' </summary>
    Public Sub Debug_Fill_Table_Temporaire_Donnees_Externes(ds_ext As DataSet)

        Me._oDataObjectProvider.NewGenericFillAdapter(ds_ext.Tables(0)).Fill(ds_ext)

    End Sub

    ''' <summary>
    ''' Drops the temporary table only when a bulk copy has been created; otherwise does nothing.
    ''' </summary>
    Public Sub Detruire_Table_Temporaire()
        '********************************************************
        'Efface la table donnees_mag temporaire
        '09/02/2010
        '********************************************************
        If _oBulkCopy IsNot Nothing Then _oBulkCopy.Drop_dbTempTable()

    End Sub

#End Region


    'DEBUT TK 139720
    Public Sub Push_Measures_in_Datamart(ByRef p_oDatamart_XML As claXMLCubeExternaldata, p_column_cle_push As String, ByVal p_liste_cat As List(Of String))

        'REMARQUE:
        'Les  cat pushées et complétées sont automatiquement ajoutées dans les schemas sourcce et datamart

        Dim dic_Pushee_ClePrimaire As Dictionary(Of String, String)

        Dim TableName As String, ValuePushee As String
        Dim OldValuePushee As String = ""
        Dim SelectText_Datamart As String
        Dim ParamValuePushee_Datamart As String
        Dim da As CalreVo.Data.claDataAdapter
        Dim dr_Push_Datamart As DataRow = Nothing
        Dim bFind As Boolean = False

        f_Raz_Result()

        ' Nothing is done when the datamart schema lacks the push key category, so no categories
        ' are added either.
        If Not p_oDatamart_XML.Schema.ContainsCategorie(p_column_cle_push) Then Exit Sub


        '****************************************************************
        'Init des schemas : Ajout des categories
        'Voir aussi plus loin l'init de la table de push XML
        '****************************************************************
        For Each col In p_liste_cat
            ' Adds each requested category that the datamart schema does not yet contain, so the
            ' schema lists every requested category before any rows are filled.
            If Not p_oDatamart_XML.Schema.ContainsCategorie(col) Then

                p_oDatamart_XML.Schema.AddCategorie(col)

            End If
        Next


        '****************************************************************
        ' 1 - Init des requetes d'alimentation de la source locale  
        '****************************************************************
        TableName = _oSchemaBase.Get_PrimaryKeyTable(Me._NomTableBase, bFind)

        ' The primary key table name serves both as the parameter name and in the WHERE text.
        ParamValuePushee_Datamart = "" & TableName

        '****************************************************************
        '2 - Init de la liste des valeurs pushees et de leur clés primaires associées
        '****************************************************************
        dic_Pushee_ClePrimaire = Get_Dic_Cle_Primaire_By_Cle_Push(p_column_cle_push, TableName)


        ' The select starts with the push key column. Each requested category follows as
        ' CAT2.column, and an empty entry is appended with the | marker instead.
        SelectText_Datamart = "" & p_column_cle_push

        da = Me._oDataObjectProvider.NewFillAdapter()

        '***************************************************************
        'Requete sql avec paramétresANSI
        '***************************************************************
        With da

            .SelectText = SelectText_Datamart

            '***************************************************************
            'Construction du select pour datamart
            'Ajout d'une option speciale du type CDF CONCRETE => |pacid|
            '***************************************************************

            For Each column_select As String In p_liste_cat

                If column_select = "" Then

                    .SelectText &= ",|" & column_select

                Else

                    .SelectText &= ",CAT2." & column_select

                End If


            Next

            .SelectText &= " FROM  " & Me._NomTableBase & " CAT2 WHERE CAT2."
            ' An empty category name in the list also adds the coSoc and coFamille conditions.
            If p_liste_cat.Contains("") Then
                .SelectText &= " AND (CAT2.coSoc={scope}|cd|{scope}) AND CAT2.coFamille="
            End If
            ' Restricts rows to the current environment id.
            .SelectText &= " AND CAT2.coEnv=" & Me._Id_env.ToString
            .SelectText &= "" & TableName & "" & ParamValuePushee_Datamart

            ' A single long text parameter, set once per distinct push value in the loop below.
            ' Table mapping uses the base table name.
            .AddSelectParameter(ParamValuePushee_Datamart, TableName, eDataType.cMoLongText, False)
            .AddTableMappings(Me._NomTableBase)

        End With

        ' Sorting by the push key places equal codes next to each other. This lets the loop run
        ' one query per distinct code instead of one per line.
        p_oDatamart_XML.Sort(p_column_cle_push)

        '****************************************************************
        '3 - REMPLISSAGE DE LA TABLE DE PUSH XML 
        '****************************************************************

        For Each row_XML_Schema As claXMLCubeExternaldataRow In p_oDatamart_XML.Lignes

            Dim row_Cat_XML_Schema, rowCatCible As claXMLCubeExternaldataRowCat

            row_Cat_XML_Schema = row_XML_Schema.FindCategorie(p_column_cle_push)

            'si meme valeur alors on saute la ligne
            If row_Cat_XML_Schema.Code <> OldValuePushee Then

                ' Example with sorted codes A, A, B, where only A is in the dictionary. The first
                ' A sets the parameter to A's primary key and fills; the second A reuses that row
                ' with no query; B resets the row to Nothing, so its line stays unchanged.
                OldValuePushee = row_Cat_XML_Schema.Code
                dr_Push_Datamart = Nothing 'Pour chaque nouvelle valeur pushee on reinitialise la variable
                If dic_Pushee_ClePrimaire.ContainsKey(OldValuePushee) Then 'si valeur pushee existe pas alors on saute la ligne

                    ValuePushee = dic_Pushee_ClePrimaire(OldValuePushee)
                    '***********************************

                    Dim ds As New DataSet
                    da.SelectParameters(ParamValuePushee_Datamart) = ValuePushee
                    ' A failed fill is raised with the query text and the pushed code. An empty
                    ' result leaves the row Nothing.
                    If Not da.Fill(ds) Then

                        f_Throw_Error(da.ErrorMsg, da.SelectText, " Valeur pushée : ", row_Cat_XML_Schema.Code)

                    End If

                    If ds.Tables(0).Rows.Count > 0 Then dr_Push_Datamart = ds.Tables(0).Rows(0)

                End If

            End If

            'On renseigne la ligne XML
            If dr_Push_Datamart IsNot Nothing Then

                ' The fetched row must carry the same push code as the line before any category is
                ' copied.
                If dr_Push_Datamart(p_column_cle_push) = row_Cat_XML_Schema.Code Then

                    For Each column_cat_add As String In p_liste_cat

                        rowCatCible = row_XML_Schema.FindCategorie(column_cat_add)
                        ' Only blank target codes are filled, so existing values are never
                        ' overwritten. A DBNull source value leaves the target as it was.
                        If String.IsNullOrWhiteSpace(rowCatCible.Code) OrElse rowCatCible.Code = "" Then

                            If Not IsDBNull(dr_Push_Datamart(column_cat_add)) Then rowCatCible.Code = CStr(dr_Push_Datamart(column_cat_add))

                        End If

                    Next

                End If

            End If

        Next

        'FIN TK 139720

    End Sub


#Region "20_Fusion fichier Externe et Datawarehouse"


    '26/02/2018 - TK 124842 
    Public Sub Fill_Cube(ByVal ds As DataSet, p_Demande_Requete As eDemandeRequeteSQL)
        '***********************************************************
        'Remplissage du cube en deux temps :
        '1 - Remplissage du Dataset à partir du fichier de config
        '2 - MAJ du Dataset à partir du fichier externe
        '***********************************************************

        f_Raz_Result()

        ' Cleared here because f_Construire_SQL_Extraction_Externe does not reset the ORDER BY
        ' part.
        _SQL_OrderBy = ""

        f_Construire_SQL_Extraction_db(p_Demande_Requete)

        ' Runs after the database build and rebuilds the select, from, where, group by and having
        ' fields. With the flag set, the extraction therefore runs with the clauses from this
        ' external build.
        If _flag_Calcul_Fusionner_Magasin_Externe Then f_Construire_SQL_Extraction_Externe()

        ' Executes with the same request type that drove the database build.
        Exec_SQL_Extraction_db(ds, p_Demande_Requete)


    End Sub

    ''' <summary>
    ''' Builds every clause from the shared fields in a fixed order. The select comes first, with
    ''' measures, joins and categories, then from, group by and where, and f_Finaliser_SQL runs at
    ''' the end.
    ''' </summary>
    Public Sub f_Construire_SQL_Extraction_Externe()

        'On ne construit qu'une seule requete SQL
        Dim sql_Filtre_Avance As String = ""


        '*******************************************************************************
        'Reinitialisation des parties de la requete
        '*******************************************************************************
        _SQL_Select = ""
        _SQL_From = ""
        _SQL_Where = ""
        _SQL_GroupBy = ""
        _SQL_Having = ""


        '*******************************************************************************
        'Select
        '*******************************************************************************
        If _CubeInfoRow.TypeCube = 7 Then

            ' Cube type 7 uses the special select builder; every other type uses the standard one.
            f_Construire_SQL_Select_Cube_Special()

        Else

            f_Construire_SQL_Select_Cube()

        End If

        f_Construire_SQL_Mesures(eDemandeRequeteSQL.Standard)

        f_Construire_SQL_Jointures()

        f_Construire_SQL_Categories(eDemandeRequeteSQL.Standard, True)

        ' The select list is cleaned only once, after the select, measure, join and category
        ' builders have all appended to it.
        _SQL_Select = f_Nettoyer_Liste_SQL(_SQL_Select)


        '*******************************************************************************
        'FROM
        '*******************************************************************************
        _SQL_From = _SQL_From_Base & "" & f_Nettoyer_Liste_SQL(_SQL_From)


        '*******************************************************************************
        'GROUP BY
        '*******************************************************************************
        _SQL_GroupBy = f_Nettoyer_Liste_SQL(_SQL_GroupBy)


        '*******************************************************************************
        'WHERE
        '*******************************************************************************
        _SQL_Where = "" & Me._Id_env.ToString

        ' The where text starts with the environment id. The date factory's time axis condition is
        ' then appended directly, without going through f_Ajouter_Condition_Where.
        _SQL_Where &= _DateFactory.Construire_SQL_Where_Axe_Temporel()

        If Not String.IsNullOrWhiteSpace(_Filtre_Selection) Then

            ' The field is overwritten with the rewritten filter, so a later read or a second
            ' build sees the replaced form.
            _Filtre_Selection = f_Remplacer_Axe_Temporel(_Filtre_Selection, _DateFactory.NomSQL_AxeTemporel, _NomMesureDefaut)
            _SQL_Where &= f_Ajouter_Condition_Where(_Filtre_Selection)

        End If

        If Not String.IsNullOrWhiteSpace(_Filtre_Avance) Then

            _Filtre_Avance = f_Remplacer_Axe_Temporel(_Filtre_Avance, _DateFactory.NomSQL_AxeTemporel, _NomMesureDefaut)

            ' sql_Filtre_Avance starts empty and gets content only through this call. The same
            ' call also receives _SQL_Having, the HAVING part cleared above.
            f_Decomposer_Filtre_Avance(_Filtre_Avance, sql_Filtre_Avance, _SQL_Having)

            _SQL_Where &= f_Ajouter_Condition_Where(sql_Filtre_Avance)

        End If


        ' Runs last, once every clause field has been set.
        f_Finaliser_SQL()


    End Sub




#End Region


End Class
