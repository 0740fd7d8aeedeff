' Draws the caption and lays out the control's parts on each paint, and handles presses on the
' drawn buttons beside CodeTextBox. It filters and validates what is typed into CodeTextBox,
' converts bound values and sets its tooltip. A mouse press only records a pressed flag for the
' button under the pointer, and the matching mouse release acts on it, after validating and
' committing the text unless the control is read-only. State is shared across handlers through
' _readOnly, the pressed flags, _entryValidated and _decimalKeyDown. KeyDown must set
' _decimalKeyDown before KeyPress reads it.
Imports System.ComponentModel

Partial Public Class VsCodeLibellePicker
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Number format used by KeyPress to accept sign, group and decimal separator characters and by
    ''' the parse handlers. It must be set before a numeric key press or parse reaches it.
    ''' </summary>
    Dim nfi As System.Globalization.NumberFormatInfo


#Region "Affichages"

    ' Evénement qui intercepte l'affichage
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' Scale factors are refreshed on every paint. Images and the data-type format load once,
        ' guarded by their flags, before the layout steps below use them.
        Call UpdateScaleFactors()
        If _imagesLoaded = False Then
            Call LoadImages()
        End If
        If _formatInitialized = False Then
            Call ApplyDataType()
        End If
        ' In single-line mode the control's height follows the text box. In multiline mode the
        ' text box stretches to the control. A real height change here raises OnResize, which
        ' invalidates again.
        If CodeTextBox.Multiline = False Then
            Me.Height = CodeTextBox.Height
        Else
            CodeTextBox.Height = Me.Height
        End If
        ' Button rectangles are laid out before the caption is drawn, because AffichageDetail
        ' reads _leftButtonBounds to find the caption's right edge.
        Call LayoutButtonRects()
        Call LayoutControls()
        Call LayoutNormalImageRect()
        Call AffichageDetail(pe.Graphics)
        Call PaintControl(pe.Graphics)
        MyBase.OnPaint(pe)
    End Sub

    ' Evénement de resize
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Invalidating the whole control makes OnPaint redo every layout step for the new size.
        Me.Invalidate()
    End Sub

#End Region

    ''' <summary>
    ''' Draws the caption in the room left of the code box (or of the left image), underlined in
    ''' LineColor when LabelUnderLine is set.
    ''' </summary>
    Private Sub AffichageDetail(ByVal g As Graphics)
        ' Nothing is drawn when _libelleSeul is set.
        If _libelleSeul Then Exit Sub
        ' The caption runs from the radio button's right edge (or 0) to the left button when it is
        ' visible, else to the text box. Example: radio right 20, box left 120, no left button
        ' gives X 20, width 100. Math.Max keeps the width at 0 when the right edge is left of X.
        Dim right As Integer = If(_leftButtonVisible, _leftButtonBounds.Left, CodeTextBox.Left)
        Dim area As New Rectangle(If(_selectionnable, SelectRadioButton.Right, 0), 0, 0, Me.Height)
        area.Width = Math.Max(0, right - area.X)
        _stringFormat.Alignment = _labelAlign
        ' A disabled control draws its caption in GrayText whatever ForeColor is.
        Using brush As New SolidBrush(If(Me.Enabled, Me.ForeColor, SystemColors.GrayText))
            g.DrawString(_defaultText, Me.Font, brush, area, _stringFormat)
        End Using
        If _labelUnderLine Then
            Using pen As New Pen(_lineColor)
                ' The underline sits on the bottom pixel row and spans only the caption area.
                g.DrawLine(pen, area.Left, Me.Height - 1, area.Right, Me.Height - 1)
            End Using
        End If
    End Sub

