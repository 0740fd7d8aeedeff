Imports ReflexClient.DataLayer
Imports ReflexClient.Common


Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

#Region "Variables"

    ''' <summary>
    ''' Used by cpt_Surcharger_SQL to build the display and list SQL of each field.
    ''' </summary>
    Private _oAppCache As claAppCache

    Protected _Contexte_Consolidation As Boolean
    Protected _Confidentiel_Autorise As Boolean
    ''' <summary>
    ''' Filled by cpt_To_Add_Contexte_Confidentialité_Colonne with the names of the confidential
    ''' fields it deactivates.
    ''' </summary>
    Private _ListeMesuresConfidentielles As New List(Of String)

    Protected _dsCubeSchema As dsCubeSchema

    ''' <summary>
    ''' Prefixes for field names; f_Activer_ou_Desactiver_Colonne puts them in front of a parameter
    ''' label, _Text_Code on the code field's list name and _Text_Libelle on the label field.
    ''' </summary>
    Protected _Text_Code As String
    Protected _Text_Libelle As String
#End Region

#Region "Dataset"

    ''' <summary>
    ''' Returns True unless the global registry switch or this cube's switch is on. In that case the
    ''' answer comes from f_Accepter_ColonneVide, and the global switch is checked first.
    ''' </summary>
    Protected Function f_Accepter_Colonne(ByVal p_NomColonne As String) As Boolean


        f_Accepter_Colonne = True

        ' TEST GLOBAL
        '============
        If CBool(Registre_ReadKey_Env("AFFECTATION_CHAMPS_OBLIGATOIRE", "n", False)) = True Then

            Return f_Accepter_ColonneVide(_CodeCube, p_NomColonne)

        End If


        ' TEST PERSO
        '============
        If CBool(Registre_ReadKey_Env("AFFECTATION_CHAMPS_OBLIGATOIRE_" & _CodeCube, "n", False)) = True Then

            Return f_Accepter_ColonneVide(_CodeCube, p_NomColonne)

        End If

    End Function

    ''' <summary>
    ''' Returns False only when the registry flags this column as optional for this cube. With cube
    ''' "ABC" and column "Ville", the key read is "AFFECTATION_CHAMPS_FACULTATIF_ABC_Ville".
    ''' </summary>
    Protected Function f_Accepter_ColonneVide(ByVal p_CodeCube As String, ByVal p_NomColonne As String) As Boolean

        ' Voir si on active l'affectation  non obligatoire de cette colonne
        '------------------------------------------------------------------
        f_Accepter_ColonneVide = True

        If CBool(Registre_ReadKey_Env("AFFECTATION_CHAMPS_FACULTATIF_" & p_CodeCube & "_" & p_NomColonne, "n", False)) = True Then

            f_Accepter_ColonneVide = False

        End If

    End Function

    ''' <summary>
    ''' When p_Actif is True, only the names are set: Cube_Axis and List_Field are left as they are.
    ''' A field with a display field is renamed together with its label field.
    ''' </summary>
    Protected Sub f_Activer_ou_Desactiver_Colonne(ByVal p_NomColonne As String, ByVal p_Libelle As String, ByVal p_Actif As Boolean)

        If p_Actif = True Then

            Dim clCubeChampCourant As dsCubeSchema.dtCubeChampRow
            Dim clCubeChamp As dsCubeSchema.dtCubeChampRow

            ' ON REACTIVE LA COLONNE

            clCubeChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_NomColonne)
            clCubeChampCourant = clCubeChamp

            If clCubeChampCourant Is Nothing Then Exit Sub

            ' For a code field with a label field and a label "Region", the code field becomes
            ' "Region" and its list name becomes _Text_Code, the separator and "Region". The label
            ' field gets _Text_Libelle, the separator and "Region".
            If Not String.IsNullOrEmpty(clCubeChampCourant.Cube_DisplayFieldName) Then 'CodeTable possédant un libellé

                clCubeChampCourant.ShortName = p_Libelle
                clCubeChampCourant.Cube_LongName = p_Libelle
                clCubeChampCourant.List_LongName = _Text_Code & clConst.SEPARATEUR & p_Libelle

                clCubeChampCourant = _dsCubeSchema.dtCubeChamp.FindByFieldName(clCubeChampCourant.Cube_DisplayFieldName)

                ' If the label field is missing, the code field keeps its new names and the method
                ' stops.
                If clCubeChampCourant Is Nothing Then Exit Sub

                clCubeChampCourant.ShortName = _Text_Libelle & clConst.SEPARATEUR & p_Libelle

                clCubeChampCourant.Cube_LongName = _Text_Libelle & clConst.SEPARATEUR & p_Libelle
                clCubeChampCourant.List_LongName = _Text_Libelle & clConst.SEPARATEUR & p_Libelle

            Else

                clCubeChampCourant.ShortName = p_Libelle
                clCubeChampCourant.Cube_LongName = p_Libelle
                clCubeChampCourant.List_LongName = p_Libelle

            End If

        Else

            ' ON DESACTIVE LA COLONNE

            f_Desactiver_Colonne(p_NomColonne)

        End If

    End Sub

    ''' <summary>
    ''' Removes the field from the cube axes and the list. It then does the same, recursively, for
    ''' its display field and for every composed category returned for it.
    ''' </summary>
    Protected Sub f_Desactiver_Colonne(ByVal p_NomColonne As String)

        Dim clCubeChamp As dsCubeSchema.dtCubeChampRow
        Dim clCubeChampCourant As dsCubeSchema.dtCubeChampRow
        Dim lstrCategoriesComposees As List(Of String)

        ' ON DESACTIVE LA COLONNE

        clCubeChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_NomColonne)

        clCubeChampCourant = clCubeChamp

        If clCubeChampCourant Is Nothing Then Exit Sub

        ' Axis 0 takes the field off every cube axis.
        clCubeChampCourant.Cube_Axis = 0
        clCubeChampCourant.List_Field = False

        ' On désactive la descendance
        If Not String.IsNullOrEmpty(clCubeChampCourant.Cube_DisplayFieldName) Then
            f_Desactiver_Colonne(clCubeChampCourant.Cube_DisplayFieldName)
        End If


        ' Composed categories built on this column are deactivated too, each one with its own
        ' descendants.
        lstrCategoriesComposees = Get_Liste_Categories_Composees(p_NomColonne)

        For Each primaryKey As String In lstrCategoriesComposees
            f_Desactiver_Colonne(primaryKey)
        Next


    End Sub

    ''' <summary>
    ''' Runs only when either registry switch is on. It then deactivates each field in the view that
    ''' the registry flags as optional for this cube, and Contact.Id_Groupe when it is configured to
    ''' be hidden.
    ''' </summary>
    Private Sub cpt_Initialiser_Champs_Affectables()

        Dim dv As DataView

        If CBool(Registre_ReadKey_Env("DESACTIVER_CHAMPS_FACULTATIF_ACTIF", "n", False)) = True OrElse _
           CBool(Registre_ReadKey_Env("" & _CodeCube, "n", False)) = True Then

            dv = New DataView(_dsCubeSchema.dtCubeChamp)

            dv.RowFilter = "Cube_AxisQSS = "
            dv.Sort = ""

            For Each drv As DataRowView In dv
                Dim dr As dsCubeSchema.dtCubeChampRow = CType(drv.Row, dsCubeSchema.dtCubeChampRow)

                If Not f_Accepter_ColonneVide(_CodeCube, dr.FieldName) Then
                    f_Desactiver_Colonne(dr.FieldName)
                End If
            Next

            'si la colonne est parametree pour etre rendue invisible
            If f_Accepter_Colonne_Id_Groupe() = False Then f_Desactiver_Colonne("Contact.Id_Groupe")

        End If

    End Sub
    ''' <summary>
    ''' Does nothing when confidential data is allowed. Otherwise each field marked confidential is
    ''' recorded in the list and deactivated.
    ''' </summary>
    Private Sub cpt_To_Add_Contexte_Confidentialité_Colonne()

        Dim lstrColonnes_Confidentielles_Filtrage As String
        Dim dv As DataView


        If _Confidentiel_Autorise Then Exit Sub

        lstrColonnes_Confidentielles_Filtrage = "Cube_Est_Confidentiel = 1"

        dv = New DataView(_dsCubeSchema.dtCubeChamp)
        dv.RowFilter = lstrColonnes_Confidentielles_Filtrage
        dv.Sort = ""
        For Each drv As DataRowView In dv

            Dim dr As dsCubeSchema.dtCubeChampRow = CType(drv.Row, dsCubeSchema.dtCubeChampRow)

            _ListeMesuresConfidentielles.Add(dr.FieldName)

            f_Desactiver_Colonne(dr.FieldName)

        Next drv

    End Sub
    ''' <summary>
    ''' Rebuilds the display SQL of every schema field through the cache. The source column is
    ''' CodColumn when it is not blank, and FieldName otherwise.
    ''' </summary>
    Private Sub cpt_Surcharger_SQL()

        Dim clCubeChampCourant As dsCubeSchema.dtCubeChampRow

        For Each clCubeChampCourant In _dsCubeSchema.dtCubeChamp

            If Not String.IsNullOrEmpty(clCubeChampCourant.CodColumn.Trim()) Then
                clCubeChampCourant.Cube_DisplaySQLSelect = _oAppCache.Get_SQL_LibFix(CType(clCubeChampCourant.DisplayTableId, eSchemaTableLibFix), clCubeChampCourant.CodColumn, clCubeChampCourant.Cube_DisplayFieldName)
            Else
                clCubeChampCourant.Cube_DisplaySQLSelect = _oAppCache.Get_SQL_LibFix(CType(clCubeChampCourant.DisplayTableId, eSchemaTableLibFix), clCubeChampCourant.FieldName, clCubeChampCourant.Cube_DisplayFieldName)

            End If

            ' The list SQL is rebuilt only for fields whose list value is not already in the
            ' display table.
            If clCubeChampCourant.List_InDisplayTable = False Then
                clCubeChampCourant.List_SQLSelect = _oAppCache.Get_SQL_LibFix(CType(clCubeChampCourant.DisplayTableId, eSchemaTableLibFix), clCubeChampCourant.DisplayColumn, clCubeChampCourant.FieldName)
            End If

        Next

    End Sub

