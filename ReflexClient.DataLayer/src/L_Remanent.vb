''' <summary>
''' Requêtes et paramètres de claDataCubeConso sur la table crmks_consolidation (datasets dsConsolidation0/1) :
''' Champ_x est le nom du paramètre, Champ_x_TYP sa colonne.
''' </summary>
Friend NotInheritable Class L_Remanent

    ''' <summary>
    ''' Every query below reads from or deletes in this one table.
    ''' </summary>
    Public Const Table_Consolidation As String = "crmks_consolidation"

    Public Const Champ_Conso As String = "@id_table"
    Public Const Champ_Conso_TYP As String = "id_table"
    Public Const Champ_id_table As String = Champ_Conso
    Public Const Champ_Id_env_source As String = "@id_env_source"
    Public Const Champ_Id_env_source_TYP As String = "id_env_source"
    Public Const Champ_cod_parent_source As String = "@cod_parent_source"
    Public Const Champ_cod_parent_source_TYP As String = "cod_parent_source"
    Public Const Champ_cod_source As String = "@cod_source"
    Public Const Champ_cod_source_TYP As String = "cod_source"
    Public Const Champ_Code As String = "@cod_consolidation"
    Public Const Champ_Code_TYP As String = "cod_consolidation"
    Public Const Champ_Libelle As String = "@lib_consolidation"
    Public Const Champ_Libelle_TYP As String = "lib_consolidation"
    ''' <summary>
    ''' The parameter and column named for the consolidating environment hold a code,
    ''' cod_env_consolidation, not an id.
    ''' </summary>
    Public Const Champ_id_env_consolidante As String = "@cod_env_consolidation"
    Public Const Champ_id_env_consolidante_TYP As String = "cod_env_consolidation"

    ''' <summary>
    ''' The prefix ends with WHERE and a space, so each query only adds its conditions; the
    ''' parameter names in those conditions must match the Champ_x constants above.
    ''' </summary>
    Private Const Select_Conso As String = "SELECT * FROM " & Table_Consolidation & " WHERE "
    ''' <summary>
    ''' One source code is found by its four keys: table, source environment, parent code and code.
    ''' </summary>
    Public Const Requete_Detail_Conso As String = Select_Conso & "id_table = @id_table AND id_env_source = @id_env_source" &
        " AND cod_parent_source = @cod_parent_source AND cod_source = @cod_source"
    Public Const Requete_Detail_Conso_parLibelle As String = Select_Conso & "id_table = @id_table AND lib_consolidation = @lib_consolidation"
    Public Const Requete_Liste_Conso_parEnv As String = Select_Conso & "id_env_source = @id_env_source"
    Public Const Requete_Liste_Conso_parTable As String = Select_Conso & "id_table = @id_table"
    Public Const Requete_Liste_Conso_parCodeConso As String = Select_Conso & "id_table = @id_table AND cod_consolidation = @cod_consolidation"

    ' Codes sources d'une table (avec leur consolidation et le code de l'environnement source)
    Public Const Requete_Liste_Codes As String = "SELECT c.cod_consolidation, c.lib_consolidation, c.id_env_source, e.cod_env_consolidation,"
    ''' <summary>
    ''' cod_source is selected twice, the second time as lib_source, so the result has a label
    ''' column equal to the code.
    ''' </summary>
    Public Const Requete_Liste_Codes_Suite1 As String = " c.cod_parent_source, c.cod_source, c.cod_source AS lib_source"
    Public Const Requete_Liste_Codes_Suite2 As String = " FROM " & Table_Consolidation & " c"
    Public Const Requete_Liste_Codes_Suite3 As String = " LEFT JOIN crmp_env e"
    Public Const Requete_Liste_Codes_Suite4 As String = " ON e.id_env = c.id_env_source"
    ''' <summary>
    ''' An empty parent code marks the top-level codes; the caller appends the table id after
    ''' Requete_Liste_Codes_Table, then adds the ORDER BY.
    ''' </summary>
    Public Const Requete_Liste_Codes_Suite5 As String = " WHERE c.cod_parent_source = ''"
    Public Const Requete_Liste_Codes_Table As String = " AND c.id_table = "
    Public Const Requete_Liste_Codes_Fin As String = " ORDER BY c.cod_consolidation, c.cod_source"

    ' Codes sources d'une table enfant dont le code parent est connu de la table parent
    Public Const Requete_Liste_Codes_Enfant As String = Requete_Liste_Codes
    Public Const Requete_Liste_Codes_Enfant_Suite1 As String = Requete_Liste_Codes_Suite1
    Public Const Requete_Liste_Codes_Enfant_Suite2 As String = Requete_Liste_Codes_Suite2
    ''' <summary>
    ''' The child query reuses the whole environment join, then inner joins the parent rows, so a
    ''' child whose parent code is not found in the parent table for the same environment is left
    ''' out.
    ''' </summary>
    Public Const Requete_Liste_Codes_Enfant_Suite3 As String = Requete_Liste_Codes_Suite3 & Requete_Liste_Codes_Suite4
    Public Const Requete_Liste_Codes_Enfant_Suite4 As String = " INNER JOIN " & Table_Consolidation & " p"
    Public Const Requete_Liste_Codes_Enfant_Suite5 As String = " ON p.id_env_source = c.id_env_source"
    Public Const Requete_Liste_Codes_Enfant_Suite6 As String = " AND p.cod_source = c.cod_parent_source"
    ''' <summary>
    ''' The parent table id appended here closes the ON clause, so it must come before the WHERE of
    ''' Suite7, e.g. parent 3 and child 5 give AND p.id_table = 3 WHERE c.cod_parent_source &lt;&gt;
    ''' '' AND c.id_table = 5 ORDER BY ...
    ''' </summary>
    Public Const Requete_Liste_Codes_Enfant_Parent As String = " AND p.id_table = "
    Public Const Requete_Liste_Codes_Enfant_Suite7 As String = " WHERE c.cod_parent_source <> ''"
    Public Const Requete_Liste_Codes_Enfant_Table As String = Requete_Liste_Codes_Table
    Public Const Requete_Liste_Codes_Enfant_Fin As String = Requete_Liste_Codes_Fin

    ' Codes consolidés d'une table
    Public Const Requete_Liste_Codes_Consolides As String = "SELECT DISTINCT cod_consolidation, lib_consolidation"
    ''' <summary>
    ''' DISTINCT returns each consolidated code and label once, however many source codes share it;
    ''' rows with an empty consolidation code are skipped.
    ''' </summary>
    Public Const Requete_Liste_Codes_Consolides_Suite1 As String = " FROM " & Table_Consolidation
    Public Const Requete_Liste_Codes_Consolides_Suite2 As String = " WHERE cod_consolidation <> ''"
    Public Const Requete_Liste_Codes_Consolides_Table As String = " AND id_table = "
    ''' <summary>
    ''' This is empty text, so nothing is added after the appended table id.
    ''' </summary>
    Public Const Requete_Liste_Codes_Consolides_Table_Fin As String = ""
    Public Const Requete_Liste_Codes_Consolides_Fin As String = " ORDER BY lib_consolidation"

    ''' <summary>
    ''' On its own this deletes every row of the table; adding the WHERE id_table piece and an id
    ''' clears the consolidation of only that one table.
    ''' </summary>
    Public Const Requete_RAZ_Conso_1_table_Deb As String = "DELETE FROM " & Table_Consolidation
    Public Const Requete_RAZ_Conso_1_table_Tout As String = " WHERE id_table = "

End Class
