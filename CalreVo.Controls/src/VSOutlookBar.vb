Imports System.ComponentModel

''' <summary>
''' An Outlook-style bar: one header per visible category, the selected category open between
''' the headers above and below it, showing its buttons; arrows scroll buttons that do not fit.
''' </summary>
<Designer(GetType(OutlookBarDesigner))>
Public Class VSOutlookBar
    Inherits Control

    ''' <summary>
    ''' Each header is this tall. TrackMouse also uses it as the pixel step of one arrow click.
    ''' </summary>
    Private Const HeaderHeight As Integer = 22
    Private Const ArrowSize As Integer = 16

    Private ReadOnly _categories As VSOutlookCategoryCollection
    Private _selectedCategory As VSOutlookCategory
    Private _imageList As ImageList
    ''' <summary>
    ''' This is how many pixels the button list is moved up. A new selected category resets it to 0,
    ''' and TrackMouse keeps it between 0 and the overflow.
    ''' </summary>
    Private _scrollOffset As Integer
    ''' <summary>
    ''' LayoutButtons sets this to the unscrolled height of the whole button list, trailing spacing
    ''' included. TrackMouse reads it for the scroll limit.
    ''' </summary>
    Private _contentHeight As Integer
    Private _hotButton As VSOutlookButton

    ''' <summary>
    ''' LayoutButtons writes these three fields; TrackMouse hit-tests them and OnPaint draws them.
    ''' </summary>
    Friend ScrollButtonsVisible As Boolean
    Friend ScrollUpBounds As Rectangle
    Friend ScrollDownBounds As Rectangle

    Public Sub New()
        _categories = New VSOutlookCategoryCollection(Me)
        ' All painting is custom and double buffered, and any resize repaints the whole control.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        BackColor = SystemColors.Window
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Categories As VSOutlookCategoryCollection
        Get
            Return _categories
        End Get
    End Property

    <Browsable(False)>
    Public Property SelectedCategory As VSOutlookCategory
        Get
            Return _selectedCategory
        End Get
        Set(ByVal value As VSOutlookCategory)
            ' The value is not checked here. RefreshLayout replaces it with the first visible
            ' category when it is Nothing, not in Categories, or hidden.
            _selectedCategory = value
            _scrollOffset = 0
            RefreshLayout()
        End Set
    End Property

    Public Property ImageList As ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal value As ImageList)
            _imageList = value
            RefreshLayout()
        End Set
    End Property

    ''' <summary>Un-pushes the other buttons of the category and pushes this one.</summary>
    Friend Sub PushButton(ByVal p_Button As VSOutlookButton)
        If p_Button.ParentCategory IsNot Nothing Then
            ' At most one button per category stays pushed.
            For Each other As VSOutlookButton In p_Button.ParentCategory.Buttons
                If other IsNot p_Button AndAlso other.Pushed Then other.Pushed = False
            Next
        End If
        p_Button.Pushed = True
    End Sub

    ''' <summary>Places the headers, the buttons of the open category and the scroll arrows.</summary>
    Friend Sub RefreshLayout()
        ' When no category is visible, _selectedCategory stays Nothing and no buttons are laid
        ' out.
        If _selectedCategory Is Nothing OrElse Not _categories.Contains(_selectedCategory) OrElse Not _selectedCategory.Visible Then
            _selectedCategory = Nothing
            For Each category As VSOutlookCategory In _categories
                If category.Visible Then _selectedCategory = category : Exit For
            Next
        End If
        Dim visible As New List(Of VSOutlookCategory)
        For Each category As VSOutlookCategory In _categories
            If category.Visible Then visible.Add(category)
        Next
        Dim selectedIndex As Integer = visible.IndexOf(_selectedCategory)
        ' Headers up to and including the selected one stack from the top. The rest stack up from
        ' the bottom, and the content fills the gap between. For example, Height 300 with 4
        ' visible and selected index 1 gives content 44–256 and headers at 0, 22, 256 and 278.
        Dim contentTop As Integer = (selectedIndex + 1) * HeaderHeight
        Dim contentBottom As Integer = Height - (visible.Count - selectedIndex - 1) * HeaderHeight
        For i As Integer = 0 To visible.Count - 1
            Dim top As Integer = If(i <= selectedIndex, i * HeaderHeight, contentBottom + (i - selectedIndex - 1) * HeaderHeight)
            visible(i)._itemBounds = New Rectangle(0, top, Width, HeaderHeight)
            ' Math.Max keeps the content height at least 0 when the control is too short for all
            ' headers.
            visible(i)._contentBounds = If(i = selectedIndex, Rectangle.FromLTRB(0, contentTop, Width, Math.Max(contentTop, contentBottom)), Rectangle.Empty)
            ' OnPaint draws button text with this format, so each category needs one before
            ' painting.
            If visible(i)._stringFormat Is Nothing Then visible(i).ResetStringFormat()
        Next
        If _selectedCategory IsNot Nothing Then LayoutButtons(_selectedCategory)
        Invalidate()
    End Sub

    Private Sub LayoutButtons(ByVal p_Category As VSOutlookCategory)
        Dim area As Rectangle = p_Category._contentBounds
        Dim imageSize As Size = If(_imageList Is Nothing, New Size(16, 16), _imageList.ImageSize)
        Dim textHeight As Integer = Font.Height
        Dim y As Integer = area.Top + p_Category.ButtonSpacing - _scrollOffset
        For Each button As VSOutlookButton In p_Category.Buttons
            ' Hidden buttons get empty bounds, so OnPaint and the hit test skip them.
            If Not button.Visible Then
                button._bounds = Rectangle.Empty : button._imageBounds = Rectangle.Empty
                button._hitBounds = Rectangle.Empty : button._textBounds = Rectangle.Empty
                Continue For
            End If
            If p_Category.LayoutType = CategoryLayoutType.TextBelow Then
                ' The image is centred horizontally, and the text gets the full width under it.
                button._imageBounds = New Rectangle((Width - imageSize.Width) \ 2, y + 2, imageSize.Width, imageSize.Height)
                button._textBounds = New Rectangle(2, button._imageBounds.Bottom + 2, Width - 4, textHeight)
            Else
                ' Image and text share a row as tall as the larger of the two, with the image
                ' centred in it. For example, 16-pixel images with 20-pixel text are moved down
                ' (20−16)\2 = 2.
                Dim h As Integer = Math.Max(imageSize.Height, textHeight)
                button._imageBounds = New Rectangle(4, y + 2 + (h - imageSize.Height) \ 2, imageSize.Width, imageSize.Height)
                button._textBounds = New Rectangle(button._imageBounds.Right + 4, y + 2, Width - button._imageBounds.Right - 8, h)
            End If
            button._bounds = Rectangle.FromLTRB(0, y, Width, Math.Max(button._imageBounds.Bottom, button._textBounds.Bottom) + 2)
            button._hitBounds = button._textBounds
            y = button._bounds.Bottom + p_Category.ButtonSpacing
        Next
        ' Adding back _scrollOffset gives the height as if unscrolled, so it does not change while
        ' scrolling.
        _contentHeight = y + _scrollOffset - area.Top
        ScrollButtonsVisible = _contentHeight > area.Height
        If Not ScrollButtonsVisible Then _scrollOffset = 0
        ' The arrows sit in the top-right and bottom-right corners of the content area.
        ScrollUpBounds = New Rectangle(area.Right - ArrowSize - 2, area.Top + 2, ArrowSize, ArrowSize)
        ScrollDownBounds = New Rectangle(area.Right - ArrowSize - 2, area.Bottom - ArrowSize - 2, ArrowSize, ArrowSize)
    End Sub

    ''' <summary>Follows the mouse over the buttons, and acts on a left click.</summary>
    Friend Sub TrackMouse(ByVal e As MouseEventArgs)
        Dim hot As VSOutlookButton = Nothing
        If _selectedCategory IsNot Nothing Then
            For Each button As VSOutlookButton In _selectedCategory.Buttons
                ' The content check stops buttons scrolled under a header from lighting up. If
                ' several match, the last one wins.
                If button.Enabled AndAlso button._bounds.Contains(e.Location) AndAlso _selectedCategory._contentBounds.Contains(e.Location) Then hot = button
            Next
        End If
        If hot IsNot _hotButton Then
            _hotButton = hot
            Invalidate()
        End If
        ' Mouse moves arrive with MouseButtons.None, so only the highlight is updated. Actions run
        ' only on a left-button release.
        If e.Button <> MouseButtons.Left Then Return
        If ScrollButtonsVisible AndAlso ScrollUpBounds.Contains(e.Location) Then
            _scrollOffset = Math.Max(0, _scrollOffset - HeaderHeight)
            RefreshLayout()
        ElseIf ScrollButtonsVisible AndAlso ScrollDownBounds.Contains(e.Location) Then
            ' The limit aligns the list's end with the content bottom. For example, content 400,
            ' area 200 and offset 190 give Min(200, 212) = 200.
            _scrollOffset = Math.Min(_contentHeight - _selectedCategory._contentBounds.Height, _scrollOffset + HeaderHeight)
            RefreshLayout()
        ElseIf hot IsNot Nothing Then
            hot.Select()
        Else
            ' A click on nothing else selects the header under it, which also resets the scroll.
            For Each category As VSOutlookCategory In _categories
                If category.Visible AndAlso category._itemBounds.Contains(e.Location) Then
                    SelectedCategory = category
                    Exit For
                End If
            Next
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Passing no button keeps TrackMouse to highlighting only.
        TrackMouse(New MouseEventArgs(MouseButtons.None, 0, e.X, e.Y, 0))
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        TrackMouse(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        _hotButton = Nothing
        Invalidate()
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' Every bound depends on Width and Height, so layout is redone on resize.
        RefreshLayout()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        If _selectedCategory IsNot Nothing Then
            ' Clipping keeps scrolled buttons from painting over headers. It is reset before the
            ' arrows and headers are drawn.
            g.SetClip(_selectedCategory._contentBounds)
            For Each button As VSOutlookButton In _selectedCategory.Buttons
                If button._bounds.IsEmpty Then Continue For
                If button.Pushed OrElse button Is _hotButton Then
                    ' A pushed button shows the pressed colour even while the mouse is over it.
                    Using back As New SolidBrush(If(button.Pushed, ProfessionalColors.ButtonPressedHighlight, ProfessionalColors.ButtonSelectedHighlight))
                        g.FillRectangle(back, button._bounds)
                    End Using
                End If
                ' An ImageIndex outside the list draws no image, but the text is still drawn.
                If _imageList IsNot Nothing AndAlso button.ImageIndex >= 0 AndAlso button.ImageIndex < _imageList.Images.Count Then
                    If button.Enabled Then
                        g.DrawImage(_imageList.Images(button.ImageIndex), button._imageBounds)
                    Else
                        ControlPaint.DrawImageDisabled(g, _imageList.Images(button.ImageIndex), button._imageBounds.X, button._imageBounds.Y, BackColor)
                    End If
                End If
                Using fore As New SolidBrush(If(button.Enabled, ForeColor, SystemColors.GrayText))
                    g.DrawString(button.Text, Font, fore, button._textBounds, _selectedCategory._stringFormat)
                End Using
            Next
            g.ResetClip()
            If ScrollButtonsVisible Then
                ControlPaint.DrawScrollButton(g, ScrollUpBounds, ScrollButton.Up, ButtonState.Normal)
                ControlPaint.DrawScrollButton(g, ScrollDownBounds, ScrollButton.Down, ButtonState.Normal)
            End If
        End If
        ' Headers are drawn last, so they are on top of everything else.
        For Each category As VSOutlookCategory In _categories
            If Not category.Visible OrElse category._itemBounds.IsEmpty Then Continue For
            ControlPaint.DrawButton(g, category._itemBounds, ButtonState.Normal)
            TextRenderer.DrawText(g, category.Text, Font, category._itemBounds, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        Next
    End Sub

End Class