#Region "Evènements"

    ' Clic souris
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)


        ' A press counts only at run time and only while a child control is active. It is recorded
        ' here and acted on in OnMouseUp. Each Exit Sub stops at the first match, so overlapping
        ' rectangles favour the left button, then the right one.
        If Me.DesignMode = False Then

            If Not (Me.ActiveControl Is Nothing) Then

                ' The left button takes a press even in read-only mode, unlike the two right
                ' buttons.
                If _leftButtonBounds.Contains(e.X, e.Y) Then
                    If _leftButtonVisible = True Then
                        If _leftButtonEnabled = True Then
                            _leftButtonPressed = True
                            Me.Invalidate(_leftButtonBounds)
                            Exit Sub
                        End If
                    End If
                End If
                ' The right button only takes a press when _rightButtonVisible and _rightButtonEnabled are set and
                ' the control is not in browse mode.
                If _rightButtonBounds.Contains(e.X, e.Y) Then
                    If _rightButtonVisible = True Then
                        If _rightButtonEnabled = True Then
                            If _readOnly = False Then
                                _rightButtonPressed = True
                                Me.Invalidate(_rightButtonBounds)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' The second right button depends on _afficheCouleur rather than a visible/enabled
                ' pair.
                If _rightButton2Bounds.Contains(e.X, e.Y) Then
                    If _afficheCouleur = True Then
                        If _readOnly = False Then
                            _rightButton2Pressed = True
                            Me.Invalidate(_rightButton2Bounds)
                        End If
                    End If
                End If

            End If
        End If
    End Sub

    ' MOUSEUP
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)


        If Me.DesignMode = False Then
            If Not (Me.ActiveControl Is Nothing) Then
                ' LookupLabel runs on every release while a child control is active, before any
                ' button action.
                Call LookupLabel()
                ' Rectangles : toggle 
                If _checkBoxBounds.Contains(e.Location) And _autoCheck Then
                    Me.SelectRadioButton.Checked = True
                    Call UpdateBackColor(True)
                End If

                ' Only one pressed flag is served per release, checked in order: left, right,
                ' second right. Each flag is cleared and its rectangle repainted first. Read-only
                ' mode fires the action without validation. Otherwise the text must pass
                ' f_Valider_Saisie and is committed first, and a failure only returns focus to the
                ' text box.
                If _leftButtonPressed = True Then
                    _leftButtonPressed = False
                    Me.Invalidate(_leftButtonBounds)
                    If _readOnly = True Then
                        If Not (LeftButtonClickEvent Is Nothing) Then
                            LeftButtonClickEvent.Invoke(Me, New EventArgs())
                        End If
                        ' Evènement Code/libellé choisi
                        If Not (Affiche_CodeEvent Is Nothing) Then
                            ' GetCode and GetLibelle are read after the LeftButtonClick handlers
                            ' run, so this event sees any change those handlers made.
                            Affiche_CodeEvent.Invoke(Me, New eventCodeLibelle(Me.GetCode, Me.GetLibelle))
                        End If
                    Else
                        If Me.f_Valider_Saisie(Me.CodeTextBox.Text) Then
                            Me.f_ChangeValueAfterValidation(Me.CodeTextBox.Text)
                            If Not (LeftButtonClickEvent Is Nothing) Then
                                LeftButtonClickEvent.Invoke(Me, New EventArgs())
                            End If
                            ' Evènement Code/libellé choisi
                            If Not (Affiche_CodeEvent Is Nothing) Then
                                Affiche_CodeEvent.Invoke(Me, New eventCodeLibelle(Me.GetCode, Me.GetLibelle))
                            End If
                        Else
                            Me.CodeTextBox.Focus()
                        End If
                    End If
                Else
                    '   Bouton combo suggestion
                    If _rightButtonPressed = True Then
                        _rightButtonPressed = False
                        Me.Invalidate(_rightButtonBounds)
                        If _readOnly = True Then
                            Call ShowPicker()
                        Else
                            If Me.f_Valider_Saisie(Me.CodeTextBox.Text) Then
                                Me.f_ChangeValueAfterValidation(Me.CodeTextBox.Text)
                                ' The picker opens only after the text is committed, so it starts
                                ' from the validated value.
                                Call ShowPicker()
                            Else
                                Me.CodeTextBox.Focus()
                            End If
                        End If
                    Else

                        ' Bouton déroulant droite du control de recherche
                        If _rightButton2Pressed = True Then
                            _rightButton2Pressed = False
                            Me.Invalidate(_rightButton2Bounds)
                            If _readOnly = True Then
                                If Not (RightButton2ClickEvent Is Nothing) Then
                                    RightButton2ClickEvent.Invoke()
                                End If
                            Else
                                If Me.f_Valider_Saisie(Me.CodeTextBox.Text) Then
                                    Me.f_ChangeValueAfterValidation(Me.CodeTextBox.Text)
                                    If Not (RightButton2ClickEvent Is Nothing) Then
                                        RightButton2ClickEvent.Invoke()
                                    End If
                                Else
                                    Me.CodeTextBox.Focus()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ' Déplacement souris
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' Only the left and right buttons show a hand cursor, and only when visible and enabled.
        ' Everywhere else, including the second right button, the cursor is Default.
        If _leftButtonVisible = True Then
            If _leftButtonEnabled = True Then
                If _leftButtonBounds.Contains(e.X, e.Y) Then
                    Me.Cursor = Cursors.Hand
                    Exit Sub
                End If
            End If
        End If
        If _rightButtonVisible = True Then
            If _rightButtonEnabled = True Then
                If _rightButtonBounds.Contains(e.X, e.Y) Then
                    Me.Cursor = Cursors.Hand
                    Exit Sub
                End If
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Validation"

    ''' <summary>
    ''' The outside KeyDown handler runs first and can set Handled to stop all built-in key handling
    ''' below. _decimalKeyDown is cleared on every key, so the decimal-point flag only applies to the
    ''' KeyPress that follows this same key.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeTextBox.KeyDown
        If Not (KeyDownEvent Is Nothing) Then
            KeyDownEvent.Invoke(Me, e)
        End If
        If e.Handled = True Then
            Exit Sub
        End If
        _decimalKeyDown = False
        ' In read-only mode every key except value 131072 is marked handled, so the text cannot
        ' change. Enter moves focus on, Ctrl+A selects all and Ctrl+C copies.
        If _readOnly = True Then
            Select Case e.KeyValue
                Case 131072 'rien
                Case System.Windows.Forms.Keys.Enter
                    ' Focus moves forward among tab stops, into nested controls, wrapping at the
                    ' end.
                    Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                    e.Handled = True
                Case System.Windows.Forms.Keys.A
                    If e.Control Then
                        Me.CodeTextBox.SelectAll()
                    End If
                    e.Handled = True
                Case System.Windows.Forms.Keys.C
                    If e.Control Then
                        Me.CodeTextBox.Copy()
                    End If
                    e.Handled = True
                Case Else
                    e.Handled = True
            End Select
        Else
            Select Case e.KeyValue
                ' This key restores the displayed value through f_Afficher_Valeur, discarding
                ' typed text, and drops the selection.
                Case 27
                    f_Afficher_Valeur()
                    Me.CodeTextBox.SelectionLength = 0
                    e.Handled = True
                Case System.Windows.Forms.Keys.Enter
                    ' In a multiline box Enter is left unhandled and reaches the text box. In a
                    ' single-line box it validates, moving on when valid and staying otherwise.
                    If CodeTextBox.Multiline = False Then
                        If f_Valider_Saisie(Me.CodeTextBox.Text) Then
                            Me.ParentForm.SelectNextControl(Me, True, True, True, True)
                        Else
                            Me.CodeTextBox.Focus()
                        End If
                        e.Handled = True
                    End If
                Case System.Windows.Forms.Keys.Decimal
                    ' Marks the keypad decimal key so the following KeyPress can turn its
                    ' character into the format's separator.
                    _decimalKeyDown = True
                Case System.Windows.Forms.Keys.A
                    If e.Control Then
                        Me.CodeTextBox.SelectAll()
                        e.Handled = True
                    End If
            End Select
        End If
    End Sub

    Protected Overridable Sub txt_Code_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CodeTextBox.KeyPress

        ' Read-only mode swallows every character, and KeyPressEvent is not raised.
        If _readOnly = True Then
            e.Handled = True
            Exit Sub
        End If

        Select Case _dataType
            Case eTextBoxDataType.Integer
                ' Integer boxes accept digits, the negative sign, the group separator and control
                ' characters such as backspace. Any other character is dropped before
                ' KeyPressEvent.
                If Not Char.IsDigit(e.KeyChar) Then
                    'Contôle du signe moins et du séparateur de groupes de chiffres :
                    If e.KeyChar <> nfi.NegativeSign _
                            AndAlso e.KeyChar <> nfi.NumberGroupSeparator _
                            AndAlso Not Char.IsControl(e.KeyChar) Then

                        e.Handled = True
                        Exit Sub
                    End If
                End If
            Case eTextBoxDataType.Decimal
                If Not Char.IsDigit(e.KeyChar) _
                        AndAlso e.KeyChar <> _
                        nfi.NegativeSign _
                        AndAlso e.KeyChar <> _
                        nfi.NumberDecimalSeparator _
                        AndAlso e.KeyChar <> _
                        nfi.NumberGroupSeparator _
                        AndAlso Not Char.IsControl(e.KeyChar) Then

                    ' A rejected character is replaced by the format's decimal separator only when
                    ' the KeyDown just before it was the keypad decimal key. For example, with ","
                    ' as the separator, that key's character becomes ",".
                    If _decimalKeyDown Then
                        'Touche point du pavé numérique : on la remplace par le séparateur décimal
                        e.KeyChar = nfi.NumberDecimalSeparator
                    Else
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            Case eTextBoxDataType.String
                'Rien à contrôler : ce n'est pas l'objet d'AxTextBox
        End Select

        ' Only accepted characters reach outside handlers, and after any separator replacement.
        If Not (KeyPressEvent Is Nothing) Then
            KeyPressEvent.Invoke(Me, e)
        End If
    End Sub

    Private Sub HandleKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeTextBox.KeyUp
        ' Up and Down are swallowed here and never forwarded to KeyUpEvent.
        Select Case e.KeyValue
            Case System.Windows.Forms.Keys.Up
                e.Handled = True
                Exit Sub
            Case System.Windows.Forms.Keys.Down
                e.Handled = True
                Exit Sub
        End Select
        If Not (KeyUpEvent Is Nothing) Then
            KeyUpEvent.Invoke(Me, e)
        End If
    End Sub

    Private Sub HandleValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CodeTextBox.Validating
        ' _entryValidated stays False until Validated runs. In read-only mode Validating neither
        ' checks nor cancels.
        Me._entryValidated = False
        If _readOnly = False Then
            ' Invalid text cancels, keeping focus in the box. Valid text with _hasCustomValidation
            ' lets the outside ValidatingEvent decide Cancel on the same arguments.
            If f_Valider_Saisie(Me.CodeTextBox.Text) Then
                Call LookupLabel()
                If _hasCustomValidation Then
                    If Not (ValidatingEvent Is Nothing) Then
                        ValidatingEvent.Invoke(Me, e)
                    End If
                Else
                    e.Cancel = False
                End If
            Else
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub HandleEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeTextBox.Validated
        ' Runs only after an uncancelled Validating. f_Afficher_Valeur runs before the text is
        ' read, so the committed text is the redisplayed one.
        _entryValidated = True
        Me.f_Afficher_Valeur()
        Me.f_ChangeValueAfterValidation(Me.CodeTextBox.Text)
        If Not (ValidatedEvent Is Nothing) Then
            ValidatedEvent.Invoke(Me, e)
        End If
    End Sub


