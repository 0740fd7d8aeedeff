' Draws boxes and links in a diagram and lets a link be hit-tested by the rectangles its drawing
' leaves behind. A box keeps counters that callers raise as links are placed. When drawn, it
' compares those counters with totals set from outside and draws short stubs for the links that
' remain. A link draws a straight or four-point path between two anchors, with an arrow, selection
' handles, a positioned label and an optional image. Each DrawLink call rebuilds the hit-test
' rectangles that Contains reads, so a link must be drawn before hit-testing gives meaningful
' results.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class VSDiagramBox
    Inherits VS5LabelsBaseBox

    Private _Key As String
    Private _Id_Box As Integer
    Private _Id_Box_StackHeader As Integer
    Private _Symetry As Integer
    Private _LinkBreakHeight As Integer
    Private _AnchorSpacingIn As Integer
    Private _AnchorSpacingOut As Integer
    Private _LinkAnchorIn As Integer
    Private _LinkAnchorOut As Integer
    Private _NbLinksIn As Integer
    Private _NbLinksOut As Integer
    Private _NbStackLinksIn As Integer
    Private _NbStackLinksOut As Integer
    ''' <summary>
    ''' Totals set by callers; Draw subtracts the incremented counters from them, and any positive
    ''' surplus becomes the number shown on the external stubs.
    ''' </summary>
    Private _MaxLinksIn As Integer
    Private _MaxLinksOut As Integer
    Private _Level As Integer
    Private _LinkExternColor As Color
    Private _NbBoxesStack As Integer
    Private _Diagram As VSDiagram1

    ''' <summary>
    ''' Every counter and maximum starts at zero, so a box whose MaxLinksIn and MaxLinksOut are
    ''' never set produces a zero or negative surplus and draws no stubs.
    ''' </summary>
    Public Sub New(ByRef p_Diagram As VSDiagram1, ByVal p_Key As String, ByVal p_Level As Integer, ByVal p_Id_Box As Integer)

        _Diagram = p_Diagram
        _Id_Box = p_Id_Box
        _Id_Box_StackHeader = 0

        _NbLinksIn = 0
        _NbLinksOut = 0
        _NbStackLinksIn = 0
        _NbStackLinksOut = 0

        _MaxLinksIn = 0
        _MaxLinksOut = 0

        _Key = p_Key
        _Level = p_Level
        _Symetry = 0
        _LinkBreakHeight = 0
        _LinkAnchorIn = 0
        _LinkAnchorOut = 0
        _LinkExternColor = Color.Black
        _NbBoxesStack = 0

    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return _Key
        End Get
    End Property

    Public ReadOnly Property Id_Box() As Integer
        Get
            Return _Id_Box
        End Get
    End Property

    Public Property Id_Box_StackHeader() As Integer
        Get
            Return _Id_Box_StackHeader
        End Get
        Set(ByVal Value As Integer)
            _Id_Box_StackHeader = Value
        End Set
    End Property

    Public ReadOnly Property NbLinksIn() As Integer
        Get
            Return _NbLinksIn
        End Get
    End Property

    Public ReadOnly Property NbLinksOut() As Integer
        Get
            Return _NbLinksOut
        End Get
    End Property

    Public ReadOnly Property NbStackLinksIn() As Integer
        Get
            Return _NbStackLinksIn
        End Get
    End Property

    Public ReadOnly Property NbStackLinksOut() As Integer
        Get
            Return _NbStackLinksOut
        End Get
    End Property

    Public ReadOnly Property NbBoxesStack() As Integer
        Get
            Return _NbBoxesStack
        End Get
    End Property

    Public Property MaxLinksIn() As Integer
        Get
            Return _MaxLinksIn
        End Get
        Set(ByVal Value As Integer)
            _MaxLinksIn = Value
        End Set
    End Property

    Public Property MaxLinksOut() As Integer
        Get
            Return _MaxLinksOut
        End Get
        Set(ByVal Value As Integer)
            _MaxLinksOut = Value
        End Set
    End Property

    Public Property Symetry() As Integer
        Get
            Return _Symetry
        End Get
        Set(ByVal Value As Integer)
            _Symetry = Value
        End Set
    End Property

    Public Property LinkBreakHeight() As Integer
        Get
            Return _LinkBreakHeight
        End Get
        Set(ByVal Value As Integer)
            _LinkBreakHeight = Value
        End Set
    End Property

    Public Property AnchorSpacingIn() As Integer
        Get
            Return _AnchorSpacingIn
        End Get
        Set(ByVal Value As Integer)
            _AnchorSpacingIn = Value
        End Set
    End Property

    Public Property AnchorSpacingOut() As Integer
        Get
            Return _AnchorSpacingOut
        End Get
        Set(ByVal Value As Integer)
            _AnchorSpacingOut = Value
        End Set
    End Property

    Public Property LinkAnchorIn() As Integer
        Get
            Return _LinkAnchorIn
        End Get
        Set(ByVal Value As Integer)
            _LinkAnchorIn = Value
        End Set
    End Property

    Public Property LinkAnchorOut() As Integer
        Get
            Return _LinkAnchorOut
        End Get
        Set(ByVal Value As Integer)
            _LinkAnchorOut = Value
        End Set
    End Property

    Public ReadOnly Property Level() As Integer
        Get
            Return _Level
        End Get
    End Property

    Public Property LinkExternColor() As Color
        Get
            Return _LinkExternColor
        End Get
        Set(ByVal Value As Color)
            _LinkExternColor = Value
        End Set
    End Property

    ''' <summary>
    ''' The base class draws the box first, so the stubs are painted over it. Level 1 boxes never
    ''' get stubs. The stack or no-stack choice is read from the diagram on every draw.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)

        MyBase.Draw(g)

        If _Level <> 1 Then
            If _Diagram.StackExists = True Then
                DrawStack(g)
            Else
                DrawNoStack(g)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Diagram with stacks: the links of the stacked boxes count as shown links too.
    ''' </summary>
    Private Sub DrawStack(ByVal g As Graphics)
        ' Example: MaxLinksIn 5, NbLinksIn 2 and NbStackLinksIn 1 give 2, so one incoming stub is
        ' drawn and labelled "2".
        DrawExternLinks(g, _MaxLinksIn - _NbLinksIn - _NbStackLinksIn, _MaxLinksOut - _NbLinksOut - _NbStackLinksOut)
    End Sub

    ''' <summary>
    ''' Used when the diagram has no stack. The stack counters are ignored here even if they were
    ''' incremented.
    ''' </summary>
    Private Sub DrawNoStack(ByVal g As Graphics)
        ' Example: MaxLinksOut 3 and NbLinksOut 3 give 0, so no outgoing stub is drawn. A negative
        ' result from over-counting is treated the same way.
        DrawExternLinks(g, _MaxLinksIn - _NbLinksIn, _MaxLinksOut - _NbLinksOut)
    End Sub

    ''' <summary>
    ''' Links of the box that lead outside the diagram: a short stub in LinkExternColor above the
    ''' box for incoming ones and below it for outgoing ones, with their count when above one.
    ''' </summary>
    Private Sub DrawExternLinks(ByVal g As Graphics, ByVal p_In As Integer, ByVal p_Out As Integer)
        ' Incoming and outgoing stubs share one column 10 px left of the box's right edge, each 8
        ' px long.
        Dim x As Integer = Me.Rect.Right - 10
        ' Using disposes the pen and brush even if a drawing call throws.
        Using p As New Pen(_LinkExternColor, 1), b As New SolidBrush(_LinkExternColor)
            If p_In > 0 Then
                g.DrawLine(p, x, Me.Rect.Top - 8, x, Me.Rect.Top)
                ' The count sits 2 px right of the stub, with the text's middle at the stub's far
                ' end. The font height is halved with integer division.
                If p_In > 1 Then g.DrawString(p_In.ToString(), Me.Font, b, x + 2, Me.Rect.Top - 8 - Me.Font.Height \ 2)
            End If
            If p_Out > 0 Then
                g.DrawLine(p, x, Me.Rect.Bottom, x, Me.Rect.Bottom + 8)
                If p_Out > 1 Then g.DrawString(p_Out.ToString(), Me.Font, b, x + 2, Me.Rect.Bottom + 8 - Me.Font.Height \ 2)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' No upper bound is checked. A counter that passes its maximum makes the surplus negative,
    ''' which DrawExternLinks draws as nothing.
    ''' </summary>
    Public Sub IncLinksIn()
        _NbLinksIn += 1
    End Sub

    Public Sub IncLinksOut()
        _NbLinksOut += 1
    End Sub

    Public Sub IncStackLinksIn()
        _NbStackLinksIn += 1
    End Sub

    Public Sub IncStackLinksOut()
        _NbStackLinksOut += 1
    End Sub

    Public Sub IncBoxesStack()
        _NbBoxesStack += 1
    End Sub

