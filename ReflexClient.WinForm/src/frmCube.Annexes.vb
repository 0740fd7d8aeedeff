Imports System.Data.SqlClient
Imports CalreVo.CommonWinTools
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.DbTools
Imports ReflexCube
Imports System.Windows.Forms.DataVisualization.Charting
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports Common = ReflexClient.Common

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Déclarations des variables relative à l'application"
#End Region

#Region "Déclarations des variables relative à CalreVo"


#End Region

#Region "Déclarations des variables relative à Reflex"

#End Region

#Region "Annexe Flag"

#End Region

#Region "Annexe Menu contextuel"

    Private Sub MenuContextuel_Action_Poser_Filtre_RowAxis(sender As Object, p_Exclure As Boolean)
        ' The sender must be a menu item whose Tag holds an sMenuCubeParam. Level indexes both the
        ' clicked header's items and the axis levels.
        Dim l_param As frmCube.sMenuCubeParam = sender.tag
        Dim l_rowAxis_Categorie As String
        Dim l_Filtre_Auto_old As String = ""
        Dim l_Filtre_Auto_new As String = ""
        Dim l_LevelName As String = _RowHeaderClic.Items(l_param.Level).Key.Code
        Dim l_liste_exclure As List(Of String)

        l_rowAxis_Categorie = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(l_param.Level).FieldName, l_LevelName)

        Dim l_CatRef As dsCubeConfig.dtCubeCategorieRow
        l_CatRef = _dt_CatRef.Rows.Find(l_rowAxis_Categorie)
        ' If the field and code map to no known category, the click does nothing.
        If l_CatRef Is Nothing Then Exit Sub
        ' A child category's code is only meaningful inside its parent, so the parent level is
        ' filtered first on the clicked parent value. A False return stops before any filter is
        ' posed.
        If Not String.IsNullOrEmpty(l_CatRef.ParentFieldName) Then
            If Not Cube_Filtrer_Donnees(_oCube.RowAxisLevel(l_param.Level - 1).FieldName, l_Filtre_Auto_old, _RowHeaderClic.Items(l_param.Level - 1).Key.Code) Then
                Exit Sub  'le filtre existant est en contradiction
            End If
        End If

        If Not p_Exclure Then
            ' In include mode, the other categories mapped to the same axis field are cleared by
            ' passing an empty code. Any conflict aborts the whole action.
            l_liste_exclure = _App_Cube.Get_Liste_Categories_Filtrage(_oCube.RowAxisLevel(l_param.Level).FieldName)
            For Each l_Categorie In l_liste_exclure
                If l_Categorie <> l_rowAxis_Categorie Then
                    l_Filtre_Auto_old = ""
                    If Not Cube_Filtrer_Donnees(l_Categorie, l_Filtre_Auto_old, "") Then
                        Exit Sub  'le filtre existant est en contradiction
                    End If
                End If
            Next
        End If

        l_Filtre_Auto_old = ""
        If Cube_Filtrer_LevelName(l_CatRef.FieldName, l_LevelName, p_Exclure, l_Filtre_Auto_old, l_Filtre_Auto_new) Then
            l_CatRef.AutoFilterOld = l_Filtre_Auto_old
            l_CatRef.AutoFilterNew = l_Filtre_Auto_new
            If Not l_param.DoubleEffet Then
                Cube_MiseAJour()
            End If
        End If
    End Sub

    Private Sub MenuContextuel_Action_Poser_Filtre_Inclure_ColumnAxis(sender As Object, e As System.EventArgs)
        MenuContextuel_Action_Poser_Filtre_ColumnAxis(sender, False)
    End Sub

    Private Sub MenuContextuel_Action_Poser_Filtre_Exclure_ColumnAxis(sender As Object, e As System.EventArgs)
        MenuContextuel_Action_Poser_Filtre_ColumnAxis(sender, True)
    End Sub

    Private Sub MenuContextuel_Action_Poser_Filtre_ColumnAxis(sender As Object, p_Exclure As Boolean)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag
        Dim l_ColumnAxis_Categorie As String
        Dim l_Filtre_Auto_old As String = ""
        Dim l_Filtre_Auto_new As String = ""
        Dim l_LevelName As String = _ColumnHeaderClic.Items(l_param.Level).Key.Code
        Dim l_liste_exclure As List(Of String)

        l_ColumnAxis_Categorie = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(l_param.Level).FieldName, l_LevelName)

        Dim l_CatRef As dsCubeConfig.dtCubeCategorieRow
        l_CatRef = _dt_CatRef.Rows.Find(l_ColumnAxis_Categorie)
        If l_CatRef Is Nothing Then Exit Sub
        If Not String.IsNullOrEmpty(l_CatRef.ParentFieldName) Then
            l_Filtre_Auto_old = ""
            If Not Cube_Filtrer_Donnees(_oCube.ColumnAxisLevel(l_param.Level - 1).FieldName, l_Filtre_Auto_old, _ColumnHeaderClic.Items(l_param.Level - 1).Key.Code) _
          Then Exit Sub  'le filtre existant est en contradiction
        End If

        If Not p_Exclure Then
            l_liste_exclure = _App_Cube.Get_Liste_Categories_Filtrage(_oCube.ColumnAxisLevel(l_param.Level).FieldName)
            For Each l_Categorie In l_liste_exclure
                If l_Categorie <> l_ColumnAxis_Categorie Then
                    l_Filtre_Auto_old = ""
                    If Not Cube_Filtrer_Donnees(l_Categorie, l_Filtre_Auto_old, "") Then
                        Exit Sub  'le filtre existant est en contradiction
                    End If
                End If
            Next
        End If

        ' This is reset so that a value left by the loop or by the parent filter does not reach
        ' Cube_Filtrer_LevelName.
        l_Filtre_Auto_old = ""
        If Cube_Filtrer_LevelName(l_CatRef.FieldName, l_LevelName, p_Exclure, l_Filtre_Auto_old, l_Filtre_Auto_new) Then
            l_CatRef.AutoFilterOld = l_Filtre_Auto_old
            l_CatRef.AutoFilterNew = l_Filtre_Auto_new
            If Not l_param.DoubleEffet Then
                Cube_MiseAJour()
            End If
        End If
    End Sub

    Private Sub MenuContextuel_Action_Ajouter_Niveau(sender As Object, e As System.EventArgs)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag
        Construction_Deplacer_DispoVersAxe(l_param.CategorieA, Formulaire_Get_Panel(l_param.PanelName1))

        MenuContextuel_Maj_PrefAxes(l_param.Categorie0, l_param.CategorieA)

        If Not l_param.DoubleEffet Then Cube_MiseAJour()
    End Sub

    Private Sub MenuContextuel_Action_Supprimer_Niveau(sender As Object, e As System.EventArgs)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag
        Dim l_CatRef As dsCubeConfig.dtCubeCategorieRow
        l_CatRef = _dt_CatRef.Rows.Find(l_param.Categorie1)
        Construction_Deplacer_AxeVersDispo(l_param.Categorie1, l_param.PanelName1)

        If l_CatRef IsNot Nothing Then
            ' A recorded filter is only cleared once its removal succeeds. If removal fails, the
            ' old and new values stay so the filter can still be undone.
            If Not String.IsNullOrEmpty(l_CatRef.AutoFilterNew) Then

                'retirer le filtre auto
                If Cube_Retirer_Filtre_Auto(l_param.Categorie1, l_CatRef.AutoFilterOld, l_CatRef.AutoFilterNew) Then
                    l_CatRef.AutoFilterOld = ""
                    l_CatRef.AutoFilterNew = ""
                End If

            End If
        End If

        If Not l_param.DoubleEffet Then Cube_MiseAJour()
    End Sub

    Private Sub MenuContextuel_Action_Supprimer_2_SousNiveaux(sender As Object, e As System.EventArgs)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag

        ' The deeper level is moved back to the available list before its parent.
        Construction_Deplacer_AxeVersDispo(l_param.Categorie2, l_param.PanelName2)
        Construction_Deplacer_AxeVersDispo(l_param.Categorie1, l_param.PanelName1)

        Dim l_CatRef As dsCubeConfig.dtCubeCategorieRow
        l_CatRef = _dt_CatRef.Rows.Find(l_param.Categorie1)
        If l_CatRef IsNot Nothing Then
            If Not String.IsNullOrEmpty(l_CatRef.AutoFilterNew) Then

                'retirer le filtre auto
                If Cube_Retirer_Filtre_Auto(l_param.Categorie1, l_CatRef.AutoFilterOld, l_CatRef.AutoFilterNew) Then
                    l_CatRef.AutoFilterOld = ""
                    l_CatRef.AutoFilterNew = ""
                End If

            End If
        End If

        l_CatRef = _dt_CatRef.Rows.Find(l_param.Categorie2)
        If l_CatRef IsNot Nothing Then
            If Not String.IsNullOrEmpty(l_CatRef.AutoFilterNew) Then

                'retirer le filtre auto
                If Cube_Retirer_Filtre_Auto(l_param.Categorie2, l_CatRef.AutoFilterOld, l_CatRef.AutoFilterNew) Then
                    l_CatRef.AutoFilterOld = ""
                    l_CatRef.AutoFilterNew = ""
                End If

            End If
        End If

        If Not l_param.DoubleEffet Then Cube_MiseAJour()
    End Sub

    Private Sub MenuContextuel_Action_Decomposer(sender As Object, e As System.EventArgs)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag

        'on supprime tout ce qui suit
        If Not String.IsNullOrEmpty(l_param.Categorie2) Then
            MenuContextuel_Action_Supprimer_2_SousNiveaux(sender, e)
        ElseIf Not String.IsNullOrEmpty(l_param.Categorie1) Then
            MenuContextuel_Action_Supprimer_Niveau(sender, e)
        End If


        If l_param.PanelName0.StartsWith("pan_R") Then
            MenuContextuel_Action_Poser_Filtre_RowAxis(sender, False)
        Else
            MenuContextuel_Action_Poser_Filtre_ColumnAxis(sender, False)
        End If

        MenuContextuel_Action_Ajouter_Niveau(sender, e)

        'indiquer qu'un niveau à été decomposé
        If _dic_Flag_Decomposition.ContainsKey(l_param.PanelName1) Then
            _dic_Flag_Decomposition(l_param.PanelName1) = True
        End If

        Cube_MiseAJour()

    End Sub

    Private Sub MenuContextuel_Action_Supprimer_Decomposition(sender As Object, e As System.EventArgs)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag
        MenuContextuel_Action_Supprimer_Niveau(sender, e)
        ' The level is removed first, then the filter from before the breakdown is restored, and a
        ' single refresh follows.
        MenuContextuel_Action_Restaurer_Filtre(sender, e)
        Cube_MiseAJour()
    End Sub

    Private Sub MenuContextuel_Action_Supprimer_Decomposition_2_Niveaux(sender As Object, e As System.EventArgs)
        Dim l_param As frmCube.sMenuCubeParam = sender.tag


        MenuContextuel_Action_Supprimer_2_SousNiveaux(sender, e)
        MenuContextuel_Action_Restaurer_Filtre(sender, e)
        Cube_MiseAJour()
    End Sub

