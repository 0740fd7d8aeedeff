Option Explicit On 

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ReflexClient.Common

''' <summary>
''' A rectangular box that paints itself: a fill, then either a 3-pixel selection border or a
''' 1-pixel border on the sides chosen by BorderVisible. Position and size live in one Rectangle
''' field, which the X, Y, Width and Height properties edit in place. Copy and Clone carry over all
''' seven fields.
''' </summary>
Public Class VSCubeBox
	Implements ICloneable, System.IDisposable
	'Positionnement de la box

	Private mFRec As Rectangle = New Rectangle(0, 0, 150, 50)  'Coordonnees et dimensions de la box, coordonnees absolues (modifie par le drawing de la grille)
	Private mBSelected As Boolean = False					  'Flag si l'objet a ete selectionne par le user (bordure plus epaisse et forme de poignees sur les cotes) 

	'Couleur du fond et de la bordure
	Private mClrBack As Color = Color.White
	Private mClrBorder As Color = Color.Black					'Couleur de la bordure des cellules de la grille
	Private mClrBorderSelected As Color = Color.Blue			'Couleur de la bordure quand selectionne
	Private mClrContainerBack As Color = Color.White			'Couleur de fond du container

	''' <summary>
	''' Defaults to every side, so a new box gets a full rectangle border unless its border color
	''' equals its back color.
	''' </summary>
	Private mBorderVisible As eCubeSide = eCubeSide.All
	Public Sub New()
	End Sub

#Region "IDisposable Support"
	''' <summary>
	''' Holds nothing to release; brushes and pens are created and disposed inside Draw.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		' Pas de ressources à disposer
	End Sub