End Class

Partial Public Class VSDiagramLink

    Private _Key As String
    Private _Id_Link As Integer
    Private _Id_Box1 As Integer
    Private _Id_Box2 As Integer
    Private _Key_Box1 As String
    Private _Key_Box2 As String
    Private _Anchor1 As Point
    Private _Anchor2 As Point
    Private _Break1 As Point
    Private _Break2 As Point
    Private _Selectable As Boolean
    Private _Selected As Boolean
    Private _LabelVisible As Boolean
    Private _LabelWith As Integer
    Private _LabelImageIndex As Integer
    Private _IsTopLink As Boolean
    Private _Level As Integer
    Private _Label As VS5LabelsBaseBox
    Private _LinkColor As Color
    Private _Reverse As Boolean
    Private _LabelOnArrow As Boolean
    ''' <summary>
    ''' One rectangle per path segment (first vertical, horizontal, second vertical), rebuilt by
    ''' each DrawLink call and read by Contains.
    ''' </summary>
    Private _Rectangles() As Rectangle = New Rectangle(2) {}
    Private _Diagram As VSDiagram1
    Private _Image As Image

    ''' <summary>
    ''' Selectability, label-on-arrow and the label colours are read from the diagram once, here.
    ''' Later changes to those diagram settings do not reach links that already exist.
    ''' </summary>
    Public Sub New(ByRef p_Diagram As VSDiagram1, ByVal p_Key As String, ByVal p_Id_Link As Integer)

        _Diagram = p_Diagram
        _Key = p_Key
        _Selectable = p_Diagram.LinkSelectable
        _Selected = False
        _Rectangles(0) = New Rectangle
        _Rectangles(1) = New Rectangle
        _Rectangles(2) = New Rectangle

        _Label = New VS5LabelsBaseBox
        _Label.TextLines = 1
        _Label.Font = p_Diagram.Font
        _Label.BackColor = p_Diagram.LinkLabelBackColor
        _Label.ContainerBackColor = p_Diagram.BackColor
        _Label.TextAlignment = StringAlignment.Center
        _Image = Nothing

        _LinkColor = Color.Black
        _Reverse = False
        _Id_Link = p_Id_Link
        _LabelWith = 0

        _LabelOnArrow = p_Diagram.LinkLabelOnArrow

        _IsTopLink = False

        _Anchor1 = New Point
        _Anchor2 = New Point
        _Break1 = New Point
        _Break2 = New Point

        _Label.BorderColor = p_Diagram.LinkLabelBorderColor
        _Label.ForeColor = p_Diagram.LinkLabelForeColor

        _LabelVisible = True
        ' -1 means no image. Draw only reserves a margin and draws an image for values above -1.
        _LabelImageIndex = -1

    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return _Key
        End Get
    End Property

    Public ReadOnly Property Id_Link() As Integer
        Get
            Return _Id_Link
        End Get
    End Property

    Public ReadOnly Property Level() As Integer
        Get
            Return _Level
        End Get
    End Property

    Public Property Id_Box1() As Integer
        Get
            Return _Id_Box1
        End Get
        Set(ByVal Value As Integer)
            _Id_Box1 = Value
        End Set
    End Property

    Public Property Id_Box2() As Integer
        Get
            Return _Id_Box2
        End Get
        Set(ByVal Value As Integer)
            _Id_Box2 = Value
        End Set
    End Property

    Public Property Key_Box1() As String
        Get
            Return _Key_Box1
        End Get
        Set(ByVal Value As String)
            _Key_Box1 = Value
        End Set
    End Property

    Public Property Key_Box2() As String
        Get
            Return _Key_Box2
        End Get
        Set(ByVal Value As String)
            _Key_Box2 = Value
        End Set
    End Property

    Public Property Anchor1() As Point
        Get
            Return _Anchor1
        End Get
        Set(ByVal Value As Point)
            _Anchor1 = Value
        End Set
    End Property

    Public Property Anchor2() As Point
        Get
            Return _Anchor2
        End Get
        Set(ByVal Value As Point)
            _Anchor2 = Value
        End Set
    End Property

    Public Property Break1() As Point
        Get
            Return _Break1
        End Get
        Set(ByVal Value As Point)
            _Break1 = Value
        End Set
    End Property

    Public Property Break2() As Point
        Get
            Return _Break2
        End Get
        Set(ByVal Value As Point)
            _Break2 = Value
        End Set
    End Property

    Public Property Selectable() As Boolean
        Get
            Return _Selectable
        End Get
        Set(ByVal Value As Boolean)
            _Selectable = Value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal Value As Boolean)
            _Selected = Value
            ' Mirrored onto the label so that the label box shows the same selected state as the
            ' link.
            _Label.Selected = Value
        End Set
    End Property

    Public Property Reverse() As Boolean
        Get
            Return _Reverse
        End Get
        Set(ByVal Value As Boolean)
            _Reverse = Value
        End Set
    End Property

    Public Property LabelText() As String
        Get
            ' The link text maps to the label's first line, the only line since TextLines is set
            ' to 1.
            Return _Label.Text(0)
        End Get
        Set(ByVal Value As String)
            _Label.Text(0) = Value
        End Set
    End Property

    Public Property LinkColor() As Color
        Get
            Return _LinkColor
        End Get
        Set(ByVal Value As Color)
            _LinkColor = Value
        End Set
    End Property

    Public Property ContainerBackColor() As Color
        Get
            Return _Label.ContainerBackColor
        End Get
        Set(ByVal value As Color)
            _Label.ContainerBackColor = value
        End Set
    End Property

    Public Property LabelBackColor() As Color
        Get
            Return _Label.BackColor
        End Get
        Set(ByVal Value As Color)
            _Label.BackColor = Value
        End Set
    End Property

    Public Property LabelForeColor() As Color
        Get
            Return _Label.ForeColor
        End Get
        Set(ByVal Value As Color)
            _Label.ForeColor = Value
        End Set
    End Property

    Public Property LabelBorderColor() As Color
        Get
            Return _Label.BorderColor
        End Get
        Set(ByVal Value As Color)
            _Label.BorderColor = Value
        End Set
    End Property

    Public Property LabelVisible() As Boolean
        Get
            Return _LabelVisible
        End Get
        Set(ByVal Value As Boolean)
            _LabelVisible = Value
        End Set
    End Property

    Public Property LabelOnArrow() As Boolean
        Get
            Return _LabelOnArrow
        End Get
        Set(ByVal Value As Boolean)
            _LabelOnArrow = Value
        End Set
    End Property

    Public Property IsTopLink() As Boolean
        Get
            Return _IsTopLink
        End Get
        Set(ByVal Value As Boolean)
            _IsTopLink = Value
        End Set
    End Property

    Public Property LabelImageIndex() As Integer
        Get
            Return _LabelImageIndex
        End Get
        Set(ByVal Value As Integer)
            _LabelImageIndex = Value
        End Set
    End Property

    Public Property LabelWith() As Integer
        Get
            Return _LabelWith
        End Get
        Set(ByVal Value As Integer)
            _LabelWith = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws the path, then the selection handles, then records the hit-test rectangles for the
    ''' geometry just drawn.
    ''' </summary>
    Private Sub DrawLink(ByVal g As Graphics)

        Dim r As Rectangle

        Using MyPen As Pen = New Pen(_LinkColor, 1)

            ' The arrowhead normally marks Anchor2. Reverse moves it to the Anchor1 end instead.
            If _Reverse = True Then
                MyPen.StartCap = LineCap.ArrowAnchor
            Else
                MyPen.EndCap = LineCap.ArrowAnchor
            End If

            ' Anchors with the same X are joined directly. Otherwise the path goes through Break1
            ' and Break2, so those points must be set by then.
            If _Anchor1.X = _Anchor2.X Then
                g.DrawLine(MyPen, _Anchor1, _Anchor2)
            Else
                g.DrawLines(MyPen, New Point() {_Anchor1, _Break1, _Break2, _Anchor2})
            End If

        End Using

        If _Selected = True Then

            r = New Rectangle
            Using TBrush As New SolidBrush(_LinkColor)

                ' Each handle is a 7x7 square centred on its anchor: X-3 through X+3.
                r.X = _Anchor1.X - 3
                r.Y = _Anchor1.Y - 3
                r.Width = 7
                r.Height = 7
                g.FillRectangle(TBrush, r)

                r.X = _Anchor2.X - 3
                r.Y = _Anchor2.Y - 3
                g.FillRectangle(TBrush, r)

            End Using

        End If

        If _Anchor1.X = _Anchor2.X Then
            ' A 4 px band centred on the line. Example: anchors (100,50) and (100,150) give the
            ' rectangle (98,50,4,100). Its height is Anchor2.Y minus Anchor1.Y. The two other
            ' slots are emptied so that stale bands from an earlier bent path cannot match.
            Me._Rectangles(0) = New Rectangle(_Anchor1.X - 2, _Anchor1.Y, 4, _Anchor2.Y - _Anchor1.Y)
            Me._Rectangles(1) = New Rectangle(0, 0, 0, 0)
            Me._Rectangles(2) = New Rectangle(0, 0, 0, 0)
        Else
            Me._Rectangles(0) = New Rectangle(_Anchor1.X - 2, _Anchor1.Y, 4, _Break1.Y - _Anchor1.Y)
            ' The horizontal band starts from the leftmost break so its width stays positive.
            ' Example: Break1.X 200 and Break2.X 120 give X 118 and width 84.
            If _Break1.X < _Break2.X Then
                Me._Rectangles(1) = New Rectangle(_Break1.X - 2, _Break1.Y - 2, _Break2.X - _Break1.X + 4, 4)
            Else
                Me._Rectangles(1) = New Rectangle(_Break2.X - 2, _Break2.Y - 2, _Break1.X - _Break2.X + 4, 4)
            End If
            Me._Rectangles(2) = New Rectangle(_Break2.X - 2, _Break2.Y, 4, _Anchor2.Y - _Break2.Y)
        End If

    End Sub

    ''' <summary>
    ''' Sizes the label, then centres it on the link. A straight link puts it midway between the
    ''' anchors. A bent link puts it on the horizontal segment. The label's position is stored in
    ''' the label itself, which Contains and DrawLabelImage then reuse.
    ''' </summary>
    Private Sub DrawLabel(ByVal g As Graphics)

        With _Label

            .Height = _Diagram.LinkLabelHeight
            ' A positive per-link width wins. Zero or a negative value falls back to the diagram's
            ' label width.
            If _LabelWith > 0 Then
                .Width = _LabelWith
            Else
                .Width = _Diagram.LinkLabelWidth
            End If


            Select Case _Anchor1.X = _Anchor2.X
                Case True
                    .X = _Anchor1.X - (.Width \ 2)
                    .Y = _Anchor1.Y + ((_Anchor2.Y - _Anchor1.Y - .Height) \ 2)
                Case Else
                    ' Example: breaks at X 100 and 300 with width 80 give X = 100 + (200 - 80) \ 2
                    ' = 160, so the label spans 160 to 240 around the midpoint 200.
                    .X = _Break1.X + ((_Break2.X - _Break1.X - .Width) \ 2)
                    .Y = _Break1.Y - (Me._Label.Height \ 2)
            End Select

            .Draw(g)

        End With

    End Sub

    ''' <summary>
    ''' Places the label at one end of the link instead of its middle. Here the default width is the
    ''' diagram's box width rather than its label width.
    ''' </summary>
    Private Sub DrawLabelOnArrow(ByVal g As Graphics)

        With _Label

            .Height = _Diagram.LinkLabelHeight
            If _LabelWith > 0 Then
                .Width = _LabelWith
            Else
                .Width = _Diagram.BoxWidth
            End If

            Select Case _IsTopLink
                Case True
                    ' For a top link, the label's bottom edge lies ArrowHeight below Anchor1.
                    ' Otherwise its top edge lies ArrowHeight above Anchor2. Either way it is
                    ' centred horizontally on that anchor.
                    .X = _Anchor1.X - (.Width \ 2)
                    .Y = _Anchor1.Y + _Diagram.ArrowHeight - .Height
                Case False
                    .X = _Anchor2.X - (.Width \ 2)
                    .Y = _Anchor2.Y - _Diagram.ArrowHeight
            End Select

            .Draw(g)

        End With

    End Sub

    ''' <summary>
    ''' Alignment and margin must be set before the label is drawn. The image is drawn after the
    ''' label so it appears on top of the label's background.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)

        DrawLink(g)

        If _LabelImageIndex > -1 AndAlso _Diagram.ImageList Is Nothing = False Then
            _Label.TextAlignment = StringAlignment.Near
            ' Left-aligned text starts after a margin of the image width plus 2 px, which leaves
            ' room for DrawLabelImage.
            _Label.LeftMargin = _Diagram.ImageList.ImageSize.Width + 2
        Else
            _Label.TextAlignment = StringAlignment.Center
        End If

        If _LabelVisible = True Then
            If _LabelOnArrow = True Then
                DrawLabelOnArrow(g)
            Else
                DrawLabel(g)
            End If
        End If

        If _LabelImageIndex > -1 Then

            If _Diagram.ImageList Is Nothing = False Then
                DrawLabelImage(g)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws the label image in the margin left free at the start of the label.
    ''' </summary>
    Private Sub DrawLabelImage(ByVal g As Graphics)
        ' An index past the end of the image list draws nothing instead of throwing.
        If _LabelImageIndex >= _Diagram.ImageList.Images.Count Then Return
        Dim size As Size = _Diagram.ImageList.ImageSize
        ' The image sits 1 px inside the label's left edge, centred vertically. Example: label
        ' height 20 and image height 16 give Y = label Y + 2.
        g.DrawImage(_Diagram.ImageList.Images(_LabelImageIndex), _Label.X + 1, _Label.Y + (_Label.Height - size.Height) \ 2, size.Width, size.Height)
    End Sub

    ''' <summary>
    ''' Tests the segment bands from the last DrawLink, then the label rectangle from the last label
    ''' placement. Empty rectangles, such as the unused slots of a straight link, never contain a
    ''' point.
    ''' </summary>
    Public Function Contains(ByVal X As Integer, ByVal Y As Integer) As Boolean

        Dim r As Rectangle

        For i As Integer = 0 To 2 Step 1
            If Me._Rectangles(i).Contains(X, Y) = True Then
                Return True
            End If
        Next

        r = _Label.Rect
        Return r.Contains(X, Y)

    End Function

End Class