#End Region

#Region "Annexe Disponible"

    Private Sub f_Creer_Liste_Nodes()
        Dim fdlg As New SaveFileDialog

        fdlg.Title = "Exporter dans un fichier"
        fdlg.FileName = "Axes cube"
        fdlg.DefaultExt = ".csv"
        fdlg.RestoreDirectory = False
        ' If the dialog is cancelled, no file is created.
        If fdlg.ShowDialog = DialogResult.OK Then
            ' The CSV uses ";" as its separator. Each line holds the group text, then the node
            ' text.
            Dim oStreamWriter As New claCsvStreamWriter(fdlg.FileName, ";", False)

            f_parcourir_nodes(tvw_Disponible.Nodes, oStreamWriter, "")

            oStreamWriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Nodes tagged "groupe" are not written; only their children are, under that group's text. A
    ''' nested group replaces its parent's text, and top-level leaves get an empty group column.
    ''' Every node's Tag is read as text.
    ''' </summary>
    Private Sub f_parcourir_nodes(ByVal p_nodes As TreeNodeCollection, ByVal sw As ClaCsvStreamWriter, ByVal p_groupe As String)
        For Each noeud As TreeNode In p_nodes
            If noeud.Tag.ToString = "groupe" Then
                f_parcourir_nodes(noeud.Nodes, sw, noeud.Text)
            Else
                sw.AddValue(p_groupe)
                sw.AddValue(noeud.Text)
                sw.NewLine()
            End If
        Next
    End Sub

#End Region

#Region "Annexe Mesure"

    ''' <summary>
    ''' Prépare la liste des mesures calculées, à ajouter dans le cube
    ''' </summary>
    Public Sub Mesure_Preparer_Liste()
        Dim l_rowMesureSelect As dsCubeConfig.dtCubeMesureSelectRow = Nothing

        _flag_Calcul_Existe_Categorie_Mesures = Cube_Existe_Categorie("measure")
        ' This flag is rebuilt on every call. It only becomes True through
        ' Mesure_Preparer_MesureSelect.
        _flag_Calcul_Existe_Mesure_Externe = False

        ' Without a measure category or selected measures, the full table becomes empty rather
        ' than Nothing, so later code can still iterate over it.
        If Not _flag_Calcul_Existe_Categorie_Mesures OrElse _dt_MesureSelect.Count = 0 Then
            'Dans le cube, il n'y a pas du tout de mesures
            _dt_MesureSelectFull = New dsCubeConfig.dtCubeMesureSelectDataTable
            Exit Sub
        End If

        ' Working on a copy keeps the hidden operand rows out of _dt_MesureSelect.
        _dt_MesureSelectFull = _dt_MesureSelect.Copy

        ' The sorted row array is taken before the loop, so rows that Mesure_Preparer_Operande
        ' adds during the loop are not visited here. They are prepared by its own recursive call
        ' instead.
        Dim l_rows As DataRow() = _dt_MesureSelectFull.Select("", _dt_MesureSelectFull.PositionColumn.ColumnName)
        For Each l_rowMesureSelect In l_rows
            Mesure_Preparer_MesureSelect(l_rowMesureSelect)
        Next

    End Sub

    ''' <summary>
    ''' Prépare la mesure calculée
    ''' </summary>
    Public Sub Mesure_Preparer_MesureSelect(ByRef p_row_mesure_select As dsCubeConfig.dtCubeMesureSelectRow)
        Dim l_RowMesure_Gen As dsCubeConfig.dtCubeMesureRow = Nothing
        Dim l_RowMesure_Typ As dsCubeConfig.dtCubeMesureRow = Nothing

        _dt_MesureRef.FindSelectedMeasures(p_row_mesure_select, l_RowMesure_Gen, l_RowMesure_Typ)

        ' The main measure takes precedence. When it is a calculation, the typed measure's Operat
        ' is ignored, and the operands come from the main measure only.
        If l_RowMesure_Gen.Operat.Length > 0 Then
            'La mesure principale est un calcul
            p_row_mesure_select.IsCalc_Main = True
            p_row_mesure_select.CubeName_OperandA = Mesure_Preparer_Operande(p_row_mesure_select, l_RowMesure_Gen.OperandA)
            p_row_mesure_select.CubeName_OperandB = Mesure_Preparer_Operande(p_row_mesure_select, l_RowMesure_Gen.OperandB)
        ElseIf Not l_RowMesure_Typ Is Nothing AndAlso l_RowMesure_Typ.Operat.Length > 0 Then
            'La mesure typée est un calcul
            p_row_mesure_select.IsCalc_Typ = True
            p_row_mesure_select.CubeName_OperandA = Mesure_Preparer_Operande(p_row_mesure_select, l_RowMesure_Typ.OperandA)
            p_row_mesure_select.CubeName_OperandB = Mesure_Preparer_Operande(p_row_mesure_select, l_RowMesure_Typ.OperandB)
        Else
            'ce n'est pas un calcul
        End If

        If l_RowMesure_Gen.External Then
            _flag_Calcul_Existe_Mesure_Externe = True
            p_row_mesure_select.External = True
            ' An external measure with no SQLSelect of its own is flagged as coming from the
            ' datamart.
            p_row_mesure_select.ExternalDatamart = String.IsNullOrWhiteSpace(l_RowMesure_Gen.SQLSelect)
        ElseIf Not l_RowMesure_Typ Is Nothing AndAlso l_RowMesure_Typ.External Then
            _flag_Calcul_Existe_Mesure_Externe = True
            p_row_mesure_select.External = True
            p_row_mesure_select.ExternalDatamart = String.IsNullOrWhiteSpace(l_RowMesure_Typ.SQLSelect)
        Else
            p_row_mesure_select.External = False
            p_row_mesure_select.ExternalDatamart = False
        End If

    End Sub

    Private Function Mesure_Preparer_Operande(ByRef p_row_mesure_select As dsCubeConfig.dtCubeMesureSelectRow, ByVal p_operande As String) As String
        Dim l_cubename_operande As String
        Dim l_row_operande As dsCubeConfig.dtCubeMesureSelectRow
        Dim l_FieldName_Gen As String
        Dim l_FieldName_Typ As String
        Dim l_rows_found As New List(Of dsCubeConfig.dtCubeMesureSelectRow)

        ' An empty or unknown operand yields an empty cube name. Mesure_GetDebugInfos tests that
        ' length before printing operands.
        If p_operande.Length = 0 Then Return ""

        If _dt_MesureRef.FindByFieldName(p_operande) Is Nothing Then
            Return ""
        Else

            If p_row_mesure_select.IsCalc_Typ Then
                l_FieldName_Gen = p_row_mesure_select.FieldName_Gen
                l_FieldName_Typ = p_operande

            ElseIf p_row_mesure_select.FieldName_Gen.Length > 0 Then
                l_FieldName_Gen = p_operande
                l_FieldName_Typ = p_row_mesure_select.FieldName_Typ

            Else
                l_FieldName_Gen = ""
                l_FieldName_Typ = p_operande
            End If

            ' Rows are reused by their (typed, general) field pair, so an operand shared by
            ' several calculations gets only one hidden row. For example, two ratios over the same
            ' field X add one row for X, not two.
            l_rows_found = _dt_MesureSelectFull.FindByFieldNames(l_FieldName_Typ, l_FieldName_Gen)
            If l_rows_found.Count > 0 Then
                'on a deja trouve la mesure
                l_cubename_operande = l_rows_found.Item(0).CubeName

            Else
                'on ajoute une nouvelle ligne avec la mesure demandee
                l_cubename_operande = _dt_MesureSelectFull.GetNewCubeName
                ' The row is added and its field names are set before the recursive call. An
                ' operand chain that leads back to this pair therefore finds this row at 417
                ' instead of recursing again.
                l_row_operande = _dt_MesureSelectFull.AddNewRow(l_cubename_operande, -1)
                l_row_operande.Visible = False
                l_row_operande.FieldName_Gen = l_FieldName_Gen
                l_row_operande.FieldName_Typ = l_FieldName_Typ

                Mesure_Preparer_MesureSelect(l_row_operande)

            End If

            Return l_cubename_operande

        End If

    End Function

    ''' <summary>
    ''' Retrouve si au moins une mesure est calculée (Ajusté, Moyenne, etc.)
    ''' </summary>
    Private Function Mesure_Existe_Mesure_Calculee() As Boolean
        Dim l_rowMesureGen As dsCubeConfig.dtCubeMesureRow = Nothing
        Dim l_rowMesureTyp As dsCubeConfig.dtCubeMesureRow = Nothing

        Mesure_Existe_Mesure_Calculee = False

        For Each l_rowMesure_Select As dsCubeConfig.dtCubeMesureSelectRow In _dt_MesureSelect
            _dt_MesureRef.FindSelectedMeasures(l_rowMesure_Select, l_rowMesureGen, l_rowMesureTyp)
            If l_rowMesureGen.Operat <> "" OrElse (Not l_rowMesureTyp Is Nothing AndAlso l_rowMesureTyp.Operat <> "") Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Retrouve si au moins une mesure est de type montant (€)
    ''' </summary>
    Private Function Mesure_Existe_Mesure_Non_Pourcentage() As Boolean
        Dim l_rowMesureGen As dsCubeConfig.dtCubeMesureRow = Nothing
        Dim l_rowMesureTyp As dsCubeConfig.dtCubeMesureRow = Nothing

        Mesure_Existe_Mesure_Non_Pourcentage = False

        If Cube_Existe_Categorie_Mesure() Then
            For Each l_rowMesure_Select As dsCubeConfig.dtCubeMesureSelectRow In _dt_MesureSelect
                _dt_MesureRef.FindSelectedMeasures(l_rowMesure_Select, l_rowMesureGen, l_rowMesureTyp)
                ' Only the main measure's style is checked. Any non-zero id_Style counts as a
                ' non-percentage measure.
                If l_rowMesureGen.id_Style <> 0 Then
                    Return True
                End If
            Next
        Else 'il n'y a pas de categorie mesure sur le cube 
            ' Without a measure category, only the configured default measure decides the result.
            l_rowMesureGen = _dt_MesureRef.Rows.Find(_WinCube.Doc.ConfigTableau.DefaultMeasure)
            If l_rowMesureGen.id_Style <> 0 Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Exclut le suffixe _mois1 (généré pour les axes temporels) de toutes les tables mesures
    ''' </summary>
    Public Sub Mesure_Remplacer_MotsCles_Tables()
        'Vidage de la table mesure mémoire
        _App_Cube.Set_Date_Reference(_WinCube.Doc, _oBaseCliente.UserBaseSettings.Date_jour_base)
        ' The measure and group tables are replaced by freshly loaded ones, which then have their
        ' keywords replaced. Finally the form is flagged for a recalculation.
        _dt_MesureRef = _App_Cube.Get_table_Mesure(True)
        _App_Cube.Mesure_Remplacer_MotsCles_Table(_dt_MesureRef)

        _dt_CatGroupe = _App_Cube.Get_table_Groupe()
        _App_Cube.Mesure_Remplacer_MotsCles_Table(_dt_CatGroupe)

        Formulaire_Demande_Recalcul()
    End Sub

    Private Function Mesure_GetDebugInfos(ByVal p_dt As dsCubeConfig.dtCubeMesureSelectDataTable) As String

        Mesure_GetDebugInfos = ""
        Dim l_rowMesure_Calcul As dsCubeConfig.dtCubeMesureRow = Nothing
        Dim l_rowMesure_Calcul_Typ As dsCubeConfig.dtCubeMesureRow = Nothing

        Mesure_GetDebugInfos &= vbCrLf & "Mesures sélectionnées :" & vbCrLf
        ' Rows are listed by Position, so hidden operand rows added with position -1 come before
        ' the selected ones.
        For Each l_rowMesureSelect As dsCubeConfig.dtCubeMesureSelectRow In p_dt.Select("", p_dt.PositionColumn.ColumnName)
            _dt_MesureRef.FindSelectedMeasures(l_rowMesureSelect, l_rowMesure_Calcul, l_rowMesure_Calcul_Typ)

            Mesure_GetDebugInfos &= vbCrLf & StrDup(30, "-") & vbCrLf
            Mesure_GetDebugInfos &= "CubeName      = " & l_rowMesureSelect.CubeName & vbCrLf
            Mesure_GetDebugInfos &= "Visible       = " & l_rowMesureSelect.Visible & vbCrLf
            Mesure_GetDebugInfos &= "FieldName_Gen = " & l_rowMesureSelect.FieldName_Gen & vbCrLf
            Mesure_GetDebugInfos &= "FieldName_Typ = " & l_rowMesureSelect.FieldName_Typ & vbCrLf
            If l_rowMesureSelect.CubeName_OperandA.Length > 0 Then
                Mesure_GetDebugInfos &= "Operandes   A = " & l_rowMesureSelect.CubeName_OperandA
                Mesure_GetDebugInfos &= "   B = " & l_rowMesureSelect.CubeName_OperandB & vbCrLf
            End If

            Mesure_GetDebugInfos &= "Mes.Principale= " & l_rowMesure_Calcul.LongName
            If l_rowMesure_Calcul.Operat.Length > 0 Then
                Mesure_GetDebugInfos &= "   Calc = [" & l_rowMesure_Calcul.Operat & "] " & l_rowMesure_Calcul.Expression
            End If
            Mesure_GetDebugInfos &= vbCrLf
            If Not l_rowMesure_Calcul_Typ Is Nothing Then
                Mesure_GetDebugInfos &= "Mes.Typée     = " & l_rowMesure_Calcul_Typ.LongName
                If l_rowMesure_Calcul_Typ.Operat.Length > 0 Then
                    Mesure_GetDebugInfos &= "   Calc = [" & l_rowMesure_Calcul_Typ.Operat & "] " & l_rowMesure_Calcul_Typ.Expression
                End If
            End If
        Next

        Return Mesure_GetDebugInfos

    End Function

