' Draws a Windows Forms tab control itself. When DisplayManager is Framework, user painting is on
' and OnPaint first copies the parent's pixels behind the control. For each shown tab it then
' builds a GraphicsPath for the chosen TabStyle and passes it through the fill step (chosen by
' ColorTabManager), then the border, caption and image steps. After the tabs it frames the
' selected page and draws a light line over the selected tab's bottom edge. Selection overrides
' steer away from disabled pages, font changes go to the native control through Win32 messages,
' and VSCustomTabPage children are hooked so their visibility changes cause a repaint.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

<ToolboxBitmap(GetType(TabControl))> _
Partial Public Class VSCustomTabControl
    Inherits System.Windows.Forms.TabControl

#Region "Handle Set Font"

    ''' <summary>
    ''' Platform-invoke declarations used only by OnFontChanged to hand a GDI font to the native tab
    ''' control and to free the previous one.
    ''' </summary>
    Friend Class NativeMethods
        <DllImport("user32.dll", EntryPoint:="SendMessage")> _
        Public Shared Function SendMessage(ByVal h As IntPtr, _
        ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
        End Function

        <DllImport("gdi32.dll", EntryPoint:="DeleteObject")> _
        Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
        End Function
    End Class

#End Region


#Region "Property"
    ''' <summary>
    ''' With Default, GetTabPath returns an empty path, so no fill or border is drawn and only the
    ''' caption and image appear.
    ''' </summary>
    Public Enum eTabStyle
        [Default]
        FloatLeft
        Rounded
    End Enum

    Public Enum eTabColorManager
        [Default]
        WindowsThemed
        Gradient
    End Enum

    Public Enum TabControlDisplayManager
        [Default]
        Framework
    End Enum

    ''' <summary>
    ''' Starts as Framework, which is why the constructor turns on user painting without the
    ''' property setter having run.
    ''' </summary>
    Private m_eTabviewManager As TabControlDisplayManager = TabControlDisplayManager.Framework

    <DefaultValue(GetType(TabControlDisplayManager), "Framework"), Category("Appearance")> _
    Public Property DisplayManager() As TabControlDisplayManager
        Get
            Return Me.m_eTabviewManager
        End Get
        Set(ByVal value As TabControlDisplayManager)
            Me.m_eTabviewManager = value
            ' Framework switches on UserPaint so OnPaint draws the tabs; the other value hands
            ' drawing back to the native control with its own padding.
            If Me.m_eTabviewManager.Equals(TabControlDisplayManager.Framework) Then
                Me.SetStyle(ControlStyles.UserPaint, True)
                ' Padding is the space around each tab's caption and icon, so this changes the tab
                ' rectangles that GetTabRect later returns to every drawing method.
                Me.Padding = New Point(9, 0)
            Else
                Me.Padding = New Point(6, 3)
                Me.SetStyle(ControlStyles.UserPaint, False)
            End If
        End Set
    End Property

    Private m_eTabStyle As eTabStyle

    <DefaultValue(GetType(eTabStyle), "[Default]"), Category("Appearance")> _
    Public Property TabStyle() As eTabStyle
        Get
            Return m_eTabStyle
        End Get
        Set(ByVal value As eTabStyle)
            m_eTabStyle = value
            ' Refresh repaints at once, so the new tab outline shows without waiting for another
            ' invalidation.
            Me.Refresh()
        End Set
    End Property

    Private m_eTabColorManager As eTabColorManager

    <DefaultValue(GetType(eTabColorManager), "[Default]"), Category("Appearance")> _
    Public Property ColorTabManager() As eTabColorManager
        Get
            Return m_eTabColorManager
        End Get
        Set(ByVal value As eTabColorManager)
            ' The new colour mode is used only on the next repaint, because this setter does not
            ' invalidate the control.
            m_eTabColorManager = value
        End Set
    End Property

#End Region

    Private tabPagesTabCustomControl As New TabPageCollection(Me)
    Private Const tabitemX As Integer = 48
    Private Const tabitemY As Integer = 29

#Region "Contructor"
    Public Sub New()
        MyBase.New()

        ' This mirrors the Framework branch of the DisplayManager setter, so a new control paints
        ' itself from the start.
        If Me.m_eTabviewManager.Equals(TabControlDisplayManager.Framework) Then
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.Padding = New Point(9, 0)
        End If

        ' Transparent back colours and double buffering go with PaintTransparentBackground, which
        ' repaints the parent behind the tabs on every paint.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.ResizeRedraw = True
    End Sub
#End Region

#Region "Custom Functions"

    ''' <summary>
    ''' Returns a new path that the caller owns and must dispose; PaintTabPage does this after all
    ''' four drawing steps.
    ''' </summary>
    Private Function GetTabPath(ByVal index As Integer) As GraphicsPath

        Dim path As New GraphicsPath
        path.Reset()
        Select Case m_eTabStyle
            Case eTabStyle.FloatLeft
                GetTabPathAnglePress(index, path)
            Case eTabStyle.Rounded
                GetTabPathArron(index, path)
            Case eTabStyle.Default

        End Select
        Return path
    End Function

    ''' <summary>
    ''' The path is open along the bottom, so FillPath closes it with a straight edge. Example: with
    ''' Left 100, Top 2 and Height 20, the first tab slants from (101, 23) up to (120, 4). A
    ''' selected later tab starts at x 85 so its slant overlaps the previous tab, while an
    ''' unselected one starts at (100, 8).
    ''' </summary>
    Private Function GetTabPathAnglePress(ByVal index As Integer, ByRef path As GraphicsPath) As GraphicsPath
        Dim tabrect As Rectangle = Me.GetTabRect(index)
        If index = 0 Then
            path.AddLine(tabrect.Left + 1, tabrect.Bottom + 1, tabrect.Left + tabrect.Height, tabrect.Top + 2)
            path.AddLine(tabrect.Left + tabrect.Height + 4, tabrect.Top, tabrect.Right - 3, tabrect.Top)
            path.AddLine(tabrect.Right - 1, tabrect.Top + 2, tabrect.Right - 1, tabrect.Bottom + 1)
        Else
            If index = Me.SelectedIndex Then
                path.AddLine(tabrect.Left + 5 - tabrect.Height, tabrect.Bottom + 1, tabrect.Left + 4, tabrect.Top + 2)
                path.AddLine(tabrect.Left + 8, tabrect.Top, tabrect.Right - 3, tabrect.Top)
                path.AddLine(tabrect.Right - 1, tabrect.Top + 2, tabrect.Right - 1, tabrect.Bottom + 1)
                path.AddLine(tabrect.Right - 1, tabrect.Bottom + 1, tabrect.Left + 5 - tabrect.Height, tabrect.Bottom + 1)
            Else
                path.AddLine(tabrect.Left, tabrect.Top + 6, tabrect.Left + 4, tabrect.Top + 2)
                path.AddLine(tabrect.Left + 8, tabrect.Top, tabrect.Right - 3, tabrect.Top)
                path.AddLine(tabrect.Right - 1, tabrect.Top + 2, tabrect.Right - 1, tabrect.Bottom + 1)
                path.AddLine(tabrect.Right - 1, tabrect.Bottom + 1, tabrect.Left, tabrect.Bottom + 1)
            End If
        End If
        Return path
    End Function

    ''' <summary>
    ''' arcSize is the width and height of each corner arc's bounding box, which gives a 4-pixel radius.
    ''' Unselected tabs start one pixel lower, so the selected tab stands taller.
    ''' </summary>
    Private Function GetTabPathArron(ByVal index As Integer, ByRef path As GraphicsPath) As GraphicsPath
        Dim arcSize As Integer = 8
        Dim tabrect As Rectangle = Me.GetTabRect(index)
        If index = 0 Then
            ' The first tab starts one pixel inside its rectangle, and a selected later tab starts
            ' on the left edge itself.
            path.AddLine(tabrect.Left + 1, tabrect.Bottom + 1, tabrect.Left + 1, tabrect.Top + arcSize)
            path.AddArc(tabrect.Left + 1, tabrect.Top, arcSize, arcSize, 180, 90)
            path.AddLine(tabrect.Left + 1 + arcSize, tabrect.Top, tabrect.Right - 1 - arcSize, tabrect.Top)
            path.AddArc(tabrect.Right - arcSize, tabrect.Top, arcSize, arcSize, 270, 90)
            path.AddLine(tabrect.Right, tabrect.Top + arcSize, tabrect.Right, tabrect.Bottom + 1)
        Else
            If index = Me.SelectedIndex Then
                path.AddLine(tabrect.Left, tabrect.Bottom + 1, tabrect.Left, tabrect.Top + arcSize)
                path.AddArc(tabrect.Left, tabrect.Top, arcSize, arcSize, 180, 90)
                path.AddLine(tabrect.Left + 1 + arcSize, tabrect.Top, tabrect.Right - 1 - arcSize, tabrect.Top)
                path.AddArc(tabrect.Right - arcSize, tabrect.Top, arcSize, arcSize, 270, 90)
                path.AddLine(tabrect.Right, tabrect.Top + arcSize, tabrect.Right, tabrect.Bottom + 1)
            Else
                path.AddLine(tabrect.Left + 1, tabrect.Bottom + 1, tabrect.Left + 1, tabrect.Top + 1 + arcSize)
                path.AddArc(tabrect.Left + 1, tabrect.Top + 1, arcSize, arcSize, 180, 90)
                path.AddLine(tabrect.Left + 1 + arcSize, tabrect.Top + 1, tabrect.Right - arcSize, tabrect.Top + 1)
                path.AddArc(tabrect.Right - arcSize, tabrect.Top + 1, arcSize, arcSize, 270, 90)
                path.AddLine(tabrect.Right, tabrect.Top + 1 + arcSize, tabrect.Right, tabrect.Bottom + 1)
            End If
        End If
        Return path
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = Me.ClientRectangle

        ' The parent's background is painted first so that the corners outside the tab shapes show
        ' what lies behind the control.
        Me.PaintTransparentBackground(g, r)

        ' ; TabPage Header
        If TabCount > 0 Then
            Dim count As Integer = (TabCount - 1)
            For j As Integer = 0 To count
                ' GetType is compared exactly, so only pages whose type is exactly VSCustomTabPage
                ' can be hidden. Pages of any other type, subclasses included, are always painted.
                If Not (Me.TabPages(j).GetType() Is GetType(VSCustomTabPage)) OrElse _
                       (CType(TabPages(j), VSCustomTabPage).Visible) Then
                    Me.PaintTabPage(e, j)
                End If
            Next
        End If

        'Draw a border around the TabPages.
        Dim pageArea As Rectangle

        If TabCount > 0 Then
            ' Falls back to the first page's bounds when nothing is selected. Inflating by one
            ' pixel puts the border just outside the page.
            pageArea = Me.TabPages(0).Bounds
            If Not SelectedTab Is Nothing Then pageArea = SelectedTab.Bounds
            pageArea.Inflate(1, 1)
            'Draw the border.
            ControlPaint.DrawBorder(e.Graphics, pageArea, VSThemedColors.ToolBorder, ButtonBorderStyle.Solid)
        End If

        ' Mark the selected tab.
        If Me.m_eTabStyle = eTabStyle.Rounded Then

            ' The line in ControlLightLight covers the border under the selected tab so that tab
            ' and page look joined. Its start point differs per style to match the outline's left
            ' edge.
            Select Case SelectedIndex
                Case -1  ' nothing selected or being deleted
                Case 0  ' Begining
                    Dim tb As Rectangle = Me.GetTabRect(SelectedIndex)
                    e.Graphics.DrawLine(SystemPens.ControlLightLight, tb.Left + 2, tb.Bottom + 1, tb.Right - 1, tb.Bottom + 1)
                Case Else
                    ' Middle of the Tab Control

                    ' set to last tab if selected past last tab
                    If SelectedIndex > TabCount - 1 Then
                        ' Clamps to the last tab before GetTabRect is called, since an index past
                        ' the end has no rectangle.
                        SelectedIndex = TabCount - 1
                    End If

                    Dim tb As Rectangle = Me.GetTabRect(SelectedIndex)
                    e.Graphics.DrawLine(SystemPens.ControlLightLight, tb.Left + 1, tb.Bottom + 1, tb.Right - 1, tb.Bottom + 1)
            End Select

        Else
            Select Case SelectedIndex
                Case -1  ' nothing selected or being deleted
                Case 0  ' Beginning
                    Dim tb As Rectangle = Me.GetTabRect(SelectedIndex)
                    e.Graphics.DrawLine(SystemPens.ControlLightLight, tb.Left + 2, tb.Bottom + 1, tb.Right - 2, tb.Bottom + 1)
                Case Else
                    ' Middle of the tab control

                    ' set to last tab if selected past last tab
                    If SelectedIndex > TabCount - 1 Then
                        SelectedIndex = TabCount - 1
                    End If

                    Dim tb As Rectangle = Me.GetTabRect(SelectedIndex)
                    ' Left + 6 - Height follows the FloatLeft slant, which starts at Left + 5 -
                    ' Height for a selected tab. For Left 100 and Height 20 the line starts at x
                    ' 86.
                    e.Graphics.DrawLine(SystemPens.ControlLightLight, tb.Left + 6 - tb.Height, tb.Bottom + 1, tb.Right - 2, tb.Bottom + 1)
            End Select
        End If

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

        ' In the designer a fixed vertical gradient fills the control. At run time the parent's
        ' own painting is reused so the control looks transparent.
        If Me.DesignMode Then
            Dim backBrush As LinearGradientBrush = New LinearGradientBrush(Me.Bounds, SystemColors.ControlLightLight, SystemColors.ControlLight, LinearGradientMode.Vertical)
            pevent.Graphics.FillRectangle(backBrush, Me.Bounds)
            backBrush.Dispose()
        Else : Me.PaintTransparentBackground(pevent.Graphics, Me.ClientRectangle)
        End If

    End Sub

    Protected Sub PaintTransparentBackground(ByVal g As Graphics, ByVal clipRect As Rectangle)

        ' With no parent there is nothing to paint through, so the same gradient as in design mode
        ' is used.
        If (Me.Parent Is Nothing) Then
            Dim backBrush As LinearGradientBrush = New LinearGradientBrush(Me.Bounds, SystemColors.ControlLightLight, SystemColors.ControlLight, LinearGradientMode.Vertical)
            g.FillRectangle(backBrush, Me.Bounds)
            backBrush.Dispose()
            Return
        End If

        ' Moves the clip rectangle into the parent's coordinates, and the translation below shifts
        ' drawing back. This way the parent paints the region under this control at the control's
        ' origin.
        clipRect.Offset(Me.Location)
        Dim e As PaintEventArgs = New PaintEventArgs(g, clipRect)
        ' Saving the graphics state lets the Finally block undo the translation and smoothing
        ' change, even if the parent's painting throws. Later drawing in OnPaint then uses the
        ' control's own coordinates.
        Dim gs As GraphicsState = g.Save
        g.SmoothingMode = SmoothingMode.HighSpeed

        Try
            g.TranslateTransform(CType(-Me.Location.X, Single), CType(-Me.Location.Y, Single))
            Me.InvokePaintBackground(Me.Parent, e)
            Me.InvokePaint(Me.Parent, e)
        Finally
            g.Restore(gs)
            clipRect.Offset(-Me.Location.X, -Me.Location.Y)
        End Try
    End Sub

    Private Sub PaintTabPage(ByVal e As PaintEventArgs, ByVal index As Integer)
        ' The order matters because each step draws over the previous one: fill, then outline,
        ' then caption, then icon.
        Dim path As GraphicsPath = Me.GetTabPath(index)
        Me.DrawFillTabPage(e.Graphics, index, path)
        Me.DrawBorderTabPage(e.Graphics, index, path)
        Me.DrawStringTabPage(e.Graphics, index)
        Me.DrawImagesTabPage(e.Graphics, index)
        path.Dispose()
    End Sub

    Private Sub DrawFillTabPage(ByVal g As Graphics, ByVal index As Integer, ByVal path As GraphicsPath)
        Select Case Me.ColorTabManager
            Case eTabColorManager.WindowsThemed
                ColorTabWindowsThemed(g, index, path)
            Case eTabColorManager.Gradient
                ColorTabGradient(g, index, path)
            Case eTabColorManager.Default
                ColorTabDefault(g, index, path)
        End Select

    End Sub

    ''' <summary>
    ''' Pages that are not VSCustomTabPage keep the ControlLight to ControlLightLight default. For
    ''' custom pages, TabState picks the colours only while CouleurSpecifique equals the value
    ''' compared below. Any other value becomes the start colour, with white as the end.
    ''' </summary>
    Private Sub ColorTabGradient(ByVal g As Graphics, ByVal index As Integer, ByVal path As GraphicsPath)
        Dim tabrect As Rectangle = Me.GetTabRect(index)
        Dim c As Color
        Dim c2 As Color
        Dim startColor As Color
        Dim endColor As Color
        c2 = SystemColors.ControlLightLight
        c = SystemColors.ControlLight
        If TabPages(index).GetType() Is GetType(VSCustomTabPage) Then
            If (CType(TabPages(index), VSCustomTabPage).CouleurSpecifique = System.Drawing.Color.FromArgb(-1)) Then

                Select Case CType(TabPages(index), VSCustomTabPage).TabState
                    Case VSCustomTabPage.eTabState.Default
                        c2 = SystemColors.ControlLightLight
                        c = SystemColors.ControlLight
                    Case VSCustomTabPage.eTabState.Information
                        c2 = Color.LightGreen
                        c = Color.Green
                    Case VSCustomTabPage.eTabState.Warning
                        c2 = Color.LightYellow
                        c = Color.Yellow
                    Case VSCustomTabPage.eTabState.Alert
                        c2 = Color.FromArgb(255, 128, 128)
                        c = Color.Red
                End Select

                ' A selected tab gets a white end colour and a start colour lightened by 75 per
                ' channel, capped at 255. Example: Green (0, 128, 0) becomes (75, 203, 75), and
                ' Red (255, 0, 0) becomes (255, 75, 75).
                If index = Me.SelectedIndex Then
                    c2 = Color.White
                    c = Color.FromArgb(Math.Min(255, c.R + 75), Math.Min(255, c.G + 75), Math.Min(255, c.B + 75))
                End If

            Else : c = CType(TabPages(index), VSCustomTabPage).CouleurSpecifique
                c2 = Color.White
            End If
        End If
        startColor = c
        endColor = c2
        ' A rectangle one pixel or less wide or high is skipped, because a LinearGradientBrush
        ' cannot be built on a degenerate rectangle.
        If (Not (tabrect.Height <= 1)) AndAlso (Not (tabrect.Width <= 1)) Then
            Dim br As LinearGradientBrush
            br = New LinearGradientBrush(tabrect, startColor, endColor, LinearGradientMode.ForwardDiagonal)
            ' TileFlipXY mirrors the gradient where the path goes outside the tab rectangle, such
            ' as a FloatLeft slant reaching left of Left, instead of leaving a hard seam.
            br.WrapMode = WrapMode.TileFlipXY
            g.FillPath(br, path)
            br.Dispose()
        End If
    End Sub

    Private Sub ColorTabDefault(ByVal g As Graphics, ByVal index As Integer, ByVal path As GraphicsPath)
        Using b As New SolidBrush(If(index = Me.SelectedIndex, SystemColors.ControlLightLight, SystemColors.Control))
            g.FillPath(b, path)
        End Using
    End Sub

    ''' <summary>
    ''' A hidden page keeps its place in TabPages; only its tab stops being painted.
    ''' </summary>
    Private Sub TabControl_VisibilityChange(ByRef sender As Object, ByVal p_blnVisible As Boolean)
        ' Only repaint is needed, because OnPaint checks each page's Visible flag on every pass.
        Me.Invalidate()
    End Sub

    Private Sub ColorTabWindowsThemed(ByVal g As Graphics, ByVal index As Integer, ByVal path As GraphicsPath)
        Dim tabrect As Rectangle = Me.GetTabRect(index)
        Dim myBrush As Brush

        ' This uses the same degenerate-rectangle guard as ColorTabGradient, placed before the
        ' brush is created.
        If (tabrect.Height <= 1) OrElse (tabrect.Width <= 1) Then Return

        myBrush = New LinearGradientBrush(tabrect, SystemColors.ControlLightLight, SystemColors.ControlLight, LinearGradientMode.Vertical)
        ' The selected tab gets a flat light fill and unselected tabs keep the vertical gradient,
        ' so the selection stands out.
        If index = Me.SelectedIndex Then
            myBrush.Dispose()
            myBrush = New SolidBrush(SystemColors.ControlLightLight)
        End If

        g.FillPath(myBrush, path)
        myBrush.Dispose()
    End Sub

    Private Sub DrawBorderTabPage(ByVal g As Graphics, ByVal index As Integer, ByVal path As GraphicsPath)
        Dim myPen As Pen = New Pen(SystemColors.ControlDark)

        If index = Me.SelectedIndex Then
            myPen.Dispose()
            ' The selected tab's outline uses the same ToolBorder colour as the page border drawn
            ' in OnPaint, so the two edges blend.
            myPen = New Pen(VSThemedColors.ToolBorder)
        End If

        g.DrawPath(myPen, path)
        myPen.Dispose()
    End Sub

    Private Sub DrawImagesTabPage(ByVal g As Graphics, ByVal index As Integer)

        Dim imageTemp As Image = Nothing

        ' A non-negative ImageIndex takes priority over ImageKey. A blank or whitespace key, or no
        ' ImageList, leaves the tab without an icon.
        If Me.TabPages(index).ImageIndex > -1 AndAlso Not Me.ImageList Is Nothing Then
            imageTemp = Me.ImageList.Images(Me.TabPages(index).ImageIndex)
        ElseIf Me.TabPages(index).ImageKey.Trim.Length > 0 Then
            If Not Me.ImageList Is Nothing Then imageTemp = Me.ImageList.Images(Me.TabPages(index).ImageKey)
        End If

        If Not imageTemp Is Nothing Then
            Dim tabrect As Rectangle = Me.GetTabRect(index)
            ' Draws a square icon of side Height - 2 near the right edge. Example: Right 200 and
            ' Height 20 give x 176 and an 18-pixel image. Its top is the fixed value 4 rather than
            ' relative to tabrect.Top.
            g.DrawImage(imageTemp, tabrect.Right - tabrect.Height - 4, 4, tabrect.Height - 2, tabrect.Height - 2)
        End If

    End Sub

    Private Sub DrawStringTabPage(ByVal g As Graphics, ByVal index As Integer)
        Dim tabrect As Rectangle = Me.GetTabRect(index)

        ' Draw string in tabpage
        Dim Left As Integer = tabrect.Left + 8
        Dim tabtop As Integer = tabrect.Top + 1
        Dim width As Integer = tabrect.Width - 6
        Dim height As Integer = tabrect.Height
        Dim layoutRectangle As New Rectangle(Left, tabtop, width, height)

        ' The first FloatLeft tab has its slanted edge across a width equal to its height, so the
        ' caption starts after the slant instead of 8 pixels in.
        If index = 0 AndAlso Me.TabStyle = eTabStyle.FloatLeft Then
            layoutRectangle = New Rectangle(tabrect.Left + tabrect.Height, tabrect.Top + 1, tabrect.Width - tabrect.Height, tabrect.Height)
        End If
        Dim tmpname As String = Me.TabPages(index).Text
        Dim sf As StringFormat = New StringFormat()
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        Dim tabfont As Font
        Dim textBrush As Brush = Nothing

        ' A disabled page's caption is greyed, matching OnSelecting, which refuses to select it.
        If (Not Me.TabPages(index).Enabled) Then
            textBrush = System.Drawing.SystemBrushes.ControlDark
        Else
            textBrush = System.Drawing.SystemBrushes.ControlText
        End If

        tabfont = Font

        If index = Me.SelectedIndex Then
            ' A bold copy is made only for the selected tab. That is why the Dispose below is also
            ' limited to the selected tab, since the control's own Font must not be disposed.
            tabfont = New Font(Font, FontStyle.Bold)
            If index <> 0 Then
            Else
                If Me.TabStyle = eTabStyle.FloatLeft Then
                    ' The bold caption on the selected first FloatLeft tab gets 5 extra pixels of
                    ' width, so ellipsis trimming starts later.
                    layoutRectangle = New Rectangle(tabrect.Left + tabrect.Height, tabrect.Top + 1, tabrect.Width - tabrect.Height + 5, tabrect.Height)
                End If
            End If
        End If
        ' Draw string.
        g.DrawString(tmpname, tabfont, textBrush, layoutRectangle, sf)
        If index = Me.SelectedIndex Then tabfont.Dispose()
    End Sub

#End Region


    Protected Overrides Sub OnSelecting(ByVal e As TabControlCancelEventArgs)

        ' Cancels a move onto a disabled page. If that page is the only one, at index 0, any Form
        ' hosted as its first control is closed and the page is removed. A disabled first page
        ' among several is still allowed to be selected.
        Select Case e.Action
            Case TabControlAction.Selecting
                If e.TabPage IsNot Nothing Then
                    If Not e.TabPage.Enabled Then
                        e.Cancel = True
                        If (e.TabPageIndex = 0 AndAlso TabPages.Count = 1) Then
                            If TabPages(0).Controls.Count > 0 Then
                                Dim frm As Form = TryCast(TabPages(0).Controls(0), Form)
                                If frm IsNot Nothing Then
                                    frm.Close()
                                End If
                            End If
                            Me.TabPages.RemoveAt(0)
                            Exit Select
                        Else
                            If (e.TabPageIndex = 0 AndAlso TabPages.Count > 1) Then
                                e.Cancel = False
                                Exit Select
                            End If
                        End If

                    End If

                End If
        End Select
        MyBase.OnSelecting(e)
    End Sub

    Protected Overrides Sub OnSelected(ByVal e As TabControlEventArgs)

        ' If a disabled page still ends up selected, selection moves to the next page, or to the
        ' previous one when it is the last. The repaint afterwards updates the bold caption and
        ' the selected outline.
        Select Case e.Action
            Case TabControlAction.Selected
                If (e.TabPage IsNot Nothing) Then
                    If (Not e.TabPage.Enabled) Then
                        If (e.TabPageIndex + 1 < TabPages.Count) Then
                            SelectedIndex = e.TabPageIndex + 1
                            Exit Select
                        Else
                            If (e.TabPageIndex > 0) Then
                                SelectedIndex = e.TabPageIndex - 1
                            End If
                        End If

                    End If

                End If
        End Select
        MyBase.OnSelected(e)
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
    End Sub

#Region "Handle Set Font"

    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
        MyBase.OnFontChanged(e)
        ' ToHfont creates a GDI font that this control must free. The handle is kept in m_hFont,
        ' and the previous one is deleted only after the native control has been given the new
        ' one.
        Dim hFont As IntPtr = Me.Font.ToHfont()
        ' 0x30 is WM_SETFONT, and a nonzero last argument asks the control to redraw. 0x1D is
        ' WM_FONTCHANGE, which makes it re-measure its tabs.
        NativeMethods.SendMessage(Me.Handle, &H30, hFont, CType(-1, IntPtr))
        NativeMethods.SendMessage(Me.Handle, &H1D, IntPtr.Zero, IntPtr.Zero)
        If m_hFont <> IntPtr.Zero Then NativeMethods.DeleteObject(m_hFont)
        m_hFont = hFont
        Me.UpdateStyles()
    End Sub

    ''' <summary>
    ''' Holds the GDI font currently set on the native control. While it is zero, no earlier font
    ''' needs deleting.
    ''' </summary>
    Private m_hFont As IntPtr = IntPtr.Zero

#End Region

#Region "SetAncestor TabPage Ajout/Supp"

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)

        If e.Control.GetType() Is GetType(VSCustomTabPage) Then
            ' A page with OriginalIndex -1 records its position at the moment it is added. A page
            ' that already carries a value keeps it, so the first position survives re-adding.
            Select Case DirectCast(e.Control, VSCustomTabPage).OriginalIndex
                Case -1
                    DirectCast(e.Control, VSCustomTabPage).OriginalIndex = Me.TabPages.IndexOf(DirectCast(e.Control, TabPage))
            End Select
            ' Subscribing here and unsubscribing in OnControlRemoved pairs the handler with
            ' membership. A page's visibility changes repaint only the tab control that currently
            ' holds it.
            AddHandler DirectCast(e.Control, VSCustomTabPage).VisibilityChange, AddressOf TabControl_VisibilityChange
        End If
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
        If (e.Control.GetType() Is GetType(VSCustomTabPage)) Then
            ' The handler is removed before the base class processes the removal.
            RemoveHandler DirectCast(e.Control, VSCustomTabPage).VisibilityChange, AddressOf TabControl_VisibilityChange
        End If
        MyBase.OnControlRemoved(e)
    End Sub

