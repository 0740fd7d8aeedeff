' Draws one cell of a cube grid on top of the base box painting: an optional left image from an
' ImageList, a strikeout diagonal, a colored square, a percentage gradient bar, and formatted
' text. Draw runs the steps in order: it refreshes the cached image when it is stale, lets the
' base class paint, then calls DrawSquareBar and then DrawText. DrawSquareBar stores the image
' rectangle that DrawText uses to place the text. While formatting, DrawText also picks the brush
' it draws with, from the value's sign or zero and the cell's VSCubeFormat.
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports ReflexClient
Imports ReflexClient.Common
Imports ReflexClient.Helper
Imports ReflexClient.Sys.Common


Public Class VSCubeCell
    Inherits VSCubeBox

#Region "Members"

    ' Local variable(s) to hold property value(s)
    Private m_Text As String
    ''' <summary>
    ''' Font is used only by DrawText; the constructor builds a regular 8.25 point font.
    ''' </summary>
    Private m_Font As Font
    Private m_ForeColor As Color
    Private m_TextAlignment As StringAlignment
    Private m_LineAlignment As StringAlignment
    ''' <summary>
    ''' Brush DrawText actually paints with; FormatString and FormatTime point it at m_ForeBrush,
    ''' otherBrush or zeroBrush on every paint, so a value set through TextBrush lasts only until
    ''' the next Draw.
    ''' </summary>
    Private m_TextBrush As SolidBrush
    Private m_ImageList As ImageList
    ''' <summary>
    ''' False means m_LeftImage is stale and Draw must reload it; the LeftImageIndex setter and the
    ''' ImageList RecreateHandle event clear it, and UpdateCachedImage sets it.
    ''' </summary>
    Private m_LoadRefresh As Boolean = False
    Private m_LeftImageIndex As Integer
    Private m_LeftImage As Image
    ''' <summary>
    ''' Where the left image was last drawn, or an empty rectangle when there is none; DrawSquareBar
    ''' writes it and DrawText reads it, so the two must run in that order.
    ''' </summary>
    Private m_LeftImageRect As Rectangle

    'bar properties
    Private m_BarValue As Integer
    ''' <summary>
    ''' Scratch rectangle shared by the square and the bar; each one sets its own position and size
    ''' before filling it.
    ''' </summary>
    Private m_BarRect As Rectangle

    'square properties
    Private m_BarDarkColor As Color
    Private m_BarLightColor As Color
    Private m_SquareVisible As Boolean
    Private m_SquareColor As Color

    ' Option properties
    Private m_Colorization As Integer
    ''' <summary>
    ''' When True, DrawSquareBar draws a diagonal line across the cell and DrawText draws no text.
    ''' </summary>
    Private m_Strikeout As Boolean

    ' Brush of the fore color
    Private m_ForeBrush As SolidBrush

    ' Styles de cette cellule (ex: alignement texte,....)
    Private m_StringFormat As StringFormat
    Private m_RowHeader As VSCubeHeader
    Private m_ColumnHeader As VSCubeHeader
    Private m_Format As VSCubeFormat

    ' Cached brushes for painting
    Private otherBrush As SolidBrush
    ''' <summary>
    ''' Used when the number is zero and the format's Zero option is Gray; otherBrush (red) is used
    ''' for the colorized sign case.
    ''' </summary>
    Private zeroBrush As SolidBrush

#End Region

    ''' <summary>
    ''' Sets the defaults: no image (-1), no bar (-1), black text, green-to-white bar, hidden square
    ''' and Colorization 1.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Initialize to unknown (-1) values
        m_LeftImageIndex = -1
        m_BarValue = -1

        m_SquareVisible = False
        m_Strikeout = False

        ' Initialise default values
        m_Text = ""
        m_ForeColor = Color.Black
        m_BarDarkColor = Color.Green
        m_BarLightColor = Color.White
        m_SquareColor = Color.White
        m_SquareVisible = False
        m_Strikeout = False
        m_Colorization = 1

        m_Font = New Font(strEmptyValue, 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

        m_ForeBrush = New SolidBrush(Color.Black)
        ' The text brush starts as the same object as the foreground brush, so the text is black
        ' until formatting chooses another brush.
        m_TextBrush = m_ForeBrush

        otherBrush = New SolidBrush(Color.Red)
        zeroBrush = New SolidBrush(Color.Gray)

        ' Create the string format object
        m_StringFormat = New StringFormat()

        ' Set default alignment
        m_TextAlignment = StringAlignment.Near
        m_LineAlignment = StringAlignment.Near

        ' NoWrap with EllipsisCharacter trimming keeps each cell on one line and cuts long text
        ' with an ellipsis instead of wrapping it.
        With m_StringFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Near
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        m_LeftImageRect = New Rectangle(0, 0, 0, 0)
        m_RowHeader = Nothing
        m_ColumnHeader = Nothing

        ' Create the format instance
        m_Format = New VSCubeFormat(eCubeStyleMesure.Millimeters)

    End Sub

    ''' <summary>
    ''' Runs the base Dispose first and then frees the cached brushes. It detaches from the image
    ''' list; RemoveHandler with a new delegate for the same method and instance removes the one
    ''' added by the ImageList setter. Any exception is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        MyBase.Dispose()

        Try
            otherBrush.Dispose()
            zeroBrush.Dispose()
            m_TextBrush.Dispose()
            m_ForeBrush.Dispose()

            If Not (m_ImageList Is Nothing) Then
                RemoveHandler m_ImageList.RecreateHandle, New EventHandler(AddressOf OnImageListRecreated)
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh cell with its own default brushes and format, then has Copy take the state
    ''' from this one.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As New VSCubeCell
        myClone.Copy(Me)
        Return myClone
    End Function

    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(value As String)
            m_Text = value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(value As Font)
            m_Font = value
        End Set
    End Property

    Public Property TextAlignment() As StringAlignment
        Get
            Return m_TextAlignment
        End Get
        Set(value As StringAlignment)
            m_TextAlignment = value
        End Set
    End Property

    Public Property LineAlignment() As StringAlignment
        Get
            Return m_LineAlignment
        End Get
        Set(value As StringAlignment)
            m_LineAlignment = value
        End Set
    End Property

    Public Overridable Property ForeColor() As Color
        Get
            Return m_ForeColor
        End Get
        Set(value As Color)
            m_ForeColor = value

            ' Refresh the brush
            m_ForeBrush = New SolidBrush(value)
        End Set
    End Property

    Public Overridable Property BarDarkColor() As Color
        Get
            Return m_BarDarkColor
        End Get
        Set(value As Color)
            m_BarDarkColor = value
        End Set
    End Property

    Public Overridable Property BarLightColor() As Color
        Get
            Return m_BarLightColor
        End Get
        Set(value As Color)
            m_BarLightColor = value
        End Set
    End Property

    Public Overridable Property SquareColor() As Color
        Get
            Return m_SquareColor
        End Get
        Set(value As Color)
            m_SquareColor = value
        End Set
    End Property

    Public Overridable Property SquareVisible() As Boolean
        Get
            Return m_SquareVisible
        End Get
        Set(value As Boolean)
            m_SquareVisible = value
        End Set
    End Property

    Public Property Colorization() As Integer
        Get
            Return m_Colorization
        End Get
        Set(value As Integer)
            m_Colorization = value
        End Set
    End Property

    Public Property Strikeout() As Boolean
        Get
            Return m_Strikeout
        End Get
        Set(value As Boolean)
            m_Strikeout = value
        End Set
    End Property

    Public Property TextBrush() As SolidBrush
        Get
            Return m_TextBrush
        End Get
        Set(value As SolidBrush)
            m_TextBrush = value
        End Set
    End Property

    ''' <summary>
    ''' Moves the RecreateHandle subscription from the old list to the new one. When the list is
    ''' cleared, the image index goes back to -1, so UpdateCachedImage gives no image.
    ''' </summary>
    Public Property ImageList() As ImageList
        Set(value As ImageList)
            If m_ImageList Is Nothing = False Then
                RemoveHandler m_ImageList.RecreateHandle, New EventHandler(AddressOf OnImageListRecreated)
            End If

            m_ImageList = value

            If m_ImageList Is Nothing = False Then
                AddHandler m_ImageList.RecreateHandle, New EventHandler(AddressOf OnImageListRecreated)
            Else
                m_LeftImageIndex = -1
            End If
        End Set
        Get
            Return m_ImageList
        End Get
    End Property

    Public Property LeftImageIndex() As Integer
        Get
            Return m_LeftImageIndex
        End Get
        Set(value As Integer)
            m_LeftImageIndex = value
            ' Marks the cached image stale so the next Draw loads the image at the new index.
            m_LoadRefresh = False
        End Set
    End Property

    ''' <summary>
    ''' A percentage: values of 0 or below draw no bar, and 1 or 2 draw the minimum bar width of 2
    ''' pixels.
    ''' </summary>
    Public Property BarValue() As Integer
        Get
            Return m_BarValue
        End Get
        Set(value As Integer)
            m_BarValue = value
        End Set
    End Property

    Public Property RowHeader() As VSCubeHeader
        Get
            Return m_RowHeader
        End Get
        Set(value As VSCubeHeader)
            m_RowHeader = value
        End Set
    End Property

    Public Property ColumnHeader() As VSCubeHeader
        Get
            Return m_ColumnHeader
        End Get
        Set(value As VSCubeHeader)
            m_ColumnHeader = value
        End Set
    End Property

    Public Property Format() As VSCubeFormat
        Get
            Return m_Format
        End Get
        Set(value As VSCubeFormat)
            m_Format = value
        End Set
    End Property

#Region "Private"

    ''' <summary>
    ''' An index is used only when it is 0 or more and below Images.Count; a missing list, -1, or an
    ''' index past the end all give no image, and none of them throws.
    ''' </summary>
    Private Sub UpdateCachedImage()
        ' Get the requried image index
        If m_ImageList Is Nothing = False AndAlso m_LeftImageIndex < m_ImageList.Images.Count Then
            If m_LeftImageIndex >= 0 Then

                ' Get the new left image
                m_LeftImage = m_ImageList.Images(m_LeftImageIndex)

            Else
                ' Blank the image
                m_LeftImage = Nothing
            End If
        Else
            ' Blank the image
            m_LeftImage = Nothing
        End If

        ' Remember that we updated this
        m_LoadRefresh = True
    End Sub

    ''' <summary>
    ''' Paints the graphics in a fixed order: the strikeout line, then the square, then the bar,
    ''' then the left image. Because the image is drawn last, it sits on top of the bar.
    ''' </summary>
    Private Sub DrawSquareBar(g As Graphics)
        If m_Strikeout Then
            ' Cross out the cell
            Dim lRect As Rectangle = Me.Rect
            ' Goes from the bottom-left corner to the top-right corner, in the base class
            ' BorderColor.
            g.DrawLine(New Pen(BorderColor, 1.0F), lRect.Left, lRect.Bottom, lRect.Right, lRect.Top)
        End If

        If m_SquareVisible Then
            Dim lContentRect As Rectangle = Me.Rect
            Dim lBrush As SolidBrush
            If m_LeftImage Is Nothing = True Then
                ' The square is Height-4 pixels on each side with a 2 pixel margin. With an image
                ' it moves right by the image width plus 4, so it starts past the image's 2 pixel
                ' left margin.
                m_BarRect.X = Rect.X + 2
            Else
                m_BarRect.X = Rect.X + 4 + m_LeftImage.Width
            End If
            m_BarRect.Y = Rect.Y + 2
            m_BarRect.Width = Me.Height - 4
            m_BarRect.Height = Me.Height - 4
            lBrush = New SolidBrush(m_SquareColor)
            g.FillRectangle(lBrush, m_BarRect)
            g.DrawRectangle(Pens.Gray, m_BarRect)
        End If
        ' The bar always starts at X+3, whatever the image or square, and it is painted over the
        ' square when both are shown.
        If m_BarValue > 0 Then
            ' Percentage is set, so paint the rect
            m_BarRect.X = Rect.X + 3
            m_BarRect.Y = Rect.Y + 3

            ' Temporary settings to properly paint the bar'
            Dim lWhiteBrush As SolidBrush
            Dim lGradientBrush As LinearGradientBrush
            Dim lMainBarRect As Rectangle

            If m_BarValue <= 2 Then
                m_BarRect.Width = 2
            Else
                ' The bar gets BarValue percent of the width inside a 3 pixel margin on each side.
                ' For example, with a Width of 106 and a BarValue of 50, (106-6)/100*50 = 50
                ' pixels. The division is floating point, and Floor then Max keep the result at 2
                ' pixels or more.
                m_BarRect.Width = CInt(Max(Floor((Me.Width - 6) / 100 * m_BarValue), 2))
            End If
            m_BarRect.Height = Me.Height - 5

            ' Create the background brush and draw the background
            lWhiteBrush = New SolidBrush(m_BarDarkColor)
            g.FillRectangle(lWhiteBrush, m_BarRect)

            ' Create the gradient brush
            lMainBarRect = New Rectangle(m_BarRect.X, m_BarRect.Y + 3, m_BarRect.Width, m_BarRect.Height - 6)
            lGradientBrush = New LinearGradientBrush(lMainBarRect, m_BarDarkColor, m_BarLightColor, _
                LinearGradientMode.Vertical)

            ' Set our blend characteristics
            lGradientBrush.SetBlendTriangularShape(0.5F)

            ' Draw the gradient
            g.FillRectangle(lGradientBrush, lMainBarRect)
        End If

        ' Do we have an image
        If m_LeftImage Is Nothing = True Then
            ' There is no image, so just set the rect to nothing
            m_LeftImageRect = New Rectangle(0, 0, 0, 0)
            ' Leaving here with an empty image rectangle makes DrawText use the no-image layout.
            Exit Sub
        End If

        With m_LeftImageRect
            ' Start off by determining the location and size of the image
            .X = Rect.X + 2

            ' Center the icon
            .Y = Rect.Y + (Me.Height - m_LeftImage.Height) \ 2

            ' Set the size
            .Width = m_LeftImage.Width
            .Height = m_LeftImage.Height

            ' Now draw the image
            g.DrawImage(m_LeftImage, m_LeftImageRect)
        End With
    End Sub

    ''' <summary>
    ''' Reapplies the alignment properties to the shared StringFormat on every paint, so changes to
    ''' them take effect without rebuilding it. Text starts 2 pixels right of the image, or of the
    ''' cell edge when there is no image.
    ''' </summary>
    Private Sub DrawText(g As Graphics)
        Dim rectCell As Rectangle

        If m_Strikeout = False Then
            With m_StringFormat
                .Alignment = m_TextAlignment

                m_StringFormat.LineAlignment = m_LineAlignment

                If m_LeftImage Is Nothing = True Then
                    rectCell.X = Rect.X + 2
                    rectCell.Width = Rect.Width - 4
                Else
                    rectCell.X = m_LeftImageRect.X + m_LeftImageRect.Width + 2
                    rectCell.Width = Rect.Width - 6 - m_LeftImageRect.Width
                End If
                rectCell.Y = Rect.Y + 2
                rectCell.Height = Rect.Height - 2
                ' Formatting must happen before DrawString, because it sets m_TextBrush as a side
                ' effect.
                Dim Text As String = FormatText(m_Text)

                g.DrawString(Text, Me.Font, m_TextBrush, rectCell, m_StringFormat)

            End With
        End If
    End Sub

    ''' <summary>
    ''' Time-style formats treat the text as a number of minutes; every other style formats it as a
    ''' plain number.
    ''' </summary>
    Protected Function FormatText(p_Text As String) As String

        If Me.Format.StyleMesure = eCubeStyleMesure.Time Then

            Return FormatTime(p_Text)

        End If

        Return FormatString(p_Text)

    End Function

    Private Sub FormatType(ByVal p_Text As String)


    End Sub

    ''' <summary>
    ''' Text that is not numeric is returned unchanged in the foreground color. Numbers go through
    ''' Format.FormatString, and the Sign option decides whether positive and zero values get the
    ''' left parenthesis prefix.
    ''' </summary>
    Private Function FormatString(p_Text As String) As String

        Dim numValue As Decimal
        Dim text As String

        ' Reset to the default text brush
        m_TextBrush = m_ForeBrush

        If IsNumeric(p_Text) = False Then Return p_Text

        numValue = CDec(p_Text)

        ' See if it is positive, zero or negative
        If numValue > 0 Then

            If Me.Format.Sign = eCubeSign.Parentheses OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign Then

                text = strParentheseLeft & Strings.Format(numValue, Me.Format.FormatString)

            Else

                text = Strings.Format(numValue, Me.Format.FormatString)

            End If

            ' Colorization -1 reverses which sign is colored red. For example, with Sign set to
            ' Minus and Colorization 1, -5 is red and 5 is not; with Colorization -1, 5 is red and
            ' -5 is not.
            If m_Colorization = -1 AndAlso (Me.Format.Sign = eCubeSign.Minus OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign) Then
                m_TextBrush = otherBrush
            End If

        ElseIf numValue = 0 Then

            ' Is zero, so need to format it to what user has selected
            If Me.Format.Zero = eCubeZero.Empty Then

                ' An Empty zero option shows nothing. The Gray check below still runs, but it has
                ' no visible effect on empty text.
                text = ""

            ElseIf Me.Format.Sign = eCubeSign.Parentheses OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign Then

                text = strParentheseLeft & Strings.Format(numValue, Me.Format.FormatString)

            Else

                text = Strings.Format(numValue, Me.Format.FormatString)
            End If

            If Me.Format.Zero = eCubeZero.Gray Then
                m_TextBrush = zeroBrush

            End If

        Else

            ' Negative values get no prefix here; their look comes entirely from the format
            ' string.
            text = Strings.Format(numValue, Me.Format.FormatString)

            If m_Colorization <> -1 AndAlso (Me.Format.Sign = eCubeSign.Minus OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign) Then
                m_TextBrush = otherBrush
            End If

        End If

        Return text
    End Function

    ''' <summary>
    ''' Shows a minute count as whole hours, the separator, and two-digit minutes. For example, -135
    ''' gives abs 135, which is TotalHours 2.25, so "2", the separator, "15", with the negative
    ''' prefix added. Because TotalHours is used instead of Hours, 1500 minutes gives "25" rather
    ''' than wrapping at a day.
    ''' </summary>
    Private Function FormatTime(p_Text As String) As String
        Dim numValue As Decimal
        Dim text As String
        Dim doHour As Double
        Dim ts As TimeSpan

        ' Reset to the default text brush
        m_TextBrush = m_ForeBrush

        ' Parse the value to see if it is a negative (Color should be red)
        If Decimal.TryParse(p_Text, numValue) = False Then

            Return p_Text

        End If

        ts = TimeSpan.FromMinutes(Convert.ToDouble(Math.Abs(numValue)))

        doHour = Math.Floor(ts.TotalHours)
        ' PadLeft keeps the minutes at two digits, so 5 minutes gives "0", the separator, "05".
        text = doHour.ToString + strDoubleDot + ts.Minutes.ToString.PadLeft(2, "0")

        ' See if it is positive, zero or negative
        If numValue > 0 Then

            If Me.Format.Sign = eCubeSign.Parentheses OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign Then

                text = strParentheseLeft & text

            End If

            If m_Colorization = -1 AndAlso (Me.Format.Sign = eCubeSign.Minus OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign) Then
                m_TextBrush = otherBrush
            End If

        ElseIf numValue = 0 Then

            ' Is zero, so need to format it to what user has selected
            If Me.Format.Zero = eCubeZero.Empty Then

                text = ""

            ElseIf Me.Format.Sign = eCubeSign.Parentheses OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign Then

                text = strParentheseLeft & text

            End If

            If Me.Format.Zero = eCubeZero.Gray Then
                m_TextBrush = zeroBrush
            End If

        Else
            ' Unlike FormatString, the sign is dropped by Math.Abs above, so negatives are marked
            ' here with the negative prefix.
            text = strParentheseLeftNeg + text

            If m_Colorization <> -1 AndAlso (Me.Format.Sign = eCubeSign.Minus OrElse Me.Format.Sign = eCubeSign.ParentheseAndSign) Then
                m_TextBrush = otherBrush
            End If
        End If

        Return text
    End Function

    ''' <summary>
    ''' A recreated image list handle may no longer hold the same images, so the cached image is
    ''' marked for reloading.
    ''' </summary>
    Private Sub OnImageListRecreated(sender As Object, e As EventArgs)

        ' Force a re-load next time we paint
        m_LoadRefresh = False

    End Sub

#End Region

    ''' <summary>
    ''' The image must be loaded before DrawSquareBar lays it out, and DrawSquareBar must run before
    ''' DrawText, which reads the image rectangle it sets.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics)

        If Me.m_LoadRefresh = False Then
            UpdateCachedImage()
        End If

        MyBase.Draw(g)

        DrawSquareBar(g)
        DrawText(g)

    End Sub

End Class
