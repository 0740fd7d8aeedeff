' Represents one header on a cube axis: one group per level 0 to 2, optional subgroups, and the
' boxes, colors, text and layout drawn for it. The usual sequence is: apply a measure or calc,
' build the label text, reset the layout, build the boxes, then draw or print them.
' AddNewHeadersBoxes sizes each box from axis level sizes plus the sizes of the following visible
' headers the box spans. Colors come from this header or from the header named by SourceIndex.
' Set_Default_Style_Box reads and toggles an alternation flag held on axis level 2, which all
' headers share, so results depend on the order in which boxes are built.
Imports System.Drawing
Imports ReflexClient.Common

Partial Public Class VSCubeHeader

	''' <summary>
	''' Owning axis; level sizes, styles, neighbouring headers and the cube are all reached through
	''' it.
	''' </summary>
	Private _Axis As VSCubeAxis
	''' <summary>
	''' Position among the axis headers; -1 until SetIndices is called. PrintRow and
	''' GetFirstHeaderOfBox treat it as a row index.
	''' </summary>
	Private _Index As Integer
	''' <summary>
	''' Position among visible headers; AddNewHeadersBoxes uses it to find the headers a spanning
	''' box covers.
	''' </summary>
	Private _VisibleIndex As Integer
	Private _Visible As Boolean
	''' <summary>
	''' Index of another axis header whose colors and style this header takes over; -1 means it uses
	''' its own.
	''' </summary>
	Private _SourceIndex As Integer
	''' <summary>
	''' Holds exactly three groups, one per level 0 to 2, created in the constructor; every indexer
	''' here assumes that count.
	''' </summary>
	Private List_Header As List(Of VSCubeHeaderGroup)
	''' <summary>
	''' Last box built by AddNewHeadersBoxes, which is the deepest level's box after BuildBoxes;
	''' HitTestX and HitTestY test against it.
	''' </summary>
	Private LastHeaderBox As VSCubeHeaderBox
	Private _IsCalc As Boolean
	''' <summary>
	''' The header's own clone of the calc, so Level and operand codes can be changed without
	''' touching the caller's object.
	''' </summary>
	Private _Calc As VSCubeCalc
	''' <summary>
	''' Set only by ApplyDuplicatedCalc; nothing here sets it back to False.
	''' </summary>
	Private _IsLevelCalc As Boolean
	Private _MeasureCubeName As String
	''' <summary>
	''' -1 means not yet sized; ResetLayout copies it into Height for row headers.
	''' </summary>
	Private _CellHeight As Integer
	Private _CellWidth As Integer
	Private _X As Integer
	Private _Y As Integer
	Private _Height As Integer
	Private _Width As Integer
	Private _Style As VSCubeStyle
	Private _Score As VSCubeScore
	Private _Score_Visible As Boolean
	Private _Score_Progression_Index As Integer
	''' <summary>
	''' The four tables are created at construction, so ClearHighlights can run on a new header.
	''' </summary>
	Private _Highlight_NegativeMin As Hashtable = New Hashtable
	Private _Highlight_NegativeMax As Hashtable
	Private _Highlight_PositiveMin As Hashtable
	Private _Highlight_PositiveMax As Hashtable
	Private _Highlight_IsEqualized As Boolean
	Private _Expression As String

	Public Sub New(p_Axis As VSCubeAxis)
		_Axis = p_Axis
		_Highlight_NegativeMax = New Hashtable
		_Highlight_PositiveMin = New Hashtable
		_Highlight_PositiveMax = New Hashtable
		List_Header = New List(Of VSCubeHeaderGroup)
		' One group per level, built with its level index.
		For i As Integer = 0 To 2
			List_Header.Add(New VSCubeHeaderGroup(Me, i))
		Next
		' -1 for the indices and cell sizes marks them as not yet assigned.
		_Index = -1
		_VisibleIndex = -1
		_IsCalc = False
		_CellWidth = -1
		_X = 0
		_Y = 0
		_SourceIndex = -1
		_Visible = True
		_Style = Nothing
		_Calc = Nothing
		_MeasureCubeName = ""
		_Width = 0
		_Height = 0
		_CellHeight = -1
		' A fresh score object, so Score is not Nothing before a measure is applied.
		_Score = New VSCubeScore
		_Score_Visible = False
		_Score_Progression_Index = -1
		LastHeaderBox = Nothing
		_Highlight_IsEqualized = False
		_Expression = ""
		_IsLevelCalc = False
	End Sub

	''' <summary>
	''' If the value starts with "_", the digits after it are used as a month to build the first day
	''' of that month, which is formatted with the "yyyy" pattern. Any other value gives an empty
	''' string. A non-numeric suffix, or a month outside 1 to 12, throws.
	''' </summary>
	Private Function GetYear_Format(p_Value As String) As String
		If p_Value.StartsWith("_") = True Then
			Return Format(New Date(2005, CInt(p_Value.Substring(1)), 1), "yyyy")
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' Creates the box for one group and sizes it. Along the axis direction the box is this
	''' header's size plus the sizes of the next Span-1 visible headers. Across the axis it is the
	''' level's size plus the sizes of the further levels it spans. Colors, font and text are then
	''' applied, and the box becomes the header's LastHeaderBox.
	''' </summary>
	Private Sub AddNewHeadersBoxes(p_Group As VSCubeHeaderGroup)
		Dim NewBox As VSCubeHeaderBox = New VSCubeHeaderBox(p_Group)
		Dim BoxSize As VSCubeHeaderBox
		Dim i As Integer
		Dim header As VSCubeHeader
		' BoxSize is the same object as NewBox, so sizes written through it land on the stored
		' box.
		BoxSize = NewBox
		If _Axis.Dimension = eCubeDimension.Row Then
			BoxSize.TextAlignment = StringAlignment.Near
			BoxSize.LineAlignment = StringAlignment.Near
			' On the row axis the width runs across levels. A group spanning levels adds the
			' widths of the levels after its Index, up to level 2.
			BoxSize.Width = _Axis.Level(p_Group.LevelIndex).Width
			BoxSize.AcrossLevels_Span = p_Group.Span_AcrossLevels
			If p_Group.Span_AcrossLevels > 1 Then
				For i = p_Group.Index + 1 To 2
					BoxSize.Width += _Axis.Level(i).Width
				Next
			End If
			' Worked example: Span 3 and VisibleIndex 5 add the heights of the visible headers at
			' 6 and 7. A header that is not found adds nothing.
			BoxSize.Height = Me._Height
			If p_Group.Span > 1 Then
				For i = 2 To p_Group.Span
					header = _Axis.FindHeaderByVisibleIndex(Me._VisibleIndex + i - 1)
					If header Is Nothing = False Then
						BoxSize.Height += header.Height
					End If
				Next
			End If
		Else
			BoxSize.TextAlignment = StringAlignment.Center
			BoxSize.LineAlignment = StringAlignment.Center
			' On the column axis the height runs across levels. A subgroup takes its sublevel's
			' height; the other groups take the level height.
			If p_Group.IsSubGroup = True Then
				BoxSize.Height = _Axis.Level(p_Group.LevelIndex).SubLevel(p_Group.Index).Height
			Else
				BoxSize.Height = _Axis.Level(p_Group.LevelIndex).Height
			End If
			BoxSize.AcrossLevels_Span = p_Group.Span_AcrossLevels
			'Span_AcrossLevels
			If p_Group.Span_AcrossLevels > 1 Then
				' A group spanning levels adds the heights of the following levels, or of the
				' following sublevels of the same level when it is a subgroup.
				For i = p_Group.Index + 1 To p_Group.Index + p_Group.Span_AcrossLevels - 1
					If p_Group.IsSubGroup = True Then
						BoxSize.Height += Me._Axis.Level(p_Group.LevelIndex).SubLevel(i).Height
					Else
						BoxSize.Height += Me._Axis.Level(i).Height
					End If
				Next
			End If
			' The width grows by the widths of the next Span-1 visible headers, mirroring the row
			' height rule above.
			BoxSize.Width = Me._Width
			If p_Group.Span > 1 Then
				For i = 2 To p_Group.Span
					header = _Axis.FindHeaderByVisibleIndex(Me._VisibleIndex + i - 1)
					If header Is Nothing = False Then
						BoxSize.Width += header.Width
					End If
				Next
			End If
		End If
		' Colors are taken from the source header when one is set, so a copied header looks like
		' its origin.
		If Me._SourceIndex > -1 Then
			_Axis.Headers(Me._SourceIndex).Set_Color_Box(NewBox, p_Group)
		Else
			Set_Color_Box(NewBox, p_Group)
		End If
		BoxSize.Font = _Axis.Level(p_Group.LevelIndex).Style.Font
		BoxSize.Text = p_Group.Text
		p_Group.Box = NewBox
		Me.LastHeaderBox = NewBox
		' A subgroup also records its box on the parent group, which BuildBoxes uses to attach the
		' parent's tooltip.
		If p_Group.IsSubGroup = True Then
			p_Group.GroupParent.LastSubGroupBox = NewBox
		End If
	End Sub

	''' <summary>
	''' Turns this header into a calc header. It stores a clone of the calc at the given level and
	''' copies the name, style, score visibility and cell width. When the calc has an operator, it
	''' also fills the missing operand codes from this header's keys.
	''' </summary>
	Private Sub Set_Calc_Infos(p_Calc As VSCubeCalc, p_CalcIndex As Integer)
		_IsCalc = True
		Dim tmpOperand As VSCubeOperand
		Dim checkCalc As VSCubeCalc
		Dim sOperator As String

		Me._Calc = CType(p_Calc.Clone(), VSCubeCalc)
		Me._Calc.Level = p_CalcIndex
		_MeasureCubeName = Me._Calc.MeasureCubeName
		_Style = Me._Calc.Style
		_Score_Visible = Me._Calc.ScoreVisible
		_CellWidth = Me._Calc.CellWidth
		sOperator = Me._Calc.Operat
		' With an empty operator the method returns here, so the operands are left as cloned and
		' the Visible check below is skipped.
		If sOperator = "" Then
			Return
		End If
		checkCalc = Me._Calc
		' Each operand is read out, filled in, and assigned back, so the calc holds the filled
		' operand even if the property returns a copy.
		tmpOperand = checkCalc.OperandA
		Set_Calc_OperandInfos(tmpOperand)
		checkCalc.OperandA = tmpOperand

		checkCalc = Me._Calc
		tmpOperand = checkCalc.OperandB
		Set_Calc_OperandInfos(tmpOperand)
		checkCalc.OperandB = tmpOperand

		If Me._Calc.Visible = False Then
			Me._Visible = False
		End If
	End Sub

	''' <summary>
	''' Sets the Text of one group in the collection. A group with SplitLevelIndex -1 gets its own
	''' key's full label. A split group gets one segment of the label of the group at
	''' SplitLevelIndex. Row labels join lines with a space; column labels join them with a line
	''' break.
	''' </summary>
	Private Sub BuildTitleValues(ByVal p_Collection As List(Of VSCubeHeaderGroup), ByVal p_Index As Integer, ByVal p_TitleDisplay As eCubeTitleDisplay, ByVal p_FlagDates As Boolean)
		Dim LineBreak As String
		Dim SegmentText As String
		Dim MinIndex As Integer
		Dim SegmentIndex As Integer
		Dim IsLastSegment As Boolean
		SegmentIndex = -1
		If _Axis.Dimension = eCubeDimension.Row Then
			LineBreak = " "
		Else
			LineBreak = vbNewLine
		End If
		MinIndex = p_Collection.Item(p_Index).SplitLevelIndex
		If MinIndex = -1 Then
			p_Collection.Item(p_Index).Text = p_Collection.Item(p_Index).Key.GetLabel(p_TitleDisplay, p_FlagDates, LineBreak)
			Return
		End If
		' Worked example: if items 1 and 2 both have SplitLevelIndex 1, item 2 gets segment 1 of
		' item 1's label. That segment is marked last when item 2 is the final item or item 3 is
		' not split.
		SegmentIndex = p_Index - MinIndex
		If p_Index = p_Collection.Count - 1 Then
			IsLastSegment = True
		Else
			IsLastSegment = p_Collection.Item(p_Index + 1).SplitLevelIndex = -1
		End If
		SegmentText = p_Collection.Item(MinIndex).Key.GetLabelSegment(p_TitleDisplay, p_FlagDates, LineBreak, SegmentIndex, IsLastSegment)
		p_Collection.Item(p_Index).Text = SegmentText
	End Sub

	''' <summary>
	''' Places a box at the top-left of its level cell. p_rowIndex is the rank of the level among
	''' the shown levels, counted from the axis's first shown level. The offset is therefore the
	''' width (rows) or height (columns) of the levels shown before it.
	''' </summary>
	Private Sub DrawColumn_Header_Box(ByVal x_Box As VSCubeBox, ByVal p_groupIndex As Integer, ByVal p_rowIndex As Integer)
		If Me._Axis.Dimension = eCubeDimension.Row Then
			x_Box.X = Me._Axis.X
			Select Case p_groupIndex
				Case 1
					' Level 1 at rank 1 means level 0 is shown before it.
					If p_rowIndex = 1 Then
						x_Box.X += _Axis.Cube.RowAxisLevel(0).Width
					End If
				Case 2
					' Level 2 at rank 1 has only level 1 before it, because level 0 is not shown;
					' at rank 2 both level 0 and level 1 come before it.
					If p_rowIndex = 1 Then
						x_Box.X += _Axis.Cube.RowAxisLevel(1).Width
					ElseIf p_rowIndex = 2 Then
						x_Box.X += _Axis.Cube.RowAxisLevel(0).Width
						x_Box.X += _Axis.Cube.RowAxisLevel(1).Width
					End If
			End Select
			' Along the axis the row position comes from this header's Y, which ResetLayout sets.
			x_Box.Y = Me._Axis.Y + Me.Y
		Else
			x_Box.X = Me._Axis.X + Me._X
			x_Box.Y = Me._Axis.Y
			Select Case p_groupIndex
				Case 1
					If p_rowIndex = 1 Then
						x_Box.Y += _Axis.Cube.ColumnAxisLevel(0).Height
					End If
				Case 2
					If p_rowIndex = 1 Then
						x_Box.Y += _Axis.Cube.ColumnAxisLevel(1).Height
					ElseIf p_rowIndex = 2 Then
						x_Box.Y += _Axis.Cube.ColumnAxisLevel(0).Height
						x_Box.Y += _Axis.Cube.ColumnAxisLevel(1).Height
					End If
			End Select
		End If
	End Sub

	''' <summary>
	''' Gives a box the level's colors, unless this is a level calc at or above the group's level;
	''' in that case the header's own style colors are used. The border is set to black in every
	''' case.
	''' </summary>
	Public Sub Set_Color_Box(ByRef p_Box As VSCubeHeaderBox, ByRef p_Group As VSCubeHeaderGroup)
		Dim LevelStyle As VSCubeStyle

		' Groups at levels before the calc's own level still look like ordinary level cells.
		If Me._IsLevelCalc = False OrElse Me._Calc.Level > p_Group.LevelIndex Then
			' For subgroups on axes with two levels or fewer, the style level is chosen by the
			' alternation rules in Set_Default_Style_Box.
			If p_Group.IsSubGroup = True AndAlso _Axis.NbLevels <= 2 Then
				Me.Set_Default_Style_Box(p_Group)
				LevelStyle = _Axis.Level(p_Group.StyleLevelIndex).Style
			ElseIf p_Group.LevelIndex = 1 AndAlso _Axis.Dimension = eCubeDimension.Row AndAlso _Axis.NbLevels = 2 AndAlso _Axis.Level(2).IsMeasure = True Then
				LevelStyle = _Axis.Level(0).Style
			Else
				LevelStyle = _Axis.Level(p_Group.LevelIndex).Style
			End If
			p_Box.BackColor = LevelStyle.BackColor
			' A filtered level shows its text in blue to signal the filter.
			If _Axis.Level(p_Group.LevelIndex).IsFiltered = False Then
				p_Box.ForeColor = LevelStyle.ForeColor
			Else
				p_Box.ForeColor = Color.Blue
			End If
		Else
			p_Box.ForeColor = Me._Style.ForeColor
			p_Box.BackColor = Me._Style.BackColor
		End If
		p_Box.BorderColor = Color.Black
	End Sub

	''' <summary>
	''' Chooses StyleLevelIndex (1 or 2, or 0 on a single-level axis) for a subgroup, using
	''' AlternateColorSwitch on axis level 2. That switch is shared by every header on the axis, so
	''' the order of calls decides the alternation.
	''' </summary>
	Private Sub Set_Default_Style_Box(ByRef p_Group As VSCubeHeaderGroup)
		Dim _F_Alternate As Boolean
		Dim _F_Init As Boolean
		Dim _F_First As Boolean
		Dim _SubLevelGroup As VSCubeHeaderGroup
		Dim i As Integer
		Dim _SubLevelCount As Integer
		_F_First = False
		_F_Alternate = False
		_F_Init = False
		' With a single sublevel, every call flips the switch and then takes 2 or 1 from it.
		If Me._Axis.Level(2).NbSubLevels = 1 Then
			_F_Alternate = True
		ElseIf p_Group.Index = 0 Then
			_F_First = True
		ElseIf p_Group.Index = 1 Then
			' A blank second subgroup continues the box above it: it copies the style of the first
			' group of subgroup 0's box, or falls back to 1. It spreads that choice to subgroups 2
			' onward and resets the switch, so the next labelled entry starts the alternation
			' again.
			If String.IsNullOrWhiteSpace(p_Group.Text) = True Then
				_F_Init = True
				_SubLevelGroup = p_Group.GroupParent.SubGroup(0).GetFirstGroupOfBox
				If _SubLevelGroup Is Nothing = False AndAlso _SubLevelGroup.StyleLevelIndex <> -1 Then
					p_Group.StyleLevelIndex = _SubLevelGroup.StyleLevelIndex
				Else
					p_Group.StyleLevelIndex = 1
				End If
				_SubLevelCount = p_Group.GroupParent.SubGroup.Count - 1
				For i = 2 To _SubLevelCount
					p_Group.GroupParent.SubGroup(i).StyleLevelIndex = p_Group.StyleLevelIndex
				Next
				Me._Axis.Level(2).AlternateColorSwitch = False
			Else
				_F_Alternate = True
			End If
		ElseIf p_Group.StyleLevelIndex > -1 Then
			_F_Init = True
		End If
		If _F_Alternate = True Then
			Me._Axis.Level(2).AlternateColorSwitch = Not Me._Axis.Level(2).AlternateColorSwitch
		End If
		If _F_Init = True Then
			Return
		End If
		If _F_First = True Then
			If Me._Axis.NbLevels = 1 Then
				p_Group.StyleLevelIndex = 0
				Return
			Else
				p_Group.StyleLevelIndex = 1
				Return
			End If
		End If
		' Otherwise the current switch picks the style without flipping it: True gives 2, False
		' gives 1.
		p_Group.StyleLevelIndex = CInt(IIf(Me._Axis.Level(2).AlternateColorSwitch, 2, 1))
	End Sub

	''' <summary>
	''' Builds the label text of all three groups. A group with subgroups gets each subgroup's text,
	''' and those texts are appended to the group's current Text joined by "_". For example, "A" and
	''' "B" on an empty group give "A_B".
	''' </summary>
	Public Sub Build_TextToWrite()
		Dim j As Integer
		Dim eTitleDisplay As eCubeTitleDisplay
		Dim Flag_DateFormat As Boolean
		For i As Integer = 0 To 2
			' Valorisation du libellé
			Flag_DateFormat = Me._IsCalc = False AndAlso _Axis.Level(i).DisplayFieldName.Length > 0
			eTitleDisplay = _Axis.Level(i).TitleDisplay
			If Me.List_Header(i).SubGroup.Count > 0 Then
				For j = 0 To Me.List_Header(i).SubGroup.Count - 1
					BuildTitleValues(Me.List_Header(i).SubGroup, j, eTitleDisplay, Flag_DateFormat)
					If Me.List_Header(i).Text.Length > 0 Then
						Me.List_Header(i).Text += "_"
					End If
					Me.List_Header(i).Text += Me.List_Header(i).SubGroup.Item(j).Text
				Next
			Else
				BuildTitleValues(Me.List_Header, i, eTitleDisplay, Flag_DateFormat)
			End If
		Next
	End Sub

	''' <summary>
	''' Both indices are assigned together by the axis; SetVisibleIndex changes only the visible
	''' one.
	''' </summary>
	Friend Sub SetIndices(p_Index As Integer, p_VisibleIndex As Integer)
		_Index = p_Index
		_VisibleIndex = p_VisibleIndex
	End Sub

	Friend Sub SetVisibleIndex(p_VisibleIndex As Integer)
		_VisibleIndex = p_VisibleIndex
	End Sub

	''' <summary>
	''' Fills an operand's empty level codes from this header's group keys, but only for the levels
	''' other than the calc's own level. A level calc puts "_" in the levels after its own. A code
	''' that is already set is kept. A calc level outside 0 to 2 changes nothing.
	''' </summary>
	Private Sub Set_Calc_OperandInfos(ByRef p_operand As VSCubeOperand)
		Select Case Me._Calc.Level
			Case 0
				If _IsLevelCalc = True Then
					p_operand.OperandCode1 = "_"
					p_operand.OperandCode2 = "_"
				Else
					If p_operand.OperandCode1.Length = 0 Then
						p_operand.OperandCode1 = Me.List_Header.Item(1).Key.Code
					End If
					If p_operand.OperandCode2.Length = 0 Then
						p_operand.OperandCode2 = Me.List_Header.Item(2).Key.Code
					End If
				End If
			Case 1
				If p_operand.OperandCode0.Length = 0 Then
					p_operand.OperandCode0 = Me.List_Header.Item(0).Key.Code
				End If
				If _IsLevelCalc = True Then
					p_operand.OperandCode2 = "_"
				Else
					If p_operand.OperandCode2.Length = 0 Then
						p_operand.OperandCode2 = Me.List_Header.Item(2).Key.Code
					End If
				End If
			Case 2
				If p_operand.OperandCode0.Length = 0 Then
					p_operand.OperandCode0 = Me.List_Header.Item(0).Key.Code
				End If
				If p_operand.OperandCode1.Length = 0 Then
					p_operand.OperandCode1 = Me.List_Header.Item(1).Key.Code
				End If
		End Select
	End Sub

	''' <summary>
	''' Links each operand to a header on the axis. Each header whose three level codes equal the
	''' operand's three codes gets its column key stored as the operand's ExtraCode. When several
	''' headers match, the last match wins; with no match, ExtraCode keeps its previous value. All
	''' headers need their keys set before this runs.
	''' </summary>
	Friend Sub MatchCalcOperands()
		Dim iHeaderIndex As Integer
		If Me._Calc Is Nothing = False Then
			For iHeaderIndex = 0 To _Axis.Count - 1
				If _Axis(iHeaderIndex).Group(0).Key.Code = Me._Calc.OperandA.OperandCode0 And _Axis(iHeaderIndex).Group(1).Key.Code = Me._Calc.OperandA.OperandCode1 And _Axis(iHeaderIndex).Group(2).Key.Code = Me._Calc.OperandA.OperandCode2 Then
					Me._Calc.OperandA.ExtraCode = _Axis(iHeaderIndex).GetDataColumnKey()
				End If
				If _Axis(iHeaderIndex).Group(0).Key.Code = Me._Calc.OperandB.OperandCode0 And _Axis(iHeaderIndex).Group(1).Key.Code = Me._Calc.OperandB.OperandCode1 And _Axis(iHeaderIndex).Group(2).Key.Code = Me._Calc.OperandB.OperandCode2 Then
					Me._Calc.OperandB.ExtraCode = _Axis(iHeaderIndex).GetDataColumnKey()
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Creates boxes only for groups (or subgroups) with Span above 0. A zero span means an earlier
	''' header's box already covers this cell.
	''' </summary>
	Friend Sub BuildBoxes()
		For i As Integer = 0 To 2
			If Me.List_Header.Item(i).SubGroup.Count > 0 Then
				For j As Integer = 0 To Me.List_Header.Item(i).SubGroup.Count - 1
					If Me.List_Header.Item(i).SubGroup.Item(j).Span > 0 Then
						Me.AddNewHeadersBoxes(Me.List_Header.Item(i).SubGroup.Item(j))
					End If
				Next
				' The group's tooltip goes on the last subgroup box built for that level.
				If Me.List_Header.Item(i).LastSubGroupBox Is Nothing = False Then
					Me.List_Header.Item(i).LastSubGroupBox.ToolTipText = Me.List_Header.Item(i).ToolTipText
				End If
			ElseIf Me.List_Header.Item(i).Span > 0 Then
				Me.AddNewHeadersBoxes(Me.List_Header.Item(i))
				Me.List_Header.Item(i).Box.ToolTipText = Me.List_Header.Item(i).ToolTipText
			End If
		Next
	End Sub

	Friend Sub ClearHighlights()
		Me._Highlight_NegativeMax.Clear()
		Me._Highlight_NegativeMin.Clear()
		Me._Highlight_PositiveMax.Clear()
		Me._Highlight_PositiveMin.Clear()
	End Sub