#End Region

	''' <summary>
	''' Copies every field through the source's properties. Rect is a Rectangle structure, so the
	''' box gets its own rectangle value.
	''' </summary>
	Public Overridable Sub Copy(p_Source As VSCubeBox)
		mFRec = p_Source.Rect
		mBSelected = p_Source.Selected
		mClrBack = p_Source.BackColor
		mClrBorder = p_Source.BorderColor
		mClrBorderSelected = p_Source.SelectedBorderColor
		mClrContainerBack = p_Source.ContainerBackColor
		mBorderVisible = p_Source.BorderVisible
	End Sub
	''' <summary>
	''' The result is always a plain VSCubeBox, whatever the runtime type of Me, and carries only
	''' the fields Copy sets.
	''' </summary>
	Public Overridable Function Clone() As Object Implements ICloneable.Clone
		Dim Result = New VSCubeBox()
		Result.Copy(Me)
		Return Result
	End Function
	Public Property SelectedBorderColor As Color
		Get
			Return mClrBorderSelected
		End Get
		Set(value As Color)
			mClrBorderSelected = value
		End Set
	End Property

	''' <summary>
	''' The getter returns a copy of the Rectangle structure, so assigning to a member of the
	''' returned value cannot reach the box. Set Rect as a whole, or use X, Y, Width and Height.
	''' </summary>
	Public Property Rect As Rectangle
           Get
               Return mFRec
           End Get
           Set(value As Rectangle)
               mFRec = value
           End Set
       End Property

       ''' <summary>
       ''' Grows the box by 7 pixels on every side: a box at (0,0) sized 150 x 50 gives a selection
       ''' area at (-7,-7) sized 164 x 64.
       ''' </summary>
       Public ReadOnly Property SelectionRect() As Rectangle
           Get
               Return Rectangle.Inflate(mFRec, 7, 7)
           End Get

       End Property

       ''' <summary>
       ''' These setters work because mFRec is a field, so the change lands in the box's own
       ''' rectangle.
       ''' </summary>
       Public Property X As Integer
           Get
               Return mFRec.X
           End Get
           Set(value As Integer)
               mFRec.X = value
           End Set
       End Property
       Public Property Y As Integer
           Get
               Return mFRec.Y
           End Get
           Set(value As Integer)
               mFRec.Y = value
           End Set
       End Property
       Public Property Width As Integer
           Get
               Return mFRec.Width
           End Get
           Set(value As Integer)
               mFRec.Width = value
           End Set
       End Property
       Public Property Height As Integer
           Get
               Return mFRec.Height
           End Get
           Set(value As Integer)
               mFRec.Height = value
           End Set
       End Property

       Public Property BackColor() As Color
           Get
               Return mClrBack
           End Get
           Set(value As Color)
               mClrBack = value
           End Set
       End Property
       Public Property ContainerBackColor() As Color
           Get
               Return mClrContainerBack
           End Get
           Set(value As Color)
               mClrContainerBack = value
           End Set
       End Property
       Public Property BorderColor() As Color
           Get
               Return mClrBorder
           End Get
           Set(value As Color)
               mClrBorder = value
           End Set
       End Property
       Public Property BorderVisible As eCubeSide
           Get
               Return mBorderVisible
           End Get
           Set(value As eCubeSide)
               mBorderVisible = value
           End Set
       End Property

       Public Property Selected() As Boolean
           Get
               Return mBSelected
           End Get
           Set(value As Boolean)
               mBSelected = value
           End Set
       End Property

       ''' <summary>
       ''' The fill is drawn first so the border lies on top of it.
       ''' </summary>
       Public Overridable Sub Draw(g As Graphics)
           Dim brush As SolidBrush
           Dim Rec As Rectangle
           Dim pen As Pen

           brush = New SolidBrush(mClrBack)
           Try
               g.FillRectangle(brush, mFRec)
           Finally
               If brush IsNot Nothing Then brush.Dispose()
           End Try

           ' A selected box always gets the full 3-pixel border, ignoring BorderVisible and the
           ' border-color test below. Rec is built with the same position and size as mFRec.
           If mBSelected Then
               Rec = New Rectangle
               Rec.X = mFRec.X
               Rec.Y = mFRec.Y
               Rec.Width = mFRec.Width
               Rec.Height = mFRec.Height

               pen = New Pen(mClrBorderSelected, 3)
               Try
                   g.DrawRectangle(pen, Rec)
               Finally
                   If pen IsNot Nothing Then pen.Dispose()
               End Try

           Else
               ' Color.Equals also compares how each color was made, so a named color and the same
               ' ARGB value built from numbers count as different, and the border is still drawn.
               If mClrBorder.Equals(mClrBack) = False Then
                   ' A value of zero means no side is selected, so no pen is created.
                   If mBorderVisible <> 0 Then

                       pen = New Pen(mClrBorder, 1)
                       Try
                           ' Exactly All draws one rectangle, and any other mix draws one line per
                           ' flag. The lines use Right and Bottom as DrawRectangle does, so a box
                           ' at (0,0) sized 150 x 50 gets its right line at x = 150 and its bottom
                           ' line at y = 50.
                           If mBorderVisible = eCubeSide.All Then
                               g.DrawRectangle(pen, mFRec)
                           Else
                               If mBorderVisible.HasFlag(eCubeSide.Left) Then
                                   g.DrawLine(pen, New Point(mFRec.Left, mFRec.Top), New Point(mFRec.Left, mFRec.Bottom))
                               End If
                               If mBorderVisible.HasFlag(eCubeSide.Top) Then
                                   g.DrawLine(pen, New Point(mFRec.Left, mFRec.Top), New Point(mFRec.Right, mFRec.Top))
                               End If
                               If mBorderVisible.HasFlag(eCubeSide.Right) Then
                                   g.DrawLine(pen, New Point(mFRec.Right, mFRec.Top), New Point(mFRec.Right, mFRec.Bottom))
                               End If
                               If mBorderVisible.HasFlag(eCubeSide.Bottom) Then
                                   g.DrawLine(pen, New Point(mFRec.Left, mFRec.Bottom), New Point(mFRec.Right, mFRec.Bottom))
                               End If
                           End If
                       Finally
                           If pen IsNot Nothing Then pen.Dispose()
                       End Try
                   End If
               End If
           End If
       End Sub


End Class

''' <summary>
''' One calculation of the cube: code, display name, field name, wanted codes, group names,
''' operator, two operands, a style and display flags. The constructor gives every string a starting
''' value and creates the operands and the style, so none of these starts as Nothing. Copy and Clone
''' duplicate a calc, taking the operands and style through their own Clone methods.
''' </summary>
Public Class VSCubeCalc
	Implements ICloneable
	Private mStrCCode As String			   'Code (if reference) unique de la formule (peut servir de lien avec les rapports)
	Private mStrName As String			   'Nom d'affichage de l'axe ou la mesure
	Private mStrUpFieldName As String      'Nom de l'attribut technique contenant la valeur
	Private mStrWantedCode0 As String	   'Code (unique) de l'element 0 ex: E0001
	Private mStrWantedCode1 As String	   'Code (unique) de l'element 1 ex: E0005
	''' <summary>
	''' Backs GroupName0, and mStrExpr1 backs GroupName1.
	''' </summary>
	Private mStrExpr0 As String
	Private mStrExpr1 As String
	Private mStrMeasCubeName As String
	Private mStrOperat As String		   'Operateur mathematique
	Private mStrExpression As String       'Ancienne formule, uniquement pour retro-compatibilite
	''' <summary>
	''' Stored as given; nothing in this class checks its range.
	''' </summary>
	Private mIntLevel As Integer
	Private mOperandA As VSCubeOperand
	Private mOperandB As VSCubeOperand
	Private mTheStyle As VSCubeStyle
	Private mBScoreVisible As Boolean
       Private mBHighlightVisible As Boolean
       Private mStrHighlightGroup As String
	Private mBIsPriorityFormat As Boolean
	''' <summary>
	''' Starts True. BuildHeaderRow adds a calc with this flag off without merging it into the
	''' previous heading.
	''' </summary>
	Private mBVisible As Boolean
	''' <summary>
	''' Starts at -1.
	''' </summary>
	Private mCellWidth As Integer
	Private mIsTotal As Boolean												'Flag indiquant si la ligne est un total (ex: total des hommes et total des femmes)
	Private mMustBeDuplicated As Boolean
	Private mStyleMustBeDuplicated As Boolean
	Private mOperandCumExists As Boolean
	''' <summary>
	''' Starts True.
	''' </summary>
	Private mIsVisibleInGraph As Boolean

	Public Sub New()
		mOperandA = New VSCubeOperand
		mOperandB = New VSCubeOperand
		mStrCCode = ""
		mStrName = ""
		mStrUpFieldName = ""
		mStrWantedCode0 = ""
		mStrWantedCode1 = ""
		mStrExpr0 = ""
		mStrExpr1 = ""
		mStrOperat = ""
		mStrExpression = ""
		mStrMeasCubeName = ""
		mIntLevel = 0
		mStrHighlightGroup = ""
		mTheStyle = New VSCubeStyle
		mBIsPriorityFormat = False
		mBScoreVisible = False
		mBHighlightVisible = False
		mStrHighlightGroup = ""
		mBVisible = True
		mCellWidth = -1
		mIsTotal = False
		mMustBeDuplicated = False
		mStyleMustBeDuplicated = False
		mOperandCumExists = False
		mIsVisibleInGraph = True
	End Sub

	Public Property Visible As Boolean
		Get
			Return mBVisible
		End Get
		Set(value As Boolean)
			mBVisible = value
		End Set
	End Property

	Public Property CalcCode() As String
		Get
			Return mStrCCode
		End Get
		Set(value As String)
			mStrCCode = value
		End Set
	End Property

	Public Property CalcName() As String

		Get
			Return (mStrName)
		End Get
		Set(value As String)
			mStrName = (value)
		End Set
	End Property

	Public Property UpFieldName As String
		Get
			Return mStrUpFieldName
		End Get
		Set(value As String)
			' Trimmed on the way in. A Nothing value makes .Trim throw, and the same holds for
			' WantedCode0, WantedCode1 and both group names.
			mStrUpFieldName = value.Trim
		End Set
	End Property

	Public Property WantedCode0 As String
		Get
			Return mStrWantedCode0
		End Get
		Set(value As String)
			mStrWantedCode0 = value.Trim
		End Set
	End Property

	Public Property WantedCode1 As String
		Get
			Return mStrWantedCode1
		End Get
		Set(value As String)
			mStrWantedCode1 = value.Trim
		End Set
	End Property

	Friend Property GroupName0 As String
		Get
			Return mStrExpr0
		End Get
		Set(value As String)
			mStrExpr0 = value.Trim
		End Set
	End Property

	Friend Property GroupName1 As String
		Get
			Return mStrExpr1
		End Get
		Set(value As String)
			mStrExpr1 = value.Trim
		End Set
	End Property


	''' <summary>
	''' Stored untrimmed, so the exact comparisons in IsRanking and in the SUM/AVG tests see any
	''' surrounding spaces or lower case.
	''' </summary>
	Public Property Operat As String

		Get
			Return (mStrOperat)
		End Get
		Set(value As String)
			mStrOperat = (value)
		End Set
	End Property

	Public Property Expression() As String

		Get
			Return (mStrExpression)
		End Get
		Set(value As String)
			mStrExpression = (value)
		End Set
	End Property


	Public Property Level As Integer

		Get
			Return mIntLevel
		End Get
		Set(value As Integer)
			mIntLevel = value
		End Set
	End Property

	Public Property OperandA As VSCubeOperand
		Get
			Return mOperandA
		End Get
		Set(value As VSCubeOperand)
			mOperandA = value
		End Set
	End Property

	Public Property OperandB As VSCubeOperand
		Get
			Return mOperandB
		End Get
		Set(value As VSCubeOperand)
			mOperandB = value
		End Set
	End Property

	Public Property Style As VSCubeStyle
		Get
			Return mTheStyle
		End Get
		Set(value As VSCubeStyle)
			mTheStyle = value
		End Set
	End Property

	Public Property ScoreVisible As Boolean
		Get
			Return mBScoreVisible
		End Get
		Set(value As Boolean)
			mBScoreVisible = value

		End Set
	End Property


	Public Property HighlightVisible As Boolean
		Get
			Return mBHighlightVisible
		End Get
		Set(value As Boolean)
			mBHighlightVisible = value

		End Set
	End Property
	Public Property HighlightGroup As String

		Get
			Return (mStrHighlightGroup)
		End Get
		Set(value As String)
			mStrHighlightGroup = (value)
		End Set
	End Property

	Public Property MeasureCubeName() As String
		Get
			Return mStrMeasCubeName
		End Get
		Set(value As String)
			mStrMeasCubeName = value
		End Set
	End Property


	Public Property IsPriorityFormat() As Boolean
		Get
			Return mBIsPriorityFormat
		End Get
		Set(value As Boolean)
			mBIsPriorityFormat = value
		End Set
	End Property
	Public Property CellWidth() As Integer
		Get
			Return mCellWidth
		End Get
		Set(value As Integer)
			mCellWidth = value
		End Set
	End Property

	Public Property IsTotal As Boolean
		Get
			Return mIsTotal
		End Get
		Set(value As Boolean)
			mIsTotal = value
		End Set
	End Property

	'Return True if the Calc is a Report Total.
	Public ReadOnly Property IsReportTotal As Boolean
		Get
			' Requires the total flag as well as the field-name test below; a calc with IsTotal
			' False is never a report total.
			If mIsTotal Then
				If mStrUpFieldName = "" OrElse mStrUpFieldName = "" Then
					Return True
				End If
			End If
			Return False
		End Get
	End Property

	Public ReadOnly Property IsRanking As Boolean
		Get
			' An exact, case-sensitive match on the untrimmed operator.
			Return mStrOperat = "RANK"
		End Get
	End Property

	Public Property MustBeDuplicated As Boolean
		Get
			Return mMustBeDuplicated
		End Get
		Set(value As Boolean)
			mMustBeDuplicated = value
		End Set
	End Property
	Public Property StyleMustBeDuplicated As Boolean
		Get
			Return mStyleMustBeDuplicated
		End Get
		Set(value As Boolean)
			mStyleMustBeDuplicated = value
		End Set
	End Property

	Public Property OperandCumExists As Boolean
		Get
			Return mOperandCumExists
		End Get
		Set(value As Boolean)
			mOperandCumExists = value
		End Set
	End Property

	Public Property IsVisibleInGraph As Boolean
		Get
			Return mIsVisibleInGraph
		End Get
		Set(value As Boolean)
			mIsVisibleInGraph = value
		End Set
	End Property

	''' <summary>Nom du calcul en deux segments : le premier, puis le reste (segments séparés comme dans VSCubeKey).</summary>
	Public Function Get_CalcName_2Segments() As String()
		' Splits at the first separator only, into at most two parts, so later separators stay in
		' the second part: A, sep, B, sep, C gives A and "B sep C". A name without the separator,
		' including an empty one, comes back with an empty second part. The result therefore
		' always has two items, which callers index as 0 and 1.
		Dim Segments() As String = mStrName.Split(New String() {VSCubeKey.SegmentSeparator}, 2, StringSplitOptions.None)
		If Segments.Length = 1 Then Return New String() {Segments(0), ""}
		Return Segments
	End Function

	Public Function GetDebugInfos() As String
		' Each line starts with a tab and ends with vbCr only; the operands' WantedCode values are
		' joined with semicolons.
		Dim Result As String = vbTab & "<Calc>" & mStrCCode & " " & mStrName & vbCr
		Result &= vbTab & "UpFieldName=" & mStrUpFieldName & ", Level=" & mIntLevel & ", Operat=" & mStrOperat & ", Expression=" & mStrExpression & vbCr
		Result &= vbTab & "OperandA=" & String.Join(";", mOperandA.WantedCode) & ", OperandB=" & String.Join(";", mOperandB.WantedCode) & vbCr
		Result &= vbTab & "MeasureCubeName=" & mStrMeasCubeName & ", Visible=" & mBVisible & ", IsTotal=" & mIsTotal & vbCr
		Return Result
	End Function

