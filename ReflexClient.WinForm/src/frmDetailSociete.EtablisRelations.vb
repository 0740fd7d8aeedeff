' Fills and drives two tabs of the company detail form: a read-only grid of the displayed
' company's establishments, and a diagram of the relations around that company. Establishment rows
' are loaded into ds_ListeEtablis and shown through a fresh DataView that Etablis_Filtrer_Liste
' then filters and sorts. Grid events open frmDetailEtablis for creation or editing, or delete
' through it. Relation rows are loaded into ds_ListeFiliale, pruned against ds_ListeSociete, and
' drawn by Relation_Charger_Diagramme according to the filter combo. Relation_Charger_ComboBox
' must run before drawing, because the combo order and _Id_relation_groupe it sets are read there,
' and each dialog edit reloads the dataset before redrawing.
Imports ReflexClient.Common
Imports ReflexClient.Common.dsSociete1
Imports ReflexClient.Common.dsFiliale1
Imports ReflexClient.Common.dsEtablissement1

Partial Public Class frmDetailSociete
    Inherits System.Windows.Forms.Form

#Region " Formulaire Etablissements : Liste (ts_Etablis) "

    '---------------------------------------------------
    ' FONCTION Etablis_Init_Grille
    ' Initialise la grille des Etablissements
    '---------------------------------------------------
    Private Sub Etablis_Init_Grille()

        ' The array is declared with bounds 0 to 5 and slot 0 is never filled, so columns 1 to 5
        ' line up with their positions in the grid.
        Dim ts_Etablis As New DataGridTableStyle
        Dim col_Etablis(5) As CalreVo.Controls.VSDataGridTextBoxColumn
        Dim iCol As Integer

        For iCol = 1 To 5
            col_Etablis(iCol) = New CalreVo.Controls.VSDataGridTextBoxColumn(iCol)
            ' Each column's CellFormat is routed to Etablis_Formatter_Cellules;
            ' Etablis_Deconnecter_Evenements later walks the columns of the first table style to
            ' detach these same handlers.
            AddHandler col_Etablis(iCol).CellFormat, AddressOf Etablis_Formatter_Cellules
        Next iCol

        lbl_ts_Etablis_Titre.Text = _oLocal.GetText(Asy.IdRes, "_#0079", "Liste des établissements")

        ' The style object is added to the grid before it is configured; the settings applied
        ' below still take effect because the grid holds a reference to this same object.
        With gri_ListeEtablis
            .DataSource = dv_ListeEtablis
            .DataMember = ""
            .TableStyles.Add(ts_Etablis)
        End With

        With ts_Etablis
            .GridColumnStyles.AddRange(New DataGridColumnStyle() {col_Etablis(1), col_Etablis(2), col_Etablis(3), col_Etablis(4), col_Etablis(5)})

            .GridLineColor = Color.White
            .GridLineStyle = DataGridLineStyle.None

            .HeaderForeColor = SystemColors.ControlText
            ' A DataGrid applies a table style only when MappingName equals the name of the bound
            ' table, here crmd_etablissement behind dv_ListeEtablis; a mismatch makes the grid
            ' fall back to default columns.
            .MappingName = "crmd_etablissement"

            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True

        End With

        With col_Etablis(1)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0080", "Nom établissement")
            ' Each column MappingName must match a column name of crmd_etablissement, or that
            ' column stays empty.
            .MappingName = "lib_etablis"
            .ReadOnly = True
            .Width = 200
        End With

        With col_Etablis(2)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0081", "Type d'établissement")
            .MappingName = "lib_type_etablis"
            .ReadOnly = True
            .Width = 120
        End With

        With col_Etablis(3)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0021", "Secteur")
            .MappingName = "lib_sect_geo"
            .ReadOnly = True
            .Width = 100
        End With

        With col_Etablis(4)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0022", "Ville")
            .MappingName = "ville"
            .ReadOnly = True
            .Width = 150
        End With

        With col_Etablis(5)
            .HeaderText = _oLocal.GetText(Asy.IdRes, "_#0023", "C.Postal")
            .MappingName = "code_postal"
            .ReadOnly = True
            .Width = 60
        End With

    End Sub

    ''' <summary>
    ''' Empties the dataset and binds a new unfiltered DataView, so the grid shows no rows and any
    ''' filter or sort from Etablis_Filtrer_Liste is discarded.
    ''' </summary>
    Public Sub Etablis_Init_Liste()

        ds_ListeEtablis.Clear()

        dv_ListeEtablis = New System.Data.DataView
        dv_ListeEtablis.Table = ds_ListeEtablis.crmd_etablissement
        gri_ListeEtablis.DataSource = dv_ListeEtablis
        gri_ListeEtablis.DataMember = ""

    End Sub
    Public Sub Etablis_Charger_Liste()

        ' Loads the establishments of the company in Row_DetailSociete. The new view built next
        ' carries no filter, so Etablis_Filtrer_Liste is needed afterwards to hide cancelled rows.
        _App_Etablis.Fill_Liste_Etablis(ds_ListeEtablis, Row_DetailSociete.id_societe)

        dv_ListeEtablis = New System.Data.DataView
        dv_ListeEtablis.Table = ds_ListeEtablis.crmd_etablissement
        gri_ListeEtablis.DataSource = dv_ListeEtablis
        gri_ListeEtablis.DataMember = ""

    End Sub

    Private Sub Etablis_Filtrer_Liste()

        ' Keeps only rows with a positive id and annule = 0, sorted by name; for example a row
        ' with id_etablissement 0, or one with annule 1, is hidden.
        dv_ListeEtablis.RowFilter = "id_etablissement > 0 and annule = 0 "
        dv_ListeEtablis.Sort = "lib_etablis"

        ' The old selection is cleared first, and row 0 is selected only when the filtered view
        ' has at least one row.
        gri_ListeEtablis.UnSelectAllRows()
        If dv_ListeEtablis.Count > 0 Then gri_ListeEtablis.Select(0)

        Formulaire_Rafraichir_Bar_Statut()

    End Sub

    Private Sub Etablis_Deconnecter_Evenements()

        ' Any exception during detaching is swallowed, so form teardown continues even when the
        ' grid has no style or its columns are already gone.
        Try
            With gri_ListeEtablis
                If .TableStyles.Count > 0 Then
                    For Each col As DataGridColumnStyle In .TableStyles(0).GridColumnStyles
                        If TypeOf col Is CalreVo.Controls.VSDataGridTextBoxColumn Then
                            RemoveHandler CType(col, CalreVo.Controls.VSDataGridTextBoxColumn).CellFormat, AddressOf Etablis_Formatter_Cellules
                        End If
                    Next
                End If
            End With
        Catch

        End Try

    End Sub

    ' ----------------------------------------
    ' EVENEMENT gri_Listeetablis_CellFormat
    ' ----------------------------------------
    Private Sub Etablis_Formatter_Cellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        ' Cell colours are delegated to the grid, which chooses the brushes for the row being
        ' painted.
        gri_ListeEtablis.SetRowBrushes(e)
    End Sub


    ' ---------------------------------------
    ' EVENEMENT gri_ListeEtablis DoubleClick
    ' ---------------------------------------
    Private Sub gri_Listeetablis_DoubleClick(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeEtablis.DoubleClick

        Etablis_Modifier(gri_ListeEtablis)

    End Sub

    ' ----------------------------------------
    ' EVENEMENT gri_ListeEtablis BackgroundDoubleClick
    ' ----------------------------------------  
    Private Sub gri_Listeetablis_BackgroundDoubleClick() Handles gri_ListeEtablis.BackgroundDoubleClick

        ' Creation is gated on the menu item's Enabled state, so a background double-click is
        ' refused whenever the menu would be.
        If mnu_NouveauEtablis.Enabled Then Etablis_Nouveau(Row_DetailSociete.id_societe, Row_DetailSociete.id_type_relation)

    End Sub


    ' ----------------------------------------
    ' EVENEMENT gri_Listeetablis_LeftClick
    ' ----------------------------------------  
    Private Sub gri_Listeetablis_LeftClick(sender As Object, e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_ListeEtablis.LeftClick

        ' DBNull cells are skipped because converting DBNull.Value to String with CType throws an
        ' InvalidCastException.
        If Not IsDBNull(gri_ListeEtablis.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_ListeEtablis, CType(gri_ListeEtablis.Item(e.Row, e.Column), String))
        End If

    End Sub

    ' ----------------------------------------
    ' EVENEMENT gri_Listeetablis_KeyDown
    ' ----------------------------------------  
    Private Sub gri_Listeetablis_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gri_ListeEtablis.KeyDown

        If e.KeyCode = Keys.Delete Then
            ' The Delete key is gated the same way as the menu, through
            ' mnu_SupprimerEtablis.Enabled.
            If mnu_SupprimerEtablis.Enabled Then Etablis_Supprimer(gri_ListeEtablis)
        End If

    End Sub

#End Region

#Region " Formulaire Etablissements : Boites de saisie (ts_Etablis_Boites) "

    ''' <summary>
    ''' Opens the establishment detail form empty. The navigation list is reset with no ids, and the
    ''' parent company and relation type are passed in. The form is shown only when
    ''' Formulaire_Configurer accepts creation mode.
    ''' </summary>
    Private Sub Etablis_Nouveau(ByVal p_Id_Societe As Integer, Optional ByVal p_TypeRelation As Integer = 0)

        Etablis_plug_formulaire_detail()

        With frmDetailEtablis.DefInstance
            ._oNavigation.Reset(0)
            ._Id_Societe_Parente = p_Id_Societe
            .Type_Relation = p_TypeRelation

            If .Formulaire_Configurer(eModeSaisie.Creation) Then
                Etablis_show_formulaire_detail()

            End If

        End With

    End Sub


    ''' <summary>
    ''' Builds the navigation list the detail form steps through. With one selected row it holds
    ''' every row of the view, with the index on the current row. With several selected rows it
    ''' holds only those rows. For example, with rows 2, 5 and 7 selected and row 5 current, the
    ''' list holds their three ids and Index takes the value Add returned for row 5.
    ''' </summary>
    Private Sub Etablis_Modifier(ByVal p_grille As CalreVo.Controls.VSDataGrid)

        Dim oDataView As DataView = p_grille.DataSource
        Dim oRow As dsEtablissement1.crmd_etablissementRow

        Dim iIndex As Integer
        Dim iItem As Integer
        Dim iCount As Integer

        ' Runs before the selection checks, so it also happens when the method then exits because
        ' nothing is selected.
        Etablis_plug_formulaire_detail()

        With frmDetailEtablis.DefInstance

            iCount = p_grille.GetSelection_Count

            If iCount = 0 Then Exit Sub

            If iCount = 1 Then

                ' iCount is reused here as the row count of the whole view, which sizes the
                ' navigation list for the single-selection case.
                iCount = oDataView.Count
                If iCount = 0 Then Exit Sub

                ._oNavigation.Reset(iCount)
                ._oNavigation.Index = p_grille.CurrentRowIndex

                For Each oView As DataRowView In oDataView
                    oRow = oView.Row
                    ._oNavigation.Add(oRow.id_etablissement)
                Next

            Else

                ._oNavigation.Reset(iCount)

                iIndex = p_grille.GetSelection_FirstRowIndex
                Do While iIndex > -1

                    oRow = oDataView(iIndex).Row
                    iItem = ._oNavigation.Add(oRow.id_etablissement)
                    If iIndex = p_grille.CurrentRowIndex Then ._oNavigation.Index = iItem

                    iIndex = p_grille.GetSelection_NextRowIndex(iIndex)

                Loop

            End If

            ' Edit mode takes the relation type from _Formulaire_Type_Relation, whereas creation
            ' takes it from Row_DetailSociete.id_type_relation.
            .Type_Relation = _Formulaire_Type_Relation

            If .Formulaire_Configurer(eModeSaisie.Modification) Then
                Etablis_show_formulaire_detail()

            End If

        End With

    End Sub

    ''' <summary>
    ''' Checks the user's right to delete first, then records the index, id and name of each
    ''' selected row in parallel arrays before anything is deleted, because each deletion changes
    ''' the rows under the grid. Each establishment is then deleted through frmDetailEtablis, one at
    ''' a time.
    ''' </summary>
    Private Sub Etablis_Supprimer(ByVal p_grille As CalreVo.Controls.VSDataGrid)

        Dim oDataView As DataView = p_grille.DataSource
        Dim oRow As dsEtablissement1.crmd_etablissementRow

        Dim iIndex As Integer
        Dim iCount As Integer
        Dim iOffset As Integer = 0

        Dim tIndex() As Integer
        Dim tId_Etablis() As Integer
        Dim tNm_Etablis() As String
        Dim iItem As Integer

        Dim sMessage As String
        Dim sCaption As String

        If Not _oUser.Profil.TestRegistre_Suppression_Societe(_Formulaire_Type_Relation) Then
            sCaption = _oLocal.GetText(Asy.IdRes, "_#0050", "Suppression d'un établissement")
            ' The company name is passed as the %1 parameter of the localized message.
            sMessage = _oLocal.GetText(Asy.IdRes, "_#2118", "Suppression impossible d'un établissement de %1", New String() {Row_DetailSociete.lib_societe}) & " : "
            sMessage = sMessage & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0360", "Vous n'êtes pas autorisé à effectuer cette opération.")
            _WinBox.AffMsg_Erreur(sMessage, sCaption)
            Exit Sub
        End If

        Etablis_plug_formulaire_detail()

        iCount = p_grille.GetSelection_Count
        If iCount = 0 Then Exit Sub
        ' The arrays are sized to the selection count; iItem starts at -1 and is incremented
        ' before each store, so the first row lands in slot 0.
        ReDim tIndex(iCount - 1)
        ReDim tId_Etablis(iCount - 1)
        ReDim tNm_Etablis(iCount - 1)

        iItem = -1

        iIndex = p_grille.GetSelection_FirstRowIndex
        Do While iIndex > -1
            oRow = oDataView(iIndex).Row

            iItem += 1
            tIndex(iItem) = iIndex
            tId_Etablis(iItem) = oRow.id_etablissement
            tNm_Etablis(iItem) = oRow.lib_etablis

            iIndex = p_grille.GetSelection_NextRowIndex(iIndex)

        Loop

        For iItem = 0 To iCount - 1

            ' iOffset counts the successful deletions so far, and each saved index is shifted down
            ' by it. With rows 2, 5 and 7 all deleted, rows 2, 4 and 5 are unselected. If row 5
            ' fails, rows 2 and 6 are unselected.
            If frmDetailEtablis.DefInstance.Etablis_Externe_Supprimer(tId_Etablis(iItem), tNm_Etablis(iItem)) Then
                p_grille.UnselectRemovedRow(tIndex(iItem) - iOffset)
                iOffset = iOffset + 1
            End If

        Next
    End Sub

#End Region

#Region " Formulaire Relations : Liste (ts_Filiale) "

    ''' <summary>
    ''' The position of each image in this list is its index number, as marked at the end of each
    ''' line. Inserting or reordering entries shifts every later index.
    ''' </summary>
    Private Sub Relation_Charger_Images()

        With ima_Relation
            .ImageSize = New Size(16, 16)
            With .Images
                .Add(My.Resources.resImages.vide)               ' 0
                .Add(My.Resources.resImages.crm_proximite)      ' 1
                .Add(My.Resources.resImages.restaurant)         ' 2
                .Add(My.Resources.resImages.hotel)              ' 3
                .Add(My.Resources.resImages.crm_concurrent)     ' 4
                .Add(My.Resources.resImages.crm_partenaire)     ' 5
                .Add(My.Resources.resImages.concurrent_du_client)     ' 6
                .Add(My.Resources.resImages.partenaire_du_client)     ' 7
                .Add(My.Resources.resImages.fournisseur_du_client)    ' 8
                .Add(My.Resources.resImages.crm_groupe)         ' 9

            End With
        End With

    End Sub

    ''' <summary>
    ''' Fills the filter combo with two fixed entries and then one entry per cached relation type,
    ''' in table order. Combo position n (n ≥ 2) therefore maps to crmp_relation row n − 2, which
    ''' Relation_Charger_Diagramme relies on.
    ''' </summary>
    Private Sub Relation_Charger_ComboBox()

        Dim oRow As dsRelation0.crmp_relationRow
        Dim iIndex As Integer
        Dim iLimit As Integer

        _Id_relation_groupe = 0

        With cbo_ts_Filiale_Filtre.Items
            .Clear()
            .Add(_oLocal.GetText(Asy.IdRes, "_#0721", "Toutes les relations"))
            .Add(_oLocal.GetText(Asy.IdRes, "_#0722", "Dans le même groupe"))

            iLimit = _oCache.ds_Relation.crmp_relation.Rows.Count - 1
            For iIndex = 0 To iLimit
                oRow = _oCache.ds_Relation.crmp_relation.Rows.Item(iIndex)
                .Add(oRow.lib_relation)

                ' _Id_relation_groupe ends as the highest id_relation plus one; ids 0, 3 and 5
                ' give 6. This keeps the group stack apart from every real relation, and it stays
                ' 0 when the table is empty.
                If oRow.id_relation >= _Id_relation_groupe Then _Id_relation_groupe = oRow.id_relation + 1
            Next

        End With

        cbo_ts_Filiale_Filtre.SelectedIndex = 0

    End Sub

    Private Sub Relation_Init_Diagramme()

        dia_Filiale.Clear()

    End Sub

    ''' <summary>
    ''' Loads the relation rows of the current company, then deletes every row whose subsidiary or
    ''' parent company is absent from ds_ListeSociete or has filtre_visible False. The mother is
    ''' checked only once the subsidiary has passed.
    ''' </summary>
    Private Sub Relation_Charger_Dataset()

        Dim oListFiliale As dsFiliale1.crmd_filialeRow
        Dim oRowSociete As dsSociete1.crmd_societeRow

        _App_Filiale.Fill_Liste_Filiale(ds_ListeFiliale, Row_DetailSociete.id_societe)

        ' Synchro des DataSet Filiale et Societe
        '------------------------------------------------------

        For Each oListFiliale In ds_ListeFiliale.crmd_filiale.Rows

            oRowSociete = ds_ListeSociete.crmd_societe.FindByid_societe(oListFiliale.id_societe_filiale)
            ' OrElse keeps filtre_visible from being read on a company that was not found.
            If oRowSociete Is Nothing OrElse oRowSociete.filtre_visible = False Then
                oListFiliale.Delete()
            Else
                oRowSociete = ds_ListeSociete.crmd_societe.FindByid_societe(oListFiliale.id_societe_mere)
                If oRowSociete Is Nothing OrElse oRowSociete.filtre_visible = False Then oListFiliale.Delete()
            End If

        Next

        ' AcceptChanges turns the rows marked Deleted into real removals, so the loops in
        ' Relation_Charger_Diagramme never read fields of a deleted row, which would throw.
        ds_ListeFiliale.AcceptChanges()

    End Sub

    Private Sub Relation_Charger_Diagramme()

        Dim oBoxCentral As CalreVo.Controls.VSDiagramBox
        Dim oDataRow As dsFiliale1.crmd_filialeRow
        Dim oDataRowFiltre As dsRelation0.crmp_relationRow
        Dim oDataRowView As System.Data.DataRowView

        Dim iPositionFiltre As Integer = -1
        Dim iFiltreStandard As Integer

        ' Maps the combo position to a filter: 0 gives −2 (all relations) and 1 gives −1 (same
        ' group). Position 4 gives 2, whose crmp_relation row supplies the id_relation to match.
        ' With no selection the value is −3, which draws no relation rows but still adds the
        ' group.
        iFiltreStandard = cbo_ts_Filiale_Filtre.SelectedIndex - 2

        If iFiltreStandard > -1 Then
            oDataRowFiltre = _oCache.ds_Relation.crmp_relation.Rows.Item(iFiltreStandard)
            If Not oDataRowFiltre Is Nothing Then iPositionFiltre = oDataRowFiltre.id_relation
        End If

        dia_Filiale.Clear()
        dia_Filiale.SetMaxRelation(_oCache.ds_Relation.crmp_relation.Rows.Count)

        ' Bloc central
        oBoxCentral = dia_Filiale.AddCentralBox(Row_DetailSociete.id_societe)
        If Not oBoxCentral Is Nothing Then
            oBoxCentral.Text(0) = Row_DetailSociete.lib_societe
            If Row_DetailSociete.id_groupe > 0 Then oBoxCentral.Text(1) = _oLocal.GetText(Asy.IdRes, "_#0016", "Groupe") & " " & txt_Groupe.Text
            oBoxCentral.BackColor = Color.Khaki
        End If

        If iFiltreStandard = -2 Then
            ' Filtre = toutes les relations
            ' Affichage de la filiale
            For Each oDataRow In ds_ListeFiliale.crmd_filiale.Rows
                ' id_relation 0 marks a parent/subsidiary link, drawn as a plain box; any other
                ' type is drawn in a stack for its relation.
                If oDataRow.id_relation = 0 Then
                    Relation_Charger_Boite_Filiale(oDataRow)
                Else
                    Relation_Charger_Boite_Relation(oDataRow)
                End If
            Next

        ElseIf iFiltreStandard > -1 Then

            For Each oDataRow In ds_ListeFiliale.crmd_filiale.Rows
                ' Only rows of the chosen relation type are drawn, with the same split between
                ' filiale and relation boxes.
                If oDataRow.id_relation = iPositionFiltre Then
                    If oDataRow.id_relation = 0 Then
                        Relation_Charger_Boite_Filiale(oDataRow)
                    Else
                        Relation_Charger_Boite_Relation(oDataRow)
                    End If
                End If
            Next

        End If

        ' Group members from dv_ListeSocietesGroupe are added for "all relations", for "same
        ' group" and for an empty selection, and only when the company belongs to a group.
        If iFiltreStandard < 0 Then
            ' Toutes les relations ou dans le même groupe
            If Row_DetailSociete.id_groupe > 0 Then

                If dv_ListeSocietesGroupe.Count > 0 Then
                    ' Affichage du groupe

                    For Each oDataRowView In dv_ListeSocietesGroupe
                        Relation_Charger_Boite_Groupe(oDataRowView.Row)
                    Next

                End If

            End If

        End If

        dia_Filiale_DiagramClick()

    End Sub

    ''' <summary>
    ''' If the current company is the subsidiary, the other party is the parent and goes in a top
    ''' box keyed by id_societe_mere; otherwise the subsidiary goes in a bottom box. The link is
    ''' keyed by id_filiale, the id that Relation_Modifier and Relation_Supprimer later read back as
    ''' Id_Link.
    ''' </summary>
    Private Sub Relation_Charger_Boite_Filiale(ByVal p_row As dsFiliale1.crmd_filialeRow)

        Dim oDiagramBox As CalreVo.Controls.VSDiagramBox
        Dim oDiagramLink As CalreVo.Controls.VSDiagramLink

        With dia_Filiale
            If p_row.id_societe_filiale = Row_DetailSociete.id_societe Then
                oDiagramBox = .AddTopBox(p_row.id_societe_mere)
            Else
                oDiagramBox = .AddBottomBox(p_row.id_societe_filiale)
            End If

            If Not oDiagramBox Is Nothing Then
                oDiagramBox.Text(0) = p_row.lib_societe
                oDiagramBox.MaxLinksIn = p_row.nb_societe_mere
                oDiagramBox.MaxLinksOut = p_row.nb_societe_filiale

                If p_row.id_societe_filiale = Row_DetailSociete.id_societe Then
                    oDiagramLink = .AddTopLink(p_row.id_filiale, p_row.id_societe_mere, p_row.id_relation)
                Else
                    oDiagramLink = .AddBottomLink(p_row.id_filiale, p_row.id_societe_filiale, p_row.id_relation)
                End If

                If Not oDiagramLink Is Nothing Then
                    ' A zero percentage hides the label; otherwise, for example, 51 shows "51%" in
                    ' a label 38 wide.
                    If p_row.pourcentage = 0 Then
                        oDiagramLink.LabelVisible = False
                    Else
                        oDiagramLink.LabelWith = 38
                        oDiagramLink.LabelText = p_row.pourcentage.ToString & "%"
                    End If
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' Same top/bottom choice as Relation_Charger_Boite_Filiale, but boxes and links are stacked
    ''' per id_relation. The label text and image come from the cached relation type; they are left
    ''' unset when that type is not in the cache.
    ''' </summary>
    Private Sub Relation_Charger_Boite_Relation(ByVal p_row As dsFiliale1.crmd_filialeRow)

        Dim oDiagramBox As CalreVo.Controls.VSDiagramBox
        Dim oDiagramLink As CalreVo.Controls.VSDiagramLink
        Dim oDataRow As dsRelation0.crmp_relationRow

        With dia_Filiale
            If p_row.id_societe_filiale = Row_DetailSociete.id_societe Then
                oDiagramBox = .AddTopStackBox(p_row.id_societe_mere, p_row.id_relation)
            Else
                oDiagramBox = .AddBottomStackBox(p_row.id_societe_filiale, p_row.id_relation)
            End If

            If Not oDiagramBox Is Nothing Then
                oDiagramBox.Text(0) = p_row.lib_societe
                oDiagramBox.MaxLinksIn = p_row.nb_societe_mere
                oDiagramBox.MaxLinksOut = p_row.nb_societe_filiale

                If p_row.id_societe_filiale = Row_DetailSociete.id_societe Then
                    oDiagramLink = .AddTopStackLink(p_row.id_filiale, p_row.id_societe_mere, p_row.id_relation)
                Else
                    oDiagramLink = .AddBottomStackLink(p_row.id_filiale, p_row.id_societe_filiale, p_row.id_relation)
                End If

                If Not oDiagramLink Is Nothing Then
                    oDiagramLink.Selectable = False
                    oDataRow = _oCache.ds_Relation.crmp_relation.FindByid_relation(p_row.id_relation)
                    If Not oDataRow Is Nothing Then
                        oDiagramLink.LabelText = oDataRow.lib_relation
                        oDiagramLink.LabelImageIndex = oDataRow.num_icone
                    End If
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' The current company is skipped because it is already the central box. Each other group
    ''' member is stacked under _Id_relation_groupe with one incoming and no outgoing link, and
    ''' every member shares the link id _cId_link_groupe.
    ''' </summary>
    Private Sub Relation_Charger_Boite_Groupe(ByVal p_row As dsSociete1.crmd_societeRow)

        Dim oDiagramBox As CalreVo.Controls.VSDiagramBox
        Dim oDiagramLink As CalreVo.Controls.VSDiagramLink

        If p_row.id_societe = Row_DetailSociete.id_societe Then Exit Sub

        With dia_Filiale
            oDiagramBox = .AddBottomStackBox(p_row.id_societe, _Id_relation_groupe)
            If Not oDiagramBox Is Nothing Then
                oDiagramBox.Text(0) = p_row.lib_societe
                oDiagramBox.MaxLinksIn = 1
                oDiagramBox.MaxLinksOut = 0

                oDiagramLink = .AddBottomStackLink(_cId_link_groupe, p_row.id_societe, _Id_relation_groupe)
                If Not oDiagramLink Is Nothing Then
                    oDiagramLink.Selectable = False
                    oDiagramLink.LabelText = _oLocal.GetText(Asy.IdRes, "_#0722", "Dans le même groupe")
                    oDiagramLink.LabelImageIndex = _cIdx_image_groupe
                End If

            End If
        End With


    End Sub

    ''' <summary>
    ''' The dialog receives both datasets and the current company. On OK the dataset is reloaded
    ''' before the diagram because drawing reads ds_ListeFiliale. The dialog is disposed whatever
    ''' the outcome.
    ''' </summary>
    Private Sub Relation_Nouveau()

        Dim frm As New frmDialogFiliale

        frm.ds_ListeSociete = ds_ListeSociete
        frm.ds_ListeFiliale = ds_ListeFiliale

        frm._Id_Societe = Row_DetailSociete.id_societe
        frm._Lib_Societe = Row_DetailSociete.lib_societe

        frm.StartPosition = FormStartPosition.CenterParent
        If frm.Formulaire_Configurer(_oBag, eModeSaisie.Creation) AndAlso frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Relation_Charger_Dataset()
            Relation_Charger_Diagramme()
        End If

        frm.Dispose()
        frm = Nothing

    End Sub

    Private Sub Relation_Modifier()

        ' Acts only when a link is selected; its Id_Link is the id_filiale the link was created
        ' with.
        Dim oDiagramLink As CalreVo.Controls.VSDiagramLink = dia_Filiale.GetLinkSelected

        If Not oDiagramLink Is Nothing Then
            Relation_Modifier(oDiagramLink.Id_Link)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as Relation_Nouveau in modification mode. Only ds_ListeFiliale and the id_filiale
    ''' of the link to edit are passed.
    ''' </summary>
    Private Sub Relation_Modifier(ByVal p_Id_Filiale As Integer)

        Dim frm As New frmDialogFiliale

        frm.ds_ListeFiliale = ds_ListeFiliale

        frm._Id_Societe = Row_DetailSociete.id_societe
        frm._Lib_Societe = Row_DetailSociete.lib_societe
        frm._Id_Filiale = p_Id_Filiale

        frm.StartPosition = FormStartPosition.CenterParent
        If frm.Formulaire_Configurer(_oBag, eModeSaisie.Modification) AndAlso frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Relation_Charger_Dataset()
            Relation_Charger_Diagramme()
        End If

        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' A selected link takes precedence. Otherwise the link attached to the selected box, found
    ''' through the box key, is deleted, and nothing happens when neither exists.
    ''' </summary>
    Private Sub Relation_Supprimer()

        Dim oDiagramLink As CalreVo.Controls.VSDiagramLink = dia_Filiale.GetLinkSelected
        Dim oDiagramBox As CalreVo.Controls.VSDiagramBox

        If Not oDiagramLink Is Nothing Then
            Relation_Supprimer(oDiagramLink.Id_Link)
            Exit Sub
        End If

        oDiagramBox = dia_Filiale.GetBoxSelected
        If Not oDiagramBox Is Nothing Then
            oDiagramLink = dia_Filiale.GetLink(oDiagramBox.Key)
            If Not oDiagramLink Is Nothing Then
                Relation_Supprimer(oDiagramLink.Id_Link)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up the row by id_filiale and does nothing when it is not found. In the message, %1 is
    ''' always the subsidiary and %2 the parent, whichever side the current company is on. Data is
    ''' reloaded only after the user confirms and Remove_Filiale returns True; otherwise its
    ''' ErrorMsg is shown.
    ''' </summary>
    Private Sub Relation_Supprimer(ByVal p_Id_Filiale As Integer)

        Dim oDataRowFiliale As dsFiliale1.crmd_filialeRow
        Dim sMessage As String
        Dim sCaption As String

        Dim sSeparator As String
        Dim sNom_mere As String

        oDataRowFiliale = ds_ListeFiliale.crmd_filiale.FindByid_filiale(p_Id_Filiale)

        If Not oDataRowFiliale Is Nothing Then

            If oDataRowFiliale.id_societe_filiale = Row_DetailSociete.id_societe Then
                sSeparator = oDataRowFiliale.lib_societe
                sNom_mere = Row_DetailSociete.lib_societe
            Else
                sSeparator = Row_DetailSociete.lib_societe
                sNom_mere = oDataRowFiliale.lib_societe
            End If

            sMessage = _oLocal.GetText(Asy.IdRes, "_#0104", "La relation entre %1 et %2 va être supprimée.", New String() {sSeparator, sNom_mere}) & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
            sCaption = _oLocal.GetText(Asy.IdRes, "_#0105", "Suppression d'une relation")

            If _WinBox.AffMsg_Question_YesNo(sMessage, sCaption, MessageBoxIcon.Exclamation) = DialogResult.No Then Exit Sub

            If _App_Filiale.Remove_Filiale(p_Id_Filiale) Then

                Relation_Charger_Dataset()
                Relation_Charger_Diagramme()

            Else
                sMessage = _oLocal.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _App_Filiale.ErrorMsg
                _WinBox.AffMsg_Erreur(sMessage, sCaption)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Id_Box is the company id the box was created with, so recentring switches the form to that
    ''' company.
    ''' </summary>
    Private Sub Relation_Recentrer()

        Dim oDiagramBox As CalreVo.Controls.VSDiagramBox = dia_Filiale.GetBoxSelected

        If Not oDiagramBox Is Nothing Then
            Relation_Recentrer(oDiagramBox.Id_Box)
        End If

    End Sub

    Private Sub Relation_Recentrer(ByVal p_Id_Societe As Integer)

        ' The current entry is saved first; only on success is the navigation reduced to the one
        ' id and the form reloaded on it, so a failed save keeps the current company on screen.
        If Societe_Saisie_Enregistrer(True) Then
            _oNavigation.Reset(0)
            _oNavigation.Add(p_Id_Societe)
            Societe_Saisie_Charger(False)
        End If

    End Sub


    ''' <summary>
    ''' Modify is always disabled on a box click, and delete and recentre are disabled on level-1
    ''' boxes. The menu items copy the button states.
    ''' </summary>
    Private Sub dia_Filiale_BoxClick(sender As Object, e As CalreVo.Controls.VSDiagramBoxClicEventArgs) Handles dia_Filiale.BoxClick

        btn_ts_Filiale_Nouveau.Enabled = Not (_ModeSaisie = eModeSaisie.Consultation)
        btn_ts_Filiale_Modifier.Enabled = False
        btn_ts_Filiale_Supprimer.Enabled = e.Box.Level <> 1
        btn_ts_Filiale_Recentrer.Enabled = e.Box.Level <> 1

        mnu_NouveauFiliale.Enabled = btn_ts_Filiale_Nouveau.Enabled
        mnu_ModifierFiliale.Enabled = btn_ts_Filiale_Modifier.Enabled
        mnu_SupprimerFiliale.Enabled = btn_ts_Filiale_Supprimer.Enabled
        mnu_RecentrerFiliale.Enabled = btn_ts_Filiale_Recentrer.Enabled

        If e.MouseButton = MouseButtons.Right Then

            Dim bRightClick_NewFiliale As Boolean
            Dim bRightClick_ReCenter As Boolean

            ' New appears in the popup only on level-1 boxes outside consultation, and recentre
            ' only on other levels. The popup opens at the box's right edge only if one of them is
            ' visible; a level-1 box in consultation therefore opens no popup.
            bRightClick_NewFiliale = e.Box.Level = 1 And Not (_ModeSaisie = eModeSaisie.Consultation)
            pop_ts_NouveauFiliale.Visible = bRightClick_NewFiliale
            bRightClick_ReCenter = e.Box.Level <> 1
            pop_ts_RecentrerFiliale.Visible = bRightClick_ReCenter
            pop_ts_ModifierFiliale.Visible = False
            pop_ts_SupprimerFiliale.Visible = e.Box.Level <> 1

            If bRightClick_NewFiliale OrElse bRightClick_ReCenter Then
                popr_ts_DiagramFiliale.Show(sender, New Point(e.Box.X + e.Box.Width, e.Box.Y))
            End If

        End If

    End Sub

#End Region

#Region " Formulaire Relations : Boites de saisie (ts_Filiale_Boites) "


#End Region

End Class