#Region " Get Header "

	''' <summary>
	''' Returns the labels of levels p_FirstLevelIndex to p_LastLevelIndex, optionally skipping
	''' measure levels. A calc whose code is "levelQUAL" returns only its name.
	''' </summary>
	Public Function GetLabelFromGroup(p_FirstLevelIndex As Integer, p_LastLevelIndex As Integer, p_flag_IgnorerMesures As Boolean) As List(Of String)
		Dim List_Label As New List(Of String)
		Dim i As Integer
		If Me.IsCalc = True Then
			If Me._Calc.CalcCode = "levelQUAL" Then
				List_Label.Add(Me._Calc.CalcName)
				Return List_Label
			End If
		End If
		For i = p_FirstLevelIndex To p_LastLevelIndex
			If p_flag_IgnorerMesures = False OrElse Me._Axis.Level(i).IsMeasure = False Then
				List_Label.Add(Me.List_Header(i).Key.GetLabel())
			End If
		Next
		Return List_Label
	End Function
#End Region

#Region " Get Infos "
	''' <summary>
	''' Builds a multi-line text dump of the indices, key, box texts, spans, line counts, box sizes,
	''' expression and calc details, with lines separated by vbCr.
	''' </summary>
	Public Function GetDebugInfos() As String
		Dim Return_String As String
		Dim [sub](2) As String
		Dim [sub2](2) As String
		Return_String = ""
		Return_String += StrDup(30, "=") & vbCr
		Return_String += vbTab & "Index=" & Me._Index & ", Key=" & Me.GetDataColumnKey() & vbCr
		For i As Integer = 0 To 2
			' Entries of sub are filled only for groups without subgroups; the others stay Nothing
			' and concatenate as empty text.
			If Me.List_Header(i).SubGroup.Count = 0 Then
				If Me.List_Header(i).Span > 0 AndAlso Not Me.List_Header(i).Box Is Nothing Then
					[sub](i) = Me.List_Header(i).Box.Text.Replace(vbCr, ";")
				Else
					[sub](i) = ""
				End If
			End If
		Next
		Return_String += vbTab & "Visible=" & [sub](0) & ";" & [sub](1) & ";" & [sub](2) & ", Visible=" & Me._Visible & vbCr
		For i As Integer = 0 To 2
			If Me.List_Header(i).SubGroup.Count > 0 Then
				' This loop reads subgroups 0 to 2, so it expects at least three subgroups
				' whenever a level has any.
				For j As Integer = 0 To 2
					If Me.List_Header(i).SubGroup.Item(j).Span > 0 AndAlso Not Me.List_Header(i).SubGroup.Item(j).Box Is Nothing Then
						[sub2](j) = Me.List_Header(i).SubGroup.Item(j).Box.Text.Replace(vbCr, ";")
					Else
						[sub2](j) = ""
					End If
				Next
				Return_String += vbTab & "Sub(" & i & "): " & [sub2](0) & ";" & [sub2](1) & ";" & [sub2](2) & vbCr
			End If
		Next
		Return_String += vbTab & "Spans=" & Me.List_Header(0).Span & ";" & Me.List_Header(1).Span & ";" & Me.List_Header(2).Span & vbCr
		Return_String += vbTab & "Spans_C=" & Me.List_Header(0).Span_AcrossLevels & ";" & Me.List_Header(1).Span_AcrossLevels & ";" & Me.List_Header(2).Span_AcrossLevels & vbCr
		Return_String += vbTab & "NbLines=" & Me.List_Header(0).NbLines & ";" & Me.List_Header(1).NbLines & ";" & Me.List_Header(2).NbLines & vbCr
		For i As Integer = 0 To 2
			If Me.List_Header(i).SubGroup.Count > 0 Then
				Return_String += vbTab & "Sub.Spans(" & i & "): "
				For j As Integer = 0 To _Axis.Level(i).NbSubLevels - 1
					Return_String += Me.List_Header(i).SubGroup.Item(j).Span & ";"
				Next
				Return_String += vbCr
				Return_String += vbTab & "Sub.Spans_C(" & i & "): "
				For j As Integer = 0 To _Axis.Level(i).NbSubLevels - 1
					Return_String += Me.List_Header(i).SubGroup.Item(j).Span_AcrossLevels & ";"
				Next
				Return_String += vbCr
				Return_String += vbTab & "Sub.NbLines(" & i & "): "
				For j As Integer = 0 To _Axis.Level(i).NbSubLevels - 1
					Return_String += Me.List_Header(i).SubGroup.Item(j).NbLines & ";"
				Next
				Return_String += vbCr
			End If
		Next
		For i As Integer = 0 To 2
			If Me.List_Header(i).SubGroup.Count > 0 Then
				For j As Integer = 0 To 2
					If Me.List_Header(i).SubGroup.Item(j).Span > 0 AndAlso Not Me.List_Header(i).SubGroup.Item(j).Box Is Nothing Then
						Return_String += vbTab & "Width(" & i & ", " & j & ")=" & Me.List_Header(i).SubGroup.Item(j).Box.Width & ";" & Me.List_Header(i).SubGroup.Item(j).Box.Height
					End If
				Next
			Else
				If Me.List_Header(i).Span > 0 AndAlso Not Me.List_Header(i).Box Is Nothing Then
					Return_String += vbTab & "Width(" & i & ")=" & Me.List_Header(i).Box.Width & ";" & Me.List_Header(i).Box.Height
				End If
			End If
		Next
		Return_String += vbCr
		If Me._Expression.Length > 0 Then
			Return_String += vbTab & "Expression=" & Me._Expression & vbCr
		End If
		If Me._IsCalc = True Then
			Return_String += Me._Calc.GetDebugInfos()
		End If
		Return Return_String
	End Function

