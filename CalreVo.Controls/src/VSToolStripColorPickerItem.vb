''' <summary>
''' Fixed-size palette cell that shows only its colour.
''' </summary>
Public Class VSToolStripColorPickerItem
    Inherits ToolStripMenuItem

    Private __itemColor As Color

    ''' <summary>
    ''' Property de la couleur de l'item de la palette de couleur
    ''' </summary>
    ''' <value>Couleur a Affecter</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ItemColor() As Color
        Get
            Return Me.__itemColor
        End Get
        Set(ByVal value As Color)
            Me.__itemColor = value
        End Set
    End Property

    ''' <summary>
    ''' Constructeur de ToolStripItem de type ColorPaletteItem
    ''' </summary>
    ''' <param name="p_color">Couleur assignée a la propriété ItemColor</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_color As Color)
        MyBase.New()
        Me.ItemColor = p_color
        Me.Width = 24
        Me.Height = 24
        ' With AutoSize off, layout keeps the 24 by 24 size and does not size the item from its
        ' empty text.
        Me.AutoSize = False
        Me.DisplayStyle = ToolStripItemDisplayStyle.None
    End Sub

    ''' <summary>
    ''' Routine de redessin de la case de couleur
    ''' </summary>
    ''' <param name="pe"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' The base paint is not called, so no background or highlight is drawn, only a swatch
        ' inset 2 pixels on each side.
        Using _SB As New SolidBrush(Me.__itemColor)
            pe.Graphics.FillRectangle(_SB, New Drawing.Rectangle(2, 2, Me.Width - 4, Me.Height - 4))
        End Using
    End Sub

End Class
