' Holds the settings and layout state of one level on a cube axis: its field names, title mode,
' style, filter key, and a three-slot sort state. The constructor fills the sort arrays through
' InitializeSortState and zeroes the sizes through RefreshSubLevels. SetLevelMode rebuilds the
' sub-level list. ComputeLayoutHeights turns line counts and font height into pixel heights,
' falling back to the cube's CellHeight. AppendSortExpression and BuildSortDescriptor turn the
' sort and line state into strings from StringCipher.zd pieces, indexing the three sort slots and
' the first NbSubLevels entries of SubLevel.
Option Strict On
Option Explicit On

Imports ReflexClient.Common

Public Class VSCubeAxisLevel

	''' <summary>
	''' Back-reference used only to read CellHeight when no height can be computed from line counts.
	''' </summary>
	Private _cube As VSCube
	Private _dimension As eCubeDimension
	Private _index As Integer

	Private _fieldName As String
	Private _displayFieldName As String
	Private _longName As String
	Private _titleDisplay As eCubeTitleDisplay
	Private _sortDataColumnKey As String
	''' <summary>
	''' Three slots, index 0 to 2; InitializeSortState, BuildSortDescriptor and GetSortKeyCode all
	''' index exactly these three.
	''' </summary>
	Private _sortValue(2) As String
	Private _sortKey() As VSCubeKey
	Private _requiredKeys As List(Of VSCubeKey)
	''' <summary>
	''' Exposed as DefaultKey rather than under its own name.
	''' </summary>
	Private _filter As VSCubeKey
	Private _style As VSCubeStyle
	Private _descendingSort As Boolean
	Private _isFilterable As Boolean
	Private _isFiltered As Boolean
	Private _alternateColorSwitch As Boolean
	Private _nbLines As Integer
	Private _width As Integer
	Private _height As Integer
	Private _isScoreGroup As Boolean


	Private _topRows As Integer
	Private _splitOtherKeys As Boolean
	Private _nbSubLevels As Integer
	Private _subLevel As List(Of VSCubeAxisSubLevel)

	Public Sub New(ByVal p_Cube As VSCube, ByVal p_Dimension As eCubeDimension, ByVal p_Index As Integer)
		' Sizes the key array to three slots before InitializeSortState writes into slots 0 to 2;
		' without it that loop would fail on a Nothing array.
		ReDim _sortKey(2)
		_cube = p_Cube
		_dimension = p_Dimension
		_index = p_Index
		_fieldName = ""
		_displayFieldName = ""
		_longName = ""
		_titleDisplay = eCubeTitleDisplay.Name
		_filter = New VSCubeKey
		_style = New VSCubeStyle
		_subLevel = New List(Of VSCubeAxisSubLevel)
		_nbSubLevels = 0
		_alternateColorSwitch = False
		_isScoreGroup = True
		_isFilterable = False
		_isFiltered = False
		_topRows = 0
		_splitOtherKeys = False
		InitializeSortState()
		' With a new empty list this only zeroes width, height and line count.
		RefreshSubLevels()
	End Sub

	Public Property NbLines() As Integer
		Get
			Return _nbLines
		End Get
		Set(ByVal Value As Integer)
			_nbLines = Value
		End Set
	End Property

	Public ReadOnly Property Index() As Integer
		Get
			Return _index
		End Get
	End Property

	Public Property FieldName() As String
		Get
			Return _fieldName
		End Get
		Set(ByVal Value As String)
			_fieldName = Value
		End Set
	End Property

	Public Property DisplayFieldName() As String
		Get
			Return _displayFieldName
		End Get
		Set(ByVal Value As String)
			' Trim is called on the value, so assigning Nothing throws instead of storing an empty
			' name.
			_displayFieldName = Value.Trim
		End Set
	End Property

	Public Property LongName() As String
		Get
			Return _longName
		End Get
		Set(ByVal Value As String)
			_longName = Value
		End Set
	End Property

	Public Property TitleDisplay() As eCubeTitleDisplay
		Get
			Return _titleDisplay
		End Get
		Set(ByVal Value As eCubeTitleDisplay)
			_titleDisplay = Value
		End Set
	End Property

	Public Property SortDataColumnKey() As String
		Get
			Return _sortDataColumnKey
		End Get
		Set(ByVal Value As String)
			_sortDataColumnKey = Value
		End Set
	End Property

	Public Property SortValue() As String()
		Get
			' Hands out the internal array itself, so callers can change slots in place, while the
			' setter stores a clone of what it receives.
			Return _sortValue
		End Get
		Set(ByVal Value As String())
			' Only the array is cloned; AppendSortExpression and BuildSortDescriptor read slots 0
			' to 2, so an assigned array needs at least three elements.
			_sortValue = CType(Value.Clone(), String())
		End Set

	End Property

	Public Property SortKey() As VSCubeKey()
		Get
			Return _sortKey
		End Get
		Set(ByVal Value As VSCubeKey())
			' A shallow clone: the VSCubeKey objects are shared with the caller's array, only the
			' array is new.
			_sortKey = CType(Value.Clone(), VSCubeKey())
		End Set
	End Property

	Friend Property DefaultKey() As VSCubeKey
		Get
			Return _filter
		End Get
		Set(ByVal Value As VSCubeKey)
			_filter = Value
		End Set
	End Property

	Public Property DescendingSort() As Boolean
		Get
			Return _descendingSort
		End Get
		Set(ByVal Value As Boolean)
			_descendingSort = Value
		End Set
	End Property

	Public Property IsFilterable() As Boolean
		Get
			Return _isFilterable
		End Get
		Set(ByVal Value As Boolean)
			_isFilterable = Value
		End Set
	End Property

	Public Property IsFiltered() As Boolean
		Get
			Return _isFiltered
		End Get
		Set(ByVal Value As Boolean)
			_isFiltered = Value
		End Set
	End Property

	Public ReadOnly Property IsMeasure() As Boolean
		Get
			' Lowercases the field name before comparing it with a fixed decoded string, so the
			' test ignores case; a Nothing field name throws here.
			Return Me._fieldName.ToLower = StringCipher.zd("", 58227)
		End Get
	End Property

	Public Property AlternateColorSwitch() As Boolean
		Get
			Return _alternateColorSwitch
		End Get
		Set(ByVal Value As Boolean)
			_alternateColorSwitch = Value
		End Set
	End Property

	Public Property Style() As VSCubeStyle
		Get
			Return _style
		End Get
		Set(ByVal Value As VSCubeStyle)
			_style = Value
		End Set
	End Property

	Public Property Width() As Integer
		Get
			Return _width
		End Get
		Set(ByVal Value As Integer)
			_width = Value
		End Set
	End Property

	Public Property Height() As Integer
		Get
			Return _height
		End Get
		Set(ByVal Value As Integer)
			_height = Value
		End Set
	End Property


	Public Property RequiredKeys() As List(Of VSCubeKey)
		Get
			Return _requiredKeys
		End Get
		Set(ByVal Value As List(Of VSCubeKey))
			_requiredKeys = Value
		End Set
	End Property

	Public Property IsScoreGroup() As Boolean
		Get
			Return _isScoreGroup
		End Get
		Set(ByVal Value As Boolean)
			_isScoreGroup = Value
		End Set
	End Property

	Public Property TopRows() As Integer
		Get
			Return _topRows
		End Get
		Set(ByVal Value As Integer)
			_topRows = Value
		End Set
	End Property

	Public Property SplitOtherKeys() As Boolean
		Get
			Return _splitOtherKeys
		End Get
		Set(ByVal Value As Boolean)
			_splitOtherKeys = Value
		End Set
	End Property

	Public Property NbSubLevels() As Integer
		Get
			Return _nbSubLevels
		End Get
		Set(ByVal Value As Integer)
			_nbSubLevels = Value
		End Set
	End Property

	Public Property SubLevel() As List(Of VSCubeAxisSubLevel)
		Get
			Return _subLevel
		End Get
		Set(ByVal Value As List(Of VSCubeAxisSubLevel))
			_subLevel = Value
		End Set
	End Property

