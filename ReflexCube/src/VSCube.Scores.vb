Option Strict Off
Option Explicit On

Partial Public Class VSCube
	Inherits System.Windows.Forms.UserControl



	''' <summary>
	''' Zapis skore a intenzity zvyrazneni do radku datove tabulky
	''' </summary>
	Private Sub BuildRowScores()

		Dim rowIndex As Integer
		Dim ScoreRow As Boolean
		Dim MinusMax As Single
		Dim MinusMin As Single
		Dim PlusMin As Single
		Dim PlusMax As Single
		' One entry per data column: with 15 table columns there are 3 entries, for data indexes
		' 12 to 14.
		Dim headerIndexes(_reportTable.Columns.Count - 12 - 1) As String

		Dim HighlightRow As Boolean
		Dim HighlightProgr As Boolean
		Dim scoreIndex As Integer
		Dim ctIntensity As Single
		Dim row As DataRow
		Dim dimName As String
		Dim MaxIndex As Integer
		Dim HgrType As ReflexClient.Common.eCubeHighlightType
		Dim highlightIntensity As Integer
		Dim dataIndex As Integer

		For rowIndex = 0 To _rowAxis.Count - 1

			ScoreRow = False
			' In the row dimension each row header decides through ScoreVisible. In the column
			' dimension every row is scored and GetProgressionImageIndex checks visibility per
			' column, and any other dimension scores nothing.
			If DefaultDimension = ReflexClient.Common.eCubeDimension.Row Then
				'prevzeti overovaciho flagu, zda se ma scoreBar 
				ScoreRow = Me._rowAxis(rowIndex).ScoreVisible
			ElseIf DefaultDimension = ReflexClient.Common.eCubeDimension.Column Then
				'jde o jedny data, proto overuji jen jeden zvoleny ukazatel vzhledem k fixnuti sloupce
				ScoreRow = True
			End If

			' Calculated rows follow their calculation's HighlightVisible, and other rows follow
			' IsDirty.
			If Me._rowAxis(rowIndex).IsCalc Then
				HighlightRow = Me._rowAxis(rowIndex).Calc.HighlightVisible
			Else
				HighlightRow = IsDirty
			End If

			'pokud neni zapnute skore, nebudu vubec zaznamy projizdet
			If ScoreRow OrElse HighlightRow Then
				'dohledani aktualne projizdeneho radku
				row = Me._reportTable.Rows.Find(CType(_rowAxis(rowIndex).GetDataRowKey, Object()))

				' A row header without a matching table row gets no score string.
				If row Is Nothing = False Then
					MaxIndex = Me._columnAxis.Count - 1
					For colIndex As Integer = 0 To MaxIndex
						dataIndex = colIndex + 12

						HighlightProgr = False
						scoreIndex = -1
						' -1 in either slot means no score image and no highlight for that cell.
						highlightIntensity = -1

						If ScoreRow Then
							If DefaultDimension = ReflexClient.Common.eCubeDimension.Column Then
								' In the column dimension the row header's score settings are
								' applied across rows; otherwise the column header's settings are
								' applied to this row.
								scoreIndex = GetProgressionImageIndex(_rowAxis(rowIndex), row, colIndex)
							Else
								scoreIndex = GetScoreImageIndex(_columnAxis(colIndex), row)
							End If
						End If

						If HighlightRow Then
							If Me._columnAxis(colIndex).IsCalc Then
								HighlightProgr = Me._columnAxis(colIndex).Calc.HighlightVisible
							Else
								HighlightProgr = True
							End If

							If HighlightProgr Then

								If _dimension = ReflexClient.Common.eCubeDimension.Column Then
									dimName = _rowAxis(rowIndex).MeasureCubeName
									MinusMax = CType(Me._columnAxis(colIndex).Highlight_NegativeMax(dimName), Single)
									MinusMin = CType(Me._columnAxis(colIndex).Highlight_NegativeMin(dimName), Single)
									PlusMin = CType(Me._columnAxis(colIndex).Highlight_PositiveMin(dimName), Single)
									PlusMax = CType(Me._columnAxis(colIndex).Highlight_PositiveMax(dimName), Single)
								Else
									MinusMax = CType(Me._columnAxis(colIndex).Highlight_NegativeMax("NegativeMax"), Single)
									MinusMin = CType(Me._columnAxis(colIndex).Highlight_NegativeMin("NegativeMin"), Single)
									PlusMin = CType(Me._columnAxis(colIndex).Highlight_PositiveMin("PositiveMin"), Single)
									PlusMax = CType(Me._columnAxis(colIndex).Highlight_PositiveMax("PositiveMax"), Single)
								End If

#Region "Prepocet hodnot"
								HgrType = _highlightType
								' BarChart scales against the positive maximum: a value of 30 with
								' PlusMax 120 gives 25, and a non-positive PlusMax gives 0.
								If HgrType = ReflexClient.Common.eCubeHighlightType.BarChart Then
									If PlusMax > 0 Then
										ctIntensity = CType(row.Item(dataIndex) / PlusMax * 100, Single)
									Else
										ctIntensity = 0
									End If

								ElseIf HgrType = ReflexClient.Common.eCubeHighlightType.Colors Then
									' Negative values scale between MinusMin and MinusMax:
									' MinusMin -2, MinusMax -10 and value -6 give (-6 + 2) / (-10
									' + 2) * 100 = 50.
									If row.Item(dataIndex) < 0 Then
										' Equal bounds leave no range: bounds above -1 give 0,
										' otherwise only a value equal to the bound reaches 100.
										If MinusMin = MinusMax Then
											If MinusMin > -1 Then
												ctIntensity = 0
											ElseIf row.Item(dataIndex) = MinusMax Then
												ctIntensity = 100
											Else
												ctIntensity = 0
											End If
										Else
											ctIntensity = CType((row.Item(dataIndex) - MinusMin) / (MinusMax - MinusMin) * 100, Single)
										End If
									Else
										' The same rule applies to non-negative values: bounds
										' below 1 give 0, and only a value equal to PlusMax
										' reaches 100.
										If PlusMin = PlusMax Then
											If PlusMax < 1 Then
												ctIntensity = 0
											ElseIf row.Item(dataIndex) = PlusMax Then
												ctIntensity = 100
											Else
												ctIntensity = 0
											End If
										Else
											' Example: PlusMin 10, PlusMax 50 and value 30 give
											' (30 - 10) / (50 - 10) * 100 = 50.
											ctIntensity = CType((row.Item(dataIndex) - PlusMin) / (PlusMax - PlusMin) * 100, Single)
										End If
									End If
								Else
									ctIntensity = 0
								End If
#End Region

								' Clamps the result to the range 0 to 100 and raises positive
								' values below 2 to 2; 1.3 becomes 2, 57.8 becomes 57 and 130
								' becomes 100.
								If ctIntensity <= 0 Then
									highlightIntensity = 0
								ElseIf ctIntensity < 2 Then
									highlightIntensity = 2
								ElseIf ctIntensity > 100 Then
									highlightIntensity = 100
								Else
									highlightIntensity = CInt(Math.Floor(ctIntensity))
								End If

							End If
						End If

						' Each cell entry joins the score image index and the intensity with
						' Chr(2), both formatted with the same decoded format string.
						headerIndexes(colIndex) = scoreIndex.ToString(StringCipher.Decode("", 60395)) & Chr(2) & highlightIntensity.ToString(StringCipher.Decode("", 60395))
					Next

					' The entries are joined in column order with a decoded separator and stored
					' in the row column whose name is decoded at run time.
					row.Item(StringCipher.Decode("JaDtVszGH", 58913)) = String.Join(StringCipher.Decode("yUcaKdSUK", 59671), headerIndexes)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Vyhleda nastavene skore v parent axis
	''' </summary>
	Private Function GetScoreImageIndex(header As VSCubeHeader, datarow As DataRow) As Integer

		' Returns the score image for a column header on one row. Value scoring passes the cell
		' value to GetImageIndex. Progression scoring passes the percent change from the header's
		' reference column, or uses BaseImageIndex when no reference is set, and other score types
		' return -1.
		Dim imageIndex As Integer = -1

		Dim scoreValue As Decimal
		Dim referenceValue As Decimal
		Dim progressionIndex As Integer
		Dim dataIndex As Integer

		If header.Score.ScoreType = ReflexClient.Common.eCubeScoreType.Progression Then

			progressionIndex = header.ScoreProgressionIndex
			If progressionIndex <= -1 Then
				imageIndex = header.Score.BaseImageIndex
			Else
				dataIndex = header.Index + 12
				' Example: a header with index 2 and reference index 0 compares the value at data
				' index 14 with the reference at index 12.
				referenceValue = CType(datarow.Item(12 + Me.ColumnAxis(header.Index).ScoreProgressionIndex), Decimal)
				scoreValue = CType(datarow.Item(dataIndex), Decimal)

				imageIndex = header.Score.GetImageIndex(ComputePercentChange(referenceValue, scoreValue))
			End If
		ElseIf header.Score.ScoreType = ReflexClient.Common.eCubeScoreType.Value Then
			dataIndex = header.Index + 12
			imageIndex = header.Score.GetImageIndex(CType(datarow.Item(dataIndex), Decimal))
		End If


		Return imageIndex
	End Function
	''' <summary>
	''' Vyhleda nastavene skore v child axis
	''' </summary>
	Private Function GetProgressionImageIndex(header As VSCubeHeader, datarow As DataRow, ByVal colIndex As Integer) As Integer

		' Scores a row header within one column and returns -1 when that column's ScoreVisible is
		' off. Progression compares the cell with the same column of the table row at the header's
		' reference position; unlike GetScoreImageIndex, a missing reference gives -1 rather than
		' a base image.
		Dim imageIndex As Integer = -1

		Dim scoreValue As Decimal
		Dim referenceValue As Decimal
		Dim progressionIndex As Integer
		Dim dataIndex As Integer
		Dim isVisible As Boolean = Me._columnAxis(colIndex).ScoreVisible
		If isVisible Then
			If header.Score.ScoreType = ReflexClient.Common.eCubeScoreType.Progression Then
				progressionIndex = header.ScoreProgressionIndex
				If progressionIndex > -1 Then
					dataIndex = colIndex + 12
					' The reference index is read as a position in _reportTable.Rows, not as a
					' key.
					referenceValue = CType(_reportTable.Rows(Me._rowAxis(header.Index).ScoreProgressionIndex).Item(dataIndex), Decimal)
					scoreValue = CType(datarow.Item(dataIndex), Decimal)
					imageIndex = header.Score.GetImageIndex(ComputePercentChange(referenceValue, scoreValue))
				End If

			ElseIf header.Score.ScoreType = ReflexClient.Common.eCubeScoreType.Value Then
				dataIndex = colIndex + 12
				imageIndex = header.Score.GetImageIndex(CType(datarow.Item(dataIndex), Decimal))
			End If
		End If

		Return imageIndex
	End Function

	''' <summary>
	''' Nastaveni hranic zvyrazneni vsech hlavicek sloupcu
	''' </summary>
	Private Function ApplyHighlightGroups() As Boolean

		' Computes highlight bounds for every non-calculated column header and for each calculated
		' one with HighlightVisible, then updates the score indexes. When there is more than one
		' column, it shares bounds between headers: by measure name or highlight group in the row
		' dimension, and by settings and highlight group otherwise.
		Dim operation As String = ""

		operation = GetHighlightScope()

		For index As Integer = 0 To _columnAxis.Count - 1
			If Not Me._columnAxis(index).IsCalc Then
				SetHighlightBounds(Me._columnAxis(index), operation)
			Else
				If Me._columnAxis(index).Calc.HighlightVisible = True Then
					SetHighlightBounds(Me._columnAxis(index), operation)
				End If
			End If
		Next

		Me._columnAxis.EditUpdateScoreIndexes()
		If Me._columnAxis.Count > 1 Then

			If _dimension = ReflexClient.Common.eCubeDimension.Row Then
				Dim MaxIndex As Integer = _columnAxis.Count - 1
				Dim counter As Integer = 0
				While counter <= MaxIndex
					' Select Case True runs the first matching branch, so calculated headers hit
					' the empty first case and never reach CopyMeasureHighlightsByName.
					Select Case True
						Case Me._columnAxis(counter).IsCalc
						Case Not Me._columnAxis(counter).Highlight_IsEqualized
							CopyMeasureHighlightsByName(Me._columnAxis(counter).MeasureCubeName)
					End Select

					If Me._columnAxis(counter).IsCalc = True AndAlso
				   Me._columnAxis(counter).Calc.HighlightVisible = True AndAlso Me._columnAxis(counter).Highlight_IsEqualized = False Then

						ApplyHighlight(Me._columnAxis(counter).MeasureCubeName, Me._columnAxis(counter).Calc.HighlightGroup)

					End If
					counter += 1
				End While

			Else
				CopyHighlightSettings()
				For counter As Integer = 0 To _columnAxis.Count - 1
					If Me._columnAxis(counter).IsCalc AndAlso
				   Me._columnAxis(counter).Calc.HighlightVisible AndAlso Not Me._columnAxis(counter).Highlight_IsEqualized Then
						CopyHighlightsByGroup(Me._columnAxis(counter).Calc.HighlightGroup)
					End If
				Next
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' Nastaveni hranic zvyrazneni hlavicky
	''' </summary>
	Private Function SetHighlightBounds(header As VSCubeHeader, operation As String) As Boolean

		' Fills the four highlight bounds of a header in the order negative max, negative min,
		' positive min, positive max. In the column dimension they are stored per non-calculated
		' measure name, otherwise once under UNSPECIFIED.
		Dim counter As Integer
		Dim résultat(3) As Single

		Select Case Me._dimension

			Case ReflexClient.Common.eCubeDimension.Column
				For counter = 0 To Me._measures.Count - 1
					If Not Me._measures.Item(counter).IsCalc Then
						résultat = ComputeMeasureValues(header, operation, counter)
						header.Highlight_NegativeMax.Add(Me._measures.Item(counter).CubeName, résultat(0))
						header.Highlight_NegativeMin.Add(Me._measures.Item(counter).CubeName, résultat(1))
						header.Highlight_PositiveMin.Add(Me._measures.Item(counter).CubeName, résultat(2))
						header.Highlight_PositiveMax.Add(Me._measures.Item(counter).CubeName, résultat(3))
					End If
				Next

			Case Else
				If header.IsCalc Then
					Select Case header.Calc.Operat
						' Mean-deviation and standard-deviation calculations take their bounds
						' from their operands instead of from the header's own values.
						Case "Meandeviation", "Standarddeviation"
							résultat = ComputeOperandValues(header)
						Case Else
							résultat = ComputeHeaderValues(header, operation)
					End Select
				Else
					résultat = ComputeHeaderValues(header, operation)
				End If

				header.Highlight_NegativeMax.Add("UNSPECIFIED", résultat(0))
				header.Highlight_NegativeMin.Add("UNSPECIFIED", résultat(1))
				header.Highlight_PositiveMin.Add("UNSPECIFIED", résultat(2))
				header.Highlight_PositiveMax.Add("UNSPECIFIED", résultat(3))
		End Select

		Return True
	End Function

	''' <summary>
	''' Obnoveni zvyrazneni vypoctenych hlavicek
	''' </summary>
	Private Function RefreshHighlights() As Boolean

		' After sorting, recomputes the bounds of calculated column headers that have a cumulative
		' operand and visible highlighting. Their stored bounds are cleared first because
		' SetHighlightBounds stores them with Add.
		Dim counter As Integer
		Dim operation As String = GetHighlightScope()

		For counter = 0 To Me._columnAxis.Count - 1

			If Me._columnAxis(counter).IsCalc Then
				If (Me._columnAxis(counter).Calc.OperandCumExists) Then
					If (Me._columnAxis(counter).Calc.HighlightVisible) Then
						Me._columnAxis(counter).ClearHighlights()
						SetHighlightBounds(Me._columnAxis(counter), operation)
					End If
				End If
			End If

		Next

		Return True
	End Function
End Class
