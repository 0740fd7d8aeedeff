' Holds a box's rectangle, colours and selection flag, and paints the box onto a Graphics as a
' filled background followed by either a thick selection outline or a thin border. Copy transfers
' every field from another box, and Clone builds a new instance through Copy, so derived boxes can
' reuse these steps in their own Copy and Clone. The X, Y, Width and Height properties edit the
' stored rectangle in place, so they and Rect always describe the same area.
Partial Public Class VSBaseBox
    Implements ICloneable
    ''' <summary>
    ''' The default box is 150 by 50 pixels at the origin.
    ''' </summary>
    Private _rect As New Rectangle(0, 0, 150, 50)
    Private _selected As Boolean = False
    Private _backcolor As Color = Color.White
    Private _bordercolor As Color = Color.Black
    Private _selectionbordercolor As Color = Color.Blue
    Private _containerbackcolor As Color = Color.White

    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim retval As New VSBaseBox

        retval.Copy(Me)


        Return retval
    End Function
    ''' <summary>
    ''' Takes the position, size, selection state and colours of p_Source.
    ''' </summary>
    Public Sub Copy(ByVal p_Source As VSBaseBox)
        Me._rect = p_Source._rect
        Me._selected = p_Source._selected
        Me._backcolor = p_Source._backcolor
        Me._bordercolor = p_Source._bordercolor
        Me._selectionbordercolor = p_Source._selectionbordercolor
        Me._containerbackcolor = p_Source._containerbackcolor
    End Sub
    Public Property SelectedBorderColor() As Color
        Get
            Return Me._selectionbordercolor
        End Get

        Set(ByVal value As Color)
            Me._selectionbordercolor = value
        End Set
    End Property
    Public Property Rect() As Rectangle
        Get
            Return Me._rect
        End Get

        Set(ByVal value As Rectangle)
            Me._rect = value
        End Set
    End Property
    ''' <summary>
    ''' Grows the box by 7 pixels on each side, so the default 0,0,150,50 becomes -7,-7,164,64.
    ''' </summary>
    Public ReadOnly Property SelectionRect() As Rectangle
        Get
            Return Rectangle.Inflate(Me._rect, 7, 7)
        End Get
    End Property
    Public Property X() As Integer
        Get
            Return Me._rect.X
        End Get

        Set(ByVal value As Integer)
            ' The field holds a Rectangle structure, so assigning its member here changes the
            ' stored rectangle directly.
            Me._rect.X = value
        End Set
    End Property
    Public Property Y() As Integer
        Get
            Return Me._rect.Y
        End Get

        Set(ByVal value As Integer)
            Me._rect.Y = value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return Me._rect.Width
        End Get

        Set(ByVal value As Integer)
            Me._rect.Width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return Me._rect.Height
        End Get

        Set(ByVal value As Integer)
            Me._rect.Height = value
        End Set
    End Property
    Public Property BackColor() As Color
        Get
            Return Me._backcolor
        End Get

        Set(ByVal value As Color)
            Me._backcolor = value
        End Set
    End Property
    Public Property ContainerBackColor() As Color
        Get
            Return Me._containerbackcolor
        End Get

        Set(ByVal value As Color)
            Me._containerbackcolor = value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return Me._bordercolor
        End Get

        Set(ByVal value As Color)
            Me._bordercolor = value
        End Set
    End Property
    Public Property Selected() As Boolean
        Get
            Return Me._selected
        End Get

        Set(ByVal value As Boolean)
            Me._selected = value
        End Set
    End Property
    ''' <summary>
    ''' The background is filled before any outline so the outlines stay visible.
    ''' </summary>
    Public Overridable Sub Draw(ByVal g As Graphics)
        Using bru As SolidBrush = New SolidBrush(Me._backcolor)
            g.FillRectangle(bru, Me._rect)
        End Using

        If Me._selected Then
            Dim selectionRect As New Rectangle
            ' A 3-pixel pen in the selection colour traces the box's own bounds, not
            ' SelectionRect.
            Using sbp As New Pen(Me._selectionbordercolor, 3.0F)
                selectionRect.X = Me._rect.X

                selectionRect.Y = Me._rect.Y

                selectionRect.Height = Me._rect.Height

                selectionRect.Width = Me._rect.Width

                g.DrawRectangle(sbp, selectionRect)
            End Using
            ' A selected box returns here, so the ordinary border is not drawn over the selection
            ' outline.
            Exit Sub
        End If
        ' The border is skipped when it matches the background. Color.Equals also compares how
        ' each colour was created, so a named colour and an equal ARGB value count as different,
        ' and the border is then drawn.
        If Not Me._bordercolor.Equals(Me._backcolor) Then
            Using transPen As New Pen(Me._bordercolor, 1.0F)
                g.DrawRectangle(transPen, Me._rect)
            End Using
        End If

    End Sub


End Class