#End Region

#Region " Get "
	Public ReadOnly Property Index() As Integer
		Get
			Return Me._Index
		End Get
	End Property

	''' <summary>
	''' Default indexer: header(i) returns the group for level i, 0 to 2.
	''' </summary>
	Default Public ReadOnly Property Items(ByVal i As Integer) As VSCubeHeaderGroup
		Get
			Return Me.List_Header(i)
		End Get
	End Property

	Public ReadOnly Property Group() As List(Of VSCubeHeaderGroup)
		Get
			Return Me.List_Header
		End Get
	End Property

	Public ReadOnly Property ColumnKey() As String
		Get
			Return Me.GetDataColumnKey()
		End Get
	End Property

	Public Property Expression() As String
		Get
			Return Me._Expression
		End Get
		Set(value As String)
			Me._Expression = value
		End Set
	End Property

	Public Property LastBox() As VSCubeHeaderBox
		Get
			Return Me.LastHeaderBox
		End Get
		Set(ByVal Value As VSCubeHeaderBox)
			Me.LastHeaderBox = Value
		End Set
	End Property

	Public ReadOnly Property Axis() As VSCubeAxis
		Get
			Return Me._Axis
		End Get
	End Property

	Public ReadOnly Property VisibleIndex() As Integer
		Get
			Return Me._VisibleIndex
		End Get
	End Property

	Public Property Visible() As Boolean
		Get
			Return Me._Visible
		End Get
		Set(ByVal Value As Boolean)
			Me._Visible = Value
		End Set
	End Property

	Public Property SourceIndex() As Integer
		Get
			Return Me._SourceIndex
		End Get
		Set(ByVal Value As Integer)
			Me._SourceIndex = Value
		End Set
	End Property

	Public Property CellHeight() As Integer
		Get
			Return Me._CellHeight
		End Get
		Set(ByVal Value As Integer)
			Me._CellHeight = Value
		End Set
	End Property

	Public Property CellWidth() As Integer
		Get
			Return Me._CellWidth
		End Get
		Set(ByVal Value As Integer)
			Me._CellWidth = Value
		End Set
	End Property

	Public Property X() As Integer
		Get
			Return Me._X
		End Get
		Set(ByVal Value As Integer)
			Me._X = Value
		End Set
	End Property

	Public Property Y() As Integer
		Get
			Return Me._Y
		End Get
		Set(ByVal Value As Integer)
			Me._Y = Value
		End Set
	End Property

	Public Property Height() As Integer
		Get
			Return Me._Height
		End Get
		Set(ByVal Value As Integer)
			Me._Height = Value
		End Set
	End Property

	Public Property Width() As Integer
		Get
			Return Me._Width
		End Get
		Set(ByVal Value As Integer)
			Me._Width = Value
		End Set
	End Property

	Public ReadOnly Property IsCalc() As Boolean
		Get
			Return _IsCalc
		End Get
	End Property

	Public ReadOnly Property IsLevelCalc() As Boolean
		Get
			Return Me._IsLevelCalc
		End Get
	End Property

	''' <summary>
	''' True only for calcs set up through RefreshCalc, or through ApplyDuplicatedCalc with a calc
	''' that must be duplicated.
	''' </summary>
	Public ReadOnly Property IsMeasureCalc() As Boolean
		Get
			Return Me._IsCalc = True AndAlso Me._IsLevelCalc = False
		End Get
	End Property

	Public ReadOnly Property IsRanking() As Boolean
		Get
			Return Me._IsCalc = True AndAlso Me._Calc.IsRanking = True
		End Get
	End Property

	Public ReadOnly Property Calc() As VSCubeCalc
		Get
			Return Me._Calc
		End Get
	End Property

	Public ReadOnly Property MeasureCubeName() As String
		Get
			Return Me._MeasureCubeName
		End Get
	End Property

	Public Property Style() As VSCubeStyle
		Get
			Return _Style
		End Get
		Set(ByVal Value As VSCubeStyle)
			_Style = Value
		End Set
	End Property

	Public Property Score() As VSCubeScore
		Get
			Return _Score
		End Get
		Set(ByVal Value As VSCubeScore)
			_Score = Value
		End Set
	End Property

	Public Property ScoreProgressionIndex() As Integer
		Get
			Return Me._Score_Progression_Index
		End Get
		Set(ByVal Value As Integer)
			Me._Score_Progression_Index = Value
		End Set
	End Property

	Public Property ScoreVisible() As Boolean
		Get
			Return Me._Score_Visible
		End Get
		Set(ByVal Value As Boolean)
			Me._Score_Visible = Value
		End Set
	End Property

	Public Property Highlight_NegativeMin() As Hashtable
		Get
			Return Me._Highlight_NegativeMin
		End Get
		Set(ByVal Value As Hashtable)
			Me._Highlight_NegativeMin = Value
		End Set
	End Property

	Public Property Highlight_NegativeMax() As Hashtable
		Get
			Return Me._Highlight_NegativeMax
		End Get
		Set(ByVal Value As Hashtable)
			Me._Highlight_NegativeMax = Value
		End Set
	End Property

	Public Property Highlight_PositiveMin() As Hashtable
		Get
			Return Me._Highlight_PositiveMin
		End Get
		Set(ByVal Value As Hashtable)
			Me._Highlight_PositiveMin = Value
		End Set
	End Property

	Public Property Highlight_PositiveMax() As Hashtable
		Get
			Return Me._Highlight_PositiveMax
		End Get
		Set(ByVal Value As Hashtable)
			Me._Highlight_PositiveMax = Value
		End Set
	End Property

	Public Property Highlight_IsEqualized() As Boolean
		Get
			Return Me._Highlight_IsEqualized
		End Get
		Set(ByVal Value As Boolean)
			Me._Highlight_IsEqualized = Value
		End Set
	End Property

#End Region

	''' <summary>
	''' A calc that is not marked for duplication makes this a level calc. The flag is set before
	''' Set_Calc_Infos because the operand filling reads it.
	''' </summary>
	Friend Sub ApplyDuplicatedCalc(p_calc As VSCubeCalc, p_Calc_Level As Integer)
		If p_calc.MustBeDuplicated = False Then
			_IsLevelCalc = True
		End If
		Set_Calc_Infos(p_calc, p_Calc_Level)
	End Sub

	''' <summary>
	''' Reapplies a calc and keeps the current level-calc flag.
	''' </summary>
	Friend Sub RefreshCalc(p_calc As VSCubeCalc, p_Calc_Level As Integer)
		Set_Calc_Infos(p_calc, p_Calc_Level)
	End Sub

	''' <summary>
	''' Puts a measure on level p_Level: its key, long name as tooltip, cell width, and clones of
	''' its style and score, so later edits on this header do not reach the measure. A hidden
	''' measure hides the header; a visible one never makes it visible again. Nothing is changed
	''' when the measure is Nothing.
	''' </summary>
	Friend Sub ApplyMeasure(p_CubeMeasure As VSCubeMeasure, p_Level As Integer)
		If p_CubeMeasure Is Nothing = False Then
			_MeasureCubeName = p_CubeMeasure.Key.Code
			Me.List_Header.Item(p_Level).SetNewKey(p_CubeMeasure.Key)
			Me.List_Header.Item(p_Level).ToolTipText = p_CubeMeasure.LongName
			Me._Style = CType(p_CubeMeasure.Style.Clone(), VSCubeStyle)
			Me._Score = CType(p_CubeMeasure.Score.Clone(), VSCubeScore)
			Me._CellWidth = p_CubeMeasure.CellWidth
			If p_CubeMeasure.Visible = False Then
				Me._Visible = False
			End If
		End If
	End Sub

	Friend Sub ApplyMeasureStyle(p_CubeMeasure As VSCubeMeasure, p_Level As Integer, p_IsCalc As Boolean)
		If p_CubeMeasure Is Nothing = False Then
			_MeasureCubeName = p_CubeMeasure.Key.Code
			Me.List_Header.Item(p_Level).SetNewKey(p_CubeMeasure.Key)
			' The style is replaced only for calc headers, using the calc's style when the measure
			' is itself a calc.
			If p_IsCalc = True Then
				If p_CubeMeasure.IsCalc Then
					Me._Style = CType(p_CubeMeasure.Calc.Style.Clone(), VSCubeStyle)
				Else
					Me._Style = CType(p_CubeMeasure.Style.Clone(), VSCubeStyle)
				End If
			End If
			If p_CubeMeasure.Visible = False Then
				Me._Visible = False
			End If
		End If
	End Sub

	Friend Sub CopyMeasureStyleAndScore(ByVal p_UnRelatedMeasure As VSCubeMeasure)
		Me._Style = CType(p_UnRelatedMeasure.Style.Clone(), VSCubeStyle)
		Me._Score = CType(p_UnRelatedMeasure.Score.Clone(), VSCubeScore)
	End Sub

	''' <summary>
	''' Joins the three level codes with "_", e.g. "A_B_C". MatchCalcOperands stores this value as
	''' an operand's ExtraCode.
	''' </summary>
	Public Function GetDataColumnKey() As String
		Return Me.List_Header.Item(0).Key.Code & "_" & Me.List_Header.Item(1).Key.Code & "_" & Me.List_Header.Item(2).Key.Code
	End Function

	Public Function GetDataColumnKey_ForExpression() As String
		Return CalreVo.Kernel.DatasetTools.PrepareColumnName(Me.GetDataColumnKey())
	End Function

	Public Function GetDataRowKey() As String()
		Return {Me.List_Header.Item(0).Key.Code, Me.List_Header.Item(1).Key.Code, Me.List_Header.Item(2).Key.Code}
	End Function

	''' <summary>
	''' Measure levels contribute an empty code but keep their separator, so positions stay fixed: a
	''' measure on level 1 gives "A__C".
	''' </summary>
	Public Function GetDataColumnKey_WithoutMeasure() As String
		Dim k As Integer
		Dim return_key As String = ""
		For k = 0 To 2
			If k > 0 Then
				return_key &= "_"
			End If
			If Me._Axis.Level(k).IsMeasure = False Then
				return_key &= Me.List_Header(k).Key.Code
			End If
		Next
		Return return_key
	End Function

	''' <summary>
	''' Walks back from this header to the nearest header whose group at p_LevelIndex has a span,
	''' which is the header owning the box that covers this one. It returns Nothing when no header
	''' is found or when this is a level 0 calc asked about level 1.
	''' </summary>
	Public Function GetFirstHeaderOfBox(ByVal p_LevelIndex As Integer) As VSCubeHeader
		Dim i As Integer
		Dim ReturnHeader As VSCubeHeader = Nothing
		If Me.IsCalc = True Then
			If Me._Calc.Level = 0 AndAlso p_LevelIndex = 1 Then
				Return Nothing
			End If
		End If
		For i = Me._Index To 0 Step -1
			If _Axis(i).Group(p_LevelIndex).Span > 0 Then
				ReturnHeader = _Axis(i)
				Exit For
			End If
		Next
		Return ReturnHeader
	End Function

	''' <summary>
	''' Asks each group in level order and returns the first box found, or Nothing.
	''' </summary>
	Friend Function FindBox(ByVal p_LevelIndex As Integer, ByVal p_RowIndex As Integer) As VSCubeHeaderBox
		Dim FoundBox As VSCubeHeaderBox = Nothing
		For Each h As VSCubeHeaderGroup In Me.List_Header
			FoundBox = h.FindBox(p_LevelIndex, p_RowIndex)
			If FoundBox Is Nothing = False Then
				Return FoundBox
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Both bounds are inclusive, so a point on the shared edge of two boxes matches the first
	''' header tested.
	''' </summary>
	Friend Function HitTestX(ByVal x As Integer) As Integer
		If Me.LastHeaderBox Is Nothing = False Then
			If x >= LastHeaderBox.Rect.Left And x <= Me.LastHeaderBox.Rect.Right Then
				Return Me._Index
			End If
		End If
		Return -1
	End Function

	Friend Function HitTestY(ByVal y As Integer) As Integer
		If Me.LastHeaderBox Is Nothing = False Then
			If y >= LastHeaderBox.Rect.Top And y <= Me.LastHeaderBox.Rect.Bottom Then
				Return Me._Index
			End If
		End If
		Return -1
	End Function

	''' <summary>
	''' Recomputes the style and the position of the header before boxes are built. Hidden headers
	''' collapse to zero size.
	''' </summary>
	Friend Sub ResetLayout()
		If Me._Visible = False Then
			'Important pour le calage du TOTAL LEFT ligne par ligne
			Me._X = 0
			Me._Y = 0
			Me._Height = 0
			Me._Width = 0
			Me._CellHeight = 0
			Me._CellWidth = 0
			Return
		End If

		' A copied header takes its source's colors and font into its own style object.
		If Me._SourceIndex > -1 AndAlso Me._Axis.Headers(Me._SourceIndex).Style Is Nothing = False Then
			Me._Style.BackColor = Me._Axis.Headers(Me._SourceIndex).Style.BackColor
			Me._Style.ForeColor = Me._Axis.Headers(Me._SourceIndex).Style.ForeColor
			Me._Style.Font = Me._Axis.Headers(Me._SourceIndex).Style.Font
		Else
			' A level calc without its own colors uses the cube's sum colors when it sits on the
			' first shown level (3 - NbLevels). Otherwise it uses the colors of the level above.
			' For example, with two levels, a calc on level 1 gets the sum colors and a calc on
			' level 2 gets level 1's colors.
			If Me._IsLevelCalc = True AndAlso Me._Calc.Style.IsColorSet = False Then
				If Me._Calc.Level = 3 - Me._Axis.NbLevels Then
					Me._Style.BackColor = Me._Axis.Cube.SumBackColor
					Me._Style.ForeColor = Me._Axis.Cube.SumForeColor
				Else
					Me._Style.BackColor = Me._Axis.Level(Me._Calc.Level - 1).Style.BackColor
					Me._Style.ForeColor = Me._Axis.Level(Me._Calc.Level - 1).Style.ForeColor
				End If
			End If
			If Me._IsCalc = True AndAlso Me._Calc.Style.IsFontSet = False Then
				Me._Style.Font = Me._Axis.Level(Me._Calc.Level).Style.Font
			End If
		End If
		If Not Me._Style Is Nothing Then
			Me._Style.Format.Set_FormatString()
		End If
		' The position comes from the axis's current Height (rows) or Width (columns), so the
		' result depends on when this is called relative to changes of those totals.
		If Me._Axis.Dimension = eCubeDimension.Row Then
			Me._X = 0
			Me._Y = Me._Axis.Height
			Me._Width = Me._Axis.Width
			Me._Height = Me._CellHeight
		Else
			Me._X = Me._Axis.Width
			Me._Y = 0
			Me._Width = Me._CellWidth
			Me._Height = Me._Axis.Height
		End If
	End Sub

