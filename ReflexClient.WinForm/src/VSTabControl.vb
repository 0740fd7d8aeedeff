Namespace Global.CalreVo.Controls

    ''' <summary>Apparence des onglets d'un VSTabControl.</summary>
    Public Enum VSTabControlStyle
        ''' <summary>
        ''' Default keeps the standard TabControl drawing. Any other value switches the control to
        ''' owner drawing.
        ''' </summary>
        [Default]
        VisualStudio
        StyleOutlook
        IconAndText
        tswOrange
    End Enum

    ''' <summary>
    ''' TabControl des barres de navigation des fiches (barre "Outlook" des fiches société,
    ''' contact, établissement, groupe, opportunité). Hors du style Default, les onglets sont
    ''' dessinés par le contrôle : fond et couleur de l'onglet actif selon le style, image de
    ''' l'onglet (ImageList) devant son texte.
    ''' </summary>
    Public Class VSTabControl
        Inherits System.Windows.Forms.TabControl

        Private _Style As VSTabControlStyle = VSTabControlStyle.Default

        <System.ComponentModel.DefaultValue(GetType(VSTabControlStyle), "Default")>
        Public Property Style() As VSTabControlStyle
            Get
                Return _Style
            End Get
            Set(ByVal value As VSTabControlStyle)
                _Style = value
                ' OwnerDrawFixed is what makes OnDrawItem run for each tab. Returning to Default
                ' restores Normal drawing.
                Me.DrawMode = If(value = VSTabControlStyle.Default, TabDrawMode.Normal, TabDrawMode.OwnerDrawFixed)
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Selected-tab background: fixed orange shades for StyleOutlook and tswOrange, Window for
        ''' VisualStudio, ControlLight otherwise. Inactive tabs use SystemColors.Control.
        ''' </summary>
        Private Function Couleur_Active() As Color
            Select Case _Style
                Case VSTabControlStyle.StyleOutlook : Return Color.FromArgb(255, 213, 140)
                Case VSTabControlStyle.tswOrange : Return Color.FromArgb(255, 160, 60)
                Case VSTabControlStyle.VisualStudio : Return SystemColors.Window
                Case Else : Return SystemColors.ControlLight
            End Select
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            ' Skips any index outside the tab pages, such as -1.
            If e.Index < 0 OrElse e.Index >= Me.TabPages.Count Then Exit Sub
            Dim page As TabPage = Me.TabPages(e.Index)
            Dim actif As Boolean = (e.Index = Me.SelectedIndex)
            Using fond As New SolidBrush(If(actif, Couleur_Active(), SystemColors.Control))
                e.Graphics.FillRectangle(fond, e.Bounds)
            End Using
            Dim x As Integer = e.Bounds.X + 3
            ' The image is drawn only when ImageIndex falls within the ImageList. Otherwise the
            ' text starts 3 px in.
            If Me.ImageList IsNot Nothing AndAlso page.ImageIndex >= 0 AndAlso page.ImageIndex < Me.ImageList.Images.Count Then
                Dim img As Image = Me.ImageList.Images(page.ImageIndex)
                ' Vertically centered: a 16 px image in a 22 px tab starts 3 px below the top.
                e.Graphics.DrawImage(img, x, e.Bounds.Y + (e.Bounds.Height - img.Height) \ 2)
                ' The text follows the image after a 3 px gap: bounds X of 0 with a 16 px image
                ' gives x = 22.
                x += img.Width + 3
            End If
            Dim zone As New Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height)
            ' The text colour is ControlText for every style.
            TextRenderer.DrawText(e.Graphics, page.Text, Me.Font, zone, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        End Sub

    End Class

End Namespace
