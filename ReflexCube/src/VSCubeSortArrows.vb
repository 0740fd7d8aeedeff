' Draws up to three sort arrows, one per level, centred along the bottom of Rect. Each LevelSort
' flag chooses one arrow: 0 hides it, 1 selects one bitmap and any other non-zero value selects
' its pair, while NbLevels picks the bitmap set. Draw reads Rect, NbLevels and LevelSort, so all
' three are set before drawing.
Option Strict On
Option Explicit On
Imports System.Drawing


Public Class VSCubeSortArrows

	Private sortArrows() As SByte
	Private m_Rect As Rectangle
	Private m_NbLevels As Integer
	
    Public Sub New()
        MyBase.New()

        Dim index As Byte

        ReDim sortArrows(2)
        m_NbLevels = 0
        m_Rect = New Rectangle(0, 0, 0, 0)

        For index = 0 To 2
            sortArrows(index) = 0
        Next index
    End Sub

    Public Property LevelSort() As SByte()
        Get
            LevelSort = sortArrows
        End Get
        Set(ByVal Value As SByte())
            ' Replaces the array itself; Draw reads indices 0 to 2, so the new array needs at
            ' least three elements.
            sortArrows = Value
        End Set
    End Property

    Public Property Rect() As Rectangle
        Get
            Rect = m_Rect
        End Get
        Set(ByVal Value As Rectangle)
            m_Rect = Value
        End Set
    End Property

    Public Property NbLevels() As Integer
        Get
            Return m_NbLevels
        End Get
        Set(ByVal Value As Integer)
            m_NbLevels = Value
        End Set
    End Property

	Public Sub Draw(ByVal g As Graphics)
		Dim Counter As Integer
		Dim arrowImage As Image
		Dim pictureHeight As Integer
		Dim pictureMargin As Integer
		Dim pictureWidth As Integer
		Dim left As Integer
		Dim top As Integer
		Dim i As Integer
		
        pictureWidth = 20
        pictureHeight = 10
        pictureMargin = 2
		Counter = 0
		' Counts the visible arrows first so the row width is known for centring.
		For i = 0 To 2
            If sortArrows(i) <> 0 Then
                Counter = Counter + 1
            End If
		Next i
        ' Row width is 20 per arrow plus 2 per gap: Left 100, Width 100 and two arrows give 100 +
        ' (100 - 40 - 2) \ 2 = 129. With no arrows this value is never used.
        left = m_Rect.Left + (m_Rect.Width - (pictureWidth * Counter) - (pictureMargin * (Counter - 1))) \ 2
        ' Arrows are 10 pixels high and sit flush with Rect's bottom edge.
        top = m_Rect.Y + m_Rect.Height - pictureHeight
        For i = 0 To 2
            If sortArrows(i) <> 0 Then

                ' With two levels, index 1 has its own pair and indices 0 and 2 share one; any
                ' other NbLevels, including the default 0, uses the third set.
                Select Case m_NbLevels
                    Case 1
                        If i = 0 Then
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap01, My.Resources.resImagesCube.CubeBitmap02), Image)
                        ElseIf i = 1 Then
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap03, My.Resources.resImagesCube.CubeBitmap04), Image)
                        Else
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap05, My.Resources.resImagesCube.CubeBitmap06), Image)
                        End If
                    Case 2
                        If i = 1 Then
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap07, My.Resources.resImagesCube.CubeBitmap08), Image)
                        Else
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap09, My.Resources.resImagesCube.CubeBitmap10), Image)
                        End If
                    Case Else
                        If i = 0 Then
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap11, My.Resources.resImagesCube.CubeBitmap12), Image)
                        ElseIf i = 1 Then
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap13, My.Resources.resImagesCube.CubeBitmap14), Image)
                        Else
                            arrowImage = CType(IIf(sortArrows(i) = 1, My.Resources.resImagesCube.CubeBitmap15, My.Resources.resImagesCube.CubeBitmap16), Image)
                        End If
                End Select

                g.DrawImage(arrowImage, left, top)
                ' Steps one arrow width plus the margin, the same spacing used for centring.
                left += pictureWidth + pictureMargin
            End If
        Next i
	End Sub
End Class