#End Region

#Region "Annexe Selection"

    ''' <summary>
    ''' Retourne le nom de colonne utiliser lors des requetes SQL (avec l'alias joint)
    ''' </summary>
    ''' <param name="p_FieldName">cod_color ou annee etc. Le champ correspons au code de la categorie dans VS. 
    ''' Il correspond a la clé primaire de la table decrivant la categorie si il y en a une, ou à la fact table/fact subtype</param>
    ''' <returns>ex ref_couleur.Cod_color, cub.annee, t1.date_debut, t1.code_statut etc</returns>
    ''' <remarks>interroge la table dt_CatRef pour trouver le joiAlias</remarks>
    Private Function Selection_Get_ColumnName_From_FieldName(ByVal p_FieldName As String) As String

        Dim loCubeCat As dsCubeConfig.dtCubeCategorieRow
        Dim l_oAxeTemporel As dsCubeConfig.dtCubeAxeTemporelRow
        Dim l_nomTable As String
        Dim l_nomCol As String

        loCubeCat = _dt_CatRef.FindByFieldName(p_FieldName)

        ' The category table is searched first, then the temporal axes. An empty result means
        ' neither knows the field. When no join alias is set, the cube alias "cub" is used.
        If loCubeCat Is Nothing Then
            l_oAxeTemporel = _dt_AxeTemporel.FindByFieldName(p_FieldName)
            If l_oAxeTemporel Is Nothing Then
                'on ne sait pas de quoi ca cause. envoyer un sql à façon 
                Return ""
            ElseIf String.IsNullOrEmpty(l_oAxeTemporel.JoinAlias) Then
                Return "cub." & p_FieldName
            Else
                Return l_oAxeTemporel.JoinAlias & "." & p_FieldName
            End If
        Else

            If String.IsNullOrEmpty(loCubeCat.JoinAlias) Then
                l_nomTable = "cub"
            Else
                l_nomTable = loCubeCat.JoinAlias
            End If
            If String.IsNullOrEmpty(loCubeCat.CodColumn) Then
                l_nomCol = p_FieldName
            Else
                l_nomCol = loCubeCat.CodColumn
            End If

            ' These name tests are case-insensitive substring matches. They run before SQLSelect
            ' and the generic alias.column form, so a matching field never uses either.
            If p_FieldName.ToLower.Contains("code_departement") Then
                Return loCubeCat.DisplayAlias & ".code_departement"
            ElseIf p_FieldName.ToLower.Contains("code_region") Then
                Return loCubeCat.DisplayAlias & ".code_region"
            ElseIf p_FieldName.ToLower.Contains("cod_naf_division") Then
                Return "t18.cod_naf_division"
            ElseIf p_FieldName.ToLower.Contains("cod_naf") Then
                Return "t18.cod_naf"
            ElseIf p_FieldName.ToLower.Contains("id_groupe") Then
                Return "t1.id_groupe"
            ElseIf p_FieldName.ToLower.Contains("id_produit_serv_") Then
                ' For example, "id_produit_serv_3" gives "mp3.id_produit_serv": the text after the
                ' last underscore picks the alias.
                Return "mp" & p_FieldName.Substring(p_FieldName.LastIndexOf("_") + 1) & ".id_produit_serv"
            ElseIf p_FieldName.ToLower.Contains("id_niv_interet_") Then
                Return "mp" & p_FieldName.Substring(p_FieldName.LastIndexOf("_") + 1) & ".id_niv_interet"
            ElseIf Not String.IsNullOrEmpty(loCubeCat.SQLSelect) Then
                Return "(" & loCubeCat.SQLSelect & ")"
            Else
                Return l_nomTable & "." & l_nomCol
            End If
        End If

    End Function

    ''' <summary>
    ''' Extrait les codes de la chaine reçue, dans la limite de 5. Avec un standard. 
    ''' La chaine reçue est faite avec des points virgule et un ou plusieurs codes. 
    ''' ex : "01BVIL;02FC" ou "01BVIL"
    ''' </summary>
    ''' <param name="p_Code"></param>
    ''' <returns>ex : "..Sélection multiple.." si le if (UBound(lo_filtre) > 4) n'est pas valide. 
    ''' ex : "IDF;SRA" s'il y a deux éléments de liste </returns>
    ''' <remarks></remarks>
    Private Function Selection_Detecter_Choix_Multiple(ByVal p_Code As String) As String
        Dim lo_filtre() As String

        lo_filtre = p_Code.Split(";")

        ' UBound above 4 means more than five codes. "A;B;C;D;E;F" has UBound 5 and shows the
        ' multiple-selection label. " IDF ; SRA" becomes "IDF;SRA".
        If UBound(lo_filtre) > 4 Then
            'la chaine p_code contient beaucoup trop d'élements
            Selection_Detecter_Choix_Multiple = "..." & _oLocal.GetText(Asy.IdRes, "_#0629", "Sélection multiple") & "..."
            'Else : il n'y a pas beaucoup de ";". 
        Else
            'chaine qui protege les espaces inutiles avant or après le separateur
            For i As Integer = 0 To UBound(lo_filtre)
                lo_filtre(i) = lo_filtre(i).Trim
            Next
            Selection_Detecter_Choix_Multiple = String.Join(";", lo_filtre)
        End If

    End Function

    ''' <param name="p_FieldName"></param>
    ''' <returns>Renvoie vrai ou faux si un champ n'est pas deja selectionner dans les slots de Filtre </returns>
    ''' <remarks>
    ''' cas 1 du else : Le champ n'est pas encore selectionné
    ''' cas 2 du else : Le champ a déjà été selectionné et à été supprimé, mais pas la poprité FieldName. 
    '''        cas 98% : le slot "recyclé" est vide
    '''        cas 2% : la categorie de code "defaultSelect" aurait déjà été sélectionnée
    '''        cas 0% : le champ est déjà sélectionné 
    ''' l'ajout de la variable Bool ligne 1 est une petite factorisation, pour ne pas monter de m3ise en conflit avec les 
    '''    toutes premiere version. ==> on gagne ainsi de la capacité de controle </remarks>
    Private Function Selection_Chercher_Slot_Filtre(ByVal p_FieldName As String) As Boolean
        ' This runs the same three passes as Selection_Remplir_Slot_Filtre but always over slots 0
        ' to 9, and it changes nothing. It only reports whether a slot could take the field.
        Dim l_Capacite_Controle As Boolean = False

        'Check if the cube already have a similar filter
        For i As Integer = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(CStr(_tab_txt_Filtre(i).Tag)) AndAlso _tab_txt_Filtre(i).Tag.ToString = p_FieldName Then
                l_Capacite_Controle = True
                Exit For
            End If
        Next
        If Not l_Capacite_Controle Then
            'Check if the cube slot is not busy
            For i As Integer = 0 To _ctMaxFiltre
                If String.IsNullOrEmpty(CStr(_tab_txt_Filtre(i).Tag)) Then
                    l_Capacite_Controle = True
                    Exit For
                End If
            Next
        End If

        If Not l_Capacite_Controle Then
            'Check if the cube slot is really free
            For i As Integer = _ctMaxFiltre To 0 Step -1
                If String.IsNullOrEmpty(_tab_txt_Filtre(i).BoxText) Then
                    l_Capacite_Controle = True
                    Exit For
                End If
            Next
        End If

        Selection_Chercher_Slot_Filtre = l_Capacite_Controle

    End Function

    Public Function Selection_Remplir_Slot_Filtre(ByVal p_FieldName As String, ByVal p_New_Filter As String) As Boolean
        Dim l_Old_Filter As String = ""
        Return Selection_Remplir_Slot_Filtre(p_FieldName, l_Old_Filter, p_New_Filter, True)
    End Function

    Public Function Selection_Remplir_Slot_Filtre(ByVal p_FieldName As String, ByVal p_New_Filter As String, ByVal p_Recycler As Boolean) As Boolean
        Dim l_Old_Filter As String = ""
        Return Selection_Remplir_Slot_Filtre(p_FieldName, l_Old_Filter, p_New_Filter, p_Recycler)
    End Function

    ''' <summary>
    ''' Rempli les slots de Filtre ayant comme TAG le p_FieldName. 
    ''' Recylcler doit valoir vrai pour diminuer le nombre de slot Filtre utilisé
    ''' </summary>
    ''' <param name="p_FieldName">Nom de la colonne de filtre</param>
    ''' <param name="p_New_Filter">La valeur du filtre </param>
    ''' <returns>Vrai si p_fieldName existe comme TAG. </returns>
    ''' <remarks>
    ''' OR TAG IS KEY
    ''' </remarks>
    Public Function Selection_Remplir_Slot_Filtre(ByVal p_FieldName As String, ByRef p_Old_Filter As String, ByVal p_New_Filter As String, ByVal p_Recycler As Boolean) As Boolean
        Dim l_Filtre_ok As Boolean = False
        Dim l_Debut As Integer
        Dim i As Integer

        p_Old_Filter = ""

        ' An empty field name counts as success and leaves every slot untouched.
        If String.IsNullOrEmpty(p_FieldName) Then Return True

        'Déclare la position de début de boucle
        l_Debut = IIf(_Contexte_AppelDepuisFicheSociete = True, 1, 0)

        If p_Recycler Then
            'Check if the cube already used the slot
            For i = l_Debut To _ctMaxFiltre
                If Not String.IsNullOrEmpty(CStr(_tab_txt_Filtre(i).Tag)) AndAlso _tab_txt_Filtre(i).Tag.ToString = p_FieldName Then
                    p_Old_Filter = _tab_txt_Filtre(i).BoxText
                    Selection_Remplir_FilterTextBox_Valeur(i, p_New_Filter)
                    l_Filtre_ok = True
                    If p_New_Filter.Length > 0 Then Exit For
                End If
            Next
        End If

        If Not l_Filtre_ok Then
            'Check if the cube slot is not busy
            For i = l_Debut To _ctMaxFiltre
                If String.IsNullOrEmpty(CStr(_tab_txt_Filtre(i).Tag)) Then
                    Selection_Remplir_FilterTextBox(i, p_FieldName, p_New_Filter)
                    l_Filtre_ok = True
                    Exit For
                End If
            Next
        End If

        If Not l_Filtre_ok Then
            'Check if the cube slot is really free
            For i = _ctMaxFiltre To l_Debut Step -1
                If String.IsNullOrEmpty(_tab_txt_Filtre(i).BoxText) Then
                    Selection_Remplir_FilterTextBox(i, p_FieldName, p_New_Filter)
                    l_Filtre_ok = True
                    Exit For
                End If
            Next
        End If

        ' The result is False only when every slot from l_Debut to 9 carries a Tag and has text.
        Selection_Remplir_Slot_Filtre = l_Filtre_ok

    End Function

#End Region

#Region "Annexe Windows Cube"

#End Region

End Class