#Region "Method"

	Friend Sub InitializeSortState()
		_sortDataColumnKey = ""
		For i As Integer = 0 To 2
			_sortValue(i) = ""
			_sortKey(i) = New VSCubeKey
			_descendingSort = False
		Next i
		' Goes through the property setter, so any earlier RequiredKeys list is replaced, not
		' cleared.
		RequiredKeys = New List(Of VSCubeKey)
	End Sub

	''' <summary>Découpe le niveau en p_NbSubLevels sous-niveaux (libellés sur plusieurs lignes).</summary>
	Friend Sub SetLevelMode(ByVal p_NbSubLevels As Integer)
		' Replaces the list with p_NbSubLevels fresh sub-levels numbered from 0; zero or a
		' negative count leaves it empty. _nbSubLevels is left unchanged, and ComputeLayoutHeights
		' and BuildSortDescriptor read that count, not the list size.
		_subLevel = New List(Of VSCubeAxisSubLevel)
		For i As Integer = 0 To p_NbSubLevels - 1
			_subLevel.Add(New VSCubeAxisSubLevel(i))
		Next
	End Sub

	Friend Sub RefreshSubLevels()
		_width = 0
		_height = 0
		_nbLines = 0
		' Sizes are zeroed first, so a later ComputeLayoutHeights with no lines falls back to
		' CellHeight.
		For Each objSubLevel As VSCubeAxisSubLevel In _subLevel
			objSubLevel.Reset()
		Next objSubLevel
	End Sub

	'*****************************************************************************
	' ComputeLayoutHeights
	' Return: Nothing
	'*****************************************************************************
	Friend Sub ComputeLayoutHeights()
		Dim nbLines As Integer = _nbLines

		If nbLines > 0 Then
			' For example, a font height of 13 with 2 lines gives 26. The 4-pixel padding is then
			' added once with no sub-levels (30) or once per sub-level (3 sub-levels give 38).
			_height = _style.Font.Height * _nbLines

			If _nbSubLevels = 0 Then
				_height = _height + 4
			Else
				Me._height = Me._height + (4 * _nbSubLevels)
			End If
		End If

		If _nbSubLevels > 0 Then
			For Each objSubLevel As VSCubeAxisSubLevel In _subLevel
				' Sub-levels with zero lines keep whatever height they already have.
				If objSubLevel.NbLines > 0 Then
					objSubLevel.Height = _style.Font.Height * objSubLevel.NbLines
					Dim objSubLevelStyle As VSCubeAxisSubLevel = objSubLevel
					objSubLevelStyle.Height = objSubLevelStyle.Height + 4
				End If
			Next objSubLevel
		End If

		' Also covers the case where _nbLines is 0 and _height was zeroed by RefreshSubLevels.
		If _height = 0 Then
			_height = _cube.CellHeight
		End If

	End Sub

	'*****************************************************************************
	' AppendSortExpression
	' Return: Nothing
	'*****************************************************************************
	Friend Sub AppendSortExpression(ByRef sFieldName As String)
		Dim lenght As Integer = sFieldName.Length
		Dim i As Integer = 0
		' The decoded 57675 string is put before the new part only when sFieldName already holds
		' text, so the first level starts without it.
		If lenght > i Then
			sFieldName = sFieldName & StringCipher.zd("", 57675)
		End If

		Dim j As Integer = 0
		Dim maxLength As Integer = Me._sortDataColumnKey.Length

		' An explicit data-column key takes precedence over both field names.
		If maxLength > j Then
			sFieldName = sFieldName & _sortDataColumnKey
			If Me._descendingSort Then
				sFieldName = sFieldName & StringCipher.zd("", 61067)
			End If
		ElseIf _displayFieldName.Length > 0 AndAlso (_titleDisplay = eCubeTitleDisplay.Name OrElse _titleDisplay = eCubeTitleDisplay.NameAndCode) AndAlso Not _fieldName.ToLower.StartsWith(StringCipher.zd("", 59173)) Then
			sFieldName = sFieldName & _displayFieldName
			If Me._descendingSort Then
				sFieldName = sFieldName & StringCipher.zd("", 61067)
			End If
			sFieldName = sFieldName & StringCipher.zd("", 57675) & _fieldName
			If Me._descendingSort Then
				sFieldName = sFieldName & StringCipher.zd("", 61067)
			End If
		Else
			sFieldName = sFieldName & _fieldName
			If Me._descendingSort Then
				sFieldName = sFieldName & StringCipher.zd("", 61067)
			End If
		End If
	End Sub

	Public Function GetSortKeyCode() As String()
		' Builds a new array of the three key codes, so changing it does not touch _sortKey.
		Return (New String(2) {_sortKey(0).Code, _sortKey(1).Code, _sortKey(2).Code})
	End Function

	Friend Function BuildSortDescriptor() As String
		Dim grpNb As Integer
		Dim grpI As Integer
		Dim GroupingDimension As eCubeDimension : Dim TargetDimension As eCubeDimension

		Dim sKeyDefinition As String = ""
		GroupingDimension = Me._dimension
		TargetDimension = eCubeDimension.Row

		' Row levels describe their sort values and sort-key codes; any other dimension describes
		' its line counts instead.
		If GroupingDimension = TargetDimension Then

			' One segment carries the level index and the three sort values, and the next carries
			' the same index and the three key codes.
			sKeyDefinition = sKeyDefinition & StringCipher.zd("", 60764) & _index & StringCipher.zd("", 59568) & _sortValue(0) & StringCipher.zd("", 61789) & _sortValue(1) & StringCipher.zd("", 61789) & _sortValue(2) & StringCipher.zd("", 60037)

			sKeyDefinition = sKeyDefinition & StringCipher.zd("", 58214) & _index & StringCipher.zd("", 59568) & _sortKey(0).Code & StringCipher.zd("", 61789) & _sortKey(1).Code & StringCipher.zd("", 61789) & _sortKey(2).Code & StringCipher.zd("", 60037)
		Else

			' Carries the level index and the level's line count.
			sKeyDefinition = sKeyDefinition & StringCipher.zd("", 63547) & _index & StringCipher.zd("", 59568) & _nbLines

			If Me._nbSubLevels > 0 Then
				sKeyDefinition = sKeyDefinition & StringCipher.zd("", 59907)
				grpNb = _nbSubLevels - 1
				' With _nbSubLevels = 2 this runs for grpI 0 and 1, writing each index and its
				' NbLines. SubLevel must hold at least _nbSubLevels entries or indexing throws.
				For grpI = 0 To grpNb
					sKeyDefinition = sKeyDefinition & grpI & StringCipher.zd("", 63649) & _subLevel(grpI).NbLines & StringCipher.zd("", 58259)
				Next grpI
				sKeyDefinition = sKeyDefinition & StringCipher.zd("", 58347)
			End If

			' Both non-row forms end with the same closing piece that ends each row segment.
			sKeyDefinition = sKeyDefinition & StringCipher.zd("", 60037)
		End If

		Return sKeyDefinition
	End Function

#End Region


End Class
