' Draws a box that shows up to five lines of text over the background and border painted by
' VSBaseBox, one row per line from the top of Rect. The text, line count, font, alignment and
' margin are set through properties. Draw paints the base box and then each visible line, asking
' the overridable FormatText hook for each line's final text and brush. Copy and Clone duplicate
' these settings, and a source that still uses its own default black brush is mapped onto the
' copy's own default brush.
Imports System.Drawing
Imports System.Windows.Forms
Public Class VS5LabelsBaseBox
    Inherits VSBaseBox
    Implements IDisposable
    ''' <summary>
    ''' Number of lines drawn. The setter keeps it between 1 and 5, and it starts at 2.
    ''' </summary>
    Private _textlines As Integer
    ''' <summary>
    ''' Five slots, indices 0 to 4, all set to empty strings by the constructor, so a new box draws
    ''' blank lines.
    ''' </summary>
    Private _text(4) As String
    Private _font As Font
    Private _textalignment As StringAlignment
    Private _forecolor As Color
    ''' <summary>
    ''' Brush passed to DrawString. It stays Nothing after construction until FormatText assigns the
    ''' default brush, which DrawText does before its first DrawString.
    ''' </summary>
    Private _TextBrush As SolidBrush
    Private _leftmargin As Integer
    Private _tackTextBrush As SolidBrush


    ''' <summary>
    ''' One StringFormat reused by every DrawText call. Its Alignment is overwritten from
    ''' _textalignment on each draw.
    ''' </summary>
    Private _drawformat As StringFormat

    Public Sub New()
        Dim i As Integer

        Me._textlines = 2
        For i = 0 To Me._text.GetUpperBound(0)
            Me._text(i) = ""
        Next i
        Me._forecolor = Color.Black
        Me._drawformat = New StringFormat()
        Me._tackTextBrush = New SolidBrush(Color.Black)
        With Me._drawformat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With
        Me._leftmargin = 2
        Me._font = New Font("Calibri", 10)
        Me._textalignment = StringAlignment.Near
    End Sub
    ''' <summary>
    ''' Releases the current brush, if one was set, and then the default brush. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Me._TextBrush IsNot Nothing Then Me._TextBrush.Dispose()
            Me._tackTextBrush.Dispose()

        Catch
        End Try
    End Sub
    Public Overloads Sub Copy(ByVal p_Source As VS5LabelsBaseBox)
        Dim Index As Int32
        MyBase.Copy(p_Source)
        Me._textlines = p_Source.TextLines
        For Index = 0 To Me._text.GetUpperBound(0)
            Me._text(Index) = p_Source(Index)
        Next Index
        ' The Font object is shared, not copied. The left margin and string format keep this box's
        ' own values.
        Me._font = p_Source.Font
        With p_Source
            Me._textalignment = .TextAlignment
            ' A source still drawing with its own default brush maps to this box's default brush,
            ' so the copy does not hold the other box's brush. Any other brush is shared by
            ' reference.
            If .TextBrush Is ._tackTextBrush Then Me._TextBrush = Me._tackTextBrush Else Me._TextBrush = .TextBrush
            Me._forecolor = .ForeColor

        End With
    End Sub
    Public Overrides Function Clone() As Object
        Dim retval As New VS5LabelsBaseBox

        retval.Copy(Me)


        Return retval
    End Function
    Public Property TextLines() As Integer
        Get
            Return Me._textlines
        End Get

        Set(ByVal value As Integer)
            ' Values outside 1 to 5 are ignored and the old count stays, so setting 0 or 6 changes
            ' nothing.
            If value >= 1 And value < 6 Then
                Me._textlines = value
            End If
        End Set
    End Property
    Default Public Property Text(ByVal Index As Integer) As String
        Get
            ' There is no range check here: an index outside 0 to 4 throws
            ' IndexOutOfRangeException, while the setter silently ignores such an index.
            Return Me._text(Index)
        End Get

        Set(ByVal value As String)
            If Index >= 0 And Index < 5 Then
                Me._text(Index) = value
            End If
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return Me._font
        End Get

        Set(ByVal value As Font)
            Me._font = value
        End Set
    End Property
    Public Property TextAlignment() As StringAlignment
        Get
            Return Me._textalignment
        End Get

        Set(ByVal value As StringAlignment)
            Me._textalignment = value
        End Set
    End Property
    Public Overridable Property ForeColor() As Color
        Get
            Return Me._forecolor
        End Get

        Set(ByVal value As Color)
            Me._forecolor = value
        End Set
    End Property
    Public Property TextBrush() As SolidBrush
        Get
            Return Me._TextBrush
        End Get

        Set(ByVal value As SolidBrush)
            Me._TextBrush = value

        End Set
    End Property
    Public Property LeftMargin() As Integer
        Get
            Return Me._leftmargin
        End Get

        Set(ByVal value As Integer)
            Me._leftmargin = value
        End Set
    End Property
    Private Sub DrawText(ByVal g As System.Drawing.Graphics)
        Dim actText As String
        Dim lastLine As Integer
        Dim count As Integer
        Dim layoutRect As New Rectangle()
        Dim drawRect As Rectangle

        ' Alignment is set on each draw because the StringFormat is reused. Each line gets a row
        ' Font.Height + 2 pixels tall, inset by the left margin on the left and by 2 pixels on the
        ' right.
        Me._drawformat.Alignment = Me._textalignment
        Me._drawformat.LineAlignment = StringAlignment.Center
        drawRect = Rect
        layoutRect.X = drawRect.X + Me._leftmargin
        drawRect = Rect
        layoutRect.Width = drawRect.Width - Me._leftmargin - 2
        layoutRect.Height = Me.Font.Height + 2
        lastLine = Me._textlines - 1
        For count = 0 To lastLine
            ' FormatText runs before DrawString because it sets _TextBrush, which is still Nothing
            ' on a new box until the first call.
            actText = Me.FormatText(Me._text(count), count)
            drawRect = Rect
            layoutRect.Y = count * (Me.Font.Height + 2) + drawRect.Y + 1
            g.DrawString(actText, Me.Font, Me._TextBrush, layoutRect, _drawformat)
        Next count
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' The base is drawn first so the background and border lie under the text.
        MyBase.Draw(g)
        Me.DrawText(g)
    End Sub
    ''' <summary>
    ''' Per-line hook. The base version returns the text unchanged and resets the brush to the
    ''' default black brush, so a brush set through TextBrush is replaced on every draw unless an
    ''' override skips this version.
    ''' </summary>
    Protected Overridable Function FormatText(ByVal p_Text As String, ByVal p_Line As Integer) As String
        Me._TextBrush = _tackTextBrush
        Return p_Text
    End Function
End Class
