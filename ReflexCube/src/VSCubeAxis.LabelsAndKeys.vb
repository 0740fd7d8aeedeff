Imports System.Drawing

Partial Public Class VSCubeAxis

    ''' <summary>
    ''' Nombre de lignes de libellés de l'axe : une par niveau affiché, ou une par sous-niveau pour
    ''' un niveau découpé en sous-niveaux.
    ''' </summary>
    Public ReadOnly Property NbLevels_AndSubLevels() As Integer
        Get
            Dim v_Count As Integer = 0
            For v_LevelIndex As Integer = FirstLevelndex To 2
                v_Count += Math.Max(1, m_Level(v_LevelIndex).NbSubLevels)
            Next
            Return v_Count
        End Get
    End Property

    ''' <summary>
    ''' Les bornes de mise en évidence viennent d'être calculées : aucun en-tête n'est encore
    ''' égalisé avec ceux de sa mesure ou de son groupe.
    ''' </summary>
    Friend Sub EditUpdateScoreIndexes()
        For Each v_Header As VSCubeHeader In m_HeaderList
            v_Header.Highlight_IsEqualized = False
        Next
    End Sub

#Region "Libellés pour les graphes"

    ''' <summary>
    ''' Libellés du niveau quand chaque mesure se répète sous plusieurs clés du niveau 1 : un
    ''' élément par total du rapport de chaque mesure.
    ''' </summary>
    Public Function GetLabelList_Mesures_Isolees(ByVal p_LastLevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_IgnorerAutres As Boolean) As VSCubeItemList
        Dim v_List As New VSCubeItemList
        Dim v_Item As VSCubeItem
        Dim v_Keys As Dictionary(Of String, String) = BuildMeasureLabelMap(p_LastLevelIndex, p_MeasureList)

        For Each v_Header As VSCubeHeader In m_HeaderList
            If Not v_Header.Visible Then Continue For
            If v_Header.IsCalc AndAlso Not v_Header.Calc.IsVisibleInGraph Then Continue For
            For Each v_Key As KeyValuePair(Of String, String) In v_Keys
                If v_Header.IsLevelCalc AndAlso v_Header.Calc.IsReportTotal AndAlso v_Header.MeasureCubeName = v_Key.Key Then
                    v_Item = New VSCubeItem
                    v_Item.Text = m_Cube.GetCondensedMeasureName(v_Key.Key)
                    v_Item.Code = v_Header.Group(p_LastLevelIndex).Key.Code
                    v_List.Items.Add(v_Item)
                End If
            Next
        Next

        Return v_List
    End Function

    ''' <summary>
    ''' Libellés du niveau : un élément par en-tête visible non calculé (ou la ligne des autres), de
    ''' la mesure demandée quand les mesures sont sur cet axe ; regroupés sur le premier niveau si
    ''' demandé.
    ''' </summary>
    Public Function GetLabelList_Standard(ByVal p_LastLevelIndex As Integer, ByVal p_MeasureList As List(Of String), ByVal p_IgnorerAutres As Boolean, ByVal p_Grouper As Boolean) As VSCubeItemList
        Dim v_List As New VSCubeItemList
        Dim v_Item As VSCubeItem
        Dim v_Group As VSCubeHeaderGroup
        Dim v_FirstLevel As Integer
        Dim v_OtherIndex As Integer = -1
        Dim v_Keys As Dictionary(Of String, String)
        Dim v_IgnoreMeasures As Boolean
        Dim v_Add As Boolean

        If Not p_IgnorerAutres Then v_OtherIndex = m_OtherRowIndex

        If p_Grouper AndAlso FirstLevelndex < 2 Then
            v_FirstLevel = FirstLevelndex + 1
        Else
            v_FirstLevel = FirstLevelndex
            p_Grouper = False
        End If

        v_Keys = BuildMeasureLabelMap(p_LastLevelIndex, p_MeasureList)
        v_IgnoreMeasures = v_FirstLevel < p_LastLevelIndex AndAlso p_MeasureList.Count = 1

        For v_r As Integer = 0 To m_HeaderList.Count - 1
            With m_HeaderList(v_r)
                If Not .Visible Then Continue For
                If .IsCalc AndAlso Not .Calc.IsVisibleInGraph Then Continue For

                For Each v_Key As KeyValuePair(Of String, String) In v_Keys
                    If v_Key.Value.Length = 0 Then
                        v_Add = Not .IsLevelCalc OrElse v_r = v_OtherIndex
                    Else
                        v_Add = .Group(p_LastLevelIndex + 1).Key.Code = v_Key.Value OrElse v_r = v_OtherIndex
                    End If
                    If v_Add AndAlso m_Cube.MeasureDimension = m_Dimension Then
                        v_Add = .MeasureCubeName = v_Key.Key
                    End If
                    If Not v_Add Then Continue For

                    v_Item = New VSCubeItem
                    v_Item.Labels = .GetLabelFromGroup(v_FirstLevel, p_LastLevelIndex, v_IgnoreMeasures)
                    v_Item.Code = .Group(p_LastLevelIndex).Key.Code
                    v_List.Items.Add(v_Item)

                    If p_Grouper Then
                        v_Group = .Group(FirstLevelndex)
                        v_Item.Code_Group = v_Group.Key.Code
                        v_List.AddGroup(v_Group.Key.Code, v_Group.Key.GetLabel())
                    End If
                Next
            End With
        Next

        v_List.BuildText(v_FirstLevel, p_LastLevelIndex)
        Return v_List
    End Function

#End Region

#Region "Clés des niveaux"

    ''' <summary>Clés distinctes d'un niveau dans la table du cube, dans l'ordre des codes.</summary>
    Private Function GetLevelKeys(ByVal p_LevelIndex As Integer) As ArrayList
        Dim v_List As New ArrayList
        Dim v_FieldName As String = m_Level(p_LevelIndex).FieldName
        Dim v_DisplayFieldName As String = m_Level(p_LevelIndex).DisplayFieldName
        Dim v_Previous As Object = Nothing
        Dim v_First As Boolean = True
        Dim v_Key As VSCubeKey

        For Each v_Row As DataRow In m_Cube.CubeTable.Select("", "[" & v_FieldName & "]")
            If v_First OrElse Not AreValuesEqual(v_Previous, v_Row(v_FieldName)) Then
                v_Key = New VSCubeKey
                If Not IsDBNull(v_Row(v_FieldName)) Then v_Key.Code = CStr(v_Row(v_FieldName)).TrimEnd()
                If v_DisplayFieldName.Length > 0 AndAlso Not IsDBNull(v_Row(v_DisplayFieldName)) Then
                    v_Key.Text = CStr(v_Row(v_DisplayFieldName)).TrimEnd()
                End If
                v_List.Add(v_Key)
                v_First = False
            End If
            v_Previous = v_Row(v_FieldName)
        Next

        Return v_List
    End Function

    ''' <summary>Couples distincts de clés de deux niveaux dans la table du cube.</summary>
    Private Function GetLevelKeyPairs(ByVal p_LevelIndex1 As Integer, ByVal p_LevelIndex2 As Integer) As ArrayList
        Dim v_List As New ArrayList
        Dim v_Seen As New HashSet(Of String)
        Dim v_Codes(1) As String
        Dim v_Pair() As VSCubeKey
        Dim v_Levels() As Integer = {p_LevelIndex1, p_LevelIndex2}

        For Each v_Row As DataRow In m_Cube.CubeTable.Select("", "[" & m_Level(p_LevelIndex1).FieldName & "], [" & m_Level(p_LevelIndex2).FieldName & "]")
            v_Pair = New VSCubeKey(1) {}
            For v_i As Integer = 0 To 1
                v_Pair(v_i) = New VSCubeKey
                If Not IsDBNull(v_Row(m_Level(v_Levels(v_i)).FieldName)) Then
                    v_Pair(v_i).Code = CStr(v_Row(m_Level(v_Levels(v_i)).FieldName)).TrimEnd()
                End If
                If m_Level(v_Levels(v_i)).DisplayFieldName.Length > 0 AndAlso Not IsDBNull(v_Row(m_Level(v_Levels(v_i)).DisplayFieldName)) Then
                    v_Pair(v_i).Text = CStr(v_Row(m_Level(v_Levels(v_i)).DisplayFieldName)).TrimEnd()
                End If
            Next
            If v_Seen.Add(v_Pair(0).Code & vbNullChar & v_Pair(1).Code) Then
                v_List.Add(v_Pair)
            End If
        Next

        Return v_List
    End Function

    ''' <summary>Ajoute une ligne par clé obligatoire du niveau 2, sous les clés des niveaux 0 et 1.</summary>
    Private Sub AddRowsFromRequiredLevel2Keys(ByVal p_Key0 As VSCubeKey, ByVal p_Key1 As VSCubeKey)
        For v_i As Integer = 0 To m_Level(2).RequiredKeys.Count - 1
            AddRequiredRow(p_Key0, p_Key1, CType(m_Level(2).RequiredKeys(v_i).Clone(), VSCubeKey))
        Next
    End Sub

#End Region

End Class
