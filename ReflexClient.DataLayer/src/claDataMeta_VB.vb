' Builds SQL text fragments for metadata-driven lists and cube extraction, and keeps per-instance
' state of an environment, a schema table id and a schema object. The shared methods append to
' strings passed ByRef, so callers must pass existing strings and read the results back.
' Construire_SQL_Liste_Parametrable adds the checked parameter columns to the select and group-by
' text, collects their aliases, then calls Construire_SQL_Liste_Jointures to append one join
' fragment per alias. Construire_SQL_Extraction_Cube writes label select and group-by text onto
' each cube field row, then appends alias joins and a where clause. Construire_SQL_Join_All_Tables
' replaces both strings it receives.
#Region "Imports"
Imports ReflexClient.Common
#End Region

''' -----------------------------------------------------------------------------
''' Project	 : Reflex
''' Class	 : claDataMeta
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Accès aux Metadata
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class claDataMeta_VB
    Inherits claDataAccess

#Region "Attributes"
    ''' <summary>
    ''' Schema table id fixed at construction.
    ''' </summary>
    Private _Id_Table As eSchemaTable
    ''' <summary>
    ''' A new claSchemaBase is created for each instance in the constructor.
    ''' </summary>
    Private _schema As ReflexClient.Common.claSchemaBase
    Private _idx As Integer
#End Region

#Region "Construteurs"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="p_Id_env">Id de l'environnement</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal p_Id_env As Integer, ByVal p_Id_Table As eSchemaTable, ByVal p_Base As claDataBase)
        ' The environment id and the database go to claDataAccess before the local fields are set.
        MyBase.New(p_Id_env, p_Base)
        Me._Id_Table = p_Id_Table
        Me._schema = New claSchemaBase
    End Sub
#End Region

    ''' <summary>
    ''' Appends one join fragment for each alias in p_tab_alias, in list order, using the parent
    ''' column, the table id and the part of the alias after a separator.
    ''' </summary>
    Public Shared Sub Construire_SQL_Liste_Jointures(p_id_table As Integer, p_nom_colonne_parent As String, p_tab_alias As Generic.List(Of String), ByRef p_sql_join As String)
        Dim nom_table_alias As String
        Dim i_point As String

        For Each nom_table_alias In p_tab_alias

            ' An alias is skipped when its text already appears anywhere in the join string, so
            ' calling again with the same list adds nothing.
            If (p_sql_join.Contains(nom_table_alias)) Then
                Continue For
            End If

            ' If the separator is absent, IndexOf returns -1 and the whole alias is kept.
            i_point = nom_table_alias.Substring(nom_table_alias.IndexOf(TextLookup.hd("", 58093)) + 1)

            p_sql_join &= TextLookup.hd("", 63471) & nom_table_alias & TextLookup.hd("", 60233) & p_nom_colonne_parent & TextLookup.hd("", 58395) & _
                          nom_table_alias & TextLookup.hd("", 58717) & nom_table_alias & TextLookup.hd("", 57822) & p_id_table.ToString & TextLookup.hd("", 63020) & _
                          nom_table_alias & TextLookup.hd("", 58180) & i_point & TextLookup.hd("", 63020) & nom_table_alias & TextLookup.hd("", 59008)

        Next

    End Sub

    ''' <summary>
    ''' Ajoute à la requête d'une liste ses champs paramétrables de la table p_id_table (champs cochés dont la valeur
    ''' est lue dans une table de métadonnées : alias TableAlias, colonne JoinColumn, table parente JoinParent),
    ''' puis les jointures de toutes les tables de métadonnées de p_tab_alias.
    ''' </summary>
    Public Shared Sub Construire_SQL_Liste_Parametrable(ByRef p_dt_Champs As dsListeConfig.dtListeChampDataTable, ByRef p_sql_select As String, ByRef p_sql_groupby As String, ByRef p_sql_join As String, p_id_table As Integer, p_nom_colonne_parent As String, p_tab_alias As Generic.List(Of String))
        ' The name is fetched so that JoinParent can match either the table name or the numeric id
        ' as text.
        Dim nom_table As String = New claSchemaBase().Get_NomTable(p_id_table)
        Dim colonne As String

        For Each champ As dsListeConfig.dtListeChampRow In p_dt_Champs.Rows
            If Not p_dt_Champs.FieldChecked(champ.FieldName) Then Continue For
            ' Rows with a null TableAlias, JoinColumn or JoinParent are skipped before their typed
            ' properties are read.
            If champ.IsNull("TableAlias") OrElse champ.IsNull("JoinColumn") OrElse champ.IsNull("JoinParent") Then Continue For
            If champ.TableAlias = "" OrElse champ.JoinColumn = "" Then Continue For
            ' For example, with table 12 a JoinParent of "12" or the name of table 12 passes, and
            ' any other value is skipped.
            If champ.JoinParent <> nom_table AndAlso champ.JoinParent <> p_id_table.ToString Then Continue For

            ' For example, TableAlias "m1", JoinColumn "val" and FieldName "F" add "m1.val AS F, "
            ' to the select and "m1.val, " to the group by. The caller handles the trailing comma.
            colonne = champ.TableAlias & "." & champ.JoinColumn
            p_sql_select &= colonne & " AS " & champ.FieldName & ", "
            p_sql_groupby &= colonne & ", "
            ' The list belongs to the caller, so aliases gather across calls without duplicates.
            If Not p_tab_alias.Contains(champ.TableAlias) Then p_tab_alias.Add(champ.TableAlias)
        Next

        ' Aliases the caller supplied before this call are joined too.
        Construire_SQL_Liste_Jointures(p_id_table, p_nom_colonne_parent, p_tab_alias, p_sql_join)
    End Sub

    Public Shared Sub Construire_SQL_Extraction_Cube(ByVal p_dt_Champs As dsCubeSchema.dtCubeChampDataTable, ByRef p_sql_join As String, p_id_table As Integer, p_nom_colonne_parent As String, p_ListeCat As Generic.List(Of String))
        Dim sqljoin, sqlcod, sqlfiltre As String
        Dim DisplayTable As String
        Dim Row() As DataRow
        Dim i As Integer
        Dim x As dsCubeSchema.dtCubeChampRow
        Dim TableAlias As String
        Dim ListeTableAlias As New Generic.List(Of String)

        sqljoin = ""
        sqlcod = ""
        DisplayTable = ""
        TableAlias = ""

        sqlfiltre = String.Format("SH_Id_Table={0}", p_id_table)
        ' Only cube fields of the requested table are processed.
        Row = p_dt_Champs.Select(sqlfiltre, "")

        i = 0
        While i < Row.Length
            x = DirectCast(Row(i), dsCubeSchema.dtCubeChampRow)

            'pour les dbconsult ajout du join
            If (Not ListeTableAlias.Contains(x.JoinAlias)) Then
                ' Each distinct alias is joined once in the loop after this one.
                ListeTableAlias.Add(x.JoinAlias)
            End If

            ' Fields listed in p_ListeCat keep their alias join but get no label select, group by
            ' or label join.
            If Not p_ListeCat.Contains(x.FieldName) Then
                sqlcod = x.JoinAlias & ".sub_where=" & x.CodColumn

                'si la table des libellés est renseignée
                If x.DisplayTableId > 0 Then
                    ' Label columns are read only when DisplayTableId is positive. Otherwise the
                    ' row's HS_SQLSelect and HS_SQLGroupBy are left as they were.
                    DisplayTable = x.JoinAlias & "." & x.DisplayColumn
                    x.HS_SQLSelect = DisplayTable & TextLookup.hd("", 57817) & x.FieldName & ","
                    x.HS_SQLSelect &= DisplayTable & " as " & x.FieldName & ","
                    x.HS_SQLGroupBy = DisplayTable & TextLookup.hd("", 61275)
                    x.HS_SQLGroupBy &= DisplayTable & ","

                    ' Label join conditions gather across rows in sqljoin.
                    sqljoin &= TextLookup.hd("", 58117) & DisplayTable & TextLookup.hd("", 62596) & sqlcod & TextLookup.hd("", 62048) & _
                               DisplayTable & TextLookup.hd("", 62736) & DisplayTable & TextLookup.hd("", 59081)
                End If
            End If

            i += 1
        End While

        For Each x1 As String In ListeTableAlias
            ' Same suffix extraction as in Construire_SQL_Liste_Jointures. Unlike that method,
            ' this does not check whether the join text already contains the alias.
            TableAlias = x1.Substring(x1.IndexOf(TextLookup.hd("", 58453)) + 1)
            p_sql_join &= TextLookup.hd("", 61998) & x1 & TextLookup.hd("", 62596) & p_nom_colonne_parent & TextLookup.hd("", 62048) & x1 & _
                          TextLookup.hd("", 58589) & x1 & TextLookup.hd("", 63114) & p_id_table.ToString & TextLookup.hd("", 62707) & x1 & _
                          TextLookup.hd("", 61420) & TableAlias & TextLookup.hd("", 62707) & x1 & TextLookup.hd("", 59081)
        Next


        ' Added once after all alias joins. sqljoin is empty when no row had a label table.
        p_sql_join &= " where " & sqljoin
    End Sub

    ''' <summary>
    ''' Overwrites both ByRef strings instead of appending to them.
    ''' </summary>
    Public Shared Sub Construire_SQL_Join_All_Tables(ByRef p_sql_join As String, ByRef p_sql_where As String, p_id_env_unique As Short)

        p_sql_join = " BUT ( ) "

        ' The same environment id is used in all three conditions, quoted in the first two and
        ' bare in the third.
        p_sql_where = "LIB_ENV0= '" & p_id_env_unique & "' AND " & _
              "NOM_ENV0  = '" & p_id_env_unique & "' AND " & _
              "ID_ENV0   = " & p_id_env_unique

    End Sub

End Class
