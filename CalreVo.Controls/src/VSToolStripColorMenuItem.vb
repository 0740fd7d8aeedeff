''' <summary>
''' Menu item that paints its own colour swatch, its text and a check border. DisplayStyle None
''' stops the base item from drawing its text or image, so OnPaint draws them instead. The text
''' format is built once in the constructor and reused on every paint. The IsDefaultItem flag is
''' only stored here.
''' </summary>
Public Class VSToolStripColorMenuItem
    Inherits ToolStripMenuItem

#Region "Declarations"
    Private __ItemColor As Color
    Private __oFormatDesign As Drawing.StringFormat
    Private __blnIsDefaultItem As Boolean
    Private __blnIsCustomItem As Boolean

#End Region

#Region "Proprietes"
    Public ReadOnly Property ItemColor() As Color
        Get
            Return Me.__ItemColor
        End Get
    End Property

    Public Property IsDefaultItem() As Boolean
        Get
            Return Me.__blnIsDefaultItem
        End Get
        Set(ByVal Value As Boolean)
            Me.__blnIsDefaultItem = Value
        End Set
    End Property


    Public Property IsCustomItem() As Boolean
        Get
            Return Me.__blnIsCustomItem
        End Get
        Set(ByVal value As Boolean)
            Me.__blnIsCustomItem = value
        End Set
    End Property

#End Region


#Region "Constructeurs"
    ''' <summary>
    ''' Constructeur avec paramètres.
    ''' </summary>
    ''' <param name="p_Color"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_Color As Color)
        MyBase.New()
        Me.__ItemColor = p_Color
        Me.DisplayStyle = ToolStripItemDisplayStyle.None
        ' Text keeps to one line, is centred vertically and ends in an ellipsis when the name is
        ' too long.
        Me.__oFormatDesign = New Drawing.StringFormat()
        Me.__oFormatDesign.Alignment = StringAlignment.Near
        Me.__oFormatDesign.LineAlignment = StringAlignment.Center
        Me.__oFormatDesign.Trimming = StringTrimming.EllipsisCharacter
        Me.__oFormatDesign.FormatFlags = StringFormatFlags.NoWrap
        Me.__blnIsDefaultItem = False
        Me.__blnIsCustomItem = False
    End Sub
#End Region
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
        ' The swatch is skipped only for a custom item whose colour is exactly white. A custom
        ' item with any other colour, and every non-custom item, gets the 19-pixel block.
        If Not Me.__blnIsCustomItem OrElse Me.__ItemColor <> Color.White Then
            '' Dessiner le block de couleur
            Using _oBrush As New SolidBrush(Me.__ItemColor)
                pe.Graphics.FillRectangle(_oBrush, New Rectangle(2, 2, 19, 19))
            End Using
        End If
        '' Dessiner le texte et la coche
        Dim _oAreaText As New Rectangle
        _oAreaText.Width = Me.Width - 24
        ' The text starts at x=26, just right of the swatch, which runs from x=2 to x=20.
        _oAreaText.X = 26
        ' Integer division centres the text vertically. For example, a height of 22 and a font
        ' height of 13 give (22-13)\2 = 4.
        _oAreaText.Y = (Me.Height - Me.Font.Height) \ 2
        _oAreaText.Height = Me.Font.Height
        Using _oBrush As New SolidBrush(Me.ForeColor)
            pe.Graphics.DrawString(Me.Text, Me.Font, _oBrush, _oAreaText, Me.__oFormatDesign)

        End Using
        If Me.Checked Then
            Dim _rect As New Rectangle
            ' With X=1 and width Width-2, the right edge falls at Width-1, because DrawRectangle
            ' covers width+1 pixels. This keeps the border inside the item bounds.
            _rect.Height = Me.Height - 2
            _rect.Width = Me.Width - 2
            _rect.X = 1
            _rect.Y = 1
            Using _penBordure As New Pen(Color.Blue, 1)
                pe.Graphics.DrawRectangle(_penBordure, _rect)
            End Using
        End If
    End Sub
End Class