#Region " Draw and print on page "
	''' <summary>
	''' Draws the header's boxes for the shown levels. LevelRank counts shown levels from 0 and
	''' gives DrawColumn_Header_Box its offsets. The last subgroup uses border mask 15 and the
	''' others use 7. Selection is cleared before each box is drawn.
	''' </summary>
	Public Sub Draw(ByVal g As System.Drawing.Graphics)
		Dim LevelRank As Integer
		Dim i As Integer
		Dim J As Integer
		LevelRank = -1
		If Me._Visible = False Then Return
		For J = _Axis.FirstLevelndex To 2
			LevelRank += 1
			If Me.List_Header(J).SubGroup.Count > 0 Then
				For i = 0 To Me.List_Header(J).SubGroup.Count - 1
					If Me.List_Header(J).SubGroup(i).Span > 0 Then
						DrawSubGroup_Header_Box(Me.List_Header(J).SubGroup(i).Box, J, LevelRank, i)
						Me.List_Header(J).SubGroup(i).Box.Selected = False
						If i = Me.List_Header(J).SubGroup.Count - 1 Then
							Me.List_Header(J).SubGroup(i).Box.BorderVisible = 15
						Else
							Me.List_Header(J).SubGroup(i).Box.BorderVisible = 7
						End If
						If i > 0 Then
							' A blank subgroup after the first has its Left border flag flipped
							' with Xor.
							If String.IsNullOrWhiteSpace(Me.List_Header(J).SubGroup(i).Text) = True Then
								Me.List_Header(J).SubGroup(i).Box.BorderVisible = Me.List_Header(J).SubGroup(i).Box.BorderVisible Xor eCubeSide.Left
							End If
						End If
						Me.List_Header(J).SubGroup(i).Box.Draw(g)
					End If
				Next
			Else
				If Me.List_Header(J).Span > 0 Then
					DrawColumn_Header_Box(Me.List_Header(J).Box, J, LevelRank)
					If _Axis.Dimension = eCubeDimension.Row Then
						If J = 2 Then
							Me.List_Header(J).Box.BorderVisible = 15
						Else
							Me.List_Header(J).Box.BorderVisible = 7
						End If
						' On the row axis, a level calc's own cell, when not on the first shown
						' level, has its Left flag flipped too.
						If J > Me._Axis.FirstLevelndex Then
							If Me._IsLevelCalc = True AndAlso Me._Calc.Level = J Then
								Me.List_Header(J).Box.BorderVisible = Me.List_Header(J).Box.BorderVisible Xor eCubeSide.Left
							End If
						End If
					End If
					Me.List_Header(J).Box.Selected = False
					Me.List_Header(J).Box.Draw(g)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Prints the header's column boxes. Each box is moved right by the width taken by the
	''' row-header titles, printed, and moved back, so the screen layout is unchanged. For example,
	''' OffsetY 10 and three row levels give a 30 shift.
	''' </summary>
	Public Sub PrintColumn(g As Graphics, p_Origin As Point)
		Dim LevelRank As Integer = -1
		If Me._Visible = False Then Return
		Dim HeadersTitlesOffset As Integer = Me._Axis.Cube.OffsetY * Me._Axis.Cube.RowAxis.NbLevels
		For J As Integer = _Axis.FirstLevelndex To 2
			LevelRank += 1
			If Me.List_Header(J).SubGroup.Count > 0 Then
				For i As Integer = 0 To Me.List_Header(J).SubGroup.Count - 1
					If Me.List_Header(J).SubGroup(i).Span > 0 Then
						DrawSubGroup_Header_Box(Me.List_Header(J).SubGroup(i).Box, J, LevelRank, i)
						Me.List_Header(J).SubGroup(i).Box.X += HeadersTitlesOffset
						Me.List_Header(J).SubGroup(i).Box.Selected = False
						Me.List_Header(J).SubGroup(i).Box.Print(g, p_Origin, 0)
						Me.List_Header(J).SubGroup(i).Box.X -= HeadersTitlesOffset
					End If
				Next
			Else
				If Me.List_Header(J).Span > 0 Then
					DrawColumn_Header_Box(Me.List_Header(J).Box, J, LevelRank)
					Me.List_Header(J).Box.X += HeadersTitlesOffset
					Me.List_Header(J).Box.Selected = False
					Me.List_Header(J).Box.Print(g, p_Origin, 0)
					Me.List_Header(J).Box.X -= HeadersTitlesOffset
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Prints one row header on a page covering rows p_From_Index to p_To_Index. The origin is
	''' raised by the height of the rows on earlier pages. Each shown level is indented by a further
	''' OffsetY, including levels with no box.
	''' </summary>
	Public Sub PrintRow(g As Graphics, p_Origin As Point, ByVal p_From_Index As Integer, ByVal p_To_Index As Integer)
		Dim Origin As Point
		Dim RowSpan As Integer
		Dim BoxOffset As Integer
		Dim HeadersTitlesOffset As Integer = 0
		Dim YOffset As Integer = Me._CellHeight * p_From_Index
		If Me._Visible = True Then
			For J As Integer = (3 - Me._Axis.NbLevels) To 2
				If Me.List_Header(J).Span > 0 Then
					Me.List_Header(J).Box.Selected = False
					BoxOffset = 0
					' For levels 0 and 1, a box running past the page's last row is cloned into
					' the axis's HeaderBoxes for the next page. It gets the leftover height and
					' its end row is recorded. Worked example: CellHeight 20, Index 8, Span 5
					' gives RowSpan 12. With p_To_Index 10, BoxOffset is 40, and the clone's Y
					' moves by +60 then −220.
					If J < 2 Then
						RowSpan = Me._Index + Me.List_Header(J).Span - 1
						If RowSpan > p_To_Index Then
							Me._Axis.HeaderBoxes(J) = CType(Me.List_Header(J).Box.Clone, VSCubeHeaderBox)
							Me._Axis.BoxRowEnds(J) = RowSpan
							BoxOffset = Me._CellHeight * (RowSpan - p_To_Index)
							Me._Axis.HeaderBoxes(J).Height = BoxOffset
							Me._Axis.HeaderBoxes(J).X += HeadersTitlesOffset
							Me._Axis.HeaderBoxes(J).Y += Me._CellHeight * (p_To_Index - Me._Index + 1)
							Me._Axis.HeaderBoxes(J).Y -= Me._CellHeight * (p_To_Index + 1)
						End If
					End If
					Origin = New Point(p_Origin.X + HeadersTitlesOffset, p_Origin.Y - YOffset)
					Me.List_Header(J).Box.Print(g, Origin, BoxOffset)
				End If
				HeadersTitlesOffset += Me._Axis.Cube.OffsetY
			Next
		End If
	End Sub
#End Region

	''' <summary>
	''' Widens the level, never narrowing it, so this header's label plus OffsetX fits. For example,
	''' a measured width of 87.2 rounds up to 88 before OffsetX is added.
	''' </summary>
	Friend Sub MeasureLevelWidth(ByRef p_Level As VSCubeAxisLevel, ByRef g As Graphics)
		Dim CalcGroupName As String
		Dim CalcGroupNameSize As SizeF
		Dim CalcGroupNameWidth As Integer
		CalcGroupName = Me.List_Header(p_Level.Index).Key.GetLabel(p_Level.TitleDisplay, p_Level.DisplayFieldName.Length > 0, "")
		CalcGroupNameSize = g.MeasureString(CalcGroupName, p_Level.Style.Font)
		CalcGroupNameWidth = Convert.ToInt32(Math.Ceiling(CDbl(CalcGroupNameSize.Width))) + Me._Axis.Cube.OffsetX
		If CalcGroupNameWidth > p_Level.Width Then
			p_Level.Width = CalcGroupNameWidth
		End If
	End Sub
	''' <summary>
	''' Largeur d'un en-tête calculé qui s'étend sur plusieurs niveaux : son libellé doit tenir dans
	''' la somme des largeurs des niveaux couverts ; sinon le dernier niveau couvert s'élargit.
	''' </summary>
	Friend Sub MeasureCalcLevelWidth(ByRef p_Levels() As VSCubeAxisLevel, ByVal p_LevelIndex As Integer, ByRef g As Graphics)
		' A span of 0 counts as 1, and the last covered level is capped at 2. For example, level 1
		' with span 3 ends at level 2; a 150 label over widths 60 and 70 widens level 2 by 20.
		Dim LastLevelIndex As Integer = Math.Min(2, p_LevelIndex + Math.Max(1, Me.List_Header(p_LevelIndex).Span_AcrossLevels) - 1)
		Dim Label As String = Me.List_Header(p_LevelIndex).Key.GetLabel(p_Levels(p_LevelIndex).TitleDisplay, False, "")
		Dim LabelWidth As Integer = Convert.ToInt32(Math.Ceiling(CDbl(g.MeasureString(Label, p_Levels(p_LevelIndex).Style.Font).Width))) + Me._Axis.Cube.OffsetX
		Dim AvailableWidth As Integer = 0
		For i As Integer = p_LevelIndex To LastLevelIndex
			AvailableWidth += p_Levels(i).Width
		Next
		If LabelWidth > AvailableWidth Then
			p_Levels(LastLevelIndex).Width += LabelWidth - AvailableWidth
		End If
	End Sub

	''' <summary>Place la boîte d'un sous-groupe : celle du niveau, décalée des sous-niveaux qui la précèdent.</summary>
	Private Sub DrawSubGroup_Header_Box(ByVal x_Box As VSCubeBox, ByVal p_groupIndex As Integer, ByVal p_rowIndex As Integer, ByVal p_SubIndex As Integer)
		DrawColumn_Header_Box(x_Box, p_groupIndex, p_rowIndex)
		' Only Y is shifted, whatever the axis. For example, subgroup 2 moves down by the heights
		' of sublevels 0 and 1.
		For i As Integer = 0 To p_SubIndex - 1
			x_Box.Y += Me._Axis.Level(p_groupIndex).SubLevel(i).Height
		Next
	End Sub
End Class