#End Region

#Region "Events On nouvelle value"

    ' convert permet de lire la donnée
    Private Sub FormatNullAsEmpty(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' A DBNull from the data source displays as empty text.
        If IsDBNull(e.Value) Then
            e.Value = ""
        End If
    End Sub

    ' Convert permer d'ecrire la valeur 
    Private Sub IgnoreConvert(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
    End Sub

#Region "Convert data"

    Private Sub ParseFormattedValue(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)

        ' Empty text becomes 0 before the desired type is checked, so a String target also gets 0
        ' for empty text.
        If e.Value = "" Then
            e.Value = 0
            Exit Sub
        End If

        ' Non-empty text bound to a String property passes through unparsed.
        If e.DesiredType Is GetType(String) Then
            Exit Sub
        End If
        ' The text is read with the box's number format first, then by Val, so "1 234" still
        ' gives 1234.
        e.Value = ParseNumber(CStr(e.Value), nfi)
    End Sub

    Private Sub ParseBoundValue(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        ' Decimal boxes parse exactly as Integer boxes do.
        ParseFormattedValue(sender, e)
    End Sub

#End Region

#End Region

#Region "Margin"

    ' ToolTip : le code libellé
    Private Sub UpdateToolTip(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeTextBox.MouseHover
        ' The tooltip is reset on each hover, so it follows the current text. Empty text shows the
        ' units around string table entry 36661.
        If Not (Me._toolTip Is Nothing) Then
            If Me.CodeTextBox.Text.Length = 0 Then
                Me._toolTip.SetToolTip(Me.CodeTextBox, Me._leftUnit + StringTable.GetString(36661) + Me._rightUnit)
            Else
                Me._toolTip.SetToolTip(Me.CodeTextBox, Me.CodeTextBox.Text)
            End If
        End If
    End Sub


    Private Sub SelectTextOnEnter(ByVal sender As Object, ByVal e As EventArgs) Handles CodeTextBox.GotFocus
        ' _autoCheck makes gaining focus check the radio button, as a release in the check box
        ' does.
        Me._codeTextFocused = True
        If _autoCheck = True Then
            Me._isSelected = True
            Me.SelectRadioButton.Checked = True
        End If
        ' Integer boxes put the caret at the end with no selection. Other data types keep the
        ' default focus selection.
        If Me._dataType = eTextBoxDataType.Integer Then
            Me.CodeTextBox.SelectionStart = Me.CodeTextBox.Text.Length
            Me.CodeTextBox.SelectionLength = 0
        End If
    End Sub

#End Region

End Class
