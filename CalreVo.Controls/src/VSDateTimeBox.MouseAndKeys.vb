' Paints the control and handles its mouse and keyboard input. Each paint updates scaling, reloads
' images only when flagged, sizes the control to the date box, then lays out and draws the
' caption, text and the two buttons. A press on a usable button sets a pressed flag and repaints
' only that button. The release clears the flag and opens the calendar or the time popup, so these
' flags carry state between the mouse handlers and the painting. The key handlers on the two inner
' boxes filter characters, handle Escape, Enter and Ctrl+A, and re-raise the events as the
' control's own.
Partial Public Class VSDateTimeBox
    Inherits System.Windows.Forms.UserControl

#Region " Déclaration "
#End Region

#Region " Variables générales d'accessibilité "
#End Region


#Region " Ecouter l'evenement de changement de date "
    Public Event DateChanged As EventHandler
#End Region


    ''' <summary>
    ''' Clearing _imagesLoaded makes the next OnPaint call LoadImages before drawing.
    ''' </summary>
    Private Sub OnRedrawTick(ByVal sender As Object, ByVal e As EventArgs)
        _imagesLoaded = False
        Invalidate()
    End Sub

#Region "Procedures d'affichage"
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        UpdateScaleFactors()
        If Not _imagesLoaded Then
            LoadImages()
        End If
        ' Height is reset to the date box height on every paint, so any other height set on the
        ' control does not persist.
        Me.Height = DateTextBox.Height
        LayoutButtons()
        LayoutTextBoxes()
        PaintCaption(pe.Graphics)
        PaintDisplayText(pe.Graphics)
        PaintButtons(pe.Graphics)

    End Sub
#End Region

    ''' <summary>
    ''' The calendar button sits right of the date box, the time menu button right of the time
    ''' box; each is highlighted while pressed and greyed when its box is read-only.
    ''' </summary>
    Private Sub PaintButtons(ByVal g As Graphics)
        If _dataType <> eDateTimeBoxDataType.Time Then
            _buttonBounds.X = DateTextBox.Right + 2
            PaintButton(g, _buttonImage, _buttonBounds, _dateClicked, DateTextBox.ReadOnly)
        Else
            ' At X = -Width the button lies wholly left of the control, e.g. width 16 gives X =
            ' -16 and right edge 0, so no point inside the control can hit it in OnMouseDown or
            ' OnMouseMove.
            _buttonBounds.X = -_buttonBounds.Width
        End If
        If _dataType <> eDateTimeBoxDataType.Date Then
            _timeButtonBounds.X = TimeTextBox.Right + 2
            PaintButton(g, _timeButtonImage, _timeButtonBounds, _timeButtonPressed, TimeTextBox.ReadOnly)
        Else
            _timeButtonBounds.X = -_timeButtonBounds.Width
        End If
    End Sub

    Private Sub PaintButton(ByVal g As Graphics, ByVal image As Image, ByVal bounds As Rectangle, ByVal pressed As Boolean, ByVal disabled As Boolean)
        ' The highlight is drawn first so the image is painted on top of it.
        If pressed Then
            _colorManager.DrawButtonHighlight(g, bounds, False, VSColorManager.HighlightMode.Pushed)
        End If
        ' Without an image, only a 1-pixel black outline of the bounds is drawn.
        If image Is Nothing Then
            Using p As New Pen(Color.Black, 1)
                g.DrawRectangle(p, bounds)
            End Using
        ElseIf disabled OrElse Not Enabled Then
            _colorManager.DrawImageDisabled(g, image, bounds, BackColor)
        Else
            g.DrawImage(image, bounds)
        End If
    End Sub

#Region "Redimensionnement"
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Beyond the base handling, resizing only invalidates; layout is recomputed in OnPaint.
        Invalidate()
    End Sub
#End Region

#Region "Gestion de la souris"
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' In the designer, clicks set no pressed state, so no popup opens on release.
        If Me.DesignMode Then Exit Sub
        ' The date button is tested first; a click on it that is refused (read-only or time-only)
        ' still falls through to the time button test.
        If _buttonBounds.Contains(e.X, e.Y) Then
            If Not DateTextBox.ReadOnly AndAlso _dataType <> eDateTimeBoxDataType.Time Then
                _dateClicked = True
                Invalidate(_buttonBounds)
                Exit Sub
            End If
        End If
        If Not (_timeButtonBounds.Contains(e.X, e.Y)) Then Exit Sub
        If TimeTextBox.ReadOnly Then Exit Sub
        If _dataType = eDateTimeBoxDataType.Date Then Exit Sub
        _timeButtonPressed = True
        Invalidate(_timeButtonBounds)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Me.DesignMode Then Exit Sub
        ' With no active child control the release does nothing further.
        If ActiveControl Is Nothing Then Exit Sub

        ' At most one popup opens per release, and the date button takes precedence over the time
        ' button.
        If _dateClicked And Not (DateTextBox.ReadOnly) Then
            _dateClicked = False
            Invalidate(_buttonBounds)
            ShowCalendar()
            Exit Sub
        End If

        If (_timeButtonPressed) And Not TimeTextBox.ReadOnly Then
            _timeButtonPressed = False
            Invalidate(_timeButtonBounds)
            ShowPopup()
        End If
    End Sub


    ''' <summary>
    ''' The hand cursor shows over a button only under the same read-only and data type conditions
    ''' that let OnMouseDown accept a press; everywhere else the cursor is reset to the default.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If Not DateTextBox.ReadOnly Then
            If _buttonBounds.Contains(e.X, e.Y) Then
                If _dataType <> eDateTimeBoxDataType.Time Then
                    Me.Cursor = Cursors.Hand
                    Exit Sub
                End If
            End If
        End If

        If Not TimeTextBox.ReadOnly Then
            If _timeButtonBounds.Contains(e.X, e.Y) Then
                If _dataType <> eDateTimeBoxDataType.Date Then
                    Me.Cursor = Cursors.Hand
                    Exit Sub
                End If
            End If
        End If
        Me.Cursor = Cursors.Default

    End Sub