#End Region

#Region "Toutes les colonnes"

    ''' <summary>
    ''' Delegates to the data layer, using this cube's abbreviation.
    ''' </summary>
    Public Function Get_Liste_Colonnes_TableCube() As ArrayList

        Return _oDataCube.Get_Liste_Colonnes_TableCube(_Abreviation)

    End Function

    ''' <summary>
    ''' Delegates to the data layer, adding the ERP measure suffix read from the registry.
    ''' </summary>
    Public Function Get_Liste_Colonnes_TableCube_Synchro(ByVal p_id_env_local As Integer, _
                                                                ByVal p_Remplacer_env As Boolean, _
                                                                ByVal p_Contexte_Passerelle_Consolidation As Boolean) As String

        Return _oDataCube.Get_Liste_Colonnes_TableCube_Synchro(p_id_env_local, _
                                                                p_Remplacer_env, _
                                                                p_Contexte_Passerelle_Consolidation, _
                                                                SuffixeMesureERP_DansRegistre)
    End Function

#End Region

#Region "Cube > Catégories"

    ''' <summary>
    ''' Builds a new category table from the schema fields on axis 1, sorted by the view. The base
    ''' categories are appended next, then the Cv ones, and all rows are committed before returning.
    ''' </summary>
    Public Overridable Function Get_table_Categorie() As dsCubeConfig.dtCubeCategorieDataTable
        ' Both constants are 1, but they are compared with different columns: the category style
        ' and the axis.
        Const c_CubeStyle_Champ_Composee As Integer = 1
        Const c_CubeStyle_Tables_des_Colonnes As Integer = 1

        Dim return_Categorie As New dsCubeConfig.dtCubeCategorieDataTable
        Dim clCubeCategorieCourante As dsCubeConfig.dtCubeCategorieRow
        Dim dv_tablesColonnes As DataView
        Dim clCubeChamp As dsCubeSchema.dtCubeChampRow

        dv_tablesColonnes = New DataView(_dsCubeSchema.dtCubeChamp)
        dv_tablesColonnes.RowFilter = _dsCubeSchema.dtCubeChamp.Cube_AxisColumn.ColumnName & "=" & c_CubeStyle_Tables_des_Colonnes
        If _Contexte_Consolidation Then
            dv_tablesColonnes.RowFilter &= "" & CByte(0)
        End If
        dv_tablesColonnes.Sort = ""
        For Each drv_tablesColonnes As DataRowView In dv_tablesColonnes

            clCubeChamp = DirectCast(drv_tablesColonnes.Row, dsCubeSchema.dtCubeChampRow)

            clCubeCategorieCourante = return_Categorie.NewRow()

            clCubeCategorieCourante.JoinAlias = clCubeChamp.JoinAlias
            clCubeCategorieCourante.FieldName = clCubeChamp.FieldName
            clCubeCategorieCourante.CodColumn = clCubeChamp.CodColumn
            clCubeCategorieCourante.LongName = clCubeChamp.Cube_LongName
            clCubeCategorieCourante.DisplayTable = oDataBase.Schema.Get_NomTable(clCubeChamp.DisplayTableId)
            clCubeCategorieCourante.DisplayAlias = clCubeChamp.DisplayAlias

            clCubeCategorieCourante.JoinParent = clCubeChamp.DisplayParent
            ' When DisplayParent is empty, the join parent falls back to CodParent.
            If String.IsNullOrEmpty(clCubeCategorieCourante.JoinParent) Then
                clCubeCategorieCourante.JoinParent = clCubeChamp.CodParent
            End If

            ' For a composed field (style 1), the displayed name comes from BoolFieldName instead
            ' of the display field.
            If clCubeChamp.Cube_CatStyle = c_CubeStyle_Champ_Composee Then
                clCubeCategorieCourante.DisplayName = clCubeChamp.BoolFieldName
            Else
                clCubeCategorieCourante.DisplayName = clCubeChamp.Cube_DisplayFieldName
            End If


            clCubeCategorieCourante.ParentFieldName = clCubeChamp.Cube_ParentFieldName

            clCubeCategorieCourante.GroupName = clCubeChamp.GroupName
            clCubeCategorieCourante.Position = clCubeChamp.Position

            clCubeCategorieCourante.ColumnType = clCubeChamp.Cube_CatStyle
            ' Every category built here is filterable and zoomable. Only FilterEnabled is taken
            ' from the schema field.
            clCubeCategorieCourante.IsFilterable = True
            clCubeCategorieCourante.SQLSelect = clCubeChamp.Cube_SQLSelect
            clCubeCategorieCourante.Typ_Generique = clCubeChamp.Typ_Generique
            clCubeCategorieCourante.IsZoomable = True

            ' Ajoute le champ à filtrer par défaut
            clCubeCategorieCourante.FilterEnabled = clCubeChamp.Cube_FilterEnabled

            return_Categorie.Rows.Add(clCubeCategorieCourante)
        Next drv_tablesColonnes

        ' The base categories are appended after the schema-derived rows, then the Cv categories
        ' are appended.
        f_Schema_Ajouter_Categories_Base(return_Categorie)

        f_Schema_Ajouter_Categories_Cv(return_Categorie)
        ' Marks all rows as Unchanged so the caller receives a committed table.
        return_Categorie.AcceptChanges()
        Return return_Categorie

    End Function

#End Region

End Class
