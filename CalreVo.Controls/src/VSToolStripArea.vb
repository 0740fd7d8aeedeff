Imports System.Drawing

''' <summary>
''' Specifies the representation and the functioning (label and image) of a header or footer of a <see cref="VSToolStripAreaMenuItem" /> object.
''' </summary>
Public Class VSToolStripArea

#Region " Membres et Constructeur "
    Private m_Parent As VSToolStripAreaMenuItem
    Private m_Index As Integer
    Private m_Text As String
    Private m_Image As System.Drawing.Image
    Private m_Bounds As Rectangle
    Private m_LbBounds As Rectangle
    Private m_ImgBounds As Rectangle
    Private m_Font As Font
    Private m_sf As StringFormat

    ''' <summary>
    ''' Creates a new area instance.
    ''' </summary>
    ''' <param name="p_Parent">Specifies the composite parent object.</param>
    ''' <param name="p_Index">Specifies the position.</param>
    Public Sub New(ByVal p_Parent As VSToolStripAreaMenuItem, ByVal p_Index As Integer)
        Me.m_Parent = p_Parent

        Me.m_LbBounds = New Rectangle(0, 0, 0, 0)
        Me.m_sf = New StringFormat
        With Me.m_sf
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
            .Trimming = StringTrimming.EllipsisCharacter
            .FormatFlags = StringFormatFlags.NoWrap
        End With

        ' The font is taken from the parent once, here. A later change to the parent's Font does
        ' not reach this area unless Font is set.
        Me.m_Font = Me.m_Parent.Font

        Me.m_ImgBounds = New Rectangle(0, 0, 0, 0)
        Me.m_Text = String.Empty

        Me.m_Index = p_Index
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Specifies the icon associated with the area.
    ''' </summary>
    Public Property Image() As System.Drawing.Image
        Get
            Return Me.m_Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me.m_Image = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies or retrieves the text of the area.
    ''' </summary>
    Public Property Text() As String
        Get
            Return Me.m_Text
        End Get
        Set(ByVal value As String)
            Me.m_Text = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the size of the area.
    ''' </summary>
    Public Property Bounds() As Rectangle
        Get
            Return Me.m_Bounds
        End Get
        Set(ByVal value As Rectangle)
            Me.m_Bounds = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the font of the area.
    ''' </summary>
    Public Property Font() As Font
        Get
            Return Me.m_Font
        End Get
        Set(ByVal value As Font)
            Me.m_Font = value
        End Set
    End Property
#End Region

#Region " Méthodes "
    ''' <summary>
    ''' Draw the area into the specified <see cref="Graphics" />.
    ''' </summary>
    ''' <param name="g">Specifies the <see cref="Graphics" /> to use to draw the area.</param>
    Public Sub Draw(ByVal g As Graphics, ByVal p_ItemSize As Size)
        Dim imgSize As Size

        ' With no image, a square placeholder two pixels shorter than the item is used. For
        ' example, a 22-pixel-high item gets a 20x20 box.
        Dim defaultPictureSize As New Size(p_ItemSize.Height - 2 _
                                           , p_ItemSize.Height - 2)

        If Me.m_Image Is Nothing Then
            imgSize = defaultPictureSize
        Else
            imgSize = m_Image.Size
        End If
        ' The image is right-aligned 4 pixels from the edge and centred vertically. For example,
        ' width 200 and image width 16 give X = 180.
        Me.m_ImgBounds.X = p_ItemSize.Width - imgSize.Width - 4
        Me.m_ImgBounds.Y = (p_ItemSize.Height - imgSize.Height) \ 2
        Me.m_ImgBounds.Width = imgSize.Width
        Me.m_ImgBounds.Height = imgSize.Height
        ' The label sits left of the image. Its width comes from the widest text of both areas, so
        ' both labels get the same width. The parent's OnPaint must fill MaxTextWidth and
        ' MaxTextHeight before Draw runs.
        Me.m_LbBounds.X = Me.m_ImgBounds.X - Me.m_Parent.MaxTextWidth - 7
        Me.m_LbBounds.Y = (p_ItemSize.Height - Me.m_Parent.MaxTextHeight) \ 2
        Me.m_LbBounds.Width = Me.m_Parent.MaxTextWidth + 4
        Me.m_LbBounds.Height = Me.m_Parent.MaxTextHeight
        ' Bounds frames the label and the image. The parent's mouse hit test reads this rectangle,
        ' and only Draw updates it.
        Me.m_Bounds.X = Me.m_LbBounds.X - 2
        Me.m_Bounds.Y = 0
        Me.m_Bounds.Width = p_ItemSize.Width - Me.m_Bounds.X - 2
        Me.m_Bounds.Height = p_ItemSize.Height - 2

        ' When the item is checked, the picked area is filled orange and outlined in black. When
        ' it is unchecked, only the default area is filled.
        If Me.m_Parent.Checked Then
            If Me.m_Index = Me.m_Parent.AreaIndex Then
                Using sb As New SolidBrush(System.Drawing.Color.FromArgb(255, 192, 111))
                    g.FillRectangle(sb, Me.m_Bounds)
                End Using

                Using p0 As New Pen(Color.Black, 1)
                    g.DrawRectangle(p0, Me.m_Bounds)
                End Using
            Else
                Using p0 As New Pen(Color.LightGray, 1)
                    g.DrawRectangle(p0, Me.m_Bounds)
                End Using
            End If
        Else
            If Me.m_Index = Me.m_Parent.DefaultIndex Then
                Using sb As New SolidBrush(Color.Bisque)
                    g.FillRectangle(sb, Me.m_Bounds)
                End Using
            End If
            Using p0 As New Pen(Color.LightGray, 1)
                g.DrawRectangle(p0, Me.m_Bounds)
            End Using
        End If

        Using sb As New SolidBrush(Color.Black)
            g.DrawString(Me.m_Text, Me.m_Font, sb, Me.m_LbBounds, Me.m_sf)
        End Using

        ' Without an image, an empty outlined box still marks the image slot.
        If Me.m_Image Is Nothing Then
            Using p0 As New Pen(Color.Black, 1)
                g.DrawRectangle(p0, Me.m_ImgBounds)
            End Using
        Else
            g.DrawImage(m_Image, Me.m_ImgBounds)
        End If
    End Sub
#End Region
End Class