#Region "ICloneable"
	''' <summary>
	''' Plain values and strings are assigned from the source's getters, while the operands and
	''' style go through their own Clone methods instead of being shared by assignment. Fields are
	''' written directly, so the Trim in the setters is not run again.
	''' </summary>
	Public Overridable Sub Copy(p_Source As VSCubeCalc)

		Me.mStrCCode = p_Source.CalcCode
		Me.mStrName = p_Source.CalcName
		Me.mStrUpFieldName = p_Source.UpFieldName
		Me.mStrWantedCode0 = p_Source.WantedCode0
		Me.mStrWantedCode1 = p_Source.WantedCode1
		Me.mStrExpr0 = p_Source.GroupName0
		Me.mStrExpr1 = p_Source.GroupName1
		Me.mStrMeasCubeName = p_Source.MeasureCubeName
		Me.mStrOperat = p_Source.Operat
		Me.mStrExpression = p_Source.Expression
		Me.mIntLevel = p_Source.Level
		Me.mOperandA = CType(p_Source.OperandA.Clone, VSCubeOperand)
		Me.mOperandB = CType(p_Source.OperandB.Clone, VSCubeOperand)
		Me.mTheStyle = CType(p_Source.Style.Clone, VSCubeStyle)
		Me.mBScoreVisible = p_Source.ScoreVisible

           Me.mBHighlightVisible = p_Source.HighlightVisible
           Me.mStrHighlightGroup = p_Source.HighlightGroup
           
		Me.mBIsPriorityFormat = p_Source.IsPriorityFormat
		Me.mBVisible = p_Source.Visible
		Me.mCellWidth = p_Source.CellWidth
		Me.mIsTotal = p_Source.IsTotal
		Me.mMustBeDuplicated = p_Source.MustBeDuplicated
		Me.mStyleMustBeDuplicated = p_Source.StyleMustBeDuplicated
		mOperandCumExists = p_Source.OperandCumExists
		mIsVisibleInGraph = p_Source.IsVisibleInGraph

	End Sub

	''' <summary>
	''' Returns a new VSCubeCalc filled by Copy, whatever the runtime type of Me.
	''' </summary>
	Public Overridable Function Clone() As Object Implements ICloneable.Clone
		Dim cbCopy As New VSCubeCalc
		cbCopy.Copy(Me)
		Return cbCopy
	End Function
#End Region
End Class
