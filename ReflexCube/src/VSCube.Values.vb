Option Explicit On
Option Strict On
Imports ReflexClient.Common.CubeConstants
Imports ReflexClient
Partial Public Class VSCube
    Inherits UserControl

#Region "Data"

    ''' <summary>
    ''' Renvoie les valeurs en espace-donnée consolidées pour une cellule de la table, en utilisant les headers de la ligne associée
    ''' </summary>
    ''' <param name="p_ColumnLevelIndex"></param>
    ''' <param name="p_MeasureList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValues_RowAxis_ReportSum(ByVal p_ColumnLevelIndex As Integer, ByVal p_MeasureList As List(Of String)) As Double()
        ' On boucle à l'envers pour trouver la dernière valeur non-nulle : elle a une meilleure appartenance que la toute première (la seule fortement appartenante est le total axe associé)
        Dim Found As Boolean
        Dim RowValues() As Double = Nothing
        For RowIndex As Integer = Me._rowAxis.Count - 1 To 0 Step -1
            If _rowAxis(RowIndex).IsCalc _
                AndAlso _rowAxis(RowIndex).Calc.IsTotal _
                AndAlso _rowAxis(RowIndex).Calc.UpFieldName.ToUpper = Me._rowAxis.ReportFieldName() Then
                RowValues = Me.GetValues_RowAxis(p_ColumnLevelIndex, p_MeasureList, _rowAxis(RowIndex))
                Found = True
                Exit For
            End If
        Next
        If Not Found Then
            MsgBox(StringCipher.zd("", 57520), , Nothing)
            ReDim RowValues(-1)
        End If
        Return RowValues
    End Function

    Public Function GetValues_RowAxis_ReportSum(ByVal p_ColumnLevelIndex As Integer, p_MeasureCubeName As String) As Double()
        ' On boucle à l'envers pour trouver la dernière valeur non-nulle : elle a une meilleure appartenance que la toute première (la seule fortement appartenante est le total axe associé)
        Dim Found As Boolean
        Dim RowValues() As Double = Nothing
        Dim p_MeasureList As List(Of String) = New List(Of String)({p_MeasureCubeName})

        If Me._rowAxis.NbLevels = 1 AndAlso Me._dimension = ReflexClient.Common.eCubeDimension.Row Then
            For RowIndex2 As Integer = Me._rowAxis.Count - 1 To 0 Step -1
                If _rowAxis(RowIndex2).MeasureCubeName = p_MeasureCubeName Then
                    Dim Rowheader As VSCubeHeader = Me._rowAxis(RowIndex2)
                    RowValues = Me.GetValues_RowAxis(p_ColumnLevelIndex, p_MeasureList, Rowheader)
                    Found = True
                    Exit For
                End If
            Next
        Else
            For RowIndex As Integer = Me._rowAxis.Count - 1 To 0 Step -1
                If _rowAxis(RowIndex).IsCalc _
                    AndAlso _rowAxis(RowIndex).Calc.IsTotal _
                    AndAlso _rowAxis(RowIndex).Calc.UpFieldName.ToUpper = Me._rowAxis.ReportFieldName() Then
                    If Me._dimension = ReflexClient.Common.eCubeDimension.Row Then
                        If _rowAxis(RowIndex).MeasureCubeName <> p_MeasureCubeName Then
                            Continue For
                        End If
                    End If
                    Dim Rowheader As VSCubeHeader = Me._rowAxis(RowIndex)
                    RowValues = Me.GetValues_RowAxis(p_ColumnLevelIndex, p_MeasureList, Rowheader)
                    Found = True
                    Exit For
                End If
            Next
        End If
        If Not Found Then
            MsgBox(StringCipher.zd("", 61985), , Nothing)
            ReDim RowValues(-1)
        End If
        Return RowValues

    End Function

    ''' <summary>
    ''' Renvoie les valeurs en espace-donnée consolidées pour une cellule de la table, en utilisant les headers de la ligne associée
    ''' </summary>
    ''' <param name="p_ColumnLevelIndex"></param>
    ''' <param name="p_MeasureList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValues_RowAxis(ByVal p_ColumnLevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_Header As VSCubeHeader) As Double()
        ' Ici, pour l'axe Col, on filtre sur la / les dimensions de mesures concernées et sur le niveau concerné, sans s'intéresser aux headers
        Dim ValueArray As New ArrayList
        Dim MeasureCubeNames As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim LineDataRow As DataRow
        Dim IgnorerLevel1Autres As Boolean

        If p_ColumnLevelIndex < Me._columnAxis.FirstLevelndex OrElse p_ColumnLevelIndex > Me.ColumnLevels.GetUpperBound(0) Then
            MsgBox(StringCipher.zd("", 61230) & p_ColumnLevelIndex)
            Return CType(ValueArray.ToArray(Type.GetType(StringCipher.zd("", 61803))), Double())
        End If

        LineDataRow = Me._reportTable.Rows.Find(p_Header.GetDataRowKey)
        If LineDataRow Is Nothing Then
            MsgBox(StringCipher.zd("", 61872) & p_Header.GetDataColumnKey & StringCipher.zd("", 59553))
            Return CType(ValueArray.ToArray(Type.GetType(StringCipher.zd("", 61803))), Double())
        End If
        MeasureCubeNames = Me._columnAxis.BuildMeasureLabelMap(p_ColumnLevelIndex, p_MeasureList)
        If p_ColumnLevelIndex = 2 AndAlso Me._columnAxis.NbLevels > 1 AndAlso Me._columnAxis.Level(2).IsMeasure Then
            IgnorerLevel1Autres = True
        End If
        For ColIndex As Integer = 0 To Me._columnAxis.Count - 1
            If Me._columnAxis(ColIndex).Visible AndAlso (Not Me._columnAxis(ColIndex).IsCalc OrElse Me._columnAxis(ColIndex).Calc.IsVisibleInGraph) Then
                For Each MeasureCubeName As KeyValuePair(Of String, String) In MeasureCubeNames
                    Dim IsValid As Boolean = False
                    If IgnorerLevel1Autres Then
                        If Me._columnAxis(ColIndex).IsLevelCalc AndAlso Me._columnAxis(ColIndex).Calc.IsReportTotal AndAlso Me._columnAxis(ColIndex).MeasureCubeName = MeasureCubeName.Key Then
                            ' Cas de validité n°1 : autre résultat, mesure spécifique
                            IsValid = True
                        End If
                    ElseIf MeasureCubeName.Value.Length = 0 Then
                        If Not Me._columnAxis(ColIndex).IsLevelCalc _
                        AndAlso (Me.MeasureDimension <> ReflexClient.Common.eCubeDimension.Column OrElse Me._columnAxis(ColIndex).MeasureCubeName = MeasureCubeName.Key) Then
                            ' Cas de validité n°2 : élément du niveau du dessus non autres, ou l'axe des mesures en dimension de mesure
                            IsValid = True
                        End If
                    ElseIf MeasureCubeName.Value = Me._columnAxis(ColIndex).Group(p_ColumnLevelIndex + 1).Key.Code AndAlso (Me.MeasureDimension <> ReflexClient.Common.eCubeDimension.Column OrElse Me._columnAxis(ColIndex).MeasureCubeName = MeasureCubeName.Key) Then
                        ' Cas de validité n°3 : niveau du dessus autres
                        IsValid = True
                    End If
                    If IsValid Then
                        ValueArray.Add(CType(LineDataRow(Me._columnAxis(ColIndex).GetDataColumnKey), Double))
                    End If
                Next
            End If
        Next

        Return CType(ValueArray.ToArray(Type.GetType(StringCipher.zd("", 61803))), Double())
    End Function

    ''' <summary>
    ''' Renvoie les valeurs consolidées de la colonne de total du rapport, pour les lignes du niveau demandé
    ''' </summary>
    Public Function GetValues_ColumnAxis_ReportSum(ByVal p_RowLevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_IgnorerAutres As Boolean) As Double()
        For ColIndex As Integer = Me._columnAxis.Count - 1 To 0 Step -1
            If _columnAxis(ColIndex).IsCalc _
                AndAlso _columnAxis(ColIndex).Calc.IsTotal _
                AndAlso _columnAxis(ColIndex).Calc.UpFieldName.ToUpper = Me._columnAxis.ReportFieldName() Then
                Return Me.GetValues_ColumnAxis(p_RowLevelIndex, p_MeasureList, _columnAxis(ColIndex), p_IgnorerAutres)
            End If
        Next
        MsgBox("Total du rapport introuvable sur l'axe des colonnes.", , Nothing)
        Return New Double() {}
    End Function

    ''' <summary>
    ''' Renvoie les valeurs consolidées de la colonne de total du rapport pour une mesure (la colonne de la
    ''' mesure quand les mesures forment le seul niveau de l'axe-colonnes)
    ''' </summary>
    Public Function GetValues_ColumnAxis_ReportSum(ByVal p_RowLevelIndex As Integer, ByVal p_MeasureCubeName As String, ByVal p_IgnorerAutres As Boolean) As Double()
        Dim p_MeasureList As List(Of String) = New List(Of String)({p_MeasureCubeName})

        For ColIndex As Integer = Me._columnAxis.Count - 1 To 0 Step -1
            If Me._columnAxis.NbLevels = 1 AndAlso Me._dimension = ReflexClient.Common.eCubeDimension.Column Then
                If _columnAxis(ColIndex).MeasureCubeName <> p_MeasureCubeName Then Continue For
            Else
                If Not (_columnAxis(ColIndex).IsCalc _
                    AndAlso _columnAxis(ColIndex).Calc.IsTotal _
                    AndAlso _columnAxis(ColIndex).Calc.UpFieldName.ToUpper = Me._columnAxis.ReportFieldName()) Then Continue For
                If Me._dimension = ReflexClient.Common.eCubeDimension.Column AndAlso _columnAxis(ColIndex).MeasureCubeName <> p_MeasureCubeName Then Continue For
            End If
            Return Me.GetValues_ColumnAxis(p_RowLevelIndex, p_MeasureList, _columnAxis(ColIndex), p_IgnorerAutres)
        Next
        MsgBox("Total du rapport introuvable sur l'axe des colonnes.", , Nothing)
        Return New Double() {}
    End Function

    ''' <summary>
    ''' Renvoie les valeurs en espace-donnée consolidées pour particulière ligne de la table, en utilisant les headers de la colonne associée
    ''' </summary>
    ''' <param name="p_Header"></param>
    ''' <param name="p_RowLevelIndex"></param>
    ''' <param name="p_MeasureList"></param>
    ''' <param name="p_IgnorerAutres"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValues_ColumnAxis(ByVal p_RowLevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_Header As VSCubeHeader, ByVal p_IgnorerAutres As Boolean) As Double()
        ' Ici, pour l'axe Lin, on filtre sur la - ou les - dimension de mesures concernées et sur le niveau concerné, sans s'intéresser aux headers
        Dim ValueArray As New ArrayList
        Dim MeasureCubeNames As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim ColDataRow As DataRow
        Dim IgnorerLevel1Autres As Boolean
        Dim OtherRowIndex As Integer

        If p_RowLevelIndex < Me._rowAxis.FirstLevelndex OrElse p_RowLevelIndex > Me._axisLevels.GetUpperBound(0) Then
            MsgBox(StringCipher.zd("", 61593) & p_RowLevelIndex)
            Return CType(ValueArray.ToArray(Type.GetType(StringCipher.zd("", 62509))), Double())
        End If

        If p_IgnorerAutres Then
            OtherRowIndex = -1
        Else
            OtherRowIndex = Me._rowAxis.OtherRowIndex
        End If

        MeasureCubeNames = Me._rowAxis.BuildMeasureLabelMap(p_RowLevelIndex, p_MeasureList)
        If p_RowLevelIndex = 2 AndAlso Me._rowAxis.NbLevels > 1 AndAlso Me._rowAxis.Level(2).IsMeasure Then
            IgnorerLevel1Autres = True
        End If
        For RowIndex As Integer = 0 To Me._rowAxis.Count - 1
            If Me._rowAxis(RowIndex).Visible AndAlso (Not Me._rowAxis(RowIndex).IsCalc OrElse Me._rowAxis(RowIndex).Calc.IsVisibleInGraph) Then
                For Each MeasureCubeName As KeyValuePair(Of String, String) In MeasureCubeNames
                    Dim IsValid As Boolean = False
                    If IgnorerLevel1Autres Then
                        If Me._rowAxis(RowIndex).IsLevelCalc AndAlso Me._rowAxis(RowIndex).Calc.IsReportTotal AndAlso Me._rowAxis(RowIndex).MeasureCubeName = MeasureCubeName.Key Then
                            ' Cas de validité n°1 : autre résultat, mesure spécifique
                            IsValid = True
                        End If
                    ElseIf MeasureCubeName.Value.Length = 0 Then
                        If (Not Me._rowAxis(RowIndex).IsLevelCalc OrElse RowIndex = OtherRowIndex) _
                        AndAlso (Me.MeasureDimension <> ReflexClient.Common.eCubeDimension.Row OrElse Me._rowAxis(RowIndex).MeasureCubeName = MeasureCubeName.Key) Then
                            ' Cas de validité n°2 : élément du niveau du dessus non autres, ou l'axe des mesures en dimension de mesure
                            IsValid = True
                        End If
                    ElseIf (MeasureCubeName.Value = Me._rowAxis(RowIndex).Group(p_RowLevelIndex + 1).Key.Code OrElse RowIndex = OtherRowIndex) AndAlso (Me.MeasureDimension <> ReflexClient.Common.eCubeDimension.Row OrElse Me._rowAxis(RowIndex).MeasureCubeName = MeasureCubeName.Key) Then
                        ' Cas de validité n°3 : niveau du dessus autres
                        IsValid = True
                    End If
                    If IsValid Then
                        ColDataRow = Me._reportTable.Rows.Find(Me._rowAxis.Headers(RowIndex).GetDataRowKey)
                        If ColDataRow Is Nothing Then
                            MsgBox(StringCipher.zd("", 58649) & Me._rowAxis.Headers(RowIndex).GetDataColumnKey & StringCipher.zd("", 62362))
                            Exit For
                        Else
                            ValueArray.Add(CType(ColDataRow(p_Header.GetDataColumnKey), Double))
                        End If
                    End If
                Next
            End If
        Next

        Return CType(ValueArray.ToArray(Type.GetType(StringCipher.zd("", 62509))), Double())
    End Function