#End Region

#Region "Evenements des Boutons"

#Region "Saisie clavier sur la partie date"
    Private Sub OnDateKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DateTextBox.KeyDown
        ' The control's KeyDown is raised first; a subscriber that sets Handled skips the built-in
        ' handling below.
        RaiseEvent KeyDown(Me, e)
        If e.Handled Then Exit Sub
        Select Case e.KeyValue
            ' Escape (27) discards typed text by reformatting _dateValue with _dateFormat. Enter
            ' (13) validates with f_Valider_Saisie. On success, focus moves forward to the next
            ' tab stop and wraps at the end. On failure, focus stays in the box.
            Case 27
                DateTextBox.Text = _dateValue.ToString(_dateFormat)
                DateTextBox.SelectionLength = 0
                e.Handled = True
            Case 13 'Chr(13)
                If Me.f_Valider_Saisie(True) Then
                    Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                Else
                    DateTextBox.Focus()
                End If
                e.Handled = True
            Case Keys.A
                If e.Control Then
                    DateTextBox.SelectAll()
                    e.Handled = True
                End If
        End Select
    End Sub
#End Region

#Region "Saisie clavier sur la partie heure"
    Private Sub OnTimeKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TimeTextBox.KeyDown
        RaiseEvent KeyDown(Me, e)
        If e.Handled Then Exit Sub
        Select Case e.KeyValue
            ' Same handling as the date box, but Escape restores the time part using _timeFormat.
            Case 27
                TimeTextBox.Text = _dateValue.ToString(_timeFormat)
                TimeTextBox.SelectionLength = 0
                e.Handled = True
            Case 13 'Chr(13)
                If Me.f_Valider_Saisie(True) Then
                    Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                Else
                    TimeTextBox.Focus()
                End If
                e.Handled = True
            Case Keys.A
                If e.Control Then
                    TimeTextBox.SelectAll()
                    e.Handled = True
                End If
        End Select
    End Sub
#End Region

