Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

#Region "Attributes"

#End Region 'Attributes

#Region "Properties"

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Builds a new, detached measure table from the cube schema fields. A field is kept only when
    ''' its list style is in the list below. Each kept field becomes one non-generic measure with no
    ''' cumulative operand. Rows come out in the order set by the view's sort, not by position.
    ''' </summary>
    Public Function Get_table_Mesure_ListeParam_Uniquement() As Common.dsCubeConfig.dtCubeMesureDataTable
        ' Donne la table des mesures (non groupées)
        Get_table_Mesure_ListeParam_Uniquement = New Common.dsCubeConfig.dtCubeMesureDataTable

        Dim vlRow As Common.dsCubeSchema.dtCubeChampRow
        Dim vlRowNew As Common.dsCubeConfig.dtCubeMesureRow
        Dim vlDv As DataView
        Dim vlListeStyleExacte As List(Of Integer)

        ' Only these exact style values qualify. A field whose List_Id_Style is any other value
        ' gets no measure row.
        vlListeStyleExacte = New List(Of Integer)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Numerique)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Monetaire)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Clustering)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.PourCent)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Temps)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Decimal)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.SousTotal)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Compteur)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.TauxParticipation)
        vlListeStyleExacte.Add(Common.cCubeStyle.EStyle.Date)

        vlDv = New DataView(Me._dsCubeSchema.dtCubeChamp)
        'ajout de champs non standard sous forme de surcharge du groupe caractéristique
        vlDv.RowFilter = "" & CStr(0) & ""
        ' Sorting on the Standard column sets the order in which measures are added. The field's
        ' own display order is carried separately in PositionDispo.
        vlDv.Sort = _dsCubeSchema.dtCubeChamp.Standard_NameColumn.ColumnName

        For Each vlRowView As DataRowView In vlDv
            vlRow = vlRowView.Row

            If vlListeStyleExacte.Contains(vlRow.List_Id_Style) Then

                ' NewRow only creates a row bound to the result table's schema. It joins the table
                ' only when Rows.Add is called after its columns are filled.
                vlRowNew = Get_table_Mesure_ListeParam_Uniquement.NewRow
                With vlRowNew
                    .SchemaLongName = vlRow.List_LongName
                    .id_Style = vlRow.List_Id_Style
                    .FieldName = vlRow.FieldName ' ajout field Name 
                    .Generic = False
                    .SchemaShortName = vlRow.ShortName

                    .DecimalDigits = vlRow.List_DecimalDigits
                    .OperandCumExists = False
                    ' MeasureName and SchemaShortName both take the schema ShortName. A measure
                    ' built here is therefore always named after its field.
                    .MeasureName = vlRow.ShortName
                    .SQLSelect = vlRow.List_SQLSelect
                    .GroupName = vlRow.GroupName 'pour le tri des colonnes

                    .PositionDispo = vlRow.Position 'on passe par CubeChamp qui à la bonne position
                    .LongName = vlRow.List_LongName

                    .Standard = vlRow.Standard
                    .External = vlRow.External
                End With

                Get_table_Mesure_ListeParam_Uniquement.Rows.Add(vlRowNew)

            End If

        Next
        ' AcceptChanges marks every added row Unchanged. A caller that checks the row state later
        ' sees only its own edits, not these inserts.
        Get_table_Mesure_ListeParam_Uniquement.AcceptChanges()
    End Function

    ''' <summary>
    ''' Returns the FieldName of each cube field that passes the filter below, ordered by the
    ''' Position column. p_Externe picks external or internal fields.
    ''' </summary>
    Public Function Get_Liste_Mesures_Expressions_Agregees(ByVal p_Externe As Boolean) As ArrayList
        'Si mesure sous forme d'expression possible alors il faut retourner aussi celle-ci.
        Dim vlList As New ArrayList

        Dim vlRow As Common.dsCubeSchema.dtCubeChampRow
        Dim vlDv As DataView

        vlDv = New DataView(Me._dsCubeSchema.dtCubeChamp)

        ' The filter has no parentheses, and AND binds tighter than OR in a DataView RowFilter.
        ' The External and Deactive tests appended below therefore apply only to the Table group
        ' branch. Rows with GroupType 0 pass whatever their External or Deactive values.
        vlDv.RowFilter = _dsCubeSchema.dtCubeChamp.GroupTypeColumn.ColumnName & " = 0 or " & _dsCubeSchema.dtCubeChamp.GroupTypeColumn.ColumnName & " = " & CStr(enumTypeGroupeCube.Table)

        If p_Externe Then
            ' The & operator turns the Boolean into its text True or False, which the RowFilter
            ' syntax accepts as a literal.
            vlDv.RowFilter = vlDv.RowFilter & " AND " & _dsCubeSchema.dtCubeChamp.External_NameColumn.ColumnName & "=" & True
        Else
            vlDv.RowFilter = vlDv.RowFilter & " AND " & _dsCubeSchema.dtCubeChamp.External_NameColumn.ColumnName & "=" & False
        End If

        vlDv.RowFilter = vlDv.RowFilter & " AND " & _dsCubeSchema.dtCubeChamp.DeactiveColumn.ColumnName & "=" & False

        vlDv.Sort = _dsCubeSchema.dtCubeChamp.PositionColumn.ColumnName

        For Each vlRowView As DataRowView In vlDv
            vlRow = vlRowView.Row
            vlList.Add(vlRow.FieldName)
        Next

        Return vlList
    End Function

    ''' <summary>
    ''' Maps a field to the filter category labels shown for it. The match ignores case because of
    ''' ToLower. Any unlisted field gets a single category named after the field itself, so the list
    ''' is never empty.
    ''' </summary>
    Public Overridable Function Get_Liste_Categories_Filtrage(ByVal p_FieldName As String) As List(Of String)
        Dim vlLibelles As List(Of String)

        vlLibelles = New List(Of String)

        Select Case p_FieldName.ToLower
            Case "statut"
                vlLibelles.Add("Liste statuts")
                vlLibelles.Add("Période")
            Case "agenda_document"
                vlLibelles.Add("Document")
                vlLibelles.Add("Période")
            Case Else
                vlLibelles.Add(p_FieldName)

        End Select

        Return vlLibelles

    End Function

    ''' <summary>
    ''' Unlike Get_Liste_Categories_Filtrage, an unlisted field returns an empty list here. The
    ''' linked offer object field combines both the status and document categories.
    ''' </summary>
    Public Overridable Function Get_Liste_Categories_Composees(ByVal p_FieldName As String) As List(Of String)
        Dim vlLibelles As List(Of String)


        vlLibelles = New List(Of String)

        Select Case p_FieldName.ToLower
            Case "agenda_offre_objet_lie"
                vlLibelles.Add("Statuts")
                vlLibelles.Add("Documents")
            Case "statut"
                vlLibelles.Add("Statuts")
            Case "agenda_document"
                vlLibelles.Add("Documents")

        End Select

        Return vlLibelles
    End Function


    ''' <summary>
    ''' Returns the category label for a filter code and may rewrite p_Code through ByRef. For
    ''' example, ("Statut", "CN_12") returns "Statuts" and leaves p_Code as "12". ("statut", "X")
    ''' returns "Calculs type" and leaves the code unchanged. Codes for other fields are never
    ''' touched.
    ''' </summary>
    Public Overridable Function Get_Categorie_Filtrage(ByVal p_FieldName As String,
                                                       ByRef p_Code As String) As String
        Dim vlLibelle As String 'pour le libellé

        Select Case p_FieldName.ToLower
            Case "statut"
                ' The CN_ prefix marks a plain status or document code. It is stripped so the
                ' caller gets the bare code. Codes without it are counted as typed calculations.
                If p_Code.StartsWith("CN_") Then
                    vlLibelle = "Statuts"
                    p_Code = p_Code.Substring("CN_".Length)
                Else
                    vlLibelle = "Calculs type"
                End If
            Case "agenda_document"
                If p_Code.StartsWith("CN_") Then
                    vlLibelle = "Documents"
                    p_Code = p_Code.Substring("CN_".Length)
                Else
                    vlLibelle = "Calculs type"
                End If
            Case Else
                vlLibelle = p_FieldName

        End Select

        Return vlLibelle
    End Function

    ''' <summary>
    ''' Appends four standard groups after the highest existing Position, in steps of 100. If the
    ''' current maximum is 450, the groups get 550, 650, 750 and 850. An empty table starts from 0,
    ''' giving 100 to 400.
    ''' </summary>
    Private Sub LoadListeGroupes()

        Dim vlnewdtCubeGroupeRow As Common.dsCubeSchema.dtCubeGroupeRow
        Dim vlPos As Integer

        ' Compute is called only when rows exist. On an empty table Max yields no number, so the
        ' start is set to 0 instead.
        If _dsCubeSchema.dtCubeGroupe.Rows.Count > 0 Then
            vlPos = CInt(_dsCubeSchema.dtCubeGroupe.Compute("Max(" & _dsCubeSchema.dtCubeGroupe.PositionColumn.ColumnName & ")", ""))
        Else
            vlPos = 0
        End If

        'Group
        vlnewdtCubeGroupeRow = _dsCubeSchema.dtCubeGroupe.NewdtCubeGroupeRow
        With vlnewdtCubeGroupeRow
            .GroupName = "Group"
            .LongName = Loc.GetText(Asy.IdRes, "", "", New String() {})
            .ParentName = ""
            vlPos += 100
            .Position = vlPos
            .Standard = True
        End With

        _dsCubeSchema.dtCubeGroupe.Rows.Add(vlnewdtCubeGroupeRow)

        'Type analyse
        vlnewdtCubeGroupeRow = _dsCubeSchema.dtCubeGroupe.NewdtCubeGroupeRow
        With vlnewdtCubeGroupeRow
            .GroupName = "Type analyse"
            .LongName = Loc.GetText(Asy.IdRes, "GroupCubeFrequence", "", New String() {})
            .ParentName = "Group"
            vlPos += 100
            .Position = vlPos
            .Standard = True
        End With

        _dsCubeSchema.dtCubeGroupe.Rows.Add(vlnewdtCubeGroupeRow)

        'Table
        vlnewdtCubeGroupeRow = _dsCubeSchema.dtCubeGroupe.NewdtCubeGroupeRow
        With vlnewdtCubeGroupeRow
            .GroupName = cTable
            .LongName = Loc.GetText(Asy.IdRes, "", "", New String() {})
            .ParentName = ""
            vlPos += 100
            .Position = vlPos
            .Standard = True
        End With

        _dsCubeSchema.dtCubeGroupe.Rows.Add(vlnewdtCubeGroupeRow)

        'Fréquence
        vlnewdtCubeGroupeRow = _dsCubeSchema.dtCubeGroupe.NewdtCubeGroupeRow
        With vlnewdtCubeGroupeRow
            .GroupName = cField_Frequence
            .LongName = Loc.GetText(Asy.IdRes, "GroupCubeFrequence", "", New String() {})
            .ParentName = cTable
            vlPos += 100
            .Position = vlPos
            .Standard = True
        End With

        _dsCubeSchema.dtCubeGroupe.Rows.Add(vlnewdtCubeGroupeRow)

    End Sub

    'ne plus utiliser le champ descriptif  pour faire la concatenation du tri
    Public Sub Agenda_Document_Descriptif()

    End Sub

#End Region 'Methods

#Region "Events"

#End Region 'Events

End Class