#End Region

#Region "Get Values : version optimisée"

    ''' <summary>
    ''' Renvoie le nom condensé racine de la mesure dont l'Halias est spécifié
    ''' </summary>
    ''' <param name="p_MeasureCubeName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCondensedMeasureName(ByVal p_MeasureCubeName As String) As String
        For Each Measure As VSCubeMeasure In Me._measures
            If Measure.CubeName = p_MeasureCubeName Then Return Measure.CondensedMeasureName
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Renvoie le nombre de mesures visibles pour le cube
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVisibleMeasureCount() As Integer
        Dim iRet As Integer = 0
        For Each oMeasure As VSCubeMeasure In Me._measures
            If oMeasure.Visible Then iRet += 1
        Next
        Return iRet
    End Function

    ''' <summary>
    ''' Condense le nom d'un objet pour l'export des données
    ''' </summary>
    ''' <param name="p_Texte"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CondenseText(ByVal p_Texte As String) As String
        Return p_Texte.Replace(StringCipher.zd("", 60128), StringCipher.zd("", 59730)).Replace(StringCipher.zd("", 62821), StringCipher.zd("", 59730)).Replace(StringCipher.zd("", 58819), StringCipher.zd("", 59730))
    End Function

    ''' <summary>
    ''' Renvoie le champ DisplayFieldName d'un niveau pour la ligne d'une vue vide
    ''' </summary>
    ''' <param name="p_row">Ligne de la table des titres</param>
    ''' <param name="p_Level">Niveau concerné</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDisplayTextFromRow(ByVal p_row As DataRow, ByVal p_Level As VSCubeAxisLevel) As String
        Dim iRet As String = String.Empty
        If p_Level.DisplayFieldName.Length > 0 Then
            If Not IsDBNull(p_row.Item(p_Level.DisplayFieldName)) Then
                Return CStr(p_row.Item(p_Level.DisplayFieldName)).TrimEnd()
            End If
        End If
        Return iRet
    End Function

#End Region

#Region "Exports"

    ''' <summary>
    ''' Renvoie un rang de chaînes de caractères à intégrer dans la feuille excel en tant que tableau multidimensionnel
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Exporter_Excel() As String(,)
        Return ExportGrid(False)
    End Function

    ''' <summary>
    ''' Renvoie un rang de chaînes de caractères à insérer dans la feuille OpenOffice
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Exporter_OpenOffice() As String(,)
        Return ExportGrid(False)
    End Function
    ''' <summary>
    ''' Renvoie un rang de chaînes de caractères à intégrer dans la feuille VMC
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Exporter_VMC() As String(,)
        Return ExportGrid(True)
    End Function

#End Region

End Class