#Region " Touches possibles pour la saisie de la date dans le element date du VSDateTimeBox "
    Private Sub OnDateKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DateTextBox.KeyPress
        Dim KeyDateIsNumber As Boolean
        KeyDateIsNumber = Char.IsDigit(e.KeyChar)
        ' Only digits, the culture's date separator from _dateFormatInfo, and control characters
        ' such as Backspace are kept. For example, with "/" as separator, "5" and "/" pass while
        ' "a" is swallowed and not forwarded as KeyPress.
        If (Not (KeyDateIsNumber)) AndAlso ((e.KeyChar <> _dateFormatInfo.DateSeparator)) Then
            If Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
                Exit Sub
            End If

        End If
        RaiseEvent KeyPress(Me, e)
    End Sub
#End Region

#Region " Touches possibles pour la saisie de l'heure dans le element heure du VSDateTimeBox "
    Private Sub OnTimeKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TimeTextBox.KeyPress
        Dim KeyDateIsNumber As Boolean
        KeyDateIsNumber = Char.IsDigit(e.KeyChar)
        ' The time box accepts digits, ":", "h", "H" and control characters; anything else is
        ' swallowed before the KeyPress event.
        If (Not (KeyDateIsNumber)) AndAlso ((e.KeyChar <> ":"c)) Then
            If e.KeyChar <> CChar("h") AndAlso e.KeyChar <> CChar("H") Then
                If Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                    Exit Sub
                End If
            End If
        End If
        RaiseEvent KeyPress(Me, e)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Wired to the time box's KeyUp: Up and Down are marked handled and not re-raised, while other
    ''' keys are forwarded as the control's KeyUp.
    ''' </summary>
    Private Sub OnArrowKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TimeTextBox.KeyUp
        Select Case e.KeyValue
            Case Keys.Up, Keys.Down
                e.Handled = True
            Case Else
                RaiseEvent KeyUp(Me, e)
        End Select
    End Sub

#Region " Evenements du controle "
    ''' <summary>
    ''' When _selectOnFocus is set, the text is selected and the control's own Enter is not raised.
    ''' </summary>
    Private Sub OnEnterSelectPart(ByVal sender As Object, ByVal e As EventArgs) Handles DateTextBox.Enter

        If (DateTextBox.ReadOnly) Then
            Exit Sub
        End If
        If _selectOnFocus Then
            DateTextBox.Focus()
            DateTextBox.SelectAll()
            Exit Sub
        End If
        ' Raising the control's own Enter here is skipped when the box is read-only or when
        ' select-on-focus applies.
        MyBase.OnEnter(e)
    End Sub

    ''' <summary>
    ''' Wired to Leave: collapsing the selection to the start means the text is not left highlighted
    ''' after focus moves away.
    ''' </summary>
    Private Sub OnDateGotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles DateTextBox.Leave
        DateTextBox.SelectionStart = 0
        DateTextBox.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Wired to the time box's Enter: the whole time text is selected only when the box is editable
    ''' and _selectOnFocus is set.
    ''' </summary>
    Private Sub OnTimeGotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TimeTextBox.Enter

        If (TimeTextBox.ReadOnly) Then
            Exit Sub
        End If
        If Not (_selectOnFocus) Then
            Exit Sub
        End If
        TimeTextBox.Focus()
        TimeTextBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Wired to the time box's Leave: the selection is collapsed to the start.
    ''' </summary>
    Private Sub OnTimeGotFocusClear(ByVal sender As Object, ByVal e As EventArgs) Handles TimeTextBox.Leave
        TimeTextBox.SelectionStart = 0
        TimeTextBox.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Wired to GotFocus: a read-only date box passes focus on to the next control. Exceptions are
    ''' swallowed, for example when ParentForm or its ActiveControl is Nothing.
    ''' </summary>
    Private Sub OnLeaveFocusNext(ByVal sender As Object, ByVal e As EventArgs) Handles DateTextBox.GotFocus
        If (DateTextBox.ReadOnly) Then
            Try
                Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                Me.ParentForm.ActiveControl.Focus()
            Catch

            End Try
        Else
            If _selectOnFocus Then
                DateTextBox.SelectAll()
            End If
        End If
    End Sub
#End Region

End Class