#End Region

#Region "Find Tab Public Function"
    ''' <summary>
    ''' Searches the live TabPages first and then tabPagesTabCustomControl, returning the first
    ''' match or Nothing. Each element is cast to VSCustomTabPage by the loop variable's type.
    ''' </summary>
    Public Function Find_Tab_By_Tag(ByVal p_oTag As Object) As VSCustomTabPage
        For Each _tab As VSCustomTabPage In Me.TabPages
            If TagMatches(_tab.Tag, p_oTag) Then
                Return _tab
            End If
        Next
        For Each _tab As VSCustomTabPage In Me.tabPagesTabCustomControl
            If TagMatches(_tab.Tag, p_oTag) Then
                Return _tab
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function TagMatches(ByVal a As Object, ByVal b As Object) As Boolean
        ' Tags that are Nothing or IConvertible are compared with the late-bound = operator, so an
        ' Integer 5 and a Long 5 match. Other objects fall back to Object.Equals.
        If (a Is Nothing OrElse TypeOf a Is IConvertible) AndAlso (b Is Nothing OrElse TypeOf b Is IConvertible) Then
            Return CBool(a = b)
        End If
        Return Object.Equals(a, b)
    End Function

    ''' <summary>
    ''' This works like Find_Tab_By_Tag, matching on the page's Name.
    ''' </summary>
    Public Function Find_Tab_By_Name(ByVal p_strName As String) As VSCustomTabPage
        For Each _tab As VSCustomTabPage In Me.TabPages
            If _tab.Name <> p_strName Then
                Continue For
            End If
            Return _tab
        Next
        For Each _tab As VSCustomTabPage In Me.tabPagesTabCustomControl
            If _tab.Name <> p_strName Then
                Continue For
            End If

            Return _tab
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' This works like Find_Tab_By_Tag, matching on the caption text.
    ''' </summary>
    Public Function Find_Tab_By_Text(ByVal p_strText As String) As VSCustomTabPage
        For Each _tab As VSCustomTabPage In Me.TabPages
            If _tab.Text <> p_strText Then
                Continue For
            End If
            Return _tab
        Next
        For Each _tab As VSCustomTabPage In Me.tabPagesTabCustomControl
            If _tab.Text <> p_strText Then
                Continue For
            End If

            Return _tab
        Next
        Return Nothing
    End Function

#End Region

End Class
